' Live quote intake for the price grid control: each broadcast line becomes field updates on
' clsSymbol objects and, for the page on screen, grid cells, flashes and repaints. A line is
' parsed once into oMsg. Each handler then finds its symbol on every page in oPages.ListOfSymbols,
' either by name through KeySymbol or by secnum through KeySecnum, and reaches warrants from their
' underlying through dictUnderSymbol. Besides the symbols, handlers share control-level state:
' dictClassId and dictMarketId for trading status, CurMarketStatus, bDisplayPoTime, MaxPOTimeSET,
' MaxPOTimeTFEX and strTimeOfServer. Derived figures such as percent change, volume shares,
' premium, swing, market cap, PE and PBV are recomputed on the spot from the fields just stored,
' so each handler writes the raw fields before it computes from them.
Imports TorneRel.Windows.Forms.StockGridView
Imports TorneRel.Libraries.Warrant
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService

Partial Public Class wcPriceSETAdvance
    Inherits UserControl
#Region "Private Method"

#Region "DataInProcess"
    ''' <summary>
    ''' Handles one broadcast line. It parses the line, dispatches on the message type, and updates
    ''' the matching clsSymbol on every page that lists the symbol. Grid writes, flashes and sorts
    ''' happen only for the page that is active. Most handlers catch their own errors and only
    ''' record their type in strMsgType.
    ''' </summary>
    Private Sub DataInProcess(ByVal Text As String)
        ' Only the catch blocks of the AP, DC, LE, PD, PO, SS, TP, TPB and TPS handlers assign
        ' this. Each writes its handler name followed by the exception text, for example "Case PD
        ' " plus the message.
        Dim strMsgType As String = ""
        Dim strSymbol As String = ""
        Dim strSecnum As String = ""
        ' vas is reassigned on each page that lists the symbol, so any code after a page loop sees
        ' only the match from the last such page.
        Dim vas As clsSymbol = Nothing
        ' vasUndername holds one warrant row at a time while the IS and LE handlers walk the
        ' secnum list kept under an underlying in dictUnderSymbol.
        Dim vasUndername As clsSymbol = Nothing
        Dim valTime As String
        Dim valBothSide As String
        ' per holds the raw price field of a PD or DC message before it is divided by the board
        ' lot.
        Dim per As Double = 0
        ' tmpcolor is the flash colour that the 5P and 3P handlers get from
        ' GetCompareBidOffVolColor. TP, TPB and TPS use their own local BgColor instead.
        Dim tmpcolor As Color
        Try
            ' Empty lines are ignored, as are lines that arrive before bGetWs is set or before the
            ' control has loaded.
            If Text = "" Then Exit Sub
            If bGetWs = False Then Exit Sub
            If bLoaded = False Then Exit Sub

            ' Every GetValue call below reads from this parse, so it must come before the
            ' dispatch. Handlers 3I, LE, SS, TPB and TPS also split the raw Text themselves.
            oMsg.DataInMsg(Text)

            ' The handlers fall into two groups by how they read fields. Most read oMsg through
            ' named Message.SET_ or Message.TFEX_ indexes, while 3I, 5P and TP read fixed
            ' positions or split the raw line. A type that matches no Case does nothing and raises
            ' no error.
            Select Case oMsg.MsgType
                ' IS writes no row of its own. Its Last value is copied into LastStkPrice_W of
                ' every warrant listed under "SET50", and each of those warrants gets its premium
                ' recomputed from it.
                Case "IS"
                    ' IS updates only the warrants listed under the fixed key "SET50" in
                    ' dictUnderSymbol.
                    strSymbol = "SET50"
                    ' ----- Normal Sector A -----
                    If oMsg.GetValue(Message.SET_IS.SectorCode) = "A" Then
                        ' Only maturity code "95" is processed, and any other IS message is
                        ' ignored.
                        If oMsg.GetValue(Message.SET_IS.MaturityCode) = "95" Then

                            ' symbol is a String, so each Integer secnum passes through text and
                            ' CInt converts it back for the lookup.
                            Dim symbol As String = ""
                            ' Every page is walked, not only the one on screen, so each page that
                            ' lists a SET50 warrant gets the new underlying value in its clsSymbol
                            ' even though only the active page is drawn.
                            For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                                If vLS.dictUnderSymbol.ContainsKey(strSymbol) Then
                                    Dim lstSecnums As List(Of Integer) = vLS.dictUnderSymbol(strSymbol)

                                    For Each symbol In lstSecnums

                                        ' The integer secnums stored in dictUnderSymbol are used
                                        ' directly as keys of vLS.Symbols, so a secnum listed
                                        ' there has to exist as a key in Symbols on the same page.
                                        vasUndername = vLS.Symbols(CInt(symbol))
                                        With vasUndername
                                            ' Rows with an empty Symbol are skipped.
                                            If .Symbol <> "" Then

                                                ' The IS Last field is stored as the underlying
                                                ' price here. It feeds the premium formula below
                                                ' and, as in the LE handler, is set before
                                                ' CalPriceWarrant runs.
                                                .LastStkPrice_W = oMsg.GetValue(Message.SET_IS.Last)


                                                ' "N/A" survives only if a conversion in the formula
                                                ' below throws, because both branches overwrite it.
                                                .PerPremium = "N/A"
                                                ' A zero conversion ratio would divide by zero, so
                                                ' the warrant price term is left out and only the
                                                ' exercise price is subtracted.
                                                If CDbl(.ConverRatio_W) <> 0 Then
                                                    ' Premium is the underlying price minus the price
                                                    ' implied by the warrant. Example: underlying 10.00,
                                                    ' warrant Last 1.00, ratio 2, exercise 8.00 gives 10
                                                    ' - (1 / 2 + 8) = "1.500". The result is stored as
                                                    ' text with three decimals.
                                                    .PerPremium = Format(CDbl(.LastStkPrice_W) - (CDbl(.Last) / CDbl(.ConverRatio_W) + CDbl(.ExcercisePrice_W)), "#,##0.000")
                                                Else
                                                    ' Example for this branch: an underlying of 10.00
                                                    ' with exercise 8.00 gives 10 - (0 + 8) = "2.000",
                                                    ' whatever the warrant's own Last is.
                                                    .PerPremium = Format(CDbl(.LastStkPrice_W) - (0 + CDbl(.ExcercisePrice_W)), "#,##0.000")
                                                End If
                                                ' CalPriceWarrant is called only after both
                                                ' LastStkPrice_W and PerPremium hold the new values,
                                                ' and it runs on every page, visible or not.
                                                .CalPriceWarrant()

                                                If bGetWs Then
                                                    ' IndexOf gives -1 when ActivePage is not in the
                                                    ' list, and no page matches in that case, so nothing
                                                    ' is drawn.
                                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                                        ' The row goes to RefreshTextData only for the page
                                                        ' on screen. Other pages keep the new values in
                                                        ' their clsSymbol with no drawing.
                                                        .RefreshTextData(Me)
                                                        ' In SmartRanking mode the grid is re-sorted after
                                                        ' every row update, so the ranking follows each new
                                                        ' value.
                                                        If ControlType = enumControlType.SmartRanking Then
                                                            ' Sorting repeats after each warrant in the list, so
                                                            ' an IS message that touches five warrants on the
                                                            ' active page sorts the grid five times.
                                                            oGridList.SortCurrentColumn()
                                                        End If

                                                        ' RefreshPictureboxProcess is likewise called once
                                                        ' for each warrant drawn, after the row and any sort
                                                        ' are done.
                                                        RefreshPictureboxProcess()
                                                    End If
                                                End If
                                            End If
                                        End With
                                    Next
                                End If

                            Next
                        End If
                    End If
                ' 3I records a trading status per instrument class id or market id, then reapplies
                ' those statuses to every Tfex symbol on every page and finally updates the
                ' market-phase display.
                Case "3I"
                    ' The raw line is split at commas and the second piece at ';'. A line without
                    ' a comma throws here and lands in the outer catch.
                    Dim strFields() As String = Split(Split(Text, ",", -1, CompareMethod.Text)(1), ";", -1, CompareMethod.Text)
                    ' At least four fields are needed. Field 0 is the id, field 1 the status and
                    ' field 3 its kind: "C" for an instrument class and "M" for a market.
                    If strFields.Length > 3 Then
                        ' Example: a line "3I,12;O;x;C" splits into "12", "O", "x" and "C", so
                        ' class id "12" is stored with status "O". A kind of " C " also matches
                        ' because of Trim. Any kind other than C or M stores nothing, but the
                        ' status pass below still runs.
                        If strFields(3).Trim = "C" Then
                            ' This is an upsert, so a repeated id simply replaces the stored
                            ' status.
                            If dictClassId.ContainsKey(strFields(0).Trim) Then
                                ' dictClassId and dictMarketId are not cleared in this method, so
                                ' a status set by one 3I line stays in force for later messages
                                ' until another 3I line for the same id replaces it.
                                dictClassId(strFields(0).Trim) = strFields(1).Trim
                            Else
                                dictClassId.Add(strFields(0).Trim, strFields(1).Trim)
                            End If
                        ElseIf strFields(3).Trim = "M" Then
                            ' Market ids follow the same upsert rule in their own dictionary, so
                            ' the same id text can be both a class id and a market id without
                            ' clashing.
                            If dictMarketId.ContainsKey(strFields(0).Trim) Then
                                dictMarketId(strFields(0).Trim) = strFields(1).Trim
                            Else
                                dictMarketId.Add(strFields(0).Trim, strFields(1).Trim)
                            End If
                        End If
                    End If
                    ' Any exception in the pass below is swallowed here without setting
                    ' strMsgType, and SetDisplayMP still runs afterwards.
                    Try
                        ' bRefresh is not reset per symbol. Once set, every later symbol whose
                        ' status changed is also refreshed, and the single RefreshPicturebox after
                        ' the loop runs.
                        Dim bRefresh As Boolean = False
                        Dim strMarketStatus As String = ""
                        ' The pass covers all symbols on all pages, not just one id from the
                        ' message, because the statuses are looked up through each symbol's own
                        ' class and market ids, and many Tfex symbols can carry the same id.
                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                            For Each vSym As clsSymbol In vLS.Symbols.Values
                                ' Only Tfex rows with a non-empty Symbol take part. Every other
                                ' row falls straight through to the reset of strMarketStatus
                                ' below.
                                If vSym.Symbol IsNot Nothing AndAlso vSym.Symbol <> "" AndAlso vSym.SymbolType = enumSymbolType.Tfex Then
                                    With vSym
                                        ' The symbol's stored MarketStatus is the baseline that
                                        ' the newly looked-up status is compared with.
                                        Dim strOldMarketStatus As String = vSym.MarketStatus
                                        ' The instrument class status takes precedence. The market
                                        ' code status is used only when the class gives none.
                                        If .InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(.InstrumentClassId) Then
                                            ' Example: a symbol with class id "C1" and market id
                                            ' "M1", where dictClassId maps C1 to "A" and
                                            ' dictMarketId maps M1 to "B", gets "A". If C1 is
                                            ' absent from dictClassId, or maps to an empty status,
                                            ' it gets "B".
                                            strMarketStatus = dictClassId(.InstrumentClassId)
                                        End If
                                        If strMarketStatus = "" AndAlso .MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(.MarketCodeId) Then
                                            strMarketStatus = dictMarketId(.MarketCodeId)
                                        End If
                                        ' Action is taken only on a change of status, and only for
                                        ' statuses configured in dictDisplayMP. ResetPO and
                                        ' ClearDeals are applied independently.
                                        If strOldMarketStatus <> strMarketStatus AndAlso dictDisplayMP.ContainsKey(strMarketStatus) Then
                                            ' Example: if the new status's dictDisplayMP entry has
                                            ' ResetPO true and ClearDeals false, PO becomes "N/A",
                                            ' Deals is left as it was, and the row is redrawn.
                                            If dictDisplayMP(strMarketStatus).ResetPO Then
                                                .PO = "N/A"
                                                bRefresh = True
                                            End If
                                            If dictDisplayMP(strMarketStatus).ClearDeals Then
                                                .Deals = 0
                                                bRefresh = True
                                            End If
                                            If bRefresh Then
                                                ' Unlike the other handlers, this refresh is not
                                                ' limited to the active page.
                                                .RefreshTextData(Me)
                                            End If
                                        End If
                                    End With
                                End If
                                ' The status is cleared for every symbol, so one symbol's status
                                ' never carries over to the next.
                                strMarketStatus = ""
                            Next
                        Next
                        ' The picture box is repainted once for the whole pass, after the last
                        ' symbol, rather than once per changed row.
                        If bRefresh Then
                            RefreshPicturebox()
                        End If
                    Catch ex As Exception

                    End Try
                    ' SetDisplayMP runs for every 3I message, whatever its kind field or field
                    ' count. It sits outside the inner Try, so an error in it reaches the outer
                    ' catch.
                    SetDisplayMP()
                Case "SC"
                    ' SC is acted on only when ATO/ATC display settings exist. Without them even
                    ' CurMarketStatus is left unchanged, and the PO handler re-evaluates the PO
                    ' display time instead.
                    If dictDisplayATOATC.Count > 0 Then
                        ' The old status is saved before the overwrite, so only a real change of
                        ' market status triggers the redraw below.
                        Dim tCurMarketStatus As String = CurMarketStatus
                        ' The value at the SET_SC.Symbol position is what gets stored as the
                        ' current market status.
                        CurMarketStatus = oMsg.GetValue(Message.SET_SC.Symbol)
                        If tCurMarketStatus <> CurMarketStatus Then

                            Dim bCheckDisPOTime As Boolean = False

                            ' IsDisplayPoTime is evaluated only after CurMarketStatus already
                            ' holds the new status.
                            bCheckDisPOTime = IsDisplayPoTime()

                            ' The flag is stored before SetActivePOTimeDataIn runs. It is called
                            ' only when the PO-time display state flips.
                            If bCheckDisPOTime <> Me.bDisplayPoTime Then
                                Me.bDisplayPoTime = bCheckDisPOTime
                                SetActivePOTimeDataIn("SC")
                            End If
                            ' SetPOPOVolumeBgStyle, SetDisplayPOPC and SetDisplayATOATC run on
                            ' every real status change, whether or not the PO display flag
                            ' flipped. They run before the grid is sorted and repainted.
                            SetPOPOVolumeBgStyle(Nothing)
                            SetDisplayPOPC()
                            SetDisplayATOATC()
                            ' The sort and the repaint run once per status change, not once per
                            ' symbol.
                            If ControlType = enumControlType.SmartRanking Then
                                oGridList.SortCurrentColumn()
                            End If

                            RefreshPictureboxProcess()
                        End If
                    End If
                ' 36 and 3G share one running total in BlockTrade, so their messages net out
                ' against each other. The total is shown in column 95 of the active row.
                Case "36"
                    strSymbol = oMsg.GetValue(Message.TFEX_36.Symbol)
                    For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                        If vLS.KeySymbol.ContainsKey(strSymbol) Then
                            ' KeySymbol maps a symbol name to the key of its row in Symbols, so
                            ' the name from the message is resolved in two steps on each page.
                            vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                            ' An empty or non-numeric volume skips the page entirely, and both the
                            ' stored total and the grid cell keep their old values.
                            Dim value = ChkVal(oMsg.GetValue(Message.TFEX_36.BlockTradeVol))
                            If value <> "" AndAlso IsNumeric(value) Then
                                ' A block trade cancellation subtracts its volume. Example: 500 -
                                ' 200 gives 300. If the stored total is non-numeric or negative,
                                ' or the volume is negative or larger than the total, the total is
                                ' reset to 0 instead of going below zero.
                                If IsNumeric(vas.BlockTrade) AndAlso CDbl(vas.BlockTrade) >= 0 AndAlso CDbl(vas.BlockTrade) >= CDbl(value) AndAlso CDbl(value) >= 0 Then
                                    vas.BlockTrade = CDbl(vas.BlockTrade) - CDbl(value)
                                Else
                                    vas.BlockTrade = 0
                                End If
                                If bGetWs Then
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                        If IsNumeric(vas.BlockTrade) AndAlso CDbl(vas.BlockTrade) > 0 Then
                                            ' A total that is not positive shows "N/A" instead of
                                            ' 0.
                                            oGridList.TextMatrix(vas.Row, 95) = FormatNumber(vas.BlockTrade, 0, TriState.True)
                                        Else
                                            oGridList.TextMatrix(vas.Row, 95) = "N/A"
                                        End If
                                        If ControlType = enumControlType.SmartRanking Then
                                            oGridList.SortCurrentColumn()
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
                                End If
                            End If
                        End If
                    Next
                ' 3G is the adding counterpart of 36. Its grid write sits inside the add branch,
                ' while 36 writes column 95 after either of its branches.
                Case "3G"
                    strSymbol = oMsg.GetValue(Message.TFEX_3G.Symbol)
                    For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                        If vLS.KeySymbol.ContainsKey(strSymbol) Then
                            vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                            Dim value = ChkVal(oMsg.GetValue(Message.TFEX_3G.BlockTradeVol))
                            If value <> "" AndAlso IsNumeric(value) Then
                                ' A new block trade adds its volume. Example: 300 + 200 gives 500.
                                ' If the stored total is non-numeric or negative, or the volume is
                                ' negative, nothing changes and the grid is not touched.
                                If IsNumeric(vas.BlockTrade) AndAlso CDbl(vas.BlockTrade) >= 0 AndAlso CDbl(value) >= 0 Then
                                    ' Example: a stored "300" and a volume of "200" are both
                                    ' converted with CDbl, which gives 500 as the new total.
                                    vas.BlockTrade = CDbl(vas.BlockTrade) + CDbl(value)
                                    If bGetWs Then
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                            If IsNumeric(vas.BlockTrade) AndAlso CDbl(vas.BlockTrade) > 0 Then
                                                oGridList.TextMatrix(vas.Row, 95) = FormatNumber(vas.BlockTrade, 0, TriState.True)
                                            Else
                                                oGridList.TextMatrix(vas.Row, 95) = "N/A"
                                            End If
                                            If ControlType = enumControlType.SmartRanking Then
                                                oGridList.SortCurrentColumn()
                                            End If

                                            RefreshPictureboxProcess()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                ' 3S is a TFEX trade summary. It overwrites the day's prices and totals on every
                ' page that lists the symbol, derives change, average and volume shares, and
                ' flashes the last-price cell when the price moved.
                Case "3S"
                    strSymbol = oMsg.GetValue(Message.TFEX_3S.Symbol)
                    ' oldLast is declared once for the handler, but it is overwritten on each page
                    ' before the new Last is stored, so each page compares against its own
                    ' previous price.
                    Dim oldLast As Double
                    For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                        If vLS.KeySymbol.ContainsKey(strSymbol) Then
                            vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                            With vas
                                oldLast = .Last
                                ' The old last price is kept so the flash below fires only on a
                                ' change visible at two decimals.
                                .Last = ChkVal(oMsg.GetValue(Message.TFEX_3S.Last))
                                ' 3S has no catch of its own. A failed conversion here ends the
                                ' handler for all remaining pages, and the outer catch reports it
                                ' with the bare "Sub DataIn" prefix.
                                .Chg = CDbl(ChkVal(oMsg.GetValue(Message.TFEX_3S.Chg)))
                                .High = ChkVal(oMsg.GetValue(Message.TFEX_3S.High))
                                .Low = ChkVal(oMsg.GetValue(Message.TFEX_3S.Low))
                                .Open = ChkVal(oMsg.GetValue(Message.TFEX_3S.Open))
                                ' AccVol and AccVal arrive as cumulative totals and are assigned,
                                ' not added, so a repeated 3S replaces them instead of counting
                                ' twice.
                                .AccVol = CDbl(ChkVal(oMsg.GetValue(Message.TFEX_3S.Volume)))
                                .AccVal = CDbl(ChkVal(oMsg.GetValue(Message.TFEX_3S.Value)))
                                ' Time is first stored as sent and is reformatted further down
                                ' only once it is known to parse.
                                .Time = oMsg.GetValue(Message.TFEX_3S.Time)
                                ' Ceiling and floor are taken from the last two fields by counting
                                ' from the end, so they stay correct if the middle of the layout
                                ' grows. Every other field here is read by its fixed index.
                                .Ceiling = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2)))
                                .Floor = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1)))
                                ' Each 3S message is counted as one deal. The 3I handler can later
                                ' reset Deals to 0 when a market status asks for it.
                                .Deals += 1

                                ' A time that cannot be parsed is kept as sent.
                                If IsDate(.Time) Then
                                    ' Example: "9:05:07" becomes "09:05:07".
                                    .Time = Format(CDate(.Time), "HH:mm:ss")
                                End If
                                ' AccVal is kept in thousands from here on. Example: 2,500,000
                                ' becomes 2,500. A zero or negative total is stored as 0.
                                If CDbl(.AccVal) > 0 Then
                                    .AccVal = CDbl(.AccVal) / 1000
                                Else
                                    .AccVal = 0
                                End If

                                ' BuyVol and SellVol feed the percentage split below, so they must
                                ' be stored before it runs.
                                .BuyVol = ChkVal(oMsg.GetValue(Message.TFEX_3S.BuyVol))
                                .SellVol = ChkVal(oMsg.GetValue(Message.TFEX_3S.SellVol))

                                ' Chg is kept only when there is a positive prior settlement.
                                ' Otherwise Chg and PerChg are both forced to 0. Example: Chg 5
                                ' against PriorSettle 1,000 gives 0.5.
                                If CDbl(ChkVal(.PriorSettle)) > 0 Then
                                    .PerChg = CDbl(.Chg) * 100 / CDbl(ChkVal(.PriorSettle))
                                Else
                                    .Chg = 0
                                    .PerChg = 0
                                End If

                                ' Layouts with more than 21 fields carry the average price
                                ' directly; shorter layouts derive it from value, volume and the
                                ' contract multiplier.
                                If oMsg.GetFieldCount > 21 Then
                                    ' In this layout Avg is taken straight from the message and is
                                    ' not touched by the AccVal rescaling above.
                                    .Avg = ChkVal(oMsg.GetValue(Message.TFEX_3S.Avg))
                                Else
                                    ' This fallback has to run after AccVal was cut to thousands
                                    ' above, because it multiplies by 1000 again. Example: AccVal
                                    ' 2,500 (from 2,500,000), Multiplier 200, AccVol 10 gives
                                    ' 2,500,000 / 200 / 10 = 1,250. Any zero among the three gives
                                    ' 0 rather than a division by zero.
                                    If .AccVol <> 0 AndAlso .AccVal <> 0 AndAlso .Multiplier <> 0 Then
                                        .Avg = .AccVal * 1000 / .Multiplier / .AccVol
                                    Else
                                        .Avg = 0
                                    End If
                                End If

                                If .BuyVol <> 0 AndAlso .AccVol <> 0 Then
                                    ' Example: a BuyVol of 600 out of an AccVol of 1,000 gives
                                    ' PerBuyVol 60. A zero on either side gives 0 and avoids a
                                    ' division by zero.
                                    .PerBuyVol = .BuyVol / .AccVol * 100
                                Else
                                    .PerBuyVol = 0
                                End If

                                If .SellVol <> 0 AndAlso .AccVol <> 0 Then
                                    ' Example: a SellVol of 300 out of 1,000 gives 30. With the
                                    ' buy share of 60 and PerAtoCVol of 10 below, the three shares
                                    ' add up to 100.
                                    .PerSellVol = .SellVol / .AccVol * 100
                                Else
                                    .PerSellVol = 0
                                End If

                                ' AtoCVol is the part of the total volume that is neither BuyVol
                                ' nor SellVol. Example: AccVol 1,000, BuyVol 600, SellVol 300
                                ' gives 100, which is 10%. With no buy or sell volume the whole
                                ' total counts, which is 100%. With AccVol 0 both values are 0.
                                If .AccVol <> 0 AndAlso (CDbl(.BuyVol) + CDbl(.SellVol)) <> 0 Then
                                    .AtoCVol = CDbl(.AccVol) - (CDbl(.BuyVol) + CDbl(.SellVol))
                                    .PerAtoCVol = (.AtoCVol / .AccVol) * 100
                                ElseIf .AccVol <> 0 AndAlso (CDbl(.BuyVol) + CDbl(.SellVol)) = 0 Then
                                    .AtoCVol = CDbl(.AccVol)
                                    .PerAtoCVol = (.AtoCVol / .AccVol) * 100
                                Else
                                    .AtoCVol = 0
                                    .PerAtoCVol = 0
                                End If

                                ' The drawing below touches only the page on screen. The values
                                ' above have already been stored on every page that lists the
                                ' symbol.
                                If bGetWs Then
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then

                                        ' Prices are compared as two-decimal text, so changes
                                        ' smaller than that do not flash column 3.
                                        If Flash AndAlso Format(oldLast, "#,##0.00") <> Format(CDbl(.Last), "#,##0.00") Then
                                            ' Column 3 is the cell that flashes for a change in
                                            ' the last price, both here and in the LE handler.
                                            oGridList.FlashActive(.Row, 3)
                                        End If

                                        ' RefreshTextData runs for every 3S on the active page
                                        ' after any flash call, whether or not the price moved.
                                        .RefreshTextData(Me)
                                        If ControlType = enumControlType.SmartRanking Then
                                            oGridList.SortCurrentColumn()
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
                                End If
                            End With
                        End If
                    Next

                ' 3N carries open interest and settlement for a TFEX symbol. It may also replace
                ' the price limits and recompute change from the settlement.
                Case "3N"
                    strSymbol = oMsg.GetValue(Message.TFEX_3N.Symbol)
                    For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                        If vLS.KeySymbol.ContainsKey(strSymbol) Then
                            vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                            With vas
                                ' OpenInt and Settle are taken from the message without ChkVal.
                                .OpenInt = oMsg.GetValue(Message.TFEX_3N.OpenIntrest)
                                .Settle = oMsg.GetValue(Message.TFEX_3N.Settle)
                                ' In layouts with more than 17 fields, Settle is kept only for
                                ' contract status "SM" or "FS" and is zeroed otherwise. Shorter
                                ' layouts keep the settle from the message.
                                If oMsg.GetFieldCount > 17 AndAlso oMsg.GetValue(Message.TFEX_3N.ContractStatus).Trim <> "SM" _
                                    AndAlso oMsg.GetValue(Message.TFEX_3N.ContractStatus).Trim() <> "FS" Then
                                    ' Example: with 18 fields and status "SM" or "FS" the settle
                                    ' is kept. With status "X" it becomes 0, which also blocks the
                                    ' change recomputation below.
                                    .Settle = 0
                                End If
                                ' Ceiling and floor exist only in layouts with more than 15
                                ' fields. Otherwise the previous limits stay.
                                If oMsg.GetFieldCount > 15 Then
                                    .Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3N.Ceiling))
                                    .Floor = ChkVal(oMsg.GetValue(Message.TFEX_3N.Floor))
                                End If
                                ' Change is recomputed from settlement only when there is a
                                ' positive settle and some traded volume. Otherwise Chg and PerChg
                                ' stay as set by the last trade. Example: Settle 1,010 and
                                ' PriorSettle 1,000 give Chg 10 and PerChg 1.
                                If IsNumeric(.Settle) AndAlso .Settle > 0 AndAlso .AccVol > 0 Then
                                    ' Example of the inner fallback: a Settle of 1,010 with a
                                    ' PriorSettle of 0 sets both Chg and PerChg to 0.
                                    If CDbl(ChkVal(.PriorSettle)) > 0 Then
                                        .Chg = .Settle - CDbl(ChkVal(.PriorSettle))
                                        .PerChg = .Chg * 100 / CDbl(ChkVal(.PriorSettle))

                                    Else
                                        .Chg = 0
                                        .PerChg = 0
                                    End If
                                End If
                            End With

                            ' This redraw has no bGetWs test, unlike 3S. The check at the top of
                            ' the method has already required bGetWs for every message.
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                vas.RefreshTextData(Me)
                                If ControlType = enumControlType.SmartRanking Then
                                    oGridList.SortCurrentColumn()
                                End If

                                RefreshPictureboxProcess()
                            End If
                        End If
                    Next
                ' 3X replaces only the ceiling and floor of the symbol on each page and redraws
                ' the active row. It derives nothing else.
                Case "3X"
                    strSymbol = oMsg.GetValue(Message.TFEX_3X.Symbol)
                    For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                        If vLS.KeySymbol.ContainsKey(strSymbol) Then
                            vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                            With vas
                                .Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3X.Ceiling))
                                .Floor = ChkVal(oMsg.GetValue(Message.TFEX_3X.Floor))
                            End With

                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                vas.RefreshTextData(Me)
                                If ControlType = enumControlType.SmartRanking Then
                                    oGridList.SortCurrentColumn()
                                End If

                                RefreshPictureboxProcess()
                            End If
                        End If
                    Next

                ' 5P changes a single price level of one side per message, so a full three-level
                ' update of one side takes three 5P lines. 3P sends all three at once.
                Case "5P"
                    strSymbol = oMsg.GetValue(0)
                    Dim strValue = oMsg.GetValue(2)
                    ' Field 2 is the depth level and only levels 1 to 3 are handled. A non-numeric
                    ' level makes CInt throw into the outer catch.
                    If strValue <> "" AndAlso (CInt(strValue) = 1 OrElse CInt(strValue) = 2 OrElse CInt(strValue) = 3) Then

                        ' Price and volume are read once before the page loop, so every page gets
                        ' the same values.
                        Dim firstval, secondval As String
                        firstval = ChkVal(oMsg.GetValue(3))
                        secondval = ChkVal(oMsg.GetValue(4))

                        ' tmpLastval is declared outside the loop. On a page where the side is
                        ' neither B nor S, it keeps the value from the previous page, or is empty
                        ' on the first page.
                        Dim tmpLastval As String = ""
                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                            If vLS.KeySymbol.ContainsKey(strSymbol) Then
                                vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                                ' Field 1 is the side: "B" for bid, "S" for offer. Field 3 is the
                                ' price and field 4 the volume. Any other side changes nothing but
                                ' still refreshes the active row.
                                valBothSide = oMsg.GetValue(1)
                                With vas
                                    If valBothSide = "B" Then
                                        Select Case CInt(strValue)
                                            Case 1
                                                ' The previous volume is kept before the overwrite
                                                ' for the flash colour. Level 1 stores the price as
                                                ' read, while levels 2 and 3 convert it with CDbl.
                                                tmpLastval = .BidVol1
                                                ' CDbl throws on a non-numeric volume. 5P has no
                                                ' catch of its own, so the error goes to the outer
                                                ' catch and later pages are not updated.
                                                .BidVol1 = CDbl(secondval)
                                                .Bid1 = firstval
                                            Case 2
                                                tmpLastval = .BidVol2
                                                .BidVol2 = CDbl(secondval)
                                                .Bid2 = CDbl(firstval)
                                            Case 3
                                                tmpLastval = .BidVol3
                                                .BidVol3 = CDbl(secondval)
                                                .Bid3 = CDbl(firstval)
                                        End Select
                                    ElseIf valBothSide = "S" Then
                                        Select Case CInt(strValue)
                                            Case 1
                                                tmpLastval = .OffVol1
                                                .OffVol1 = CDbl(secondval)
                                                .Off1 = firstval
                                            Case 2
                                                tmpLastval = .OffVol2
                                                .OffVol2 = CDbl(secondval)
                                                .Off2 = CDbl(firstval)
                                            Case 3
                                                tmpLastval = .OffVol3
                                                .OffVol3 = CDbl(secondval)
                                                .Off3 = CDbl(firstval)
                                        End Select
                                    End If

                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                        ' The colour is computed before it is known whether any
                                        ' level changed, and it is used only if one of the flashes
                                        ' below fires. Old and new are passed as tmpLastval and
                                        ' the raw volume text.
                                        tmpcolor = GetCompareBidOffVolColor(tmpLastval, secondval)
                                        If valBothSide = "B" Then
                                            Select Case CInt(strValue)
                                                Case 1
                                                    ' A flash happens only when the volume changes at
                                                    ' whole-number precision. Bid levels 1 to 3 use
                                                    ' columns 22 to 24 and offer levels use 28 to 30.
                                                    If FlashBidOffVol AndAlso Format(CDbl(tmpLastval), "#,##0") <> Format(.BidVol1, "#,##0") Then
                                                        ' Example: BidVol1 was 1,200 and the message brings
                                                        ' 1,500, so column 22 of the row flashes in the
                                                        ' colour chosen above for 1,200 against 1,500.
                                                        oGridList.FlashActiveBidOffVol(.Row, 22, timeFlashActice, tmpcolor)
                                                    End If
                                                Case 2
                                                    If FlashBidOffVol AndAlso Format(CDbl(tmpLastval), "#,##0") <> Format(.BidVol2, "#,##0") Then
                                                        oGridList.FlashActiveBidOffVol(.Row, 23, timeFlashActice, tmpcolor)
                                                    End If
                                                Case 3
                                                    If FlashBidOffVol AndAlso Format(CDbl(tmpLastval), "#,##0") <> Format(.BidVol3, "#,##0") Then
                                                        oGridList.FlashActiveBidOffVol(.Row, 24, timeFlashActice, tmpcolor)
                                                    End If
                                            End Select
                                        ElseIf valBothSide = "S" Then
                                            Select Case CInt(strValue)
                                                Case 1
                                                    If FlashBidOffVol AndAlso Format(CDbl(tmpLastval), "#,##0") <> Format(.OffVol1, "#,##0") Then
                                                        oGridList.FlashActiveBidOffVol(.Row, 28, timeFlashActice, tmpcolor)
                                                    End If
                                                Case 2
                                                    If FlashBidOffVol AndAlso Format(CDbl(tmpLastval), "#,##0") <> Format(.OffVol2, "#,##0") Then
                                                        oGridList.FlashActiveBidOffVol(.Row, 29, timeFlashActice, tmpcolor)
                                                    End If
                                                Case 3
                                                    If FlashBidOffVol AndAlso Format(CDbl(tmpLastval), "#,##0") <> Format(.OffVol3, "#,##0") Then
                                                        oGridList.FlashActiveBidOffVol(.Row, 30, timeFlashActice, tmpcolor)
                                                    End If
                                            End Select
                                        End If
                                        ' Every 5P on the active page ends with one redraw, an
                                        ' optional sort and one picture-box refresh, whichever
                                        ' level it changed.
                                        vas.RefreshTextData(Me)
                                        If ControlType = enumControlType.SmartRanking Then
                                            oGridList.SortCurrentColumn()
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
                                End With
                            End If
                        Next
                    End If
                ' 3P rewrites all three price levels and volumes of one side in a single message,
                ' then flashes each level whose volume changed.
                Case "3P"
                    strSymbol = oMsg.GetValue(Message.TFEX_3P.Symbol)
                    ' Symbol and side are read once before the loop, so the same side is applied
                    ' on every page.
                    valBothSide = oMsg.GetValue(Message.TFEX_3P.Side)
                    ' The previous volumes are declared outside the loop and refilled on each page
                    ' before the overwrite, so each page's flashes compare against that page's own
                    ' old values.
                    Dim PrevVol1 As Double = 0
                    Dim PrevVol2 As Double = 0
                    Dim PrevVol3 As Double = 0
                    For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                        If vLS.KeySymbol.ContainsKey(strSymbol) Then
                            vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                            With vas
                                ' Only a time that parses updates strTimeOfServer, and the same
                                ' value is written again for each page that lists the symbol.
                                valTime = oMsg.GetValue(Message.TFEX_3P.Time)
                                If IsDate(valTime) Then
                                    ' The message carries only a time, so today's local date is
                                    ' prepended to build the server timestamp. A time that cannot
                                    ' be parsed leaves strTimeOfServer unchanged.
                                    valTime = Now.ToString("yyyy-MM-dd") & " " & valTime
                                    strTimeOfServer = valTime
                                End If
                                ' Unlike 5P, a side other than B or S leaves the row untouched and
                                ' skips the redraw.
                                If valBothSide = "B" Then
                                    PrevVol1 = .BidVol1
                                    PrevVol2 = .BidVol2
                                    PrevVol3 = .BidVol3
                                    ' All six values go through ChkVal and are stored before any
                                    ' flash is decided. From here on, the old volumes exist only
                                    ' in PrevVol1 to PrevVol3.
                                    .BidVol1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Volume1))
                                    .BidVol2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Volume2))
                                    .BidVol3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Volume3))
                                    .Bid1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Price1))
                                    .Bid2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Price2))
                                    .Bid3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Price3))
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                        ' Each of the three levels flashes separately, and only
                                        ' when its whole-number volume changed.
                                        If FlashBidOffVol AndAlso Format(PrevVol1, "#,##0") <> Format(.BidVol1, "#,##0") Then
                                            ' Example: a PrevVol2 of 400 against a new BidVol2 of
                                            ' 350 flashes column 23 only. Levels 1 and 3 flash
                                            ' only if their own volumes changed.
                                            tmpcolor = GetCompareBidOffVolColor(PrevVol1, .BidVol1)
                                            oGridList.FlashActiveBidOffVol(.Row, 22, timeFlashActice, tmpcolor)
                                        End If
                                        If FlashBidOffVol AndAlso Format(PrevVol2, "#,##0") <> Format(.BidVol2, "#,##0") Then
                                            tmpcolor = GetCompareBidOffVolColor(PrevVol2, .BidVol2)
                                            oGridList.FlashActiveBidOffVol(.Row, 23, timeFlashActice, tmpcolor)
                                        End If
                                        If FlashBidOffVol AndAlso Format(PrevVol3, "#,##0") <> Format(.BidVol3, "#,##0") Then
                                            tmpcolor = GetCompareBidOffVolColor(PrevVol3, .BidVol3)
                                            oGridList.FlashActiveBidOffVol(.Row, 24, timeFlashActice, tmpcolor)
                                        End If
                                        vas.RefreshTextData(Me)
                                        If ControlType = enumControlType.SmartRanking Then
                                            oGridList.SortCurrentColumn()
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
                                ElseIf valBothSide = "S" Then
                                    ' The offer side follows the same order as the bid side: save
                                    ' the old volumes, overwrite all six values, then flash
                                    ' columns 28 to 30.
                                    PrevVol1 = .OffVol1
                                    PrevVol2 = .OffVol2
                                    PrevVol3 = .OffVol3
                                    .OffVol1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Volume1))
                                    .OffVol2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Volume2))
                                    .OffVol3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Volume3))
                                    .Off1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Price1))
                                    .Off2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Price2))
                                    .Off3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Price3))
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                        If FlashBidOffVol AndAlso Format(PrevVol1, "#,##0") <> Format(.OffVol1, "#,##0") Then
                                            tmpcolor = GetCompareBidOffVolColor(PrevVol1, .OffVol1)
                                            oGridList.FlashActiveBidOffVol(.Row, 28, timeFlashActice, tmpcolor)
                                        End If
                                        If FlashBidOffVol AndAlso Format(PrevVol2, "#,##0") <> Format(.OffVol2, "#,##0") Then
                                            tmpcolor = GetCompareBidOffVolColor(PrevVol2, .OffVol2)
                                            oGridList.FlashActiveBidOffVol(.Row, 29, timeFlashActice, tmpcolor)
                                        End If
                                        If FlashBidOffVol AndAlso Format(PrevVol3, "#,##0") <> Format(.OffVol3, "#,##0") Then
                                            tmpcolor = GetCompareBidOffVolColor(PrevVol3, .OffVol3)
                                            oGridList.FlashActiveBidOffVol(.Row, 30, timeFlashActice, tmpcolor)
                                        End If
                                        vas.RefreshTextData(Me)
                                        If ControlType = enumControlType.SmartRanking Then
                                            oGridList.SortCurrentColumn()
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
                                End If
                            End With
                        End If
                    Next
                ' 3H is a TFEX projected-price update. It stamps every matching row with the same
                ' PO time and writes columns 32 and 82 of the active row.
                Case "3H"
                    ' The time is read through the SET_PO.TimeOfPrice index. If it parses, it is
                    ' rebuilt as today's date plus HH:mm:ss.
                    valTime = oMsg.GetValue(Message.SET_PO.TimeOfPrice)
                    If IsDate(valTime) Then
                        valTime = Now.ToString("yyyy-MM-dd") & " " & CDate(valTime).ToString("HH:mm:ss")
                        strTimeOfServer = valTime
                    End If
                    ' MaxPOTimeTFEX is assigned even when the time did not parse, in which case it
                    ' holds the raw text.
                    Me.MaxPOTimeTFEX = valTime
                    ' The symbol is read only after the time handling, so MaxPOTimeTFEX and
                    ' strTimeOfServer change even when no page lists the symbol.
                    strSymbol = oMsg.GetValue(Message.TFEX_3H.Symbol)
                    For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                        If vLS.KeySymbol.ContainsKey(strSymbol) Then
                            vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                            With vas
                                .PO = oMsg.GetValue(Message.TFEX_3H.IndicativePrice)
                                ' POTime gets the same rebuilt or raw time text on every page.
                                .POTime = valTime

                            End With
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                ' PO keeps the raw text from the message. The grid shows "N/A" for
                                ' anything that is empty, non-numeric or not positive.
                                If vas.PO <> "" AndAlso IsNumeric(vas.PO) AndAlso CDbl(vas.PO) > 0 Then
                                    ' StringFormat sets the decimal count, so a PO of "1234.5"
                                    ' with StringFormat 2 is shown with two decimals.
                                    oGridList.TextMatrix(vas.Row, 32) = FormatNumber(vas.PO, vas.StringFormat, TriState.True)
                                Else
                                    oGridList.TextMatrix(vas.Row, 32) = "N/A"
                                End If
                                ' Column 82 shows POTime as stored, including the raw text when
                                ' the time did not parse.
                                oGridList.TextMatrix(vas.Row, 82) = vas.POTime
                                If ControlType = enumControlType.SmartRanking Then
                                    oGridList.SortCurrentColumn()
                                End If

                                RefreshPictureboxProcess()
                            End If
                        End If
                    Next

                ' LE is the SET last-sale message. On each page it updates the symbol's own row,
                ' the row linked to it by foreign data, and the warrants listed under it. What the
                ' page contains decides which of these apply.
                Case "LE"
                    ' old3 keeps the Last from before this message for the two-decimal flash test
                    ' further down.
                    Dim old3 As Double
                    Dim strRowForeign As String = ""
                    ' symbol is a String loop variable over the integer secnums in
                    ' dictUnderSymbol, as in the IS handler.
                    Dim symbol As String = ""
                    ' This Try reports its own error through SendErrorMsg. A failure on one page
                    ' ends the LE handler and leaves the later pages unchanged.
                    Try
                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                            strSymbol = oMsg.GetValue(Message.SET_LE.Symbol)
                            Dim vasExcForeign As clsSymbol
                            ' The three branches are exclusive per page. The foreign-row and
                            ' warrant updates inside this first branch repeat the logic of the two
                            ' ElseIf branches, and those run only on pages that do not list the
                            ' symbol itself.
                            If vLS.KeySymbol.ContainsKey(strSymbol) Then
                                vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                                With vas
                                    ' Symbol is rewritten from the message, and every page that
                                    ' lists it gets the same values.
                                    .Symbol = oMsg.GetValue(Message.SET_LE.Symbol)
                                    old3 = .Last
                                    ' Last, Chg and PerChg are stored from the message first. Chg
                                    ' and PerChg may be overridden further down once Prev and IPO
                                    ' are known.
                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.StockLastSalePrice))
                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.StockPriceChange))
                                    .PerChg = ChkVal(oMsg.GetValue(Message.SET_LE.PercentageChange))
                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.StockMarketOpenPrice))
                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.StockHighestSalePrice))
                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.StockLowestSalePrice))
                                    ' Prev is the previous close from the message, and it is the
                                    ' base for change and swing below.
                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.StockMarketClosePrice))
                                    .BuyVol = ChkVal(oMsg.GetValue(Message.SET_LE.StockVolumeOfBuyQuote))
                                    .SellVol = ChkVal(oMsg.GetValue(Message.SET_LE.StockVolumeOfSellQuote))
                                    ' AccVal and AccVol are stored through ChkVal without
                                    ' rescaling, unlike 3S, which divides AccVal by 1000.
                                    .AccVal = ChkVal(oMsg.GetValue(Message.SET_LE.StockTotalTradeValue))
                                    .AccVol = ChkVal(oMsg.GetValue(Message.SET_LE.StockTotalTradeVolume))
                                    ' Ceiling and floor are counted from the end of the message,
                                    ' at count-3 and count-2. BoardLot is at count-5 and IPO at
                                    ' count-7. The same end offsets are used again below for the
                                    ' warrant underlying limits.
                                    .Ceiling = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))), "#,##0.00")
                                    .Floor = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))), "#,##0.00")
                                    ' Example of the end offsets: a message with 40 fields gives
                                    ' ceiling from field 37, floor from 38, BoardLot from 35 and
                                    ' IPO from 33.
                                    .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                                    .IPO = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                    .PerMarket = ChkVal(oMsg.GetValue(Message.SET_LE.Percentage1))
                                    .PerCompare = ChkVal(oMsg.GetValue(Message.SET_LE.Percentage2))
                                    ' Time is kept exactly as sent. LE does not reformat it the
                                    ' way 3S does.
                                    .Time = oMsg.GetValue(Message.SET_LE.StockLastSaleTime)
                                    .Impact = ChkVal(oMsg.GetValue(Message.SET_LE.ImpactCost))
                                    Try
                                        ' Avg for LE comes from the raw line, not from oMsg. The
                                        ' whole line is split on ';', so element 0 still holds the
                                        ' text before the first ';'. Index 23 is read only when
                                        ' there are at least 31 pieces. An empty or non-numeric
                                        ' piece, or any error, keeps the previous Avg.
                                        Dim timeMsg As String = Text
                                        If timeMsg <> "" Then
                                            ' Example: for a line "LE,a;b;..." the first piece
                                            ' after splitting on ';' is "LE,a", so piece 23 is the
                                            ' text after the 23rd semicolon of the whole line.
                                            Dim tFld() As String = Split(timeMsg, ";")
                                            If tFld IsNot Nothing AndAlso tFld.Length >= 31 Then
                                                Dim strValTrade As String = tFld(23)
                                                If strValTrade <> "" AndAlso IsNumeric(strValTrade) Then
                                                    .Avg = CDbl(strValTrade)
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' The Chg and PerChg from the message are overridden only when
                                    ' there is no base to compare with, which sets both to 0, or
                                    ' when IPO is the only base. Example: Last 12, IPO 10 gives
                                    ' Chg 2 and PerChg 20. When Prev is nonzero the message values
                                    ' stay.
                                    If (.Prev = 0 AndAlso .IPO = 0) OrElse .Last = 0 Then
                                        ' Example: a Last of 0 forces Chg and PerChg to 0, even if
                                        ' the message carried other values.
                                        .Chg = 0
                                        .PerChg = 0
                                    ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                        .Chg = .Last - .IPO
                                        .PerChg = .Chg * 100 / .IPO
                                    End If


                                    ' The 52-week high and low are extended whenever today's high
                                    ' or low reaches past them.
                                    If CDbl(.High) >= CDbl(ChkVal(CStr(.High52wk))) Then
                                        .High52wk = .High
                                    End If
                                    ' Example: a Low of 9 against a Low52wk of 9.5 lowers Low52wk
                                    ' to 9, just as a High of 11 against a High52wk of 10.5 raised
                                    ' High52wk to 11 above.
                                    If CDbl(.Low) <= CDbl(ChkVal(CStr(.Low52wk))) Then
                                        .Low52wk = .Low
                                    End If


                                    ' The buy, sell and remaining-volume shares use the same rules
                                    ' and zero guards as in the 3S handler.
                                    If .BuyVol <> 0 AndAlso .AccVol <> 0 Then
                                        .PerBuyVol = .BuyVol / .AccVol * 100
                                    Else
                                        .PerBuyVol = 0
                                    End If

                                    If .SellVol <> 0 AndAlso .AccVol <> 0 Then
                                        .PerSellVol = .SellVol / .AccVol * 100
                                    Else
                                        .PerSellVol = 0
                                    End If

                                    If .AccVol <> 0 AndAlso (CDbl(.BuyVol) + CDbl(.SellVol)) <> 0 Then
                                        .AtoCVol = CDbl(.AccVol) - (CDbl(.BuyVol) + CDbl(.SellVol))
                                        .PerAtoCVol = (.AtoCVol / .AccVol) * 100
                                    ElseIf .AccVol <> 0 AndAlso (CDbl(.BuyVol) + CDbl(.SellVol)) = 0 Then
                                        .AtoCVol = CDbl(.AccVol)
                                        .PerAtoCVol = (.AtoCVol / .AccVol) * 100
                                    Else
                                        .AtoCVol = 0
                                        .PerAtoCVol = 0
                                    End If

                                    ' PerSwing is a plain ratio, not multiplied by 100. Example:
                                    ' High 11, Low 10, Prev 10 gives 0.1. When Prev is 0, IPO is
                                    ' the base. With Last 0, or with no base at all, it is 0.
                                    .Swing = .High - .Low
                                    If (.Prev = 0 AndAlso .IPO = 0) OrElse .Last = 0 Then
                                        .PerSwing = 0
                                    ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                        .PerSwing = .Swing / .IPO
                                    ElseIf .Prev <> 0 Then
                                        .PerSwing = .Swing / .Prev
                                    End If
                                    ' PerFluct is a percentage of the average price. Example: High
                                    ' 11, Low 10, Avg 10.5 gives about 9.52. A missing or zero Avg
                                    ' gives 0.
                                    If IsNumeric(.Avg) AndAlso ChkVal(.Avg) <> 0 Then
                                        .PerFluct = (.High - .Low) / .Avg * 100
                                    Else
                                        .PerFluct = 0
                                    End If

                                    If .Last > 0 Then
                                        ' MarketCap is in millions. Example: ListedShare
                                        ' 500,000,000 at Last 4 gives 2,000. PE and PBV are stored
                                        ' as text with two decimals, and as 0 when their divisor
                                        ' is 0 or when Last is not positive.
                                        .MarketCap = CDbl(ChkVal(CStr(.ListedShare))) * .Last / 1000000
                                        If .EPS <> 0 Then
                                            ' Example: Last 20 and EPS 2 give PE "10.00". Last 20
                                            ' and BookNetVal 4 give PBV "5.00" below.
                                            .PE = ((.Last) / (.EPS)).ToString("#,##0.00")
                                        Else
                                            .PE = 0
                                        End If
                                        If .BookNetVal <> 0 Then
                                            .PBV = ((.Last) / (.BookNetVal)).ToString("#,##0.00")
                                        Else
                                            .PBV = 0
                                        End If
                                    Else
                                        .MarketCap = 0
                                        .PE = 0
                                        .PBV = 0
                                    End If

                                    ' Warrants get their premium from their own last price against
                                    ' the stored underlying price, and they also copy Last into
                                    ' StrW_W and AccVol into Turnover_W. Any other symbol without
                                    ' '-' in its name gets the premium against ExcForeign instead.
                                    ' Symbols containing '-' keep their previous PerPremium.
                                    If Not listIsWarrant Is Nothing AndAlso listIsWarrant.Contains(.ShareType) Then
                                        .PerPremium = "N/A"
                                        If .ConverRatio_W <> 0 Then
                                            ' Example: LastStkPrice_W 10, a warrant Last of 1,
                                            ' ConverRatio_W 2 and ExcercisePrice_W 8 give "1.500".
                                            ' This is the same formula the IS handler uses.
                                            .PerPremium = Format(.LastStkPrice_W - (.Last / .ConverRatio_W + .ExcercisePrice_W), "#,##0.000")
                                        Else
                                            .PerPremium = Format(.LastStkPrice_W - (0 + .ExcercisePrice_W), "#,##0.000")
                                        End If
                                        ' StrW_W and Turnover_W are set before CalPriceWarrant is
                                        ' called.
                                        .StrW_W = .Last
                                        .Turnover_W = .AccVol
                                        .CalPriceWarrant()
                                    Else
                                        ' InStr returns 0 when the name has no '-', and only such
                                        ' symbols get the ExcForeign premium.
                                        If InStr(.Symbol, "-", CompareMethod.Text) <= 0 Then
                                            If .Last <> 0 AndAlso .ExcForeign <> 0 Then
                                                ' Example: Last 10 and ExcForeign 10.5 give (10.5 -
                                                ' 10) * 100 / 10 = 5. If either value is 0 the
                                                ' premium shows "N/A".
                                                .PerPremium = ((.ExcForeign - .Last) * 100) / .Last
                                            Else
                                                .PerPremium = "N/A"
                                            End If


                                        End If

                                    End If

                                    ' The symbol's own row is drawn before the foreign and warrant
                                    ' rows are updated, so those rows are drawn separately
                                    ' afterwards.
                                    If bGetWs Then
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                            If Flash AndAlso Format(old3, "#,##0.00") <> Format(CDbl(.Last), "#,##0.00") Then
                                                oGridList.FlashActive(.Row, 3)
                                            End If

                                            .RefreshTextData(Me)
                                            If ControlType = enumControlType.SmartRanking Then
                                                oGridList.SortCurrentColumn()
                                            End If

                                            RefreshPictureboxProcess()
                                        End If
                                    End If

                                End With

                                ' The last price of the traded symbol becomes ExcForeign on the
                                ' row linked to it. That row's premium is recomputed from its own
                                ' Last, so it can change even though its own price did not.
                                If vLS.ChkSymbolForeignDataIn(strSymbol) Then
                                    ' GetRowForeignDataIn gives the Symbols key of the row linked
                                    ' to the traded symbol.
                                    strRowForeign = vLS.GetRowForeignDataIn(strSymbol)
                                    vasExcForeign = vLS.Symbols.Item(strRowForeign)
                                    ' The linked row takes the traded price as sent in this
                                    ' message, not a value from its own fields.
                                    vasExcForeign.ExcForeign = CDbl(ChkVal(oMsg.GetValue(Message.SET_LE.StockLastSalePrice)))

                                    If vasExcForeign.Last <> 0 AndAlso vasExcForeign.ExcForeign <> 0 Then
                                        vasExcForeign.PerPremium = ((vasExcForeign.ExcForeign - vasExcForeign.Last) * 100) / vasExcForeign.Last
                                    Else
                                        vasExcForeign.PerPremium = "N/A"
                                    End If
                                    If bGetWs Then
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                            vasExcForeign.RefreshTextData(Me)
                                            If ControlType = enumControlType.SmartRanking Then
                                                oGridList.SortCurrentColumn()
                                            End If

                                            RefreshPictureboxProcess()
                                        End If
                                    End If
                                End If
                                'Check Warrant Only

                                Dim pTempTarget2 As Double = 0
                                Dim pTempTarget3 As Double = 0
                                Dim dblW_W1 As Double = 0
                                ' Every warrant whose underlying is the traded symbol takes the
                                ' new underlying last, previous close and price limits. The symbol
                                ' itself is skipped if it appears in its own list.
                                If vLS.dictUnderSymbol.ContainsKey(strSymbol) Then
                                    Dim lstSecnums As List(Of Integer) = vLS.dictUnderSymbol(strSymbol)

                                    ' Each warrant on this page linked to the symbol is processed
                                    ' in list order, so one LE can redraw and sort once per
                                    ' warrant.
                                    For Each symbol In lstSecnums
                                        vasUndername = vLS.Symbols(CInt(symbol))

                                        ' The traded symbol itself is skipped, so its own row is
                                        ' not overwritten with warrant fields.
                                        If vasUndername.Symbol <> strSymbol Then
                                            With vasUndername
                                                pTempTarget2 = 0
                                                pTempTarget3 = 0
                                                dblW_W1 = 0
                                                ' Warrant rows with an empty Symbol are left
                                                ' unchanged.
                                                If .Symbol <> "" Then

                                                    .LastStkPrice_W = ChkVal(oMsg.GetValue(Message.SET_LE.StockLastSalePrice))
                                                    ' The underlying's previous close is kept as
                                                    ' PrevLastStkPrice_W for the warrant.
                                                    pTempTarget2 = ChkVal(oMsg.GetValue(Message.SET_LE.StockMarketClosePrice))


                                                    ' Formatting to two decimals and assigning the
                                                    ' result back to a Double rounds the limits to two
                                                    ' places. Example: 12.3456 is stored as 12.35.
                                                    pTempTarget3 = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))), "#,##0.00")
                                                    dblW_W1 = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))), "#,##0.00")
                                                    ' A zero ceiling becomes 99999.99 and a zero floor
                                                    ' becomes 0.01, so CeilingStk_W and FloorStk_W are
                                                    ' never stored as 0.
                                                    If pTempTarget3 = 0 Then
                                                        pTempTarget3 = 99999.99
                                                    End If
                                                    If dblW_W1 = 0 Then
                                                        dblW_W1 = 0.01
                                                    End If

                                                    ' A zero last price keeps the previous StrS_W, but
                                                    ' LastStkPrice_W itself is still overwritten with
                                                    ' the zero.
                                                    If .LastStkPrice_W <> 0 Then
                                                        .StrS_W = .LastStkPrice_W
                                                    End If
                                                    ' PrevLastStkPrice_W, CeilingStk_W and FloorStk_W
                                                    ' are written every time, even when the last price
                                                    ' was 0.
                                                    .PrevLastStkPrice_W = pTempTarget2
                                                    .CeilingStk_W = pTempTarget3
                                                    .FloorStk_W = dblW_W1

                                                    .PerPremium = "N/A"
                                                    ' The premium formula is the same as for a warrant's
                                                    ' own LE trade. Here the underlying side has changed
                                                    ' and the warrant's own Last is reused.
                                                    If .ConverRatio_W <> 0 Then
                                                        .PerPremium = Format(.LastStkPrice_W - (.Last / .ConverRatio_W + .ExcercisePrice_W), "#,##0.000")
                                                    Else
                                                        .PerPremium = Format(.LastStkPrice_W - (0 + .ExcercisePrice_W), "#,##0.000")
                                                    End If
                                                    .CalPriceWarrant()

                                                    If bGetWs Then
                                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                                            .RefreshTextData(Me)
                                                            If ControlType = enumControlType.SmartRanking Then
                                                                oGridList.SortCurrentColumn()
                                                            End If

                                                            RefreshPictureboxProcess()
                                                        End If
                                                    End If
                                                End If

                                            End With
                                        End If

                                    Next
                                End If

                            ElseIf vLS.ChkSymbolForeignDataIn(strSymbol) Then
                                strRowForeign = vLS.GetRowForeignDataIn(strSymbol)
                                vasExcForeign = vLS.Symbols.Item(strRowForeign)
                                vasExcForeign.ExcForeign = CDbl(ChkVal(oMsg.GetValue(Message.SET_LE.StockLastSalePrice)))

                                If vasExcForeign.Last <> 0 AndAlso vasExcForeign.ExcForeign <> 0 Then
                                    vasExcForeign.PerPremium = ((vasExcForeign.ExcForeign - vasExcForeign.Last) * 100) / vasExcForeign.Last
                                Else
                                    vasExcForeign.PerPremium = "N/A"
                                End If
                                If bGetWs Then
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                        vasExcForeign.RefreshTextData(Me)
                                        If ControlType = enumControlType.SmartRanking Then
                                            oGridList.SortCurrentColumn()
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
                                End If
                            ElseIf vLS.dictUnderSymbol.ContainsKey(strSymbol) Then
                                Dim lstSecnums As List(Of Integer) = vLS.dictUnderSymbol(strSymbol)
                                Dim pTempTarget2 As Double = 0
                                Dim pTempTarget3 As Double = 0
                                Dim dblW_W1 As Double = 0

                                For Each symbol In lstSecnums
                                    vasUndername = vLS.Symbols(CInt(symbol))

                                    With vasUndername
                                        pTempTarget2 = 0
                                        pTempTarget3 = 0
                                        dblW_W1 = 0
                                        If .Symbol <> "" Then

                                            .LastStkPrice_W = ChkVal(oMsg.GetValue(Message.SET_LE.StockLastSalePrice))
                                            pTempTarget2 = ChkVal(oMsg.GetValue(Message.SET_LE.StockMarketClosePrice))

                                            pTempTarget3 = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))), "#,##0.00")
                                            dblW_W1 = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))), "#,##0.00")
                                            If pTempTarget3 = 0 Then
                                                pTempTarget3 = 99999.99
                                            End If
                                            If dblW_W1 = 0 Then
                                                dblW_W1 = 0.01
                                            End If

                                            If .LastStkPrice_W <> 0 Then
                                                .StrS_W = .LastStkPrice_W
                                            End If
                                            .PrevLastStkPrice_W = pTempTarget2
                                            .CeilingStk_W = pTempTarget3
                                            .FloorStk_W = dblW_W1

                                            .PerPremium = "N/A"
                                            If .ConverRatio_W <> 0 Then
                                                .PerPremium = Format(.LastStkPrice_W - (.Last / .ConverRatio_W + .ExcercisePrice_W), "#,##0.000")
                                            Else
                                                .PerPremium = Format(.LastStkPrice_W - (0 + .ExcercisePrice_W), "#,##0.000")
                                            End If
                                            .CalPriceWarrant()

                                            If bGetWs Then
                                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                                    .RefreshTextData(Me)
                                                    If ControlType = enumControlType.SmartRanking Then
                                                        oGridList.SortCurrentColumn()
                                                    End If

                                                    RefreshPictureboxProcess()
                                                End If
                                            End If
                                        End If

                                    End With
                                Next
                            End If
                        Next
                    Catch ex As Exception
                        ' LE is the only handler that raises SendErrorMsg itself. It reports at
                        ' once, and the outer catch is not reached.
                        strMsgType = "Case LE " & ex.Message
                        RaiseEvent SendErrorMsg("Sub DataIn " & strMsgType, ex.Message)
                    End Try
                ' TP is the SET counterpart of 5P: one level of one side per message, read from
                ' positional fields, with volumes converted through CInt.
                Case "TP"
                    Try
                        ' The symbol comes from field 1 and the level from field 3, and both are
                        ' read once before the page loop.
                        Dim valSymbol As String = oMsg.GetValue(1)
                        valBothSide = ""
                        Dim valBIDAOFF As String = oMsg.GetValue(3)
                        Dim price1, price2 As String

                        ' Field 3 is the depth level and only 1 to 3 are handled. Field 1 is the
                        ' symbol, field 2 the side, field 4 the price and field 5 the volume.
                        If valBIDAOFF <> "" AndAlso (CInt(valBIDAOFF) = 1 OrElse CInt(valBIDAOFF) = 2 OrElse CInt(valBIDAOFF) = 3) Then
                            ' A non-numeric level makes CInt throw into the TP catch, so nothing
                            ' is updated for that message.
                            For Each vLS As clsListOfSymbols In oPages.ListOfSymbols

                                If vLS.KeySymbol.ContainsKey(valSymbol) Then
                                    valBothSide = oMsg.GetValue(2)
                                    price1 = ChkVal(oMsg.GetValue(4))
                                    price2 = ChkVal(oMsg.GetValue(5))
                                    ' PreviousVal holds the old volume as text. For a side other
                                    ' than B or S it stays empty.
                                    Dim PreviousVal As String = ""
                                    vas = vLS.Symbols.Item(vLS.KeySymbol.Item(valSymbol))
                                    With vas
                                        If valBothSide = "B" Then

                                            If CInt(valBIDAOFF) = 1 Then
                                                PreviousVal = .BidVol1

                                                ' Bid1 takes the price text as read, while Bid2 and
                                                ' Bid3 go through CDbl, the same as in the 5P
                                                ' handler.
                                                .Bid1 = price1
                                                ' CInt rounds fractional volumes and throws on
                                                ' values above Int32. The catch below then skips the
                                                ' rest of this message.
                                                .BidVol1 = CInt(price2)

                                            ElseIf CInt(valBIDAOFF) = 2 Then
                                                PreviousVal = .BidVol2
                                                .Bid2 = CDbl(price1)
                                                .BidVol2 = CInt(price2)
                                            ElseIf CInt(valBIDAOFF) = 3 Then
                                                PreviousVal = .BidVol3
                                                .Bid3 = CDbl(price1)
                                                .BidVol3 = CInt(price2)
                                            End If
                                        ElseIf valBothSide = "S" Then
                                            If CInt(valBIDAOFF) = 1 Then
                                                PreviousVal = .OffVol1
                                                .Off1 = price1

                                                .OffVol1 = CInt(price2)
                                            ElseIf CInt(valBIDAOFF) = 2 Then
                                                PreviousVal = .OffVol2

                                                .Off2 = CDbl(price1)
                                                .OffVol2 = CInt(price2)
                                            ElseIf CInt(valBIDAOFF) = 3 Then
                                                PreviousVal = .OffVol3
                                                .Off3 = CDbl(price1)
                                                .OffVol3 = CInt(price2)
                                            End If
                                        End If
                                    End With
                                    ' Flashes are decided only after the side and level have been
                                    ' stored on this page's row.
                                    If bGetWs Then
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then

                                            Dim BgColor As Color

                                            If valBothSide = "B" Then

                                                If CInt(valBIDAOFF) = 1 Then
                                                    ' PreviousVal is text. CDbl fails on an empty value,
                                                    ' and the TP catch then ends processing of this
                                                    ' message.
                                                    If FlashBidOffVol AndAlso Format(CDbl(PreviousVal), "#,##0") <> Format(vas.BidVol1, "#,##0") Then
                                                        ' Example: a PreviousVal of "800" against a new
                                                        ' BidVol1 of 1,000 flashes column 22 in the colour
                                                        ' GetCompareBidOffVolColor gives for 800 against
                                                        ' 1,000.
                                                        BgColor = GetCompareBidOffVolColor(PreviousVal, vas.BidVol1)
                                                        oGridList.FlashActiveBidOffVol(vas.Row, 22, timeFlashActice, BgColor)
                                                    End If
                                                ElseIf CInt(valBIDAOFF) = 2 Then
                                                    If FlashBidOffVol AndAlso Format(CDbl(PreviousVal), "#,##0") <> Format(vas.BidVol2, "#,##0") Then
                                                        BgColor = GetCompareBidOffVolColor(PreviousVal, vas.BidVol2)
                                                        oGridList.FlashActiveBidOffVol(vas.Row, 23, timeFlashActice, BgColor)
                                                    End If
                                                ElseIf CInt(valBIDAOFF) = 3 Then
                                                    If FlashBidOffVol AndAlso Format(CDbl(PreviousVal), "#,##0") <> Format(vas.BidVol3, "#,##0") Then
                                                        BgColor = GetCompareBidOffVolColor(PreviousVal, vas.BidVol3)
                                                        oGridList.FlashActiveBidOffVol(vas.Row, 24, timeFlashActice, BgColor)
                                                    End If
                                                End If

                                            ElseIf valBothSide = "S" Then
                                                If CInt(valBIDAOFF) = 1 Then
                                                    If FlashBidOffVol AndAlso Format(CDbl(PreviousVal), "#,##0") <> Format(vas.OffVol1, "#,##0") Then
                                                        BgColor = GetCompareBidOffVolColor(PreviousVal, vas.OffVol1)
                                                        oGridList.FlashActiveBidOffVol(vas.Row, 28, timeFlashActice, BgColor)
                                                    End If
                                                ElseIf CInt(valBIDAOFF) = 2 Then
                                                    If FlashBidOffVol AndAlso Format(CDbl(PreviousVal), "#,##0") <> Format(vas.OffVol2, "#,##0") Then
                                                        BgColor = GetCompareBidOffVolColor(PreviousVal, vas.OffVol2)
                                                        oGridList.FlashActiveBidOffVol(vas.Row, 29, timeFlashActice, BgColor)
                                                    End If
                                                ElseIf CInt(valBIDAOFF) = 3 Then
                                                    If FlashBidOffVol AndAlso Format(CDbl(PreviousVal), "#,##0") <> Format(vas.OffVol3, "#,##0") Then
                                                        BgColor = GetCompareBidOffVolColor(PreviousVal, vas.OffVol3)
                                                        oGridList.FlashActiveBidOffVol(vas.Row, 30, timeFlashActice, BgColor)
                                                    End If
                                                End If

                                            End If
                                            ' For a side other than B or S, PreviousVal stays
                                            ' empty and no flash is tried, but the row is still
                                            ' redrawn.
                                            vas.RefreshTextData(Me)

                                            If ControlType = enumControlType.SmartRanking Then
                                                oGridList.SortCurrentColumn()
                                            End If

                                            RefreshPictureboxProcess()
                                        End If
                                    End If

                                End If
                            Next
                        End If
                    Catch ex As Exception
                        ' The TP catch only records the error text. No event is raised from here.
                        strMsgType = "Case TP " & ex.Message
                    End Try
                ' TPB rewrites the bid side of a ten-level SET book on each page that lists the
                ' instrument, then flashes each level whose whole-number volume changed.
                Case "TPB"
                    Try
                        Dim RecordAvail As Boolean = False
                        Dim tmpFld() As String = Nothing

                        ' The raw line is split at commas here only to count fields. The values
                        ' themselves come from oMsg.
                        tmpFld = Split(Text, ",", -1, CompareMethod.Text)
                        ' Levels 6 to 10 are read and flashed only when the part after the comma
                        ' has at least 15 fields. Otherwise those levels keep their previous
                        ' volumes and prices. Levels 1 to 5 are always overwritten.
                        If tmpFld.Length >= 2 AndAlso Split(tmpFld(1).Trim, ";", -1, CompareMethod.Text).Length >= 15 Then
                            ' Example: if the part after the comma has 15 semicolon-separated
                            ' pieces, RecordAvail is set. With 14 pieces it stays False.
                            RecordAvail = True
                        End If

                        ' Old volumes for levels 1 to 3 are held as Double and for levels 4 to 10
                        ' as Decimal, matching how the new values are converted below.
                        Dim PriceBid1 As Double = 0
                        Dim PriceBid2 As Double = 0
                        Dim PriceBid3 As Double = 0
                        Dim PriceBid4 As Decimal = 0
                        Dim PriceBid5 As Decimal = 0
                        Dim PriceBid6 As Decimal = 0
                        Dim PriceBid7 As Decimal = 0
                        Dim PriceBid8 As Decimal = 0
                        Dim PriceBid9 As Decimal = 0
                        Dim PriceBid10 As Decimal = 0

                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols

                            ' The instrument id does not change inside the loop. It is read again
                            ' for each page.
                            strSymbol = oMsg.GetValue(Message.SET_TPB.InstrumentID)
                            If vLS.KeySymbol.ContainsKey(strSymbol) Then
                                vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))

                                With vas
                                    ' The time comes from the PriceIndicator position. Only a
                                    ' value that parses as a date updates strTimeOfServer.
                                    valTime = oMsg.GetValue(Message.SET_TPB.PriceIndicator)
                                    If IsDate(valTime) Then
                                        valTime = Now.ToString("yyyy-MM-dd") & " " & valTime
                                        strTimeOfServer = valTime
                                    End If

                                    ' The old volumes are captured before the overwrite below,
                                    ' because the flash colour compares old with new.
                                    PriceBid1 = .BidVol1
                                    PriceBid2 = .BidVol2
                                    PriceBid3 = .BidVol3

                                    PriceBid4 = .BidVol4
                                    PriceBid5 = .BidVol5
                                    PriceBid6 = .BidVol6
                                    PriceBid7 = .BidVol7
                                    PriceBid8 = .BidVol8
                                    PriceBid9 = .BidVol9
                                    PriceBid10 = .BidVol10

                                    ' Levels 1 to 3 go through ChkVal only, while levels 4 and up
                                    ' also pass through CDec.
                                    .BidVol1 = ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty1))
                                    .BidVol2 = ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty2))
                                    .BidVol3 = ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty3))

                                    .BidVol4 = CDec(ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty4)))
                                    .BidVol5 = CDec(ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty5)))
                                    If RecordAvail = True Then
                                        .BidVol6 = CDec(ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty6)))
                                        .BidVol7 = CDec(ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty7)))
                                        .BidVol8 = CDec(ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty8)))
                                        .BidVol9 = CDec(ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty9)))
                                        .BidVol10 = CDec(ChkVal(oMsg.GetValue(Message.SET_TPB.BuyQty10)))
                                    End If

                                    ' Prices 4 and 5 are always written, and prices 6 to 10 only
                                    ' with RecordAvail, the same rule as for the volumes.
                                    .Bid4 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy4))
                                    .Bid5 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy5))
                                    If RecordAvail = True Then
                                        .Bid6 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy6))
                                        .Bid7 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy7))
                                        .Bid8 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy8))
                                        .Bid9 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy9))
                                        .Bid10 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy10))
                                    End If
                                    ' Prices 1 to 3 are written last, after the deeper levels,
                                    ' through ChkVal only.
                                    .Bid1 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy1))
                                    .Bid2 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy2))
                                    .Bid3 = ChkVal(oMsg.GetValue(Message.SET_TPB.Buy3))

                                End With

                                If bGetWs Then
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then

                                        Dim BgColor As Color

                                        ' Example: an old BidVol1 of 1,000 and a new one of 1,000
                                        ' give no flash. A new 1,001 flashes column 22.
                                        If FlashBidOffVol AndAlso Format(PriceBid1, "#,##0") <> Format(vas.BidVol1, "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(PriceBid1, vas.BidVol1)
                                            oGridList.FlashActiveBidOffVol(vas.Row, 22, timeFlashActice, BgColor)
                                        End If

                                        If FlashBidOffVol AndAlso Format(PriceBid2, "#,##0") <> Format(vas.BidVol2, "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(PriceBid2, vas.BidVol2)
                                            oGridList.FlashActiveBidOffVol(vas.Row, 23, timeFlashActice, BgColor)
                                        End If

                                        If FlashBidOffVol AndAlso Format(PriceBid3, "#,##0") <> Format(vas.BidVol3, "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(PriceBid3, vas.BidVol3)
                                            oGridList.FlashActiveBidOffVol(vas.Row, 24, timeFlashActice, BgColor)
                                        End If

                                        ' Levels 4 and up are stored as Decimal, so the new value
                                        ' is converted with CDec for the comparison.
                                        If FlashBidOffVol AndAlso Format(PriceBid4, "#,##0") <> Format(CDec(vas.BidVol4), "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(PriceBid4, vas.BidVol4)
                                            ' Bid levels 4 to 10 flash in columns 121 to 127.
                                            oGridList.FlashActiveBidOffVol(vas.Row, 121, timeFlashActice, BgColor)
                                        End If

                                        If FlashBidOffVol AndAlso Format(PriceBid5, "#,##0") <> Format(CDec(vas.BidVol5), "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(PriceBid5, vas.BidVol5)
                                            oGridList.FlashActiveBidOffVol(vas.Row, 122, timeFlashActice, BgColor)
                                        End If

                                        ' Without RecordAvail, levels 6 to 10 were not
                                        ' overwritten, so their comparison is skipped.
                                        If RecordAvail = True Then
                                            If FlashBidOffVol AndAlso Format(PriceBid6, "#,##0") <> Format(CDec(vas.BidVol6), "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(PriceBid6, vas.BidVol6)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 123, timeFlashActice, BgColor)
                                            End If

                                            If FlashBidOffVol AndAlso Format(PriceBid7, "#,##0") <> Format(CDec(vas.BidVol7), "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(PriceBid7, vas.BidVol7)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 124, timeFlashActice, BgColor)
                                            End If

                                            If FlashBidOffVol AndAlso Format(PriceBid8, "#,##0") <> Format(CDec(vas.BidVol8), "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(PriceBid8, vas.BidVol8)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 125, timeFlashActice, BgColor)
                                            End If

                                            If FlashBidOffVol AndAlso Format(PriceBid9, "#,##0") <> Format(CDec(vas.BidVol9), "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(PriceBid9, vas.BidVol9)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 126, timeFlashActice, BgColor)
                                            End If

                                            If FlashBidOffVol AndAlso Format(PriceBid10, "#,##0") <> Format(CDec(vas.BidVol10), "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(PriceBid10, vas.BidVol10)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 127, timeFlashActice, BgColor)
                                            End If
                                        End If

                                        vas.RefreshTextData(Me)

                                        If ControlType = enumControlType.SmartRanking Then
                                            oGridList.SortCurrentColumn()
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
                                End If

                            End If
                        Next
                    Catch ex As Exception
                        ' Errors in TPB are recorded in strMsgType and not reported any further.
                        strMsgType = "Case TPB " & ex.Message
                    End Try
                ' TPS mirrors TPB for the offer side, using offer volumes and prices, with flash
                ' columns 28 to 30 and 128 to 134.
                Case "TPS"

                    Try
                        Dim RecordAvail As Boolean = False
                        Dim tmpFld() As String = Nothing

                        tmpFld = Split(Text, ",", -1, CompareMethod.Text)
                        ' Levels 6 to 10 are read and flashed only when the part after the comma
                        ' has at least 15 fields. Otherwise those levels keep their previous
                        ' values.
                        If tmpFld.Length >= 2 AndAlso Split(tmpFld(1).Trim, ";", -1, CompareMethod.Text).Length >= 15 Then
                            RecordAvail = True
                        End If

                        Dim OffPrice1 As Double = 0
                        Dim OffPrice2 As Double = 0
                        Dim OffPrice3 As Double = 0
                        ' Old offer volumes for levels 4 to 10 are held as Decimal, as on the bid
                        ' side.
                        Dim OffPrice4 As Decimal = 0
                        Dim OffPrice5 As Decimal = 0
                        Dim OffPrice6 As Decimal = 0
                        Dim OffPrice7 As Decimal = 0
                        Dim OffPrice8 As Decimal = 0
                        Dim OffPrice9 As Decimal = 0
                        Dim OffPrice10 As Decimal = 0

                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols

                            ' The instrument id is read again on each page, as in TPB.
                            strSymbol = oMsg.GetValue(Message.SET_TPS.InstrumentID)
                            If vLS.KeySymbol.ContainsKey(strSymbol) Then
                                vas = vLS.Symbols.Item(vLS.KeySymbol.Item(strSymbol))
                                With vas
                                    valTime = oMsg.GetValue(Message.SET_TPS.PriceIndicator)
                                    If IsDate(valTime) Then
                                        valTime = Now.ToString("yyyy-MM-dd") & " " & valTime
                                        strTimeOfServer = valTime
                                    End If

                                    ' The old volumes are captured before the overwrite below so
                                    ' the flash colour can compare old with new.
                                    OffPrice1 = .OffVol1
                                    OffPrice2 = .OffVol2
                                    OffPrice3 = .OffVol3

                                    OffPrice4 = .OffVol4
                                    OffPrice5 = .OffVol5
                                    OffPrice6 = .OffVol6
                                    OffPrice7 = .OffVol7
                                    OffPrice8 = .OffVol8
                                    OffPrice9 = .OffVol9
                                    OffPrice10 = .OffVol10


                                    ' Unlike TPB, offer volumes 4 to 10 are assigned from ChkVal
                                    ' without CDec.
                                    .OffVol1 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty1))
                                    .OffVol2 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty2))
                                    .OffVol3 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty3))

                                    .OffVol4 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty4))
                                    .OffVol5 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty5))
                                    If RecordAvail = True Then
                                        .OffVol6 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty6))
                                        .OffVol7 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty7))
                                        .OffVol8 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty8))
                                        .OffVol9 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty9))
                                        .OffVol10 = ChkVal(oMsg.GetValue(Message.SET_TPS.SellQty10))
                                    End If

                                    .Off4 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell4))
                                    .Off5 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell5))
                                    If RecordAvail = True Then
                                        .Off6 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell6))
                                        .Off7 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell7))
                                        .Off8 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell8))
                                        .Off9 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell9))
                                        .Off10 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell10))
                                    End If

                                    ' Offer prices 1 to 3 are written after the deeper levels, as
                                    ' on the bid side.
                                    .Off1 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell1))
                                    .Off2 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell2))
                                    .Off3 = ChkVal(oMsg.GetValue(Message.SET_TPS.Sell3))

                                End With

                                If bGetWs Then
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then

                                        Dim BgColor As Color

                                        If FlashBidOffVol AndAlso Format(OffPrice1, "#,##0") <> Format(vas.OffVol1, "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(OffPrice1, vas.OffVol1)
                                            oGridList.FlashActiveBidOffVol(vas.Row, 28, timeFlashActice, BgColor)
                                        End If

                                        If FlashBidOffVol AndAlso Format(OffPrice2, "#,##0") <> Format(vas.OffVol2, "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(OffPrice2, vas.OffVol2)
                                            oGridList.FlashActiveBidOffVol(vas.Row, 29, timeFlashActice, BgColor)
                                        End If

                                        If FlashBidOffVol AndAlso Format(OffPrice3, "#,##0") <> Format(vas.OffVol3, "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(OffPrice3, vas.OffVol3)
                                            oGridList.FlashActiveBidOffVol(vas.Row, 30, timeFlashActice, BgColor)
                                        End If

                                        ' Here the new volume is formatted directly, without the
                                        ' CDec wrap used on the bid side.
                                        If FlashBidOffVol AndAlso Format(OffPrice4, "#,##0") <> Format(vas.OffVol4, "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(OffPrice4, vas.OffVol4)
                                            ' Offer levels 4 to 10 flash in columns 128 to 134.
                                            oGridList.FlashActiveBidOffVol(vas.Row, 128, timeFlashActice, BgColor)
                                        End If

                                        If FlashBidOffVol AndAlso Format(OffPrice5, "#,##0") <> Format(vas.OffVol5, "#,##0") Then
                                            BgColor = GetCompareBidOffVolColor(OffPrice5, vas.OffVol5)
                                            oGridList.FlashActiveBidOffVol(vas.Row, 129, timeFlashActice, BgColor)
                                        End If

                                        If RecordAvail = True Then
                                            If FlashBidOffVol AndAlso Format(OffPrice6, "#,##0") <> Format(vas.OffVol6, "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(OffPrice6, vas.OffVol6)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 130, timeFlashActice, BgColor)
                                            End If

                                            If FlashBidOffVol AndAlso Format(OffPrice7, "#,##0") <> Format(vas.OffVol7, "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(OffPrice7, vas.OffVol7)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 131, timeFlashActice, BgColor)
                                            End If

                                            If FlashBidOffVol AndAlso Format(OffPrice8, "#,##0") <> Format(vas.OffVol8, "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(OffPrice8, vas.OffVol8)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 132, timeFlashActice, BgColor)
                                            End If

                                            If FlashBidOffVol AndAlso Format(OffPrice9, "#,##0") <> Format(vas.OffVol9, "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(OffPrice9, vas.OffVol9)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 133, timeFlashActice, BgColor)
                                            End If

                                            If FlashBidOffVol AndAlso Format(OffPrice10, "#,##0") <> Format(vas.OffVol10, "#,##0") Then
                                                BgColor = GetCompareBidOffVolColor(OffPrice10, vas.OffVol10)
                                                oGridList.FlashActiveBidOffVol(vas.Row, 134, timeFlashActice, BgColor)
                                            End If
                                        End If
                                        vas.RefreshTextData(Me)
                                        If ControlType = enumControlType.SmartRanking Then
                                            oGridList.SortCurrentColumn()
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
                                End If

                            End If

                        Next
                    Catch ex As Exception
                        strMsgType = "Case TPS " & ex.Message
                    End Try

                ' AP carries a volume-weighted average price. It stores the price and calls
                ' CalPriceAdvance, and for the active row it colours and writes column 31 and
                ' writes PerFluct in column 54.
                Case "AP"
                    Try

                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols

                            strSecnum = oMsg.GetValue(Message.SET_AP.Secnum)
                            ' AP, SS, PD, DC and PO are matched by secnum through KeySecnum, not
                            ' by symbol name.
                            If vLS.KeySecnum.ContainsKey(strSecnum) Then
                                vas = vLS.Symbols.Item(vLS.KeySecnum.Item(strSecnum))
                                With vas
                                    ' Avg is stored as sent, so it may be text. IsNumeric below
                                    ' decides whether it is shown.
                                    .Avg = oMsg.GetValue(Message.SET_AP.StockVolumeWeightedAveragePrice)
                                    ' CalPriceAdvance runs after Avg is stored, which is the order
                                    ' this handler relies on.
                                    .CalPriceAdvance(Me)
                                    If bGetWs Then
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                            ' The Avg colour checks in order: no base or zero Avg
                                            ' gives no-change, then ceiling, then floor, then a
                                            ' comparison against IPO if set, otherwise against
                                            ' Prev.
                                            If IsNumeric(.Avg) Then
                                                Dim BgColor As Color
                                                'Avg

                                                If ChkVal(.Avg) = 0 OrElse (ChkVal(.Prev) = 0 AndAlso .IPO = 0) Then
                                                    BgColor = m_NoChgColor
                                                ElseIf CDbl(ChkVal(.Avg)) = CDbl(ChkVal(.Ceiling)) Then
                                                    BgColor = m_CeilingColor
                                                ElseIf CDbl(ChkVal(.Avg)) = CDbl(ChkVal(.Floor)) Then
                                                    BgColor = m_FloorColor
                                                Else
                                                    If .IPO <> 0 Then
                                                        BgColor = GetCompareColor(.IPO, .Avg)
                                                    Else
                                                        BgColor = GetCompareColor(.Prev, .Avg)
                                                    End If
                                                End If
                                                oGridList.ForeColorMatrix(.Row, 31) = BgColor

                                                ' The average is shown with two decimals. Example:
                                                ' "10.5" becomes "10.50".
                                                oGridList.TextMatrix(.Row, 31) = Format(CDbl(.Avg), "#,##0.00")
                                                ' PerFluct is shown as it is held on the row, and a
                                                ' zero value shows "N/A".
                                                If ChkVal(.PerFluct) <> 0 Then
                                                    oGridList.TextMatrix(.Row, 54) = Format(CDbl(ChkVal(.PerFluct)), "#,##0.00")
                                                Else
                                                    oGridList.TextMatrix(.Row, 54) = "N/A"
                                                End If
                                            Else
                                                ' A non-numeric Avg shows "N/A" in the no-change
                                                ' colour, and column 54 keeps what it had.
                                                oGridList.ForeColorMatrix(.Row, 31) = m_NoChgColor
                                                oGridList.TextMatrix(.Row, 31) = "N/A"
                                            End If
                                            If ControlType = enumControlType.SmartRanking Then
                                                oGridList.SortCurrentColumn()
                                            End If

                                            RefreshPictureboxProcess()
                                        End If
                                    End If

                                End With
                            End If
                        Next
                    Catch ex As Exception
                        strMsgType = "Case AP " & ex.Message
                    End Try
                ' SS updates the IPO price and rebuilds the symbol's Flag text, a run of tags such
                ' as "<SP>" or "<XM>", from the status fields of the message.
                Case "SS"
                    ' IsRefreshXSPicture records whether any row on the active page was redrawn
                    ' during the loop.
                    Dim IsRefreshXSPicture As Boolean = False
                    Try
                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols
                            strSecnum = oMsg.GetValue(Message.SET_SS.Secnum)
                            If vLS.KeySecnum.ContainsKey(strSecnum) Then
                                vas = vLS.Symbols.Item(vLS.KeySecnum.Item(strSecnum))
                                With vas
                                    Dim TfmpVal() As String = Nothing
                                    ' The raw line must contain a comma. Without one, TfmpVal(1)
                                    ' throws and the whole SS update for this symbol is skipped
                                    ' through the catch below.
                                    TfmpVal = Split(Text, ",", -1, CompareMethod.Text)
                                    TfmpVal = Split(TfmpVal(1).Trim, ";", -1, CompareMethod.Text)
                                    ' valFlag starts from the stored Flag, so tags that no group
                                    ' below touches are kept.
                                    Dim valFlag As String = .Flag
                                    Dim valIPO As Double = 0
                                    ' An empty IPO field counts as 0. That leaves Chg and PerChg
                                    ' alone and lets the status tags below be built.
                                    If oMsg.GetValue(Message.SET_SS.InitialPublicOffer) <> "" Then
                                        valIPO = ChkVal(oMsg.GetValue(Message.SET_SS.InitialPublicOffer))
                                    Else
                                        valIPO = 0
                                    End If
                                    ' IPO is written before Chg is computed, so a symbol with no
                                    ' previous close is measured against the new IPO. Example:
                                    ' Last 12, IPO 10 gives Chg 2 and PerChg 20.
                                    .IPO = valIPO
                                    If ChkVal(.Prev) = 0 AndAlso (.IPO <> 0) Then
                                        .Chg = ChkVal(.Last) - .IPO
                                        .PerChg = ChkVal(.Chg) * 100 / .IPO
                                    End If
                                    ' A positive IPO replaces the whole flag text with "IPO =
                                    ' x.xx", for example "IPO = 25.00". None of the status tags
                                    ' below are applied in that case.
                                    If valIPO > 0 Then
                                        valFlag = "IPO = " & Format(CDbl(ChkVal(oMsg.GetValue(Message.SET_SS.InitialPublicOffer))), "#,##0.00")
                                    Else

                                        ' Each tag group below is first removed and then added
                                        ' back only if the current message still carries that
                                        ' state. This way a repeated SS never duplicates a tag,
                                        ' and a cleared state drops its tag.
                                        valFlag = Replace(valFlag, "<SP>", "")
                                        ' These Nothing checks after each group turn a Nothing
                                        ' result from Replace back into an empty string before
                                        ' InStr or concatenation uses it.
                                        If valFlag Is Nothing Then valFlag = ""
                                        ' Force ATC "S" resets the flag to "<SP>" alone and
                                        ' discards earlier text. The groups below then append
                                        ' their own tags again.
                                        If oMsg.GetValue(Message.SET_SS.Forceatc) <> "" AndAlso Trim(oMsg.GetValue(Message.SET_SS.Forceatc)) = "S" Then
                                            If InStr(valFlag, "<SP>", CompareMethod.Text) <= 0 Then
                                                valFlag = "<SP>"
                                            End If
                                        End If

                                        ' Example: a stored flag "<NR><CB>" with a new flag list
                                        ' of "P" ends this group as "<NP>". An empty list removes
                                        ' both tags.
                                        valFlag = Replace(valFlag, "<NR>", "")
                                        valFlag = Replace(valFlag, "<NP>", "")
                                        valFlag = Replace(valFlag, "<NRC>", "")
                                        valFlag = Replace(valFlag, "<NPC>", "")
                                        valFlag = Replace(valFlag, "<C>", "")
                                        valFlag = Replace(valFlag, "<CB>", "")
                                        valFlag = Replace(valFlag, "<CS>", "")
                                        valFlag = Replace(valFlag, "<CF>", "")
                                        valFlag = Replace(valFlag, "<CC>", "")
                                        If valFlag Is Nothing Then valFlag = ""

                                        ' The best bid/ask flags are a comma-separated list. Each
                                        ' known code maps to one tag and unknown codes are
                                        ' ignored. A code repeated in the list is appended twice.
                                        If oMsg.GetValue(Message.SET_SS.BestBidAskflags) <> "" Then
                                            Dim th() As String = Nothing
                                            ' Spaces around the whole list and around each code
                                            ' are trimmed, so "R, P" gives "<NR><NP>".
                                            Dim tmpValuFlags As String = Trim(oMsg.GetValue(Message.SET_SS.BestBidAskflags))
                                            If tmpValuFlags <> "" Then
                                                th = Split(tmpValuFlags, ",", -1, CompareMethod.Text)
                                            End If
                                            If th IsNot Nothing AndAlso th.Length > 0 Then
                                                For x1 As Integer = 0 To UBound(th)
                                                    If th(x1).Trim <> "" Then
                                                        Select Case th(x1).Trim
                                                            Case "R"
                                                                valFlag = valFlag & "<NR>"
                                                            Case "P"
                                                                valFlag = valFlag & "<NP>"
                                                            Case "NRC"
                                                                valFlag = valFlag & "<NRC>"
                                                            Case "NPC"
                                                                valFlag = valFlag & "<NPC>"
                                                            Case "C"
                                                                valFlag = valFlag & "<C>"
                                                            Case "CB"
                                                                valFlag = valFlag & "<CB>"
                                                            Case "CS"
                                                                valFlag = valFlag & "<CS>"
                                                            Case "CF"
                                                                valFlag = valFlag & "<CF>"
                                                            Case "CC"
                                                                valFlag = valFlag & "<CC>"
                                                        End Select
                                                    End If
                                                Next
                                            End If
                                        End If

                                        ' The <XM> tag is removed, then added back only when the
                                        ' stop-order market status is "M".
                                        valFlag = Replace(valFlag, "<XM>", "")
                                        If valFlag Is Nothing Then valFlag = ""
                                        If oMsg.GetValue(Message.SET_SS.StopOrderMarketStatus) <> "" AndAlso Trim(oMsg.GetValue(Message.SET_SS.StopOrderMarketStatus)) = "M" AndAlso InStr(valFlag, "<XM>", CompareMethod.Text) <= 0 Then
                                            valFlag = valFlag & "<XM>"
                                        End If
                                        ' All nine stop-order type tags are removed together, so
                                        ' at most one of them is present after this group.
                                        valFlag = Replace(valFlag, "<XD>", "")
                                        valFlag = Replace(valFlag, "<XR>", "")
                                        valFlag = Replace(valFlag, "<XA>", "")
                                        valFlag = Replace(valFlag, "<XI>", "")
                                        valFlag = Replace(valFlag, "<XW>", "")
                                        valFlag = Replace(valFlag, "<XN>", "")
                                        valFlag = Replace(valFlag, "<XT>", "")
                                        valFlag = Replace(valFlag, "<XS>", "")
                                        valFlag = Replace(valFlag, "<XB>", "")
                                        If valFlag Is Nothing Then valFlag = ""
                                        If oMsg.GetValue(Message.SET_SS.StopOrderType) <> "" Then
                                            ' Example: type "D" appends "<XD>". An empty or
                                            ' unknown type leaves none of the nine tags.
                                            Select Case Trim(oMsg.GetValue(Message.SET_SS.StopOrderType))
                                                Case "D"
                                                    If InStr(valFlag, "<XD>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XD>"
                                                    End If
                                                Case "R"
                                                    If InStr(valFlag, "<XR>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XR>"
                                                    End If
                                                Case "A"
                                                    If InStr(valFlag, "<XA>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XA>"
                                                    End If
                                                Case "I"
                                                    If InStr(valFlag, "<XI>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XI>"
                                                    End If
                                                Case "W"
                                                    If InStr(valFlag, "<XW>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XW>"
                                                    End If
                                                Case "N"
                                                    If InStr(valFlag, "<XN>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XN>"
                                                    End If
                                                    ' XT สำเร็จแล้ว , <XS> สำเร็จบางส่วน
                                                Case "T"
                                                    If InStr(valFlag, "<XT>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XT>"
                                                    End If
                                                Case "S"
                                                    If InStr(valFlag, "<XS>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XS>"
                                                    End If
                                                Case "B"
                                                    If InStr(valFlag, "<XB>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<XB>"
                                                    End If
                                            End Select

                                        End If
                                        ' The <Split> tag follows the same remove-then-add rule
                                        ' inside its own Try. Any error there is ignored, and
                                        ' processing continues with the trading flag.
                                        Try
                                            Dim tmpFlagCheckStopType As String = "<Split>"
                                            valFlag = Replace(valFlag, tmpFlagCheckStopType, "")
                                            If valFlag Is Nothing Then valFlag = ""
                                            Dim tmpSTReplace = Trim(oMsg.GetValue(Message.SET_SS.StopOrderSplit)).ToUpper
                                            ' The flag is lowered before the search, and
                                            ' CompareMethod.Text makes InStr ignore case, so
                                            ' "<Split>" is still found in the lowered text.
                                            If tmpSTReplace <> "" AndAlso tmpSTReplace = "S" AndAlso InStr(valFlag.ToLower, tmpFlagCheckStopType, CompareMethod.Text) <= 0 Then
                                                valFlag = valFlag & tmpFlagCheckStopType
                                            End If
                                        Catch ex As Exception

                                        End Try
                                        ' Trading flag "H" adds <H> and "R" adds <Resume>. Any
                                        ' other value leaves both removed.
                                        valFlag = Replace(valFlag, "<H>", "")
                                        valFlag = Replace(valFlag, "<Resume>", "")
                                        If valFlag Is Nothing Then valFlag = ""
                                        If oMsg.GetValue(Message.SET_SS.TradingFlag) <> "" Then
                                            Select Case Trim(oMsg.GetValue(Message.SET_SS.TradingFlag))
                                                Case "H"
                                                    If InStr(valFlag, "<H>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<H>"
                                                    End If
                                                Case "R"
                                                    If InStr(valFlag, "<Resume>", CompareMethod.Text) <= 0 Then
                                                        valFlag = valFlag & "<Resume>"
                                                    End If
                                            End Select
                                        End If

                                        ' Fields 22 and 23 of the part after the comma are read
                                        ' only from layouts with at least 24 fields. Shorter
                                        ' messages leave any existing <FH> and <E> tags as they
                                        ' are.
                                        If TfmpVal.Length >= 24 Then
                                            valFlag = Replace(valFlag, "<FH>", "")
                                            valFlag = Replace(valFlag, "<E>", "")
                                            ' Example: field 22 "f" adds <FH> and field 23 " e "
                                            ' adds <E>, since both are trimmed and upper-cased
                                            ' before the test.
                                            If TfmpVal(22) IsNot Nothing AndAlso TfmpVal(22).Trim().ToUpper() = "F" Then
                                                valFlag = valFlag & "<FH>"
                                            End If
                                            If TfmpVal(23) IsNot Nothing AndAlso TfmpVal(23).Trim().ToUpper() = "E" Then
                                                valFlag = valFlag & "<E>"
                                            End If
                                        End If

                                        ' <NC> is rebuilt from the odd-lot market status and added
                                        ' only for "C".
                                        valFlag = Replace(valFlag, "<NC>", "")
                                        If valFlag Is Nothing Then valFlag = ""
                                        If oMsg.GetValue(Message.SET_SS.OddlotMarketStatus) <> "" AndAlso Trim(oMsg.GetValue(Message.SET_SS.OddlotMarketStatus)) = "C" AndAlso InStr(valFlag, "<NC>", CompareMethod.Text) <= 0 Then
                                            valFlag = valFlag & "<NC>"
                                        End If
                                        ' <ST> is rebuilt from the Oddlot field in the same
                                        ' remove-then-add way.
                                        valFlag = Replace(valFlag, "<ST>", "")
                                        If valFlag Is Nothing Then valFlag = ""
                                        If oMsg.GetValue(Message.SET_SS.Oddlot) <> "" AndAlso Trim(oMsg.GetValue(Message.SET_SS.Oddlot) = "Z") AndAlso InStr(valFlag, "<ST>", CompareMethod.Text) <= 0 Then
                                            valFlag = valFlag & "<ST>"
                                        End If
                                    End If


                                    ' Flag is written once, after every group has run, so the row
                                    ' only ever holds the finished text.
                                    .Flag = valFlag

                                    If bGetWs Then
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                            vas.RefreshTextData(Me)
                                            IsRefreshXSPicture = True
                                            If ControlType = enumControlType.SmartRanking Then
                                                oGridList.SortCurrentColumn()
                                            End If

                                            RefreshPictureboxProcess()
                                        End If
                                    End If
                                End With
                            End If
                        Next
                        ' One extra repaint of the picture box happens after all pages are
                        ' processed, and only when some active-page row changed.
                        If IsRefreshXSPicture = True Then
                            PictureBox1.Refresh()
                        End If

                    Catch ex As Exception
                        ' Errors in SS, including a line without a comma, are recorded in
                        ' strMsgType only.
                        strMsgType = "Case SS " & ex.Message
                    End Try
                ' PD and DC keep a running BigLot total per symbol from buy-side messages: PD adds
                ' to it and DC removes from it.
                Case "PD"
                    Try

                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols

                            strSecnum = oMsg.GetValue(Message.SET_PD.Secnum)
                            If vLS.KeySecnum.ContainsKey(strSecnum) Then
                                vas = vLS.Symbols.Item(vLS.KeySecnum.Item(strSecnum))
                                With vas
                                    ' Only the buy side adds to BigLot, and sell-side messages are
                                    ' ignored. The price field is divided by the board lot and
                                    ' rounded to whole units. Example: 25,000 / 100 gives 250.
                                    If oMsg.GetValue(Message.SET_PD.BuySell) = "B" Then
                                        per = CDbl(ChkVal(oMsg.GetValue(Message.SET_PD.Price)))

                                        ' The share is rounded to a whole number through Format
                                        ' and CDbl before it is added. Example: 25,040 / 100 =
                                        ' 250.4 adds 250.
                                        .BigLot = CDbl(ChkVal(.BigLot)) + CDbl(Format(per / .BoardLot, "#,##0"))
                                        If bGetWs Then
                                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                                .RefreshTextData(Me)

                                                If ControlType = enumControlType.SmartRanking Then
                                                    oGridList.SortCurrentColumn()
                                                End If

                                                RefreshPictureboxProcess()
                                            End If
                                        End If
                                    End If

                                End With
                            End If

                        Next
                    Catch ex As Exception
                        strMsgType = "Case PD " & ex.Message
                    End Try
                ' DC removes a buy-side big lot from the same BigLot total that PD adds to.
                Case "DC"
                    Try

                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols

                            strSecnum = oMsg.GetValue(Message.SET_DC.Secnum)
                            If vLS.KeySecnum.ContainsKey(strSecnum) Then
                                vas = vLS.Symbols.Item(vLS.KeySecnum.Item(strSecnum))
                                With vas

                                    If oMsg.GetValue(Message.SET_DC.BuySell) = "B" Then
                                        per = CDbl(ChkVal(oMsg.GetValue(Message.SET_DC.Price)))

                                        ' A removal larger than the stored BigLot clamps it to 0
                                        ' instead of going negative.
                                        If CDbl(ChkVal(.BigLot)) >= per / .BoardLot Then
                                            ' The result is stored as text through CStr.
                                            .BigLot = CStr(CDbl(.BigLot) - CDbl(Format(per / .BoardLot, "#,##0")))
                                        Else
                                            .BigLot = 0
                                        End If
                                        If bGetWs Then
                                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then
                                                .RefreshTextData(Me)
                                                If ControlType = enumControlType.SmartRanking Then
                                                    oGridList.SortCurrentColumn()
                                                End If

                                                RefreshPictureboxProcess()
                                            End If
                                        End If
                                    End If

                                End With
                            End If
                        Next
                    Catch ex As Exception
                        strMsgType = "Case DC " & ex.Message

                    End Try
                ' PO updates the projected price, its volume, the board lot and the base price of
                ' the symbol on each page, and writes columns 32 and 86 of the active row.
                Case "PO"
                    Try

                        valTime = oMsg.GetValue(Message.SET_PO.TimeOfPrice)
                        ' Unlike the 3H handler, MaxPOTimeSET changes only when the time parses.
                        If IsDate(valTime) Then
                            valTime = Now.ToString("yyyy-MM-dd") & " " & CDate(valTime).ToString("HH:mm:ss")
                            strTimeOfServer = valTime
                            ' MaxPOTimeSET gets the rebuilt date and time, so whenever it is set
                            ' here it has a date part.
                            Me.MaxPOTimeSET = valTime
                        End If


                        ' Without ATO/ATC display settings, the PO display time is re-evaluated on
                        ' every PO message and the PO styling is repainted when it flips. With
                        ' settings, this happens in the SC handler instead.
                        If dictDisplayATOATC.Count <= 0 Then
                            Dim bCheckDisPOTime As Boolean = False

                            bCheckDisPOTime = IsDisplayPoTime()

                            ' Here the styling and the repaint run before the flag is stored. The
                            ' SC handler does it the other way round and stores the flag first.
                            If bCheckDisPOTime <> Me.bDisplayPoTime Then
                                SetPOPOVolumeBgStyle(Nothing)
                                PictureBox1.Refresh()
                                Me.bDisplayPoTime = bCheckDisPOTime
                            End If
                        End If
                        ' BoardLotTmp is reset to 1 for each drawn row, so one row's board lot
                        ' never scales another row's volume.
                        Dim BoardLotTmp As Double = 1
                        For Each vLS As clsListOfSymbols In oPages.ListOfSymbols

                            strSecnum = oMsg.GetValue(Message.SET_PO.Secnum)
                            If vLS.KeySecnum.ContainsKey(strSecnum) Then
                                vas = vLS.Symbols.Item(vLS.KeySecnum.Item(strSecnum))
                                With vas
                                    .PO = oMsg.GetValue(Message.SET_PO.StockPriceIndicative)
                                    ' POVolume is read from the SET_PO.BuySell position.
                                    .POVolume = ChkVal(oMsg.GetValue(Message.SET_PO.BuySell))
                                    ' BoardLot is read from the second-to-last field, counting
                                    ' from the end of the message.
                                    .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                    ' A zero projected price becomes "N/A" only when no ATO/ATC
                                    ' display settings exist. With settings, 0 is kept as a value.
                                    If dictDisplayATOATC.Count <= 0 AndAlso IsNumeric(.PO) AndAlso CDbl(.PO) = 0 Then
                                        .PO = "N/A"
                                    End If
                                    ' A BasePrice that fails to convert keeps its previous value.
                                    ' It is the reference for the PO colour below, and 0 selects
                                    ' the no-change colour.
                                    Try
                                        .BasePrice = ChkVal(oMsg.GetValue(Message.SET_PO.MarketStockPreviousClosingPrice))
                                    Catch ex As Exception
                                    End Try
                                    If bGetWs Then
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(vLS) Then

                                            ' Example: a PO of "25.5" shows "25.50". With a
                                            ' BasePrice of 25 and no limit match, the colour comes
                                            ' from GetCompareColor(BasePrice, PO).
                                            If IsNumeric(.PO) AndAlso CDbl(.PO) > 0 Then
                                                oGridList.TextMatrix(.Row, 32) = Format(CDbl(ChkVal(.PO)), "#,##0.00")
                                                ' A zero BasePrice is checked first, so it wins over
                                                ' a ceiling or floor match.
                                                If .BasePrice = 0 Then
                                                    oGridList.ForeColorMatrix(.Row, 32) = NoChgColor
                                                ElseIf ChkVal(.PO) = CDbl(ChkVal(.Ceiling)) Then
                                                    oGridList.ForeColorMatrix(.Row, 32) = CeilingColor
                                                ElseIf ChkVal(.PO) = CDbl(ChkVal(.Floor)) Then
                                                    oGridList.ForeColorMatrix(.Row, 32) = FloorColor
                                                Else
                                                    oGridList.ForeColorMatrix(.Row, 32) = GetCompareColor(CStr(.BasePrice), .PO)
                                                End If
                                            Else
                                                oGridList.TextMatrix(.Row, 32) = "N/A"
                                                oGridList.ForeColorMatrix(.Row, 32) = NoChgColor
                                            End If
                                            BoardLotTmp = 1
                                            ' When m_DisplayVolume is False, the volume is shown
                                            ' in shares: lots times board lot. Example: 12 lots at
                                            ' 100 gives "1,200". Otherwise the raw value is shown.
                                            If IsNumeric(.BoardLot) AndAlso m_DisplayVolume = False Then
                                                BoardLotTmp = .BoardLot
                                            End If
                                            If IsNumeric(.POVolume) Then
                                                ' A non-numeric POVolume shows "0" rather than
                                                ' "N/A".
                                                oGridList.TextMatrix(.Row, 86) = Format(CDbl(.POVolume) * BoardLotTmp, "#,##0")
                                            Else
                                                oGridList.TextMatrix(.Row, 86) = "0"
                                            End If
                                            If ControlType = enumControlType.SmartRanking Then
                                                oGridList.SortCurrentColumn()
                                            End If

                                            RefreshPictureboxProcess()
                                        End If
                                    End If
                                End With
                            End If

                        Next
                        ' This runs once per PO message, even when no page lists the symbol.
                        SetDisplayPOPC()
                    Catch ex As Exception
                        ' Errors in PO are recorded in strMsgType only, and SetDisplayPOPC is
                        ' skipped when an error occurs before it.
                        strMsgType = "Case PO " & ex.Message
                    End Try
            End Select
        Catch ex As Exception
            ' strMsgType carries the handler name only when a handler's own catch set it earlier.
            ' Otherwise the report just says "Sub DataIn".
            RaiseEvent SendErrorMsg("Sub DataIn " & strMsgType, ex.Message)
        End Try
    End Sub
#End Region

#End Region
End Class
