' Handles the symbol box of a stock chart control and keeps the chart's stored annotation and
' freehand tool data in line with the chart control. Key, mouse and focus handlers on the symbol
' combo box decide whether typed or picked text loads a symbol, goes to a comparison window as a
' comma list, or is ignored. The m_MouseWheel flag links them: wheel, arrow and other keys set it,
' while dropdown close and mouse down clear it, and SelectedIndexChanged loads only when it is
' clear and ControlState is Idle. Each handler catches its own exceptions and sends them to
' AddErrorToLog instead of letting them escape.
Imports System.IO
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports TorneRel.Libraries.Serialization

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' KeyDown calls Abort on this service whenever Enter is pressed in the symbol box.
    ''' </summary>
    Private WithEvents m_Ws As New TorneRel.Libraries.WebService.wsRef.Service

    ''' <summary>
    ''' Updates the current candle, fills an empty proxy filename with CacheFilename, and sets the
    ''' chart end date from ServerDate. It then clears the proxy, resets DataIndex to 0 and reloads
    ''' Symbols(0) without a period change.
    ''' </summary>
    Public Sub ChangeRefreshView()
        Try

            'Update Current Candlestick
            ActiveChart.UpdateCurrentUsingData()

            If ActiveProxy IsNot Nothing Then
                If ActiveProxy.Filename = "" Then
                    ActiveProxy.Filename = CacheFilename
                End If

                ' The end date is kept as text: four-digit year, month and day joined by hyphens.
                ActiveChart.EndDate = Format(CDate(ServerDate), "yyyy-MM-dd")

                ' With more than one symbol, each becomes ActiveSymbol in turn, so the last symbol
                ' in the list is left active.
                If ActiveChart.Symbols.Count <> 1 Then
                    For i1 As Integer = 0 To ActiveChart.Symbols.Count - 1
                        ActiveChart.ActiveSymbol = ActiveChart.Symbols(i1)

                        Dim filePath As FileInfo = New FileInfo(CacheFilename)
                        If filePath.Exists Then
                        End If

                    Next
                End If

                ' Clearing the proxy means later calls skip this block until a new proxy is
                ' assigned.
                ActiveProxy = Nothing
            End If


            ActiveChart.DataIndex = 0
            ' userChangePeriod is cleared so the reload below is not treated as a period change by
            ' the user.
            ActiveChart.userChangePeriod = False
            LoadSymbol(ActiveChart.Symbols(ActiveChart.DataIndex), False, "", "", False)


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Panel 0 is made active before openScaleY is raised, so handlers of the event see the first
    ''' panel.
    ''' </summary>
    Public Sub ShowScale()
        Try
            ActiveChart.ActivePanelIndex = 0
            RaiseEvent openScaleY()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#Region "TextBox Events"

    ''' <summary>
    ''' Clearing the flag makes the next SelectedIndexChanged count as a real choice from the list.
    ''' </summary>
    Private Sub cmbSymbol_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSymbol.DropDownClosed
        Try
            m_MouseWheel = False
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Gaining focus raises UnRegisSpacebar, and losing focus raises RegisSpacebar, so these two
    ''' events always come in pairs.
    ''' </summary>
    Private Sub cmbSymbol_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSymbol.GotFocus
        Try
            RaiseEvent UnRegisSpacebar()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub cmbSymbol_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSymbol.LostFocus
        Try
            RaiseEvent RegisSpacebar()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary> return true if previous text is "Space char" </summary>
    Private Function DetectPrevTextIsBlank(ByVal strRet As String) As Boolean
        ' Only the last character is tested. For example, "AB " gives True and "AB" gives False;
        ' Nothing and "" give False.
        Dim ret As Boolean = False
        Dim ch As String = ""

        Try

            If strRet Is Nothing Then strRet = ""

            If strRet <> "" Then
                ch = strRet.Substring(strRet.Length - 1, 1)
                If ch = " " Then
                    ret = True
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try

        Return ret
    End Function

    Private Sub cmbSymbol_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbSymbol.KeyDown

        Try

            ' The trimmed text is used for the empty and selection tests, but the untrimmed box
            ' text goes to DetectPrevTextIsBlank.
            Dim strRet As String = cmbSymbol.Text.Trim

            'Suppress the Keys.Space  in the first characte or repeat empty text
            If e.KeyCode = Keys.Space Then
                ' A space is dropped when the box is blank, when all the text is selected (typing
                ' would replace it with a space), or when the text already ends in a space. So "AB
                ' " followed by Space stays "AB ".
                If strRet = "" OrElse (strRet.Length > 0 AndAlso strRet.Length = cmbSymbol.SelectionLength) OrElse DetectPrevTextIsBlank(cmbSymbol.Text) = True Then
                    e.SuppressKeyPress = True
                    Return
                End If
            End If

            'Do not pass suggesstion text to ActiveChart . Just handle on SelectedValueChanged Event 
            If e.KeyCode = Keys.Enter Then
                ' Handled here, the Enter key press does not come again (cmbSymbol_KeyPress).
                e.SuppressKeyPress = True

                ControlState = ControlStates.Idle
                ' Idle state is set first so the later SelectedIndexChanged checks can pass once
                ' this command ends.
                m_Ws.Abort()

                ' IndexOf > 0 means a leading comma does not count as a list. The raw text goes to
                ' the comparison window, and the box is then set back to the chart's own symbols.
                If cmbSymbol.Text.IndexOf(",") > 0 AndAlso NewWindowForCompare Then

                    RaiseEvent OpenNewWindowCompare(cmbSymbol.Text)

                    If ActiveChart.Symbols.Count = 1 Then
                        cmbSymbol.Text = ActiveChart.Symbols(0)
                    Else
                        cmbSymbol.Text = ""
                        ' The symbols are joined with commas and no trailing comma. For example,
                        ' {"A","B"} becomes "A,B".
                        For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                            cmbSymbol.Text += ActiveChart.Symbols(i)
                            If i <> ActiveChart.Symbols.Count - 1 Then
                                cmbSymbol.Text += ","
                            End If
                        Next
                    End If

                    AxStockChartX1.Focus()
                    Return

                End If

                Dim name As String
                Dim symbol As String = cmbSymbol.Text.Trim.ToUpper

                ' A known suggestion keeps its inner spaces. Any other text has all its spaces
                ' removed, so "A B" becomes "AB".
                If cmbSymbol.AutoCompleteCustomSource.Contains(symbol) Then
                Else
                    cmbSymbol.Text = cmbSymbol.Text.Replace(" ", "")
                End If


                name = UCase(cmbSymbol.Text.Trim)

                ' A comma list is always passed on as the uppercased name. When
                ' NewWindowForCompare is False, the box first goes back to the current symbols.
                If name.IndexOf(",") > 0 Then
                    If NewWindowForCompare = False Then
                        cmbSymbol.Text = ""
                        For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                            cmbSymbol.Text += ActiveChart.Symbols(i)
                            If i <> ActiveChart.Symbols.Count - 1 Then
                                cmbSymbol.Text += ","
                            End If
                        Next
                    End If
                    RaiseEvent OpenNewWindowCompare(name)
                ElseIf name <> ActiveChart.Symbols(0) Then
                    If CheckLimitAddIndicator(Me, name) = False Then Return
                    EnterCommand(name, False)
                End If


            ElseIf e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up Then  'Keys.Up or Down for scroll the item in dropdownlist
                m_MouseWheel = True
            Else
                m_MouseWheel = True
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Enter while the box shows its suggestions: Mono gives it as a key press only (the list keeps
    ''' the key down from the box), so it is handled as a key down of Enter.
    ''' </summary>
    Private Sub cmbSymbol_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbSymbol.KeyPress
        ' Keys.Enter and the carriage-return character share the value 13, so this test matches
        ' Enter typed as a character.
        If e.KeyChar = ChrW(Keys.Enter) Then cmbSymbol_KeyDown(sender, New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' A mouse click clears the flag, so a pick made with the mouse in the list loads that symbol.
    ''' </summary>
    Private Sub cmbSymbol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbSymbol.MouseDown
        Try
            m_MouseWheel = False
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Scrolling only sets the flag, so entries passed over by the wheel are not loaded.
    ''' </summary>
    Private Sub cmbSymbol_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbSymbol.MouseWheel
        m_MouseWheel = True

    End Sub

    Private Sub cmbSymbol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSymbol.SelectedIndexChanged

        Try
            ' All four conditions must hold: no wheel or key browsing, non-empty text, text
            ' different from LastSymbol, and Idle state. The symbol is added, then the entry at
            ' DataIndex is loaded.
            If m_MouseWheel = False AndAlso cmbSymbol.Text <> "" AndAlso cmbSymbol.Text <> ActiveChart.LastSymbol AndAlso ControlState = ControlStates.Idle Then
                AddSymbol(cmbSymbol.Text)
                LoadSymbol(ActiveChart.Symbols(ActiveChart.DataIndex), False, "", "", False)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#End Region


#Region "Update ToolPosition"

    ''' <summary>
    ''' Update the anotation text location in left axis  at the first data point
    ''' </summary>
    Private Sub UpdateTextPosition(ByVal Toolname As String)
        ' Looks up the active panel's annotation text by tool name, and does nothing if it is not
        ' found. Otherwise it copies the start record and start value from the chart control, the
        ' first item of the Date field of Data(0), and the record count, then reports them through
        ' SendErrorMsg.
        Dim axChart As AxSTOCKCHARTXLib.AxStockChartX = AxStockChartX1

        Dim title As AnotationText
        Dim p As Panel

        Try
            title = ActiveChart.ActivePanel.GetAnotationText(Toolname)

            If title Is Nothing = False Then

                title.StartRecord = axChart.GetObjectStartRecord(STOCKCHARTXLib.ObjectType.stxAnnotationTextObject, Toolname)
                title.StartValue = axChart.GetObjectStartValue(STOCKCHARTXLib.ObjectType.stxAnnotationTextObject, Toolname)
                title.StartDateCarlendar = ActiveChart.Data(0).GetRecordSet().GetField("Date").Items(0)
                title.RecordCountFormSimple = ActiveChart.Data(0).GetRecordCount

                RaiseEvent SendErrorMsg("UpdateTextPos", title.Caption + " , " & title.StartRecord & " , " & title.StartValue)

            End If

            axChart = Nothing

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Update Freehand Tool Location in stockchart
    ''' </summary>
    Public Sub UpdateAllToolPosition()
        ' A freehand tool is kept only if the chart control reports both a start record and an end
        ' record above zero for its name. Kept tools are repositioned and all others are removed
        ' from the panel.
        Dim str As String = ""
        Dim p As Panel = Nothing

        Try

            p = Nothing

            For i As Integer = 0 To ActiveChart.Panels.Count - 1

                p = ActiveChart.Panels(i)

                ' The loop runs backwards so that removing a tool does not shift the ones still to
                ' be visited. With three tools, j goes 2, 1, 0, and removing index 1 leaves index
                ' 0 in place.
                For j As Integer = p.Tools.Count - 1 To 0 Step -1

                    If AxStockChartX1.GetObjectStartRecord(STOCKCHARTXLib.ObjectType.stxFreehandDrawingObject, p.Tools(j).ToolName) > 0 AndAlso
                        AxStockChartX1.GetObjectEndRecord(STOCKCHARTXLib.ObjectType.stxFreehandDrawingObject, p.Tools(j).ToolName) > 0 Then
                        UpdateToolPosition(p.Tools(j).ToolName, False)
                    Else
                        p.Tools.Remove(p.Tools(j))
                    End If

                Next
            Next


        Catch ex As Exception

            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)

        End Try

    End Sub

#End Region

End Class
