' Event handlers and helpers for the fund price grid control, sharing the flags and page index
' that tie them together. The bGetWs flag starts the grid's tooltip and cursor logic only after
' the web-service completion handler has filled the class and market dictionaries. nPageIndex is
' written by the page buttons and read when that handler restores the active page. A System.Timers
' timer checks whether the PO display state has flipped, applies it, and repaints PictureBox1
' through Invoke on the control's thread. GetNameDisplayByEnum turns column enum names into header
' captions.
Imports TorneRel.Libraries
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef

Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Raises MouseLeaveColumn(False) first, then clears the tooltip and exits early in three
    ''' cases: the tooltip is inactive, no web-service data has arrived yet (bGetWs False), or the
    ''' row has no entry on the active page. Otherwise it picks the PictureBox cursor from the
    ''' column under the pointer. Because VB runs Finally on Exit Sub, the tooltip ends inactive on
    ''' every path, including the early exits.
    ''' </summary>
    Private Sub oGridList_MouseLeave(Row As Long, Col As Long) Handles oGridList.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False) 'MouseLeaveColumn
            If (ToolTip1.Active) Then
                'เมื่อใส่ Default ToolTip

                If bGetWs = True Then
                    ' OrElse short-circuits, so FindIndexOf is never called for row 0 or negative
                    ' rows; a Nothing result means the grid row is not mapped to anything on the
                    ' active page.
                    If Row < 1 OrElse oPages.ActivePage.FindIndexOf(Row) Is Nothing Then
                        ToolTip1.SetToolTip(PictureBox1, "")
                        Exit Sub
                    End If
                Else
                    ToolTip1.SetToolTip(PictureBox1, "")
                    Exit Sub 'ยังไม่มีข้อมูลรอไปก่อน

                End If
            Else
                ToolTip1.SetToolTip(PictureBox1, "")
                Exit Sub
            End If
            Dim bBackColor As Boolean = False
            ' Every branch requires a non-empty column 1 for the row, and the first matching
            ' branch wins. Columns 47, 6 and 4 get a hand cursor. Columns 2 and 1, and column 57
            ' only when its trimmed text is neither blank nor "-", keep the default cursor and set
            ' bBackColor. For example, Row 3, Col 57 with "-" falls to Else and leaves bBackColor
            ' False.
            If Row > 0 AndAlso Col = 47 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 0 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 6 Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 0 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 4 Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row >= 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 2 Then
                PictureBox1.Cursor = Cursors.Default
                bBackColor = True
            ElseIf Row >= 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 57 AndAlso oGridList.TextMatrix(Row, 57).ToString().Trim() <> "" AndAlso oGridList.TextMatrix(Row, 57).ToString().Trim() <> "-" Then
                PictureBox1.Cursor = Cursors.Default
                bBackColor = True
            ElseIf Row >= 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 1 Then
                bBackColor = True
                PictureBox1.Cursor = Cursors.Default
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
            ' For the columns flagged above, the tooltip is switched off and its text cleared
            ' straight away rather than only in Finally.
            If bBackColor Then
                ToolTip1.Active = False
                ToolTip1.SetToolTip(PictureBox1, "")
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' Runs after normal completion, early Exit Sub and caught exceptions alike.
            ToolTip1.Active = False
        End Try
    End Sub


    ''' <summary>
    ''' Keeps Enabled in step with Visible, so the autocomplete box cannot take input while hidden.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_VisibleChanged(sender As Object, e As EventArgs) Handles ComboBox_Autocomplete.VisibleChanged
        If ComboBox_Autocomplete.Visible = True Then
            ComboBox_Autocomplete.Enabled = True
        Else
            ComboBox_Autocomplete.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles btnSaveColumn.Click
        ' Stores whatever SetSaveColumn builds into the SaveColumn property; nothing else is done
        ' with it here.
        Me.SaveColumn = SetSaveColumn()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnCustomize.Click

        ShowCustomize()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        ' Fixed semicolon-separated list whose empty slots between separators are passed unchanged
        ' to LoadSymbolList, always into page 1.
        Dim strSet As String = "BBL;BANPU;QH;SCB;A;TOP;;;;"
        LoadSymbolList(strSet, 1)
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles btnDataIn.Click
        ' Pushes one fixed, semicolon-delimited sample record into DataIn.
        DataIn("LE,PTT;85;2800000;115;112.5;10;16:40:00;308950;101;90;1;2.5;10;1;0.99;99;99;999;B;500;1000;100;50")
    End Sub

    Private Sub btnLoadSymbol_Click(sender As Object, e As EventArgs) Handles btnLoadSymbolPage1.Click
        ' Unlike the other loaders, this one targets whatever page nPageIndex currently holds.
        LoadSymbolList("BBL;SCB;;;", nPageIndex)
    End Sub

    Private Sub btnPage1_Click(sender As Object, e As EventArgs) Handles btnPage1.Click
        ' Clears sorting, resets the scroll bar and turns off row selection before switching
        ' pages. nPageIndex is stored before SetPageIndex because the web-service completion
        ' handler reads it later to restore the active page.
        Try
            oGridList.UnSorted()
            oGridList.SetDefaultScrollBar()
            oGridList.CanSelectionRow = False
            nPageIndex = 0
            SetPageIndex(nPageIndex)
        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Private Sub btnPage2_Click(sender As Object, e As EventArgs) Handles btnPage2.Click
        ' Same reset sequence as the page-1 button, but selects index 1.
        Try
            oGridList.UnSorted()
            oGridList.SetDefaultScrollBar()
            oGridList.CanSelectionRow = False
            nPageIndex = 1
            SetPageIndex(nPageIndex)
        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Private Sub btnLoadSymbolPage1_Click(sender As Object, e As EventArgs) Handles btnLoadSymbolPage2.Click
        Try
            ' nPageIndex is set to 1 before loading so it matches the page the fixed list is
            ' loaded into; the grid reset then runs after the load.
            nPageIndex = 1
            Dim strSet As String = "BBL;BANPU;QH;SCB;A;;;;THAI;;"
            LoadSymbolList(strSet, 1)
            oGridList.UnSorted()
            oGridList.SetDefaultScrollBar()
            oGridList.CanSelectionRow = False
        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' One-shot use: the tick repaints once and then stops the timer, so each Start gives a
            ' single refresh; failures are ignored.
            PictureBox1.Refresh()
            Timer1.Stop()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Wrapped as a parameterless method so the elapsed handler can hand it to Invoke as a
    ''' RefreshPictureBoxHandler.
    ''' </summary>
    Private Sub RefreshPictureBoxBg()
        Try
            PictureBox1.Refresh()
        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Private Sub tmClearPoBgColor_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles tmClearPoBgColor.Elapsed
        Try
            ' Raised on every elapsed tick before the display state is evaluated again.
            RaiseEvent GetDateTimeServer()
            Dim bNewDisplayPoTime As Boolean = False
            bNewDisplayPoTime = IsDisplayPoTime()
            ' Acts only when the state flips. For example, if the old value was False and
            ' IsDisplayPoTime now returns True, it applies SetDisplayPOPC, repaints, stores True
            ' and stops the timer. If the state is unchanged, the timer keeps running and checks
            ' again on the next tick.
            If bNewDisplayPoTime <> bDisplayPoTime Then
                SetDisplayPOPC()

                Try
                    Dim bRefreshPictureBox As Boolean = False
                    Dim nC As Integer = 0
                    ' Bounded retry: each pass increments nC, and a successful Invoke ends the
                    ' loop. If attempts with nC = 1, 2 and 3 fail, the Finally on attempt nC = 4
                    ' forces the flag True, so at most four Invoke calls are made and their
                    ' exceptions are swallowed.
                    While bRefreshPictureBox = False
                        nC = nC + 1
                        Try
                            Invoke(New RefreshPictureBoxHandler(AddressOf RefreshPictureBoxBg))
                            bRefreshPictureBox = True
                        Catch ex As Exception
                        Finally
                            If nC > 3 AndAlso bRefreshPictureBox = False Then
                                bRefreshPictureBox = True
                            End If
                        End Try
                    End While
                Catch ex As Exception
                End Try
                ' Stored only after the repaint attempt, so the next comparison is against the
                ' state just applied.
                bDisplayPoTime = bNewDisplayPoTime
                ' The timer is disabled after handling the first change, so later flips are not
                ' checked by this handler until the timer is enabled again.
                tmClearPoBgColor.Enabled = False
                tmClearPoBgColor.Stop()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
            ' On an error the timer is stopped, so the failure is reported once rather than on
            ' every interval.
            If tmClearPoBgColor IsNot Nothing Then
                tmClearPoBgColor.Stop()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Parses the web-service reply: records are split on "|", fields on ";". A record starting
    ''' with "C" goes into dictClassId and one starting with "M" into dictMarketId, keyed by field 1
    ''' with field 2 as the value. For example, "C;A1;N1|M;B2;N2" yields dictClassId("A1")="N1" and
    ''' dictMarketId("B2")="N2". A duplicate key keeps its first value, and records with any other
    ''' prefix are skipped.
    ''' </summary>
    Private Sub wsDesc_ReturnValueCompleted(sender As Object, e As ReturnValueCompletedEventArgs)
        Try
            Dim strValue As String = ""
            Try
                ' Reading Result can throw when the asynchronous call did not succeed; that case
                ' is handled as an empty reply.
                strValue = e.Result
            Catch ex As Exception
                strValue = ""
            End Try
            ' Any reply containing "ERROR" or "EXCEPTION" anywhere, in any case, is discarded as a
            ' whole, which leaves both dictionaries empty.
            If InStr(strValue.ToUpper(), "ERROR", CompareMethod.Text) > 0 OrElse InStr(strValue.ToUpper(), "EXCEPTION", CompareMethod.Text) > 0 Then  'Error
                strValue = ""
            End If
            ' Both dictionaries are created on first use and cleared on every completion, so they
            ' only ever hold the latest reply.
            If dictClassId Is Nothing Then
                dictClassId = New Dictionary(Of String, String)
            End If
            dictClassId.Clear()
            If dictMarketId Is Nothing Then
                dictMarketId = New Dictionary(Of String, String)
            End If
            dictMarketId.Clear()

            If strValue <> "" Then
                Dim arr() As String
                arr = Split(strValue, "|")
                Dim value() As String = Nothing
                Dim i As Integer
                For i = 0 To UBound(arr)
                    value = Nothing
                    value = Split(arr(i).Trim(), ";")
                    If value IsNot Nothing Then
                        ' A "C" or "M" record with fewer than three fields raises an index error.
                        ' That stops parsing at that record through the outer Catch, and Finally
                        ' still runs.
                        If value(0).Trim() = "C" Then
                            If dictClassId.ContainsKey(value(1).Trim()) = False Then
                                dictClassId.Add(value(1).Trim(), value(2).Trim())
                            End If
                        ElseIf value(0).Trim() = "M" Then
                            If dictMarketId.ContainsKey(value(1).Trim()) = False Then
                                dictMarketId.Add(value(1).Trim(), value(2).Trim())
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' Runs whether parsing succeeded or not. It raises LoadComplete, sets bGetWs (which
            ' lets the mouse-leave tooltip logic proceed), then either loads the pending symbol
            ' list or reactivates the current page.
            RaiseEvent LoadComplete("", "TFEX")
            bGetWs = True
            ' A list of only separators, such as ";;;", becomes empty after Replace, so the ElseIf
            ' branch runs instead of a load.
            If m_SymbolList IsNot Nothing AndAlso m_SymbolList.Trim() <> "" AndAlso m_SymbolList.Replace(";", "") <> "" Then
                GetLoadSymbolList(m_SymbolList)
            ElseIf oPages.ListOfSymbols.Count > 0 Then
                ' nPageIndex must be a valid index into ListOfSymbols; the Count > 0 check does
                ' not enforce an upper bound.
                oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Compares the upper-cased input against each enum member's name, so matching ignores case.
    ''' For example, "nav" returns "NAV" and "returnper1m" returns "Return (%) 1M". The risk-metric
    ''' members get a " YTD" suffix that their enum names lack. Unmatched input is returned
    ''' unchanged, and a Nothing argument throws inside Try, is logged, and then returns Nothing.
    ''' </summary>
    Public Function GetNameDisplayByEnum(ByVal strEnum As String) As String
        Try
            Dim strContain As String = strEnum.ToUpper()
            If strContain = ParamPriceFundAdvance.Symbol.ToString().ToUpper() Then
                Return "Symbol"

            ElseIf strContain = ParamPriceFundAdvance.AssetManagement.ToString().ToUpper() Then
                Return "Asset Management"

            ElseIf strContain = ParamPriceFundAdvance.FundType.ToString().ToUpper() Then
                Return "Fund Type"

            ElseIf strContain = ParamPriceFundAdvance.Nav.ToString().ToUpper() Then
                Return "NAV"

            ElseIf strContain = ParamPriceFundAdvance.Chg.ToString().ToUpper() Then
                Return "Chg"

            ElseIf strContain = ParamPriceFundAdvance.PChg.ToString().ToUpper() Then
                Return "%Chg"

            ElseIf strContain = ParamPriceFundAdvance.Dividend.ToString().ToUpper() Then
                Return "Dividend"

            ElseIf strContain = ParamPriceFundAdvance.RiskLevel.ToString().ToUpper() Then
                Return "Risk Level"

            ElseIf strContain = ParamPriceFundAdvance.Date.ToString().ToUpper() Then
                Return "Date"

            ElseIf strContain = ParamPriceFundAdvance.FactSheet.ToString().Trim.ToUpper() Then
                Return "Fact Sheet"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPer1M.ToString().ToUpper() Then
                Return "Return (%) 1M"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPer1Y.ToString().ToUpper() Then
                Return "Return (%) 1Y"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPer1W.ToString().ToUpper() Then
                Return "Return (%) 1W"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPer3M.ToString().ToUpper() Then
                Return "Return (%) 3M"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPer6M.ToString().ToUpper() Then
                Return "Return (%) 6M"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPer3Y.ToString().ToUpper() Then
                Return "Return (%) 3Y"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPer5Y.ToString().ToUpper() Then
                Return "Return (%) 5Y"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPer10Y.ToString().ToUpper() Then
                Return "Return (%) 10Y"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPerMax.ToString().ToUpper() Then
                Return "Return (%) MAX"

            ElseIf strContain = ParamPriceFundAdvance.ReturnPerYTD.ToString().ToUpper() Then
                Return "Return (%) YTD"

            ElseIf strContain = ParamPriceFundAdvance.FrontendFeeFactSheet.ToString().ToUpper() Then
                Return "Front-end Fee (Factsheet)"

            ElseIf strContain = ParamPriceFundAdvance.BackendFeeFactSheet.ToString().ToUpper() Then
                Return "Back-end Fee (Factsheet)"

            ElseIf strContain = ParamPriceFundAdvance.SwitchingInFactSheet.ToString().ToUpper() Then
                Return "Switching In (Factsheet)"

            ElseIf strContain = ParamPriceFundAdvance.SwitchingOutFactSheet.ToString().ToUpper() Then
                Return "Switching Out (Factsheet)"

            ElseIf strContain = ParamPriceFundAdvance.ManagementFeeFactSheet.ToString().ToUpper() Then
                Return "Management Fee (Factsheet)"

            ElseIf strContain = ParamPriceFundAdvance.TotalFeeFactSheet.ToString().ToUpper() Then
                Return "Total Fee (Factsheet)"

            ElseIf strContain = ParamPriceFundAdvance.FrontendFeeActual.ToString().ToUpper() Then
                Return "Front-end Fee (Actual)"

            ElseIf strContain = ParamPriceFundAdvance.BackendFeeActual.ToString().ToUpper() Then
                Return "Back-end Fee (Actual)"

            ElseIf strContain = ParamPriceFundAdvance.SwitchingInActual.ToString().ToUpper() Then
                Return "Switching In (Actual)"

            ElseIf strContain = ParamPriceFundAdvance.SwitchingOutActual.ToString().ToUpper() Then
                Return "Switching Out (Actual)"

            ElseIf strContain = ParamPriceFundAdvance.ManagementFeeActual.ToString().ToUpper() Then
                Return "Management Fee (Actual)"

            ElseIf strContain = ParamPriceFundAdvance.TotalFeeActual.ToString().ToUpper() Then
                Return "Total Fee (Actual)"

            ElseIf strContain = ParamPriceFundAdvance.UpCapture.ToString().ToUpper() Then
                Return "Up Capture YTD"

            ElseIf strContain = ParamPriceFundAdvance.ExcessReturn.ToString().ToUpper() Then
                Return "Excess Return YTD"

            ElseIf strContain = ParamPriceFundAdvance.Skewness.ToString().ToUpper() Then
                Return "Skewness YTD"

            ElseIf strContain = ParamPriceFundAdvance.StandardDeviation.ToString().ToUpper() Then
                Return "Standard Deviation YTD"

            ElseIf strContain = ParamPriceFundAdvance.DownsideDeviation.ToString().ToUpper() Then
                Return "Downside Deviation YTD"

            ElseIf strContain = ParamPriceFundAdvance.RSquare.ToString().ToUpper() Then
                Return "R-Square YTD"

            ElseIf strContain = ParamPriceFundAdvance.Beta.ToString().ToUpper() Then
                Return "Beta YTD"

            ElseIf strContain = ParamPriceFundAdvance.DownCapture.ToString().ToUpper() Then
                Return "Down Capture YTD"

            ElseIf strContain = ParamPriceFundAdvance.PainRatio.ToString().ToUpper() Then
                Return "Pain Ratio YTD"

            ElseIf strContain = ParamPriceFundAdvance.MaximumDrawdown.ToString().ToUpper() Then
                Return "Maximum Drawdown YTD"

            ElseIf strContain = ParamPriceFundAdvance.Kurtosis.ToString().ToUpper() Then
                Return "Kurtosis YTD"

            ElseIf strContain = ParamPriceFundAdvance.ValueAtRisk.ToString().ToUpper() Then
                Return "Value at Risk YTD"

            ElseIf strContain = ParamPriceFundAdvance.SharpRatio.ToString().ToUpper() Then
                Return "Sharp Ratio YTD"

            ElseIf strContain = ParamPriceFundAdvance.SortinoRatio.ToString().ToUpper() Then
                Return "Sortino Ratio YTD"

            ElseIf strContain = ParamPriceFundAdvance.Alpha.ToString().ToUpper() Then
                Return "Alpha YTD"

            ElseIf strContain = ParamPriceFundAdvance.InformationRatio.ToString().ToUpper() Then
                Return "Information Ratio YTD"

            ElseIf strContain = ParamPriceFundAdvance.PainIndex.ToString().ToUpper() Then
                Return "Pain Index YTD"

            ElseIf strContain = ParamPriceFundAdvance.Omega.ToString().ToUpper() Then
                Return "Omega YTD"

            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
        ' Reached for any name that matches no enum member, and after a caught exception.
        Return strEnum
    End Function
End Class
