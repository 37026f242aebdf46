' Backs a price-grid user control: it parses the price web service reply into symbol objects and
' grid rows, decides which configured time window the latest PO time falls in, and clears or
' refreshes PO values to match. It also turns autocomplete combo box input into row loads or row
' clears, and restores header cells when the mouse leaves them. The reply handler sets the shared
' MaxPOTime and per-symbol fields, then in its Finally block calls SetActivePOTimeWs, sets
' FlagGetWs and calls SetDisplayPOPC. When dictDisplayATOATC is empty the time-window lists drive
' PO handling; otherwise the entry keyed by CurMarketStatus does. The key and selection handlers
' coordinate through the shared flags bIsKeyDown and bIsMouseWheel.
Partial Public Class wcPriceMultiPage
    Inherits System.Windows.Forms.UserControl

#Region "Declare Variables"

    ''' <summary>
    ''' Marks each time item Active only while MaxPOTime's clock time lies within its
    ''' StartTime–EndTime range; the date part is ignored. PO values are cleared only on the
    ''' transition into a window, and the affected grid columns are then redrawn.
    ''' </summary>
    Private Sub SetActivePOTimeDataIn()

        Try

            ' An empty status dictionary selects time-window mode; otherwise only the entry for
            ' the current market status decides.
            If dictDisplayATOATC.Count = 0 Then

                ' Empty or unparsable MaxPOTime clears all PO values and leaves every Active flag
                ' as it was.
                If MaxPOTime = "" Then
                    ClearAllPoSymbol(True)
                    Exit Sub
                ElseIf Not IsDate(MaxPOTime) Then
                    ClearAllPoSymbol(True)
                    Exit Sub
                End If

                Dim flagResetPo As Boolean

                For Each x As clsTimeItem In oListsATOATC.ListTimeItem

                    ' Zero-padded 24-hour "HH:mm:ss" strings sort in time order, so string
                    ' comparison works: for example "09:55:00" lies between "09:30:00" and
                    ' "10:00:00".
                    If CDate(MaxPOTime).ToString("HH:mm:ss") >= CDate(x.StartTime).ToString("HH:mm:ss") Then
                        If CDate(MaxPOTime).ToString("HH:mm:ss") <= CDate(x.EndTime).ToString("HH:mm:ss") Then
                            ' A window that is already active is skipped, so repeated calls inside
                            ' the same window do not clear PO again.
                            If x.Active Then
                                Continue For
                            End If
                            ClearAllPoSymbol(True)
                            x.Active = True
                            flagResetPo = True
                            Continue For
                        End If
                    End If

                    ' Items outside the range go inactive, so entering the window later clears PO
                    ' once more.
                    x.Active = False

                Next

                ' After a clear, only the column for the current style is redrawn: column 4 with
                ' PO in PO style, column 9 with POVol in POVol style. Rows without a symbol or bid
                ' are skipped.
                If flagResetPo Then

                    If PoAvgStyle = enumPoAvg.PO Then

                        For Each oSym As clsSymbol In oPages.ActivePage.Symbols
                            If oSym.Symbol <> "" AndAlso oSym.Bid <> "" Then
                                Me.RefreshTextMatrix(CByte(oSym.Row), 4, oSym.PO)
                            End If
                        Next

                    End If

                    If POVolAccVolStyle = enumAccVolPoVol.POVol Then

                        For Each oSym As clsSymbol In oPages.ActivePage.Symbols
                            If oSym.Symbol <> "" AndAlso oSym.Bid <> "" Then
                                Me.RefreshTextMatrix(CByte(oSym.Row), 9, oSym.POVol)
                            End If
                        Next

                    End If

                End If

            ElseIf Me.FlagGetWs AndAlso CurMarketStatus <> "" AndAlso dictDisplayATOATC.ContainsKey(CurMarketStatus) Then
                ' Status mode acts only after a web service load has set FlagGetWs and only for a
                ' known status; that entry's ClearPOPC flag decides the clear.
                If dictDisplayATOATC(CurMarketStatus).ClearPOPC Then
                    ClearAllPoSymbol(True)
                End If
            End If


        Catch ex As Exception : DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same window test as SetActivePOTimeDataIn but also requires oListsATOATC. While
    ''' MaxPOTime is inside a window flagged ResetPO, it calls ResetPO on every call, not only on
    ''' entering the window.
    ''' </summary>
    Private Sub SetActivePOTimeWs(Optional ByRef oSymbol As clsSymbol = Nothing)

        Try

            If dictDisplayATOATC.Count = 0 AndAlso Not oListsATOATC Is Nothing Then

                If MaxPOTime = "" Then
                    ClearAllPoSymbol(False)
                    Exit Sub
                ElseIf Not IsDate(MaxPOTime) Then
                    ClearAllPoSymbol(False)
                    Exit Sub
                End If

                Dim flagResetPo As Boolean

                For Each x As clsTimeItem In oListsATOATC.ListTimeItem

                    If CDate(MaxPOTime).ToString("HH:mm:ss") >= CDate(x.StartTime).ToString("HH:mm:ss") Then
                        If CDate(MaxPOTime).ToString("HH:mm:ss") <= CDate(x.EndTime).ToString("HH:mm:ss") Then

                            If x.ResetPO Then

                                ' With no symbol given, every symbol that has a symbol and a bid
                                ' is reset, and flagResetPo passes ByRef starting False. Because
                                ' oSymbol is reassigned in the loop, it then refers to the last
                                ' symbol, so a later matching window takes the single-symbol
                                ' branch.
                                If oSymbol Is Nothing Then
                                    For Each sym As clsSymbol In oPages.ActivePage.Symbols
                                        oSymbol = sym
                                        If Not oSymbol Is Nothing AndAlso oSymbol.Symbol <> "" AndAlso oSymbol.Bid <> "" Then
                                            Me.ResetPO(oSymbol, x, flagResetPo)
                                        End If
                                    Next
                                Else
                                    flagResetPo = True
                                    Me.ResetPO(oSymbol, x, flagResetPo)
                                End If

                            End If

                            ' Active is set whether or not the window resets PO.
                            x.Active = True
                            Continue For
                        End If
                    End If

                    x.Active = False

                Next

            End If

        Catch ex As Exception : DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    Private Sub ComboBox_Autocomplete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Autocomplete.Click
        ' Tells the hosting code that this control was clicked.
        RaiseEvent Activated()
    End Sub

    Private Sub ComboBox_Autocomplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Autocomplete.DropDown
        ' Opening the list clears the wheel flag, so a selection from the open list is processed
        ' by SelectedValueChanged.
        bIsMouseWheel = False
    End Sub

    ''' <summary>
    ''' Each call starts a new 50 ms timer tagged with the row and resets the shared counter. The
    ''' row is cleared on ten ticks, roughly 500 ms. Overlapping calls share intClearNumber.
    ''' </summary>
    Private Sub ConfirmClearAgian(ByVal intTempCurIdx As Integer)
        Try
            Dim tmClear As New System.Windows.Forms.Timer
            AddHandler tmClear.Tick, AddressOf tmConfirmClearAgian_Tick
            tmClear.Tag = intTempCurIdx
            tmClear.Interval = 50
            intClearNumber = 0
            tmClear.Start()
        Catch ex As Exception : DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub tmConfirmClearAgian_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intTempCurIdx As Integer = 0
        Try
            intClearNumber += 1
            intTempCurIdx = CType(sender, System.Windows.Forms.Timer).Tag
            ' On the tenth tick the timer is stopped, but that tick still clears the row, so
            ' ClearGridList runs ten times in all.
            If intClearNumber >= 10 Then
                CType(sender, System.Windows.Forms.Timer).Stop()
                sender = Nothing
            End If
            ClearGridList(intTempCurIdx)
        Catch ex As Exception : DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Enter is handled here only when autocomplete is on; KeyPress handles it when autocomplete is
    ''' off. bIsKeyDown is True when SelectedValueChanged has just processed a selection, so that
    ''' Enter is not processed twice. The flag is reset at the end either way.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_Autocomplete.KeyDown
        If Not ComboBox_Autocomplete.Visible Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            If bAutoComplete Then
                If Not bIsKeyDown Then
                    bIsKeyDown = False

                    Dim strTemp As String = ComboBox_Autocomplete.Text.ToUpper

                    ' Empty text clears the active row at once, clears it again by timer, then
                    ' moves the active symbol back one.
                    If strTemp = "" Then
                        Me.ClearGridList(oPages.ActiveSymbol.Row)

                        ConfirmClearAgian(oPages.ActiveSymbol.Row)

                        CheckStepAgian()
                    Else
                        ' Text found in the autocomplete list is requested from the web service
                        ' unless it is already in the price grid; unknown text only steps the
                        ' active symbol back.
                        If CheckInAutoComplete(strTemp) Then
                            If Not CheckSymbolInPrice(strTemp) Then
                                GetWebService(strTemp)
                            End If
                        Else
                            CheckStepAgian()
                        End If
                    End If

                    ComboBox_Autocomplete.Text = ""
                    Call Me.VisibleComboBox()
                End If
            End If
        End If
        bIsKeyDown = False
    End Sub

    Private Sub CheckStepAgian()
        ' Moves ActiveSymbol back one entry. From index 0 it wraps to Symbols(oGridList.Rows - 2);
        ' for a 22-row grid that is index 20.
        Dim CurIndex As Integer = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
        If CurIndex = 0 Then
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.Rows - 2)
        Else
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(CurIndex - 1)
        End If
    End Sub

    Private Sub ComboBox_Autocomplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_Autocomplete.KeyPress
        If Not ComboBox_Autocomplete.Visible Then Exit Sub
        ' Asc of the Enter character is 13, the value of Keys.Enter. This branch runs only when
        ' autocomplete is off, mirroring the KeyDown path.
        If Asc(e.KeyChar) = Keys.Enter And Not bAutoComplete Then
            bIsKeyDown = False

            Dim strTemp As String = ComboBox_Autocomplete.Text.ToUpper

            If strTemp = "" Then
                Me.ClearGridList(oPages.ActiveSymbol.Row)

                ConfirmClearAgian(oPages.ActiveSymbol.Row)

                CheckStepAgian()
            Else
                If CheckInAutoComplete(strTemp) Then
                    If Not CheckSymbolInPrice(strTemp) Then
                        GetWebService(strTemp)
                    End If
                Else
                    CheckStepAgian()
                End If
            End If

            ComboBox_Autocomplete.Text = ""

            Call Me.VisibleComboBox()

        End If
        bIsKeyDown = False
    End Sub

    Private Sub ComboBox_Autocomplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_Autocomplete.MouseWheel
        ' A wheel turn over a closed combo sets bIsMouseWheel, so SelectedValueChanged ignores a
        ' value change the wheel causes; over an open list it is allowed.
        If ComboBox_Autocomplete.DroppedDown AndAlso ComboBox_Autocomplete.Visible Then '12/11/2012 Show auto complete List
            bIsMouseWheel = False
        Else
            bIsMouseWheel = True
        End If
    End Sub

    Private Sub ComboBox_Autocomplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Autocomplete.SelectedValueChanged
        If Not ComboBox_Autocomplete.Visible Then Exit Sub
        ' Acts only when the text differs from the active row's symbol cell, autocomplete is on
        ' and the change was not caused by the wheel. Empty text gets no special clearing here.
        If oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1) <> ComboBox_Autocomplete.Text Then
            If bAutoComplete AndAlso Not bIsMouseWheel Then
                If ComboBox_Autocomplete.Visible Then
                    ' Marks the selection as handled, so the Enter KeyDown that may follow does
                    ' not repeat it.
                    bIsKeyDown = True

                    Dim strTemp As String = ComboBox_Autocomplete.Text.ToUpper

                    If CheckInAutoComplete(strTemp) Then
                        If Not CheckSymbolInPrice(strTemp) Then
                            GetWebService(strTemp)
                        End If
                    Else
                        CheckStepAgian()
                    End If

                    ComboBox_Autocomplete.Text = ""

                    Call Me.VisibleComboBox()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records are split on "|" and fields on ";". Record ix fills Symbols(ix) and grid row ix + 2.
    ''' Field 0 holds the encoded symbol, 1 Prev, 2 Last, 3–4 the change, 5 PO, 6 Avg, 7–10 bid and
    ''' offer volumes and prices, 11–12 accumulated volume and value, 13 time, 14–15 ceiling and
    ''' floor, 16 Secnum, 17 BoardLot, 18–21 PO data and base price, and 22–23 optional order-book
    ''' state.
    ''' </summary>
    Private Sub load_ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        Try
            Dim arrPrice() As String
            Dim arrData() As String
            Dim sPrice As String

            Dim ix As Byte
            Dim k As Byte

            sPrice = e.Result
            If sPrice = "" Then Exit Sub
            ' Any reply containing "exception", in any case, is discarded; the Finally block still
            ' runs.
            If InStr(sPrice.ToLower, "exception", CompareMethod.Text) >= 1 Then
                Exit Sub
            End If

            arrPrice = Split(sPrice, "|")

            For ix = 0 To arrPrice.Length - 1
                arrData = Split(arrPrice(ix), ";")

                ' An empty symbol field blanks that row instead of loading it.
                If arrData(0) <> "" Then

                    ' ActiveSymbol is reassigned for each record, so after the loop it points at
                    ' the last loaded record.
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(ix)

                    With oPages.ActiveSymbol
                        RaiseEvent GetDateTimeServer()

                        .Symbol = mdlMain.oEncodeDecode.Decode(arrData(0))
                        .Last = CDbl(arrData(2))
                        .Chg = arrData(3)
                        .PChg = arrData(4)

                        ' A non-numeric or non-positive PO becomes "N/A"; Avg gets the same
                        ' treatment below.
                        If IsNumeric(arrData(5)) AndAlso CDbl(arrData(5)) > 0 Then
                            .PO = arrData(5)
                        Else
                            .PO = "N/A"
                        End If

                        .Avg = arrData(6) '31/10/2012

                        If Not IsNumeric(.Avg) OrElse CDbl(.Avg) <= 0 Then
                            .Avg = "N/A"
                        End If

                        .BidVol = CLng(ChkVal(arrData(7)))
                        .OffVol = CLng(ChkVal(arrData(10)))
                        .Bid = ChkVal(arrData(8))
                        .Off = ChkVal(arrData(9))
                        .AccVol = CLng(ChkVal(arrData(11)))
                        .AccVal = CLng(ChkVal(arrData(12)))
                        .Time = Format(CDate(arrData(13)), "HH:mm:ss")
                        .Ceiling = CDbl(ChkVal(arrData(14)))
                        .Floor = CDbl(ChkVal(arrData(15)))
                        .Secnum = CInt(ChkVal(arrData(16)))
                        .Prev = CDbl(ChkVal(arrData(1))) ' Prev

                        ' Fields 22 and 23 are read only when the reply is long enough to contain
                        ' them.
                        If arrData.Length >= 23 Then
                            .OrderBookStateCode = arrData(22)
                        End If

                        If arrData.Length >= 24 AndAlso arrData(23) <> "" Then
                            .ReceivedOrderBookStateFromSC = CBool(arrData(23))
                        End If

                        ' With no previous close, the IPO price serves as the base. With neither
                        ' base nor a last price, the change is zeroed. For example, Last 12.5 and
                        ' IPO 10 give Chg 2.5 and PChg 25. Otherwise the server's Chg and PChg
                        ' stand.
                        If .Prev = 0 Then .IPO = GetIPOPrice(.Symbol)
                        If (.Prev = 0 AndAlso .IPO = 0) OrElse .Last = 0 Then '02/10/2012
                            .Chg = 0
                            .PChg = 0
                        Else
                            If .Prev = 0 AndAlso .IPO <> 0 Then
                                .Chg = .Last - .IPO
                                .PChg = CDbl(.Chg) * 100 / .IPO
                            End If
                        End If

                        .BoardLot = CInt(ChkVal(arrData(17)))

                        ' Fields 18–20 may be missing or invalid; a failure is swallowed, and it
                        ' skips the fields after it in the block. MaxPOTime is shared, so the last
                        ' non-empty value in the reply wins.
                        Try
                            If arrData(18) <> "" Then
                                MaxPOTime = arrData(18)
                            End If
                            If IsDate(arrData(19)) Then
                                .POTime = Format(CDate(arrData(19)), "yyyy-MM-dd HH:mm:ss")
                            End If
                            .POVol = CLng(arrData(20))
                        Catch ex As Exception
                        End Try

                        Try
                            .BasePrice = CDbl(arrData(21))
                        Catch ex As Exception
                        End Try

                        ' FlagBoardlot is reset before SetVolume runs, then AddDataToGrid writes
                        ' the symbol into its row.
                        FlagBoardlot = False
                        .SetVolume(Me)
                        .AddDataToGrid(Me)
                    End With
                Else

                    ' Blanks columns 1 through 11, one for each named column; rows are offset by 2
                    ' from the record index.
                    For k = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(CLng(ix + 2), CLng(k)) = ""
                    Next

                End If

            Next

        Catch ex As Exception : DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            ' Runs even after an empty or failed reply. It recomputes PO windows across all
            ' symbols and sets FlagGetWs, which enables the status branch of
            ' SetActivePOTimeDataIn.
            RaiseEvent LoadComplete("", "SET")
            Call Me.SetActivePOTimeWs()
            FlagGetWs = True
            PictureBox1.Refresh()
            SetDisplayPOPC()
        End Try
    End Sub

    ''' <summary>
    ''' True when the server time lies within any PO background window in time-window mode, or when
    ''' the current status entry sets DisplayBgColor. As a side effect, the result also starts or
    ''' stops tmClearPoBgColor.
    ''' </summary>
    Private Function IsDisplayPoTime() As Boolean
        Try

            If dictDisplayATOATC.Count = 0 Then

                If strTimeOfServer <> "" AndAlso IsDate(strTimeOfServer) AndAlso Not oListsATOATC Is Nothing Then

                    For Each x As clsTimeItem In oTimesDisplayPOBg
                        If CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(x.StartTime).ToString("HH:mm:ss") Then
                            If CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate(x.EndTime).ToString("HH:mm:ss") Then
                                IsDisplayPoTime = True
                                Exit For
                            End If
                        End If
                    Next

                End If

            ElseIf CurMarketStatus <> "" AndAlso dictDisplayATOATC.ContainsKey(CurMarketStatus) Then
                If dictDisplayATOATC(CurMarketStatus).DisplayBgColor Then
                    IsDisplayPoTime = True
                End If
            End If

        Catch ex As Exception : DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

        InitialTimerClearPoBgColor(IsDisplayPoTime)

    End Function

    ''' <summary>
    ''' In time-window mode the 5-second timer is created on first need and started when bAction is
    ''' True; in status mode it is always stopped.
    ''' </summary>
    Private Sub InitialTimerClearPoBgColor(ByRef bAction As Boolean)
        Try

            If dictDisplayATOATC.Count = 0 Then

                If bAction Then
                    If tmClearPoBgColor Is Nothing Then
                        tmClearPoBgColor = New System.Windows.Forms.Timer
                        tmClearPoBgColor.Interval = 5000
                    End If

                    If Not tmClearPoBgColor.Enabled Then
                        tmClearPoBgColor.Enabled = True
                        tmClearPoBgColor.Start()
                    End If

                Else
                    If Not tmClearPoBgColor Is Nothing Then
                        If tmClearPoBgColor.Enabled Then
                            tmClearPoBgColor.Enabled = False
                            tmClearPoBgColor.Stop()
                        End If
                    End If
                End If

            Else
                If Not tmClearPoBgColor Is Nothing Then
                    If tmClearPoBgColor.Enabled Then
                        tmClearPoBgColor.Enabled = False
                        tmClearPoBgColor.Stop()
                    End If
                End If
            End If

        Catch ex As Exception : DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

#End Region

    Public WithEvents oGridList As New clsGridList.clsGridList
    ''' <summary>
    ''' Column names indexed by grid column; index 0 is blank and columns 1–11 hold data.
    ''' arrColWidth runs parallel to it.
    ''' </summary>
    Private arrColName() As String = {"", "Symbol", "Last", "Chg", "PO", "BidVol", "Bid", "Off", "OffVol", "AccVol", "AccVal(K฿)", "Time"}
    Private arrColWidth() As Double = {0, 12, 7, 7, 8, 10, 8, 8, 10, 10, 10, 9.6}
    ''' <summary>
    ''' Eleven as the upper bound gives 12 slots, one for each entry in arrColName.
    ''' </summary>
    Private arrMinWidthColumn(11) As Double
    Private arrTextColumn(11) As String
    Public oPages As New clsPagesCollection
    Public FlagGetWs As Boolean = True
    Private oListsATOATC As New clsATOATC
    Public dictIPO As New Dictionary(Of String, Single)
    ''' <summary>
    ''' Keyed by market status; while empty, PO handling falls back to the time-window lists.
    ''' </summary>
    Private dictDisplayATOATC As New Dictionary(Of String, clsTimeItem)
    Private dictDisplayPOPC As New Dictionary(Of String, String)
    ''' <summary>
    ''' Windows in which PO cells get the background color, checked against the server time.
    ''' </summary>
    Private oTimesDisplayPOBg As New List(Of clsTimeItem)
    Private timeFlashActice As Integer = 500
    Friend WithEvents load_ws As New TorneRel.Libraries.WebService.wsRef.Service
    Private ePoAvgStyle As enumPoAvg = enumPoAvg.PO
    Private ePoVolAccVolStyle As enumAccVolPoVol = enumAccVolPoVol.AccVol
    Private bDisplayPOVol As Boolean = True
    Private eChgPChgStyle As enumChgPChg = enumChgPChg.Chg
    Private bAutoComplete As Boolean = True
    Private bDisplayVolume As Boolean = True
    Private bFlash As Boolean = True
    Private bToolTip As Boolean = True
    Private oBgLinkColor As Color = Color.Coral
    Private oListOfDRxSymbols As New List(Of String)
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    ''' <summary>
    ''' Tick counter shared by every confirm-clear timer; it is reset each time one starts.
    ''' </summary>
    Private intClearNumber As Integer = 0

    Public Sub New()

        InitializeComponent()

        ' Registers this control as frmMainAppRef before creating the decoder that the reply
        ' parser needs for symbol names.
        frmMainAppRef = Me

        Try
            mdlMain.oEncodeDecode = New TorneRel.Libraries.EncryptCharacter.EncryptCharacter
            CurMarketStatus = ""
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs only while the tooltip is active; row 1 is the header. Header columns 3 and 4, and,
    ''' when POVol is displayed, header cells in AccVol or POVol style, get the header background
    ''' back and are redrawn. Data cells only reset the cursor.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Dim blnClearColor As Boolean
        Dim oClearBgColor As Color
        Try
            If Not ToolTip1.Active Then Exit Sub
            RaiseEvent MouseLeaveColumn(False)

            '20/02/2013
            If Row = 1 Then GoTo MouseLeaveLabel0

            If oGridList.TextMatrix(Row, Col) = "" Then
                GoTo MouseLeaveLabel0
            End If

            Select Case Col
                Case 5, 6, 7, 8
                    PictureBox1.Cursor = Cursors.Default
            End Select

MouseLeaveLabel0:

            If Row = 1 AndAlso Col = 4 Then
                blnClearColor = True
                oClearBgColor = oHeaderBgColor
            ElseIf Row = 1 AndAlso Col = 3 Then
                blnClearColor = True
                oClearBgColor = oHeaderBgColor
            ElseIf Row > 1 AndAlso Col = 2 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Default
            ElseIf Row > 1 AndAlso eChgPChgStyle = enumChgPChg.Chg AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Default
            ElseIf Row = 1 AndAlso DisplayPOVol Then
                If ePoVolAccVolStyle = enumAccVolPoVol.AccVol OrElse ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                    PictureBox1.Cursor = Cursors.Default
                    blnClearColor = True
                    oClearBgColor = oHeaderBgColor

                End If
            End If

            ' Restoring a header cell needs the device context from GetDC before DrawCell repaints
            ' it.
            If blnClearColor Then
                Me.GetDC()
                ToolTip1.Active = False
                ToolTip1.SetToolTip(PictureBox1, "")
                PictureBox1.Cursor = Cursors.Default
                oGridList.BackColorMatrix(Row, Col) = oClearBgColor
                oGridList.DrawCell(CInt(Row), CInt(Col), gDC)
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            ' The tooltip is switched off on every exit path, including the early header jumps.
            ToolTip1.Active = False
        End Try
    End Sub

End Class
