' Parses each message string from the monitor with oMsg and branches on its message type. Each
' branch updates the matching clsSymbol entries in every page of oPages. Only symbols on the
' active page are repainted, either as a whole row with RefreshTextData or as single cells with
' RefreshTextMatrix and RefreshFontColor. The branches share several fields across calls:
' CurMarketStatus, bDisplayPoTime, ePoAvgStyle, ePoVolAccVolStyle, strTimeOfServer and MaxPOTime.
' Messages are ignored until FlagGetWs and bLoaded are both True, and any exception is passed to
' DetectErrorMsg instead of reaching the caller.
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcPriceMultiPage
    Inherits UserControl

    '-----------------------------------------------------------------------
    ' SUB      : DataIn
    ' DATE     : 8/19/2008
    ' PURPOSE  : DATA IN FROM MONITOR
    ' PRAM     : IN -> NEW DATA FROM MONITOR, RESEVED
    ' RETURN   : NOTHING
    '-----------------------------------------------------------------------
    Public Sub DataIn(ByVal strRet As String)
        ' The whole body sits inside one Try, so a failed conversion in any branch (CDbl, CInt,
        ' CByte or Substring on bad fields) ends only this message; the error goes to
        ' DetectErrorMsg at the bottom.
        Try

            ' Empty input returns at once. Non-empty input goes on only while FlagGetWs is True.
            If strRet <> "" Then
                If FlagGetWs = False Then Exit Sub
            Else
                Exit Sub
            End If

            ' Messages that arrive before bLoaded is set are dropped, not queued, so a symbol's
            ' values stay as they were until its next message.
            If bLoaded = False Then
                Exit Sub
            End If
            ' DataInMsg must run first because MsgType and every GetValue call below read the
            ' state it parses from strRet.
            oMsg.DataInMsg(strRet)
            Select Case oMsg.MsgType
                Case "SC" ' MarketStatusCode
                    ' The market status branch acts only when dictDisplayATOATC has entries. When
                    ' the dictionary is empty, the "PO" branch does the display-time switching
                    ' instead.
                    If dictDisplayATOATC.Count > 0 Then
                        Dim oldMarketStatus As String = CurMarketStatus
                        CurMarketStatus = oMsg.GetValue(Message.SET_SC.SC)
                        ' A repeated status code leaves at this point, so restyling and the
                        ' per-symbol loop run only when the status actually changes.
                        If oldMarketStatus = CurMarketStatus Then Exit Sub
                        Dim bDisplayPoTimeNow As Boolean = False
                        ' IsDisplayPoTime decides whether the grid is in projected-open display.
                        ' The result is saved in bDisplayPoTime, which the "PO" branch later
                        ' compares against to detect a change.
                        bDisplayPoTimeNow = IsDisplayPoTime()
                        If bDisplayPoTimeNow <> bDisplayPoTime Then
                            bDisplayPoTime = bDisplayPoTimeNow
                        End If

                        ' In PO display time, the volume column is switched to PO volume only when
                        ' DisplayPOVol is set; otherwise its style stays as it was. Outside PO
                        ' display time it is forced back to accumulated volume. In both cases the
                        ' PO/Avg column style is set to PO.
                        If bDisplayPoTimeNow = True Then
                            'ATO == ATC
                            If ePoAvgStyle <> enumPoAvg.PO Then ePoAvgStyle = enumPoAvg.PO
                            If DisplayPOVol Then
                                If ePoVolAccVolStyle <> enumAccVolPoVol.POVol Then ePoVolAccVolStyle = enumAccVolPoVol.POVol
                            End If
                            'ATO != ATC
                            SetActivePOTimeDataIn()
                        Else
                            'ATO == ATC
                            If ePoAvgStyle <> enumPoAvg.PO Then ePoAvgStyle = enumPoAvg.PO
                            If ePoVolAccVolStyle <> enumAccVolPoVol.AccVol Then ePoVolAccVolStyle = enumAccVolPoVol.AccVol
                        End If

                        ' The four style setters and the two display setters run on every status
                        ' change, after the enum fields above have been assigned, whether or not
                        ' those fields changed.
                        SetPoAvgStyle()
                        SetPoAvgBgStyle()
                        SetPOVolAccVolStyle()
                        SetPOVolAccVolBgStyle()

                        SetDisplayPOPC()
                        SetDisplayATOATC()

                        ' Every symbol flagged ReceivedOrderBookStateFromSC, on every page, takes
                        ' the new status code. Only symbols on the active page are redrawn now;
                        ' the others keep the code until their page is shown.
                        For Each itemPLS As clsListOfSymbols In oPages.ListOfSymbols
                            Dim currentSymbolGroup = (From item In itemPLS.Symbols Where item.ReceivedOrderBookStateFromSC = True).ToList
                            If Not currentSymbolGroup Is Nothing AndAlso currentSymbolGroup.Count > 0 Then
                                For Each oItem As clsSymbol In currentSymbolGroup
                                    If oItem.ReceivedOrderBookStateFromSC Then
                                        oItem.OrderBookStateCode = CurMarketStatus
                                        ' The active page is found by comparing list positions of
                                        ' ActivePage and the current page. Every branch below uses
                                        ' this same test to limit repainting.
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(itemPLS) Then
                                            oItem.RefreshTextData(Me)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                        ' A single repaint of PictureBox1 follows the whole loop, rather than one
                        ' repaint per symbol.
                        PictureBox1.Refresh()
                    End If
                Case "LE" 'latest price
                    ' A symbol can appear on several pages. Each page's entry is looked up and
                    ' updated on its own with the same message values.
                    For Each oPage As clsListOfSymbols In oPages.ListOfSymbols
                        If oPage.ListOfSymbol.ContainsKey(oMsg.GetValue(Message.SET_LE.Sym)) Then 'Sym
                            Dim oItem As clsSymbol = oPage.ListOfSymbol(oMsg.GetValue(Message.SET_LE.Sym))
                            Dim saveLast As Double
                            With oItem
                                .Symbol = oMsg.GetValue(Message.SET_LE.Sym)
                                ' The old Last is kept so the flash check after the update can
                                ' tell whether the displayed price really changed.
                                saveLast = .Last
                                .Last = ChkVal(oMsg.GetValue(Message.SET_LE.Last))
                                .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PrevCp))
                                .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.Chg))
                                .PChg = ChkVal(oMsg.GetValue(Message.SET_LE.PChg))
                                .Time = oMsg.GetValue(Message.SET_LE.Time)
                                ' Time is cut to HH:mm:ss only when it parses as a date. Otherwise
                                ' the raw field text is kept as it came.
                                If IsDate(.Time) Then
                                    .Time = Format(CDate(.Time), "HH:mm:ss")
                                End If
                                ' When bDisplayVolume is False, the raw volume is multiplied by
                                ' the symbol's BoardLot; for example, a field of 25 with BoardLot
                                ' 100 stores 2500. When it is True, the raw value is stored.
                                ' BidVol, OffVol and POVol below follow the same rule.
                                If bDisplayVolume = False Then
                                    .AccVol = ChkVal(oMsg.GetValue(Message.SET_LE.AccVol)) * .BoardLot
                                Else
                                    .AccVol = ChkVal(oMsg.GetValue(Message.SET_LE.AccVol))
                                End If

                                ' IPO, Ceiling and Floor are read by offset from the end of the
                                ' field list (count minus 7, 3 and 2), not by named index, so they
                                ' depend on the trailing layout of the message.
                                .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount() - 7))
                                ' Change is set to zero when there is no reference price (Prev and
                                ' IPO both 0) or no Last. When Prev is 0 but IPO is set, change is
                                ' recomputed against IPO: Last 12 and IPO 10 give Chg 2 and PChg
                                ' 2*100/10 = 20. In every other case the feed's Chg and PChg
                                ' stand.
                                If Not (.Prev = 0 AndAlso .IPO = 0) AndAlso .Last <> 0 Then
                                    If (.Prev = 0 AndAlso .IPO <> 0) Then
                                        .Chg = .Last - .IPO
                                        .PChg = CDbl(.Chg) * 100 / .IPO
                                    End If
                                Else
                                    .Chg = 0
                                    .PChg = 0
                                End If
                                .AccVal = ChkVal(oMsg.GetValue(Message.SET_LE.AccVal))
                                ' Ceiling and Floor are assigned formatted text with thousands
                                ' separators and two decimals; for example, 1234.5 becomes
                                ' "1,234.50".
                                .Ceiling = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount() - 3))), "#,##0.00")
                                .Floor = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount() - 2))), "#,##0.00")
                                ' The average price comes from the raw strRet split on ";", at
                                ' position 23. It is used only when there are at least 31 pieces
                                ' and the value is numeric. Any error here is swallowed, so the
                                ' rest of the update and the repaint still happen.
                                Try
                                    Dim data As String = strRet
                                    Select Case data
                                        Case ""
                                        Case Else
                                            Dim aOrdColl As String() = Split(data, ";")
                                            If aOrdColl.Length >= 31 Then
                                                Dim avg As String = aOrdColl(23)
                                                If avg <> "" AndAlso (IsNumeric(avg)) Then
                                                    .Avg = CDbl(avg)
                                                End If
                                            End If
                                    End Select
                                Catch ex As Exception

                                End Try

                            End With
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPage) Then
                                oItem.RefreshTextData(Me)
                                ' The flash fires only when the two-decimal text of Last changes;
                                ' for example, 10.001 to 10.004 both show "10.00" and do not
                                ' flash. A one-second System.Timers.Timer is started, and its
                                ' Elapsed events, raised on a thread-pool thread, call
                                ' clsFlashActive.ActiveFlash for column 2 of the row.
                                If Flash AndAlso Format(saveLast, "#,##0.00").Equals(Format(oItem.Last, "#,##0.00")) = False Then
                                    Dim ActiveFlash As Timers.Timer = New Timers.Timer()
                                    Dim objFlashActive = New clsFlashActive(oItem.Row, 2, gDC, oGridList, BgColor, FlashColor)
                                    ActiveFlash.Enabled = True
                                    ActiveFlash.Interval = 1000
                                    AddHandler ActiveFlash.Elapsed, AddressOf objFlashActive.ActiveFlash
                                End If
                            End If
                        End If
                    Next
                Case "TP" 'top price
                    Dim symbol As String
                    Try
                        ' Fields used by this branch: 1 is the symbol, 2 the side (B or S), 3 the
                        ' type, 4 the price and 5 the volume. Only type 1 is handled. A
                        ' non-numeric type or volume throws in CInt and is swallowed by the local
                        ' Catch, so the message is dropped without an error report.
                        symbol = oMsg.GetValue(1)
                        Dim type As String = oMsg.GetValue(3)
                        If type <> "" AndAlso CInt(type) = 1 Then 'price top
                            For Each oPage As clsListOfSymbols In oPages.ListOfSymbols
                                If oPage.ListOfSymbol.ContainsKey(symbol) Then
                                    Dim B_S As String = oMsg.GetValue(2) 'BS
                                    Dim price As String = ChkVal(oMsg.GetValue(4)) 'Price
                                    Dim volume As String = ChkVal(oMsg.GetValue(5)) 'Volume
                                    Dim vol As String = ""

                                    Dim oItem As clsSymbol = oPage.ListOfSymbol(symbol)
                                    With oItem
                                        ' vol holds the old volume before it is overwritten, for
                                        ' the flash comparison. A side other than B or S changes
                                        ' nothing in the item, but the item is still redrawn.
                                        If B_S = "B" Then
                                            vol = .BidVol
                                            .Bid = price
                                            If bDisplayVolume = False Then
                                                .BidVol = CInt(volume) * .BoardLot
                                            Else
                                                .BidVol = CInt(volume)
                                            End If
                                        ElseIf B_S = "S" Then
                                            vol = .OffVol
                                            .Off = price
                                            If bDisplayVolume = False Then
                                                .OffVol = CInt(volume) * .BoardLot
                                            Else
                                                .OffVol = CInt(volume)
                                            End If
                                        End If
                                    End With
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPage) Then
                                        oItem.RefreshTextData(Me)
                                        ' A bid volume change flashes column 5 and an offer volume
                                        ' change flashes column 8, in a color from
                                        ' GetCompareBidOffVolColor(old, new). The volumes are
                                        ' compared as whole-number text, so 100.4 and 100.2 count
                                        ' as unchanged. The flash object is created and not kept.
                                        If B_S = "B" AndAlso FlashBidOffVol AndAlso Format(CDbl(vol), "#,##0").Equals(Format(CDbl(oItem.BidVol), "#,##0")) = False Then
                                            Dim CompareColor As Color = GetCompareBidOffVolColor(vol, oItem.BidVol)
                                            Dim objFlashBidOffVol = New clsFlashBidOffVol(oItem.Row, 5, gDC, oGridList, BgColor, CompareColor, timeFlashActice)
                                        ElseIf B_S = "S" AndAlso FlashBidOffVol AndAlso Format(CDbl(vol), "#,##0").Equals(Format(CDbl(oItem.OffVol), "#,##0")) = False Then
                                            Dim CompareColor As Color = GetCompareBidOffVolColor(vol, oItem.OffVol)
                                            Dim objFlashBidOffVol = New clsFlashBidOffVol(oItem.Row, 8, gDC, oGridList, BgColor, CompareColor, timeFlashActice)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                Case "TPB" 'top price buy
                    Dim Vol As Double = 0
                    Dim symbol As String = oMsg.GetValue(Message.SET_TPB.Sym)
                    ' TPB and TPS trim the symbol and convert it to upper case before the lookup.
                    ' The LE, TP and AP branches use the symbol exactly as received.
                    symbol = symbol.Trim.ToUpper
                    Dim scurDate As String
                    For Each oPage As clsListOfSymbols In oPages.ListOfSymbols
                        If oPage.ListOfSymbol.ContainsKey(symbol) Then
                            Dim oItem As clsSymbol = oPage.ListOfSymbol(symbol)
                            With oItem
                                Vol = .BidVol
                                If bDisplayVolume = False Then
                                    .BidVol = ChkVal(oMsg.GetValue(Message.SET_TPB.Vol)) * .BoardLot
                                Else
                                    .BidVol = ChkVal(oMsg.GetValue(Message.SET_TPB.Vol))
                                End If

                                '//get server time
                                scurDate = oMsg.GetValue(Message.SET_TPB.Time) 'Time
                                ' A valid time-of-day field is prefixed with the local date in
                                ' yyyy-MM-dd form and saved as strTimeOfServer. A blank or
                                ' non-date field leaves strTimeOfServer unchanged.
                                If scurDate.Trim <> "" AndAlso IsDate(scurDate) Then
                                    scurDate = Now.ToString("yyyy-MM-dd") & " " & scurDate
                                    strTimeOfServer = scurDate
                                End If

                                ' Bid is set after BidVol. The flash then compares the saved Vol
                                ' with the new BidVol and draws on column 5.
                                .Bid = ChkVal(oMsg.GetValue(Message.SET_TPB.NBPrice)) 'NBPrice
                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPage) Then
                                    oItem.RefreshTextData(Me)
                                    If FlashBidOffVol AndAlso Format(CDbl(Vol), "#,##0").Equals(Format(CDbl(oItem.BidVol), "#,##0")) = False Then
                                        Dim CompareColor As Color = GetCompareBidOffVolColor(Vol, oItem.BidVol)
                                        Dim objFlashBidOffVol = New clsFlashBidOffVol(oItem.Row, 5, gDC, oGridList, BgColor, CompareColor, timeFlashActice)
                                    End If
                                End If
                            End With
                        End If
                    Next
                Case "TPS" 'top price sell
                    Dim Vol As Double = 0
                    ' This branch mirrors TPB for the offer side: it sets OffVol and Off and
                    ' flashes column 8. Server time is updated before the With block. The symbol
                    ' and OFPrice are read with Message.SET_TPB indexes.
                    Dim symbol As String = oMsg.GetValue(Message.SET_TPB.Sym)
                    symbol = symbol.Trim.ToUpper

                    For Each oPage As clsListOfSymbols In oPages.ListOfSymbols
                        If oPage.ListOfSymbol.ContainsKey(symbol) Then
                            Dim oItem As clsSymbol = oPage.ListOfSymbol(symbol)
                            Dim scurDate As String
                            scurDate = oMsg.GetValue(Message.SET_TPS.Time) 'Time
                            If scurDate.Trim <> "" AndAlso IsDate(scurDate) Then
                                scurDate = Now.ToString("yyyy-MM-dd") & " " & scurDate
                                strTimeOfServer = scurDate
                            End If

                            With oItem
                                Vol = .OffVol
                                If bDisplayVolume = False Then
                                    .OffVol = ChkVal(oMsg.GetValue(Message.SET_TPS.Vol)) * .BoardLot
                                Else
                                    .OffVol = ChkVal(oMsg.GetValue(Message.SET_TPS.Vol))
                                End If
                                .Off = ChkVal(oMsg.GetValue(Message.SET_TPB.OFPrice)) 'OFPrice
                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPage) Then
                                    oItem.RefreshTextData(Me)
                                    If FlashBidOffVol AndAlso Format(CDbl(Vol), "#,##0").Equals(Format(CDbl(oItem.OffVol), "#,##0")) = False Then
                                        Dim CompareColor As Color = GetCompareBidOffVolColor(Vol, oItem.OffVol)
                                        Dim objFlashBidOffVol = New clsFlashBidOffVol(oItem.Row, 8, gDC, oGridList, BgColor, CompareColor, timeFlashActice)
                                    End If
                                End If
                            End With
                        End If
                    Next
                Case "AP"
                    ' AP and PO take the symbol from the last field of the message. An empty
                    ' symbol skips all symbol updates.
                    Dim symbol As String = oMsg.GetValue(oMsg.GetFieldCount() - 1)
                    If symbol <> "" Then
                        For Each oPage As clsListOfSymbols In oPages.ListOfSymbols
                            If oPage.ListOfSymbol.ContainsKey(symbol) Then 'Sym
                                Dim oItem As clsSymbol = oPage.ListOfSymbol(symbol)
                                With oItem
                                    ' Avg holds the raw text. A non-numeric value, or one of zero
                                    ' or less, becomes "N/A". The cell is drawn only on the active
                                    ' page and only while the column shows Avg.
                                    .Avg = oMsg.GetValue(Message.SET_AP.AvgPrice) 'AvgPrice
                                    If Not IsNumeric(.Avg) OrElse CDbl(.Avg) <= 0 Then
                                        .Avg = "N/A"
                                    End If
                                End With
                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPage) AndAlso ePoAvgStyle = enumPoAvg.AVG Then
                                    If ePoAvgStyle = enumPoAvg.AVG Then
                                        Dim newclr As Color
                                        If IsNumeric(oItem.Avg) Then
                                            ' Color is chosen in this order: the no-change color
                                            ' when Avg is 0 or there is no reference price; the
                                            ' ceiling or floor color on an exact match; otherwise
                                            ' a comparison against IPO if set, else against Prev.
                                            ' For example, Prev 10, IPO 0 and Avg 10.5 lead to
                                            ' GetCompareColor(10, 10.5).
                                            If CDbl(ChkVal(oItem.Avg)) = 0 OrElse (oItem.Prev = 0 AndAlso oItem.IPO = 0) Then
                                                newclr = oNoChgColor
                                            ElseIf CDbl(oItem.Avg) = oItem.Ceiling Then
                                                newclr = oCeilingColor
                                            ElseIf CDbl(oItem.Avg) = oItem.Floor Then
                                                newclr = oFloorColor
                                            ElseIf oItem.IPO <> 0 Then
                                                newclr = GetCompareColor(oItem.IPO, oItem.Avg)
                                            Else
                                                newclr = GetCompareColor(oItem.Prev, oItem.Avg)
                                            End If
                                            ' Only column 4 is repainted, not the whole row. Row
                                            ' is converted with CByte, so a row outside 0 to 255
                                            ' throws into the outer Catch.
                                            RefreshFontColor(CByte(oItem.Row), 4, newclr)
                                            RefreshTextMatrix(oItem.Row, 4, Format(CDbl(oItem.Avg), "#,##0.00"))
                                        Else
                                            RefreshFontColor(CByte(oItem.Row), 4, oNoChgColor)
                                            RefreshTextMatrix(oItem.Row, 4, "N/A")
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                Case "PO" 'PO/PC Price
                    ' A valid PO time becomes the local date plus HH:mm:ss and sets both
                    ' strTimeOfServer and MaxPOTime. A non-date value keeps its raw text, and that
                    ' text is still written to each symbol's POTime below.
                    Dim poTime As String = oMsg.GetValue(Message.SET_PO.Time) 'change PO time
                    If IsDate(poTime) Then
                        poTime = Now.ToString("yyyy-MM-dd") & " " & CDate(poTime).ToString("HH:mm:ss")
                        strTimeOfServer = poTime
                        MaxPOTime = poTime
                    End If
                    ' When there is no ATO/ATC dictionary, PO messages drive the display-time
                    ' switch. SetActivePOTimeDataIn runs first, then IsDisplayPoTime. Restyling
                    ' happens only when the result differs from bDisplayPoTime, which is updated
                    ' after the repaint.
                    If dictDisplayATOATC.Count <= 0 Then
                        SetActivePOTimeDataIn()
                    End If
                    If dictDisplayATOATC.Count <= 0 Then
                        Dim bDisplayPoTimeNow As Boolean = False
                        bDisplayPoTimeNow = IsDisplayPoTime()
                        If bDisplayPoTimeNow <> bDisplayPoTime Then
                            If bDisplayPoTimeNow = True Then
                                'ATO == ATC
                                If ePoAvgStyle <> enumPoAvg.PO Then ePoAvgStyle = enumPoAvg.PO
                                If DisplayPOVol Then
                                    If ePoVolAccVolStyle <> enumAccVolPoVol.POVol Then ePoVolAccVolStyle = enumAccVolPoVol.POVol
                                End If
                            Else
                                'ATO == ATC
                                If ePoAvgStyle <> enumPoAvg.PO Then ePoAvgStyle = enumPoAvg.PO
                                If ePoVolAccVolStyle <> enumAccVolPoVol.AccVol Then ePoVolAccVolStyle = enumAccVolPoVol.AccVol
                            End If
                            SetPoAvgStyle()
                            SetPOVolAccVolStyle()
                            SetPoAvgBgStyle()
                            SetPOVolAccVolBgStyle()
                            PictureBox1.Refresh()
                            bDisplayPoTime = bDisplayPoTimeNow
                        End If
                    End If

                    Dim symbol As String = oMsg.GetValue(oMsg.GetFieldCount() - 1)
                    If symbol <> "" Then

                        For Each oPage As clsListOfSymbols In oPages.ListOfSymbols
                            If oPage.ListOfSymbol.ContainsKey(symbol) Then 'Sym
                                Dim oItem As clsSymbol = oPage.ListOfSymbol(symbol)
                                With oItem
                                    ' PO is stored as raw text. If BasePrice fails to parse, the
                                    ' previous value stays. POVol is updated only when
                                    ' DisplayPOVol is set, and it is scaled by BoardLot like the
                                    ' other volumes.
                                    .PO = oMsg.GetValue(Message.SET_PO.PO) 'PO

                                    Try
                                        .BasePrice = CDbl(oMsg.GetValue(Message.SET_PO.PRIOR))
                                    Catch
                                    End Try

                                    .POTime = poTime
                                    Try
                                        If DisplayPOVol Then
                                            If bDisplayVolume = False Then
                                                .POVol = ChkVal(oMsg.GetValue(Message.SET_PO.POVol)) * .BoardLot
                                            Else
                                                .POVol = ChkVal(oMsg.GetValue(Message.SET_PO.POVol))
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End With
                                ' While the column shows PO, a PO of zero or less, or a
                                ' non-numeric PO, is drawn as "N/A" in the no-change color.
                                ' Otherwise the color is chosen in this order: the no-change color
                                ' when BasePrice is 0; the ceiling or floor color on an exact
                                ' match; else GetCompareColor(BasePrice, PO).
                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPage) AndAlso ePoAvgStyle = enumPoAvg.PO Then
                                    If ePoAvgStyle = enumPoAvg.PO Then
                                        If IsNumeric(oItem.PO) AndAlso CDbl(oItem.PO) > 0 Then
                                            If CDbl(ChkVal(CStr(oItem.BasePrice))) = 0 OrElse (Not IsNumeric(oItem.PO)) OrElse CDbl(oItem.PO) = 0 Then
                                                RefreshFontColor(CByte(oItem.Row), 4, NoChgColor)
                                            ElseIf CDbl(oItem.PO) = oItem.Ceiling Then
                                                RefreshFontColor(CByte(oItem.Row), 4, CeilingColor)
                                            ElseIf CDbl(oItem.PO) = oItem.Floor Then
                                                RefreshFontColor(CByte(oItem.Row), 4, FloorColor)
                                            Else
                                                RefreshFontColor(CByte(oItem.Row), 4, GetCompareColor(oItem.BasePrice, oItem.PO))
                                            End If
                                            RefreshTextMatrix(CByte(oItem.Row), 4, Format(CDbl(oItem.PO), "#,##0.00"))
                                        Else
                                            RefreshTextMatrix(CByte(oItem.Row), 4, "N/A")
                                            RefreshFontColor(CByte(oItem.Row), 4, NoChgColor)
                                        End If
                                    End If
                                    ' POVol goes to column 9 only when that column is set to show
                                    ' PO volume.
                                    If DisplayPOVol AndAlso ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                                        RefreshTextMatrix(CByte(oItem.Row), 9, CStr(oItem.POVol))
                                    End If
                                End If
                            End If
                        Next
                    End If
                Case "SS"
                    Dim _arrData As String()
                    Dim secnum As Integer = 0
                    Dim strSymbol As String
                    _arrData = Nothing
                    ' SS finds its symbol by security number through dictSymbolSecnum. An unknown
                    ' number, or one mapped to an empty symbol, ends the whole call.
                    secnum = oMsg.GetValue(Message.SET_SS.Secnum)
                    strSymbol = ""
                    If dictSymbolSecnum.ContainsKey(secnum) Then
                        strSymbol = dictSymbolSecnum(secnum)
                    End If
                    If strSymbol = "" Then
                        Exit Sub
                    End If
                    For Each oPage As clsListOfSymbols In oPages.ListOfSymbols
                        If oPage.ListOfSymbol.ContainsKey(strSymbol) Then 'Sym
                            Dim oItem As clsSymbol = oPage.ListOfSymbol(strSymbol)
                            _arrData = Split(strRet, ",", , CompareMethod.Text)
                            ' The text after the first three characters of strRet is split on ";",
                            ' and the number of fields decides what is updated. At least 26 fields
                            ' are needed for the order book state, and at least 28 for the reset
                            ' check at index 27. A strRet shorter than three characters throws
                            ' here and is reported by the outer Catch.
                            Dim strBody As String = strRet.Substring(3, strRet.Length - 3)
                            _arrData = Split(strBody, ";", , CompareMethod.Text)
                            If _arrData.Length >= 26 Then
                                oItem.OrderBookStateCode = oMsg.GetValue(Message.SET_SS.OrderBookStateCode) 'CUR_SESS (ON/PCL/PRC/PAL/PAC/ PRO)
                                ' When order book state support is on and dictDisplayATOATC marks
                                ' this state with ClearPOPC, PO is set to "N/A" and POVol to 0
                                ' before the redraw.
                                If bSupportOrderBookState AndAlso oItem.OrderBookStateCode <> "" AndAlso dictDisplayATOATC.ContainsKey(oItem.OrderBookStateCode) AndAlso dictDisplayATOATC(oItem.OrderBookStateCode).ClearPOPC = True Then
                                    oItem.PO = "N/A"
                                    oItem.POVol = 0
                                End If
                            End If
                            If _arrData.Length >= 28 AndAlso _arrData(27).Trim <> "" Then
                                ' "RESET" at index 27, compared after trimming and upper-casing,
                                ' reloads Ceiling and Floor. It sets Time from field 22 when that
                                ' field is a date, otherwise from the local clock, and then passes
                                ' the item to ClearDRxSessionStat.
                                If _arrData(27).Trim.ToUpper = "RESET" Then
                                    oItem.Ceiling = ChkVal(oMsg.GetValue(Message.SET_SS.Ceil)) 'Ceil
                                    oItem.Floor = ChkVal(oMsg.GetValue(Message.SET_SS.Floor)) 'Floor
                                    If _arrData(22).Trim <> "" AndAlso IsDate(_arrData(22).Trim) Then
                                        oItem.Time = CDate(_arrData(22)).ToString("HH:mm:ss")
                                    Else
                                        oItem.Time = Now.ToString("HH:mm:ss")
                                    End If
                                    ClearDRxSessionStat(oItem)

                                End If
                            End If
                            ' The symbol is redrawn on the active page whether or not any of the
                            ' updates above applied.
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPage) Then
                                oItem.RefreshTextData(Me)
                            End If
                        End If
                    Next


            End Select
        Catch ex As Exception
            ' The report names the declaring type and the method signature, followed by the
            ' exception.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try

    End Sub

End Class
