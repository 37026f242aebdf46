' Mouse handlers, profile loading and web service requests for the scan control. Mouse events on
' PictureBox1 go to oGridlist, which maps pixel positions to cells. Row 0 and row 1 hold header
' text, data starts at row 2, and column 1 holds the symbol. The handlers read those cells and
' raise events such as Activated, Drag, OpenWith, DoubleClickColumn and MouseOverColumn for the
' host. Each web service request is guarded by a busy flag that blocks overlapping calls, and the
' completion handler retries failed calls before caching the result.
Imports System.Runtime.InteropServices
Imports TorneRel.Libraries.StockGridView
Imports System.Drawing
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService
Imports System.Text

Partial Public Class wcTotalScan
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

#End Region

#Region "Properties"

    'Hist Problems
    Public Function GetProblemsIndicator() As String
        ' Builds a message naming the parts of each problem condition that quote a value. Each key
        ' of dictProblemsCondition is the original condition text, and its
        ' clsCondition.ReplaceString is the text shown to the user. Both strings are split on the
        ' same operator, so piece i of one lines up with piece i of the other.
        Dim strSymbol() As String
        Dim strHash() As String
        Dim iLoop As Integer = 0
        Dim oCondition As clsCondition = Nothing
        Dim strReplace As String
        Dim strProblems As String = ""
        oCondition = Nothing
        Dim strRes As String = ""
        Dim strText As String = "is"
        Dim strOriginCondition As String
        Try
            ' With two or more problem conditions the message says "are" instead of "is", even
            ' when only one of them adds a name.
            If dictProblemsCondition.Count > 1 Then strText = "are"
            If Not dictProblemsCondition Is Nothing AndAlso dictProblemsCondition.Count > 0 Then
                For Each strOriginCondition In dictProblemsCondition.Keys
                    oCondition = dictProblemsCondition.Item(strOriginCondition)
                    strReplace = oCondition.ReplaceString
                    ' Two-character operators are tested before "<", ">" and "=". Otherwise ">="
                    ' would be split on ">" and leave "=5" in the right piece. For example, key
                    ' "'X' >= 5" with replacement "RSI >= 5" splits into "'X' " and " 5". Only
                    ' piece 0 holds a quote, so "RSI, " is appended.
                    If InStr(strOriginCondition, ">=", CompareMethod.Text) > 0 Then
                        strHash = Split(strOriginCondition, ">=", , CompareMethod.Text)
                        strSymbol = Split(strReplace, ">=", , CompareMethod.Text)
                        For iLoop = 0 To UBound(strHash)
                            ' A single quote in a piece of the original marks that side as a
                            ' quoted name. The replacement text at the same index is added to the
                            ' list. If the replacement has fewer pieces, the index fails and the
                            ' catch returns an empty message.
                            If InStr(strHash(iLoop), "'", CompareMethod.Text) > 0 Then
                                strProblems &= strSymbol(iLoop).Trim & ", "
                            End If
                        Next
                    ElseIf InStr(strOriginCondition, "<=", CompareMethod.Text) > 0 Then
                        strHash = Split(strOriginCondition, "<=", , CompareMethod.Text)
                        strSymbol = Split(strReplace, "<=", , CompareMethod.Text)
                        For iLoop = 0 To UBound(strHash)
                            If InStr(strHash(iLoop), "'", CompareMethod.Text) > 0 Then
                                strProblems &= strSymbol(iLoop).Trim & ", "
                            End If
                        Next
                    ElseIf InStr(strOriginCondition, "<>", CompareMethod.Text) > 0 Then
                        strHash = Split(strOriginCondition, "<>", , CompareMethod.Text)
                        strSymbol = Split(strReplace, "<>", , CompareMethod.Text)
                        For iLoop = 0 To UBound(strHash)
                            If InStr(strHash(iLoop), "'", CompareMethod.Text) > 0 Then
                                strProblems &= strSymbol(iLoop).Trim & ", "
                            End If
                        Next
                    ElseIf InStr(strOriginCondition, "<", CompareMethod.Text) > 0 Then
                        ' Here the replacement is split before the original. Both are split on the
                        ' same "<", so the order does not change the pairing.
                        strSymbol = Split(strReplace, "<", , CompareMethod.Text)
                        strHash = Split(strOriginCondition, "<", , CompareMethod.Text)
                        For iLoop = 0 To UBound(strHash)
                            If InStr(strHash(iLoop), "'", CompareMethod.Text) > 0 Then
                                strProblems &= strSymbol(iLoop).Trim & ", "
                            End If
                        Next
                    ElseIf InStr(strOriginCondition, ">", CompareMethod.Text) > 0 Then
                        strHash = Split(strOriginCondition, ">", , CompareMethod.Text)
                        strSymbol = Split(strReplace, ">", , CompareMethod.Text)
                        For iLoop = 0 To UBound(strHash)
                            If InStr(strHash(iLoop), "'", CompareMethod.Text) > 0 Then
                                strProblems &= strSymbol(iLoop).Trim & ", "
                            End If
                        Next
                    ElseIf InStr(strOriginCondition, "=", CompareMethod.Text) > 0 Then
                        strHash = Split(strOriginCondition, "=", , CompareMethod.Text)
                        strSymbol = Split(strReplace, "=", , CompareMethod.Text)
                        For iLoop = 0 To UBound(strHash)
                            If InStr(strHash(iLoop), "'", CompareMethod.Text) > 0 Then
                                strProblems &= strSymbol(iLoop).Trim & ", "
                            End If
                        Next
                    ElseIf InStr(strOriginCondition.ToLower, "not between", CompareMethod.Text) > 0 Then
                        strHash = Split(strOriginCondition, "not between", , CompareMethod.Text)
                        strSymbol = Split(strReplace, "Not Between", , CompareMethod.Text)

                        ' For a range condition only the left operand is checked. Its matching
                        ' replacement piece is the one reported.
                        If InStr(strHash(0), "'", CompareMethod.Text) > 0 Then
                            strProblems &= strSymbol(0).Trim & ", "
                        End If
                    ElseIf InStr(strOriginCondition.ToLower, "between", CompareMethod.Text) > 0 Then
                        strHash = Split(strOriginCondition, "between", , CompareMethod.Text)
                        strSymbol = Split(strReplace, "Between", , CompareMethod.Text)

                        If InStr(strHash(0), "'", CompareMethod.Text) > 0 Then
                            strProblems &= strSymbol(0).Trim & ", "
                        End If
                    Else
                        ' A condition with none of the known operators is reported whole, using
                        ' its full replacement text.
                        strProblems &= strReplace.Trim & ", "
                    End If
                Next
                ' Removes the trailing ", " left by the last entry before adding the sentence
                ' ending. For example, "RSI, MACD, " becomes "RSI, MACD are not allowed to use
                ' with your package."
                If strProblems <> "" Then
                    strProblems = strProblems.Substring(0, strProblems.Length - 2) & " " & strText & " not allowed to use with your package."
                End If
            End If
            ' strRes is assigned only after the whole loop completes. An exception part-way
            ' through makes the function return an empty string.
            strRes &= strProblems
            oCondition = Nothing
            strHash = Nothing
            strSymbol = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return strRes
    End Function

    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Try
            ' The column-leave notice is raised only after the control has finished loading.
            If bLoaded AndAlso Not oGridlist Is Nothing Then
                RaiseEvent MouseLeaveColumn(False)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Try
            If Not oGridlist Is Nothing Then
                ' Rows 0 and 1 are header rows. Non-empty, non-numeric header text is reported as
                ' the hovered column name. Any other cell sends an empty name so the host can
                ' clear its hint.
                If Row <= 1 AndAlso oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
                    RaiseEvent MouseOverColumn(Trim(oGridlist.TextMatrix(Row, Col)))
                Else
                    RaiseEvent MouseOverColumn("")
                End If
                ' In data rows the hand cursor appears over the columns whose row-1 header matches
                ' the double-click targets below. Everywhere else the default cursor is restored.
                If Row > 1 Then
                    If oGridlist.TextMatrix(1, Col) = "Prev" OrElse oGridlist.TextMatrix(1, Col) = "Last" OrElse oGridlist.TextMatrix(1, Col) = "Chg" OrElse oGridlist.TextMatrix(1, Col) = "Close" OrElse oGridlist.TextMatrix(1, Col) = "Prev AccVal(K฿)" OrElse oGridlist.TextMatrix(1, Col) = "Break" OrElse (oGridlist.TextMatrix(1, Col) = "Break") Then
                        PictureBox1.Cursor = Cursors.Hand
                    Else
                        PictureBox1.Cursor = Cursors.Default
                    End If
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim MyRow As Integer
        Dim MyCol As Integer
        ' Activated is raised before the loaded check, so a double-click always activates the
        ' control even when it does nothing else.
        RaiseEvent Activated()
        Try
            If bLoaded AndAlso bIsGetWs Then
                ' OnMouseDown turns the click position into a cell and updates RowSel and ColSel.
                ' The selection is read only when it reports a hit.
                If oGridlist.OnMouseDown(e.X, e.Y) Then
                    MyRow = oGridlist.RowSel
                    MyCol = oGridlist.ColSel
                    ' These price and change columns need a non-empty symbol in column 1. The
                    ' event passes that symbol, the row, the column and the trimmed header text.
                    If MyRow > 1 AndAlso oGridlist.TextMatrix(MyRow, 1) <> "" AndAlso (oGridlist.TextMatrix(1, MyCol) = "Prev" OrElse oGridlist.TextMatrix(1, MyCol) = "Close" OrElse oGridlist.TextMatrix(1, MyCol) = "Break" OrElse oGridlist.TextMatrix(1, MyCol) = "Last" OrElse oGridlist.TextMatrix(1, MyCol) = "Chg") Then
                        RaiseEvent DoubleClickColumn(oGridlist.TextMatrix(MyRow, 1).Trim, MyRow, MyCol, Trim(oGridlist.TextMatrix(1, MyCol)))
                    Else
                        ' The accumulated-value column is handled on its own branch, which does
                        ' not check that the symbol cell is filled.
                        If MyRow > 1 AndAlso oGridlist.TextMatrix(1, MyCol) = "Prev AccVal(K฿)" Then
                            RaiseEvent DoubleClickColumn(oGridlist.TextMatrix(MyRow, 1).Trim, MyRow, MyCol, Trim(oGridlist.TextMatrix(1, MyCol)))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim strSymbol As String = ""
        Dim MyRow As Integer
        RaiseEvent Activated()
        ' Focus is moved to the picture box so that later wheel and key input reach the grid.
        PictureBox1.Focus()
        Try
            If bIsGetWs AndAlso Not oGridlist Is Nothing Then
                If oGridlist.OnMouseDown(e.X, e.Y) Then
                    MyRow = oGridlist.RowSel
                    ' A data row counts only when it has a symbol and is not the "No Matched."
                    ' placeholder row.
                    If MyRow > 1 AndAlso oGridlist.TextMatrix(MyRow, 1) <> "" AndAlso InStr(oGridlist.TextMatrix(MyRow, 1), "No Matched.", CompareMethod.Text) <= 0 Then
                        ' A left press on the symbol column starts a drag with the symbol and its
                        ' cell's fore colour. A left press elsewhere only updates the grid
                        ' selection.
                        If e.Button = MouseButtons.Left AndAlso oGridlist.ColSel = 1 Then
                            'Left
                            RaiseEvent Drag(oGridlist.TextMatrix(MyRow, 1).ToString.Trim, oGridlist.ForeColorMatrix(MyRow, 1))
                        ElseIf e.Button = MouseButtons.Right Then
                            'Right
                            strSymbol = oGridlist.TextMatrix(MyRow, 1).ToString.Trim
                        End If
                    Else
                        If e.Button = MouseButtons.Right Then
                            'Right
                            strSymbol = ""
                        End If
                    End If
                    ' A right press always raises OpenWith. The symbol is empty when the press hit
                    ' a header, blank or placeholder row.
                    If e.Button = MouseButtons.Right Then
                        RaiseEvent OpenWith(strSymbol)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Presses on the top menu panel and its labels and separators only mark this control as the
    ''' active one.
    ''' </summary>
    Private Sub pnlTopMenu_MouseDown(sender As Object, e As MouseEventArgs) Handles pnlTopMenu.MouseDown, tslblFilter.MouseDown, tslblCondition.MouseDown, tsSeparatorBeforetslblFilter.MouseDown, tsSeparatorBeforetsbtnRemove.MouseDown, tsSeparatorBeforetsbtnCondition.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub wcTotalScan_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        ' Wheel input on the control is passed to the grid, which does its own scrolling.
        If Not oGridlist Is Nothing Then
            oGridlist.OnMouseWheel(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Clicks on the separators and the result and blank labels do nothing but activate the
    ''' control.
    ''' </summary>
    Private Sub tsSeparatorBeforetsbtnCondition_Click(sender As Object, e As System.EventArgs) Handles tsSeparatorBeforetslblFilter.Click, tsSeparatorBeforetsbtnRemove.Click, tsSeparatorBeforetsbtnCondition.Click, tsSeparatorAftertsbtnLoad.Click, lblResult.Click, lblBlank.Click
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Applies a saved criteria profile and runs a scan. The profile fields are copied into the
    ''' control's properties before LoadConditions and Scan, because Scan receives the new Sector
    ''' and Industry. If the argument is not a clsCriteria, the combo box text is reset to the saved
    ''' criteria name and the scan reruns with the current properties.
    ''' </summary>
    Public Sub LoadSelectedCriteria(ByVal oitem As Object)
        Try
            If Not oitem Is Nothing AndAlso TypeOf oitem Is clsCriteria Then
                oitem = CType(oitem, clsCriteria)
                SymbolType = oitem.SymbolType
                Sector = oitem.Sector
                Industry = oitem.Industry
                Conditions = oitem.Conditions
                SaveCriteria = oitem.Criteria
                CurMyFavorite = CType(oitem, clsCriteria).MyCurFavorite
            Else
                If SaveCriteria <> "" Then
                    tscmbProfile.Text = SaveCriteria.Trim
                End If
            End If
            LoadConditions("")
            Scan(Sector, Industry)
            ' SelectProfileChange is raised for any non-null argument, including one that is not a
            ' clsCriteria.
            If Not oitem Is Nothing Then
                RaiseEvent SelectProfileChange(oitem)
            End If
            oitem = Nothing
        Catch ex As Exception
            ' Unlike the other handlers here, errors are reported to the host through SendErrorMsg
            ' rather than written to the log.
            RaiseEvent SendErrorMsg("Sub LoadSelectedCriteria", ex.Message)
        End Try
    End Sub

    Private Sub tsbtnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnLoad.Click
        Dim oItem As clsCriteria
        Try
            ' The click is ignored, without even raising Activated, until the control has loaded,
            ' the web service data has arrived and some conditions are set.
            If bLoaded AndAlso bIsGetWs AndAlso Conditions <> "" Then
                RaiseEvent Activated()
                oItem = Nothing
                ' The steps mirror LoadSelectedCriteria, but the profile is taken from the combo
                ' box selection.
                If tscmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf tscmbProfile.SelectedItem Is clsCriteria Then
                    oItem = CType(tscmbProfile.SelectedItem, clsCriteria)
                    SymbolType = oItem.SymbolType
                    Sector = oItem.Sector
                    Industry = oItem.Industry
                    Conditions = oItem.Conditions
                    SaveCriteria = oItem.Criteria
                    CurMyFavorite = oItem.MyCurFavorite
                Else
                    If SaveCriteria <> "" Then
                        tscmbProfile.Text = SaveCriteria.Trim
                    End If
                End If
                LoadConditions("")
                Scan(Sector, Industry)
                If Not oItem Is Nothing Then
                    RaiseEvent SelectProfileChange(oItem)
                End If
                oItem = Nothing
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Joins the encoded column-1 symbol of every grid row from 2 to oGridlist.Rows into one
    ''' string, each entry followed by ";". NormalizeString is then applied to the joined text. An
    ''' exception inside the loop leaves the result empty.
    ''' </summary>
    Private Function GetAllSymbol() As String
        Dim strShortSymbol As String = ""
        Dim strSymbol As StringBuilder = New StringBuilder
        Try
            For i As Integer = 2 To oGridlist.Rows
                strSymbol.Append(oEncryptDecrypt.Encode(oGridlist.TextMatrix(i, 1))).Append(";")
            Next
            strShortSymbol = strSymbol.ToString
            NormalizeString(strShortSymbol)
        Catch ex As Exception

        End Try
        Return strShortSymbol
    End Function
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles tsbSmartRanking.Click
        Try
            Dim strSymbols As String = GetAllSymbol()
            ' An empty symbol list sends no ranking request.
            If strSymbols <> "" Then
                RaiseEvent OpenWithRanking(strSymbols, SymbolType)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' bGetIndicatorChangedNameAction marks a request in progress, so repeat calls return at once.
    ''' It is cleared when the request completes or when the cached value is used instead.
    ''' </summary>
    Private Sub GetWebServiceIndicatorChangedName()
        If bGetIndicatorChangedNameAction Then Exit Sub
        bGetIndicatorChangedNameAction = True
        Try
            lblResult.Text = "Checking indicator..."
            ' The service is called only when nothing is cached and initialisation has not already
            ' run. EnableLoading and StartGetWs raised here are matched by LoadComplete and
            ' Disableloading in the completion handler.
            If Not bInitialIndicatorChangedName AndAlso strIndicatorChangedName = "" Then
                wsGetIndicatorChangedName.ReturnValueAsync(KeyAuth, "#0131", "2016-11-01")
                RaiseEvent EnableLoading()
                RaiseEvent StartGetWs("", "SET")
            Else
                ' With a cached value the flag is cleared straight away and initialisation runs
                ' synchronously with that value.
                bGetIndicatorChangedNameAction = False
                InitialIndicatorChangedName(strIndicatorChangedName)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same busy-flag and cache pattern as the indicator-name request. The request text
    ''' sent to the service is the user id and the application version joined by "|".
    ''' </summary>
    Private Sub GetWebServiceParameter()
        If bGetParamAction Then Exit Sub
        bGetParamAction = True
        Try
            lblResult.Text = "Initializing indicator..."
            If strIndicatorParameter = "" Then
                wsGetParameter.ReturnValueAsync(KeyAuth, "#0129", UserId & "|" & MainAppVersion)
                RaiseEvent EnableLoading()
                RaiseEvent StartGetWs("", "SET")
            Else
                bGetParamAction = False
                InitialIndicatorParameter(strIndicatorParameter)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        ' The host receives the exception message followed by ", " and the value from
        ' GetErrorLineNumber.
        RaiseEvent SendErrorMsg(strMethodName, ex.Message & ", " & GetErrorLineNumber(ex))
    End Sub

    Public Sub GetSmartWsInformation()
        ' bGetInfoAction is set before the call, so later calls return at once while it stays set.
        If bGetInfoAction Then Exit Sub
        bGetInfoAction = True
        Try
            ' The client is created once and copies its proxy, timeout, keep-alive, HTTP and SOAP
            ' settings from ws. The instance is then reused for each later request.
            If wsInformation Is Nothing Then
                wsInformation = New wsRef.Service
                With wsInformation
                    .Url = Url
                    .Proxy = ws.Proxy
                    .Timeout = ws.Timeout
                    .MyKeepAlive = ws.MyKeepAlive
                    .MyHttpVersion = ws.MyHttpVersion
                    .SoapVersion = ws.SoapVersion
                End With
            End If
            wsInformation.ReturnValueAsync(KeyAuth, "0092", "")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub wsGetIndicatorChangedName_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsGetIndicatorChangedName.ReturnValueCompleted
        Dim strReturnValue As String = ""
        Dim bIsException As Boolean = False
        Try
            ' Reading Result rethrows the error of a failed or cancelled async call; it is
            ' logged and counted as a failure so the retry below runs.
            Try
                strReturnValue = e.Result
            Catch ex2 As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex2)
                bIsException = True
            End Try
            ' An empty result returned by the service is not treated as an
            ' error and goes through the normal completion path. Any non-empty text containing
            ' "exception" or "error", in any case, counts as a failure.
            If strReturnValue <> "" AndAlso InStr(strReturnValue.ToLower, "exception", CompareMethod.Text) <= 0 AndAlso InStr(strReturnValue.ToLower, "error", CompareMethod.Text) <= 0 Then
                bIsException = False
            ElseIf strReturnValue <> "" Then
                bIsException = True
            End If
            ' A failed call increments the retry counter. While the counter is at or below
            ' intMaxGetIndicatorChangedNameNumber, the busy flag is cleared and the request
            ' reissued, leaving before the loading indicators are switched off. For example, with
            ' a maximum of 3, the fourth failure falls through.
            If bIsException Then
                intGetIndicatorChangedNameNumber += 1
                If intGetIndicatorChangedNameNumber <= intMaxGetIndicatorChangedNameNumber Then
                    bGetIndicatorChangedNameAction = False
                    GetWebServiceIndicatorChangedName()
                    Exit Sub
                End If
            End If
            ' This point is reached on success or when retries are exhausted. The returned text,
            ' which may then be empty or error text, is cached, so later calls to
            ' GetWebServiceIndicatorChangedName use it without calling the service.
            RaiseEvent LoadComplete("", "SET")
            RaiseEvent Disableloading()
            bGetIndicatorChangedNameAction = False
            strIndicatorChangedName = strReturnValue
            InitialIndicatorChangedName(strIndicatorChangedName)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region


End Class
