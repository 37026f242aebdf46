' Applies one parsed broadcast message, held in the shared oMsg, to the on-screen
' three-best-bid/offer panel for a single TFEX series. A Select on the message type code picks the
' fields to read. For most types, the message is used only when o3BBO exists and the symbol
' matches m_SymbolList, o3BBO.Symbol or the panel's underlying ID. Each handled update follows the
' same order: remember the old value, write the new fields into o3BBO, call SetFontColor, repaint
' through o3BBO.RefreshTextMatrix(Me), then flash oGridList cells whose shown value changed. The
' message type is cleared after a normal run, and any exception is logged rather than raised.
Imports System.Web
Imports TorneRel.Libraries.StockGridView
Imports System.Web.Services
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region "WS15 : To Display Broadcast each Data in 3BBO"
    ''' <summary>
    ''' Reads the message from oMsg, not from its argument. Bid/offer depth, block-trade totals,
    ''' last trade, projected open, settlement, underlying prices and market status all land in
    ''' o3BBO. The grid rows and columns flashed here (rows 18–22, column 1 for bids and column 4
    ''' for offers, cell 2,2 for last, cell 6,1 for the underlying) must stay in step with the grid
    ''' layout.
    ''' </summary>
    Private Sub DataInTfex(ByVal Text As String)
        Try
            ' Holds the last price (series or underlying) from before the update, so the branch
            ' can tell whether the shown value changed and flash it.
            Dim curLast As Double
            Dim vSymbol As String
            Dim vBuySell As String
            Dim vLevel As String
            Dim vPrice As String
            Dim vQty As String
            Dim vTime As String
            ' Holds the depth volume from before a 5P update. It is handed to
            ' DisplayFlashActiveVolumeTFEX as the old value to compare against.
            Dim vTmp As String
            Dim strPOTemp As String

            ' Block-trade quantity after conversion from the message string.
            Dim rc As Integer

            ' Each Case is one broadcast message type. Types not listed fall through and only have
            ' MsgType cleared.
            Select Case oMsg.MsgType
                ' *** Block Trade for TFEX
                Case "3G" ' Response
                    ' 3G adds a block-trade quantity to the running BlockTrade total. The symbol
                    ' must match m_SymbolList exactly, with case and spaces counted.
                    vSymbol = oMsg.GetValue(Message.TFEX_3G.SYMBOL)
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If m_SymbolList = vSymbol Then
                                vQty = oMsg.GetValue(Message.TFEX_3G.QUANTITY)
                                If vQty <> "" Then
                                    If IsNumeric(vQty) Then
                                        ' Implicit string-to-Integer conversion. A numeric value
                                        ' too large for Integer throws here and ends up in the
                                        ' outer Catch, so nothing is added.
                                        rc = vQty
                                        ' Adds only when both the total and the quantity are
                                        ' non-negative, e.g. total 10 with quantity 5 gives 15. A
                                        ' negative value on either side leaves the total
                                        ' unchanged, but the panel is still repainted.
                                        If o3BBO.BlockTrade >= 0 Then
                                            If rc >= 0 Then
                                                o3BBO.BlockTrade += rc
                                            End If
                                        End If
                                        ' Colors are reset before the repaint so the redrawn text
                                        ' uses the current color rules.
                                        SetFontColor()
                                        o3BBO.RefreshTextMatrix(Me)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "36" ' Update
                    ' 36 takes a block-trade quantity back out of the running total, using the
                    ' same matching and numeric checks as 3G.
                    vSymbol = oMsg.GetValue(Message.TFEX_36.SYMBOL)
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If m_SymbolList = vSymbol Then
                                vQty = oMsg.GetValue(Message.TFEX_36.QUANTITY)
                                If vQty <> "" Then
                                    If IsNumeric(vQty) Then
                                        rc = vQty
                                        ' Subtracts only when the result cannot go below zero,
                                        ' e.g. total 10 minus 4 gives 6. A quantity of 12 against
                                        ' 10, or any negative value, resets the total to 0.
                                        If o3BBO.BlockTrade >= 0 AndAlso o3BBO.BlockTrade >= rc AndAlso rc >= 0 Then
                                            o3BBO.BlockTrade -= rc
                                        Else
                                            o3BBO.BlockTrade = 0
                                        End If
                                        SetFontColor()
                                        o3BBO.RefreshTextMatrix(Me)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "5P" ' *** TFEX Graph
                    ' 5P carries one depth level by position: field 0 symbol, 1 side (B or S), 2
                    ' level, 3 price, 4 volume.
                    vSymbol = oMsg.GetValue(0)
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            ' Unlike most branches, this one matches against o3BBO.Symbol with
                            ' both sides trimmed and upper-cased, so case and padding differences
                            ' still match.
                            If vSymbol.Trim.ToUpper = o3BBO.Symbol.Trim.ToUpper Then
                                vBuySell = oMsg.GetValue(1)
                                vLevel = ChkVal(oMsg.GetValue(2))
                                vPrice = ChkVal(oMsg.GetValue(3))
                                vQty = ChkVal(oMsg.GetValue(4))
                                vTmp = ""
                                With o3BBO
                                    If vBuySell = "B" Then
                                        ' CInt throws on a non-numeric level, and the outer Catch
                                        ' then skips the whole update. A numeric level outside 1–5
                                        ' changes no field, yet the graph, colors, repaint and
                                        ' flash below still run.
                                        Select Case CInt(vLevel)
                                            Case 1
                                                ' The old volume is captured before it is
                                                ' overwritten so the flash logic can compare old
                                                ' with new.
                                                vTmp = .BidVol1
                                                ' Only level 1 goes through CompareATOATC, and it is
                                                ' given the new volume. Levels 2–5 store the price
                                                ' as received.
                                                .Bid1 = CompareATOATC(vPrice, vQty)
                                                .BidVol1 = vQty
                                            Case 2
                                                vTmp = .BidVol2
                                                .Bid2 = vPrice
                                                .BidVol2 = vQty
                                            Case 3
                                                vTmp = .BidVol3
                                                .Bid3 = vPrice
                                                .BidVol3 = vQty
                                            Case 4
                                                vTmp = .BidVol4
                                                .Bid4 = vPrice
                                                .BidVol4 = vQty
                                            Case 5
                                                vTmp = .BidVol5
                                                .Bid5 = vPrice
                                                .BidVol5 = vQty
                                        End Select
                                    ElseIf vBuySell = "S" Then
                                        ' The offer side mirrors the bid side level for level,
                                        ' with Off/OffVol in place of Bid/BidVol.
                                        Select Case CInt(vLevel)
                                            Case 1
                                                vTmp = .OffVol1
                                                .Off1 = CompareATOATC(vPrice, vQty)
                                                .OffVol1 = vQty
                                            Case 2
                                                vTmp = .OffVol2
                                                .Off2 = vPrice
                                                .OffVol2 = vQty
                                            Case 3
                                                vTmp = .OffVol3
                                                .Off3 = vPrice
                                                .OffVol3 = vQty
                                            Case 4
                                                vTmp = .OffVol4
                                                .Off4 = vPrice
                                                .OffVol4 = vQty
                                            Case 5
                                                vTmp = .OffVol5
                                                .Off5 = vPrice
                                                .OffVol5 = vQty
                                        End Select
                                    End If

                                    ' The volume graph is recomputed after the depth change so it
                                    ' reflects the new volumes before the repaint.
                                    CalculatePBidOffVolGraph()
                                    SetFontColor()
                                    If Not o3BBO Is Nothing Then
                                        o3BBO.RefreshTextMatrix(Me)
                                    End If

                                    ' When the side was neither B nor S, vTmp is still the empty
                                    ' string it was given, and it passes through ChkVal before the
                                    ' flash call.
                                    vTmp = ChkVal(vTmp)
                                    DisplayFlashActiveVolumeTFEX(CInt(vLevel), vBuySell, vQty, vTmp)

                                End With ' .End With

                            End If ' .vSymbol
                        End If ' .o3BBO.Symbol
                    End If
                Case "3P"
                    ' 3P is a full snapshot of one side's five levels. The side field decides
                    ' whether offers (S) or bids (B) are replaced.
                    vSymbol = oMsg.GetValue(Message.TFEX_3P.SYMBOL)
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If m_SymbolList = vSymbol Then
                                If oMsg.GetValue(Message.TFEX_3P.SIDE) = "S" Then
                                    With o3BBO
                                        ' The previous five offer volumes go into the shared
                                        ' oldOffVolTFEX fields so the flash checks below can spot
                                        ' which levels changed.
                                        oldOffVolTFEX1 = .OffVol1
                                        oldOffVolTFEX2 = .OffVol2
                                        oldOffVolTFEX3 = .OffVol3
                                        oldOffVolTFEX4 = .OffVol4
                                        oldOffVolTFEX5 = .OffVol5

                                        ' Volumes are written before prices because the level-1
                                        ' price below passes the new .OffVol1 to CompareATOATC.
                                        ' Swapping the order would feed it the previous volume.
                                        .OffVol1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL1))
                                        .OffVol2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL2))
                                        .OffVol3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL3))

                                        vTime = oMsg.GetValue(Message.TFEX_3P.TIME)
                                        ' A parseable time has today's date in yyyy-MM-dd form and
                                        ' a space put in front of it, and is kept as the server
                                        ' time. An unparseable time leaves strTimeOfServer
                                        ' unchanged.
                                        If IsDate(vTime) Then
                                            vTime = Now.ToString("yyyy-MM-dd") & " " & vTime
                                            strTimeOfServer = vTime
                                        End If

                                        .Off1 = CompareATOATC(ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE1)), .OffVol1)
                                        .Off2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE2))
                                        .Off3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE3))
                                        ' Levels 4 and 5 are read inside their own Try with an
                                        ' empty Catch. A failure there keeps levels 1–3 applied,
                                        ' and leaves any of volume 4, volume 5, price 4 and price
                                        ' 5 not yet reached at their earlier values.
                                        Try
                                            .OffVol4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL4))
                                            .OffVol5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL5))
                                            .Off4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE4))
                                            .Off5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE5))
                                        Catch ex As Exception

                                        End Try

                                    End With

                                    CalculatePBidOffVolGraph()
                                    SetFontColor()
                                    If Not o3BBO Is Nothing Then
                                        o3BBO.RefreshTextMatrix(Me)
                                    End If

                                    ' Parameter gates how many levels may flash: with 3, only
                                    ' levels 1–3 are checked. Grid rows 18–22 hold levels 1–5, and
                                    ' column 4 holds offer volume.
                                    If Parameter >= 1 Then
                                        ' Old and new volumes are compared as whole-number
                                        ' strings. Old 1200.4 and new 1200.3 both show as 1,200
                                        ' and do not flash, while 1200 to 1250 does. CDbl throws
                                        ' if either volume is not numeric, and that is caught by
                                        ' the outer Catch.
                                        If CDbl(o3BBO.OffVol1).ToString("#,##0") <> CDbl(oldOffVolTFEX1).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX1, o3BBO.OffVol1)
                                                oGridList.FlashActiveBidOffVol(18, 4, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 2 Then
                                        If CDbl(o3BBO.OffVol2).ToString("#,##0") <> CDbl(oldOffVolTFEX2).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX2, o3BBO.OffVol2)
                                                oGridList.FlashActiveBidOffVol(19, 4, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 3 Then
                                        If CDbl(o3BBO.OffVol3).ToString("#,##0") <> CDbl(oldOffVolTFEX3).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX3, o3BBO.OffVol3)
                                                oGridList.FlashActiveBidOffVol(20, 4, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 4 Then
                                        If CDbl(o3BBO.OffVol4).ToString("#,##0") <> CDbl(oldOffVolTFEX4).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX4, o3BBO.OffVol4)
                                                oGridList.FlashActiveBidOffVol(21, 4, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 5 Then
                                        If CDbl(o3BBO.OffVol5).ToString("#,##0") <> CDbl(oldOffVolTFEX5).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX5, o3BBO.OffVol5)
                                                oGridList.FlashActiveBidOffVol(22, 4, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If

                                ElseIf oMsg.GetValue(Message.TFEX_3P.SIDE) = "B" Then

                                    With o3BBO
                                        ' The bid branch mirrors the offer branch exactly,
                                        ' including the volume-before-price order for level 1 and
                                        ' the separate Try around levels 4 and 5.
                                        oldBidVolTFEX1 = .BidVol1
                                        oldBidVolTFEX2 = .BidVol2
                                        oldBidVolTFEX3 = .BidVol3
                                        oldBidVolTFEX4 = .BidVol4
                                        oldBidVolTFEX5 = .BidVol5

                                        .BidVol1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL1))
                                        .BidVol2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL2))
                                        .BidVol3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL3))

                                        vTime = oMsg.GetValue(Message.TFEX_3P.TIME)
                                        If IsDate(vTime) Then
                                            vTime = Now.ToString("yyyy-MM-dd") & " " & vTime
                                            strTimeOfServer = vTime
                                        End If

                                        .Bid1 = CompareATOATC(ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE1)), .BidVol1)
                                        .Bid2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE2))
                                        .Bid3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE3))
                                        Try
                                            .BidVol4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL4))
                                            .BidVol5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.VOL5))
                                            .Bid4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE4))
                                            .Bid5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.PRICE5))
                                        Catch ex As Exception

                                        End Try
                                    End With

                                    CalculatePBidOffVolGraph()
                                    SetFontColor()
                                    If Not o3BBO Is Nothing Then
                                        o3BBO.RefreshTextMatrix(Me)
                                    End If

                                    ' Bid volume flashes use the same rows 18–22 but column 1.
                                    If Parameter >= 1 Then
                                        If CDbl(o3BBO.BidVol1).ToString("#,##0") <> CDbl(oldBidVolTFEX1).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX1, o3BBO.BidVol1)
                                                oGridList.FlashActiveBidOffVol(18, 1, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 2 Then
                                        If CDbl(o3BBO.BidVol2).ToString("#,##0") <> CDbl(oldBidVolTFEX2).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX2, o3BBO.BidVol2)
                                                oGridList.FlashActiveBidOffVol(19, 1, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 3 Then
                                        If CDbl(o3BBO.BidVol3).ToString("#,##0") <> CDbl(oldBidVolTFEX3).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX3, o3BBO.BidVol3)
                                                oGridList.FlashActiveBidOffVol(20, 1, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 4 Then
                                        If CDbl(o3BBO.BidVol4).ToString("#,##0") <> CDbl(oldBidVolTFEX4).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX4, o3BBO.BidVol4)
                                                oGridList.FlashActiveBidOffVol(21, 1, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 5 Then
                                        If CDbl(o3BBO.BidVol5).ToString("#,##0") <> CDbl(oldBidVolTFEX5).ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX5, o3BBO.BidVol5)
                                                oGridList.FlashActiveBidOffVol(22, 1, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "3S"
                    ' 3S is a trade/summary update for the series: last, change, time, accumulated
                    ' value and volume, high/low/open, limits and buy/sell volume.
                    vSymbol = oMsg.GetValue(Message.TFEX_3S.SYMBOL)
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If vSymbol = m_SymbolList Then

                                With o3BBO
                                    ' The old last price is kept so the cell at 2,2 flashes only
                                    ' when the two-decimal display actually changes.
                                    curLast = .Last
                                    .Last = ChkVal(oMsg.GetValue(Message.TFEX_3S.LAST))
                                    .Chg = ChkVal(oMsg.GetValue(Message.TFEX_3S.CHG))
                                    .Time = oMsg.GetValue(Message.TFEX_3S.TIME)
                                    .AccVal = ChkVal(oMsg.GetValue(Message.TFEX_3S.VALUE))
                                    .AccVol = ChkVal(oMsg.GetValue(Message.TFEX_3S.VOLUME))
                                    ' *** New Add 7 Field 
                                    .High = ChkVal(oMsg.GetValue(Message.TFEX_3S.HI))
                                    .Low = ChkVal(oMsg.GetValue(Message.TFEX_3S.LOW))
                                    .Open = ChkVal(oMsg.GetValue(Message.TFEX_3S.OPEN))
                                    ' Ceiling and floor are taken from the second-to-last and last
                                    ' fields by position, whatever the message's length.
                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1))
                                    ' Deals goes up by one for every matching 3S message, so it
                                    ' counts trade updates received rather than reading a count
                                    ' from the message.
                                    .Deals += 1
                                    ' *** New Add TFEX Field

                                    If IsDate(.Time) Then
                                        ' A parseable time is reduced to HH:mm:ss for display. An
                                        ' unparseable one is kept as sent.
                                        .Time = Format(CDate(.Time), "HH:mm:ss")
                                    End If
                                    ' Messages with more than 21 fields carry the average
                                    ' directly. Otherwise it is derived as AccVal / Multiplier /
                                    ' AccVol, e.g. 2,000,000 / 200 / 50 = 200. With any of the
                                    ' three at zero, the average is 0, which avoids a division by
                                    ' zero.
                                    If oMsg.GetFieldCount > 21 Then
                                        .Avg = ChkVal(oMsg.GetValue(Message.TFEX_3S.AVG))
                                    ElseIf .AccVol <> 0 AndAlso .AccVal <> 0 AndAlso .Multiplier <> 0 Then
                                        .Avg = .AccVal / .Multiplier / .AccVol
                                    Else
                                        .Avg = 0
                                    End If

                                    .BuyVol = ChkVal(oMsg.GetValue(Message.TFEX_3S.BUYVOL))
                                    .SellVol = ChkVal(oMsg.GetValue(Message.TFEX_3S.SELLVOL))

                                    If .BuyVol <> 0 AndAlso .AccVol <> 0 Then
                                        ' Buy share of volume as a percentage, e.g. BuyVol 30 of
                                        ' AccVol 120 gives 25.
                                        .PBuyVol = (.BuyVol / .AccVol) * 100
                                    Else
                                        .PBuyVol = 0
                                    End If

                                    ' The bare .AccVol is tested as a Boolean, which is true when
                                    ' it is nonzero, so this guards the division the same way the
                                    ' buy side does.
                                    If .SellVol <> 0 AndAlso .AccVol Then
                                        .PSellVol = (.SellVol / .AccVol) * 100
                                    Else
                                        .PSellVol = 0
                                    End If

                                    ' Percent change is Chg*100/PriorSettle, e.g. Chg 5 on
                                    ' PriorSettle 1000 gives 0.5. When there is no positive prior
                                    ' settle, or no change, both Chg and PChg are forced to 0,
                                    ' even if the message carried a nonzero change.
                                    If ChkVal(.PriorSettle) > 0 AndAlso ChkVal(.Chg) <> 0 Then
                                        .PChg = ChkVal(.Chg) * 100 / ChkVal(.PriorSettle)
                                    Else
                                        .Chg = 0
                                        .PChg = 0
                                    End If

                                End With

                                SetFontColor()
                                If Not o3BBO Is Nothing Then
                                    o3BBO.RefreshTextMatrix(Me)
                                End If
                                ' Compared to two decimals after the repaint, so a change smaller
                                ' than 0.005 does not flash the last-price cell.
                                If CDbl(o3BBO.Last).ToString("#,##0.00") <> curLast.ToString("#,##0.00") Then
                                    If Flash Then
                                        oGridList.FlashActive(2, 2)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "3H"
                    ' 3H carries the projected open (PO). strPOTemp falls back to N/A unless a
                    ' positive PO is shown.
                    strPOTemp = "N/A"
                    vTime = oMsg.GetValue(Message.TFEX_3H.TIME)
                    ' The time is normalized to HH:mm:ss with today's date in front, then stored
                    ' as both the server time and MaxPoTimeStamp. This happens before the symbol
                    ' check, so it applies for any symbol.
                    If IsDate(vTime) Then
                        vTime = Now.ToString("yyyy-MM-dd") & " " & CDate(vTime).ToString("HH:mm:ss")
                        strTimeOfServer = vTime
                        MaxPoTimeStamp = vTime
                    End If
                    vSymbol = oMsg.GetValue(Message.TFEX_3H.SYMBOL)
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If vSymbol = m_SymbolList Then
                                With o3BBO
                                    .PO = oMsg.GetValue(Message.TFEX_3H.POFIELD)
                                    .PO = ChkVal(.PO)
                                    ' The underline on the PO cell at 8,1 is cleared once a
                                    ' matching PO arrives. POTime takes vTime even when it could
                                    ' not be parsed.
                                    oGridList.TextUnderlineMatrix(8, 1) = False
                                    o3BBO.POTime = vTime
                                End With
                            End If
                        End If
                    End If
                    ' When dictDisplayMP is empty, the PO time and PO display settings are
                    ' refreshed.
                    If dictDisplayMP.Count <= 0 Then
                        SetActivePOTime(False)
                        SetDisplayPOPC()
                    End If

                    ' The PO rows 7 and 8 are recolored with m_PoColor for every 3H message,
                    ' matched or not.
                    RefreshFontColor(7, 1, m_PoColor)
                    RefreshFontColor(8, 1, m_PoColor)

                    ' This block has no symbol check. It formats whatever PO o3BBO currently
                    ' holds, and writes nothing when PO is empty.
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If Not o3BBO.PO = "" Then
                                Dim formatD As String = "#,##0.00"
                                Try
                                    ' Precision follows the last price shown in cell 2,2:
                                    ' "1,234.56789" has 5 decimals, so the PO gets 4, while
                                    ' "1,234.50" keeps 2. With no decimal point, indexing part 1
                                    ' throws, the exception is swallowed, and the two-decimal
                                    ' format stays.
                                    If oGridList.TextMatrix(2, 2).Split(".")(1).Length > 3 Then
                                        formatD = "#,##0.0000"
                                    Else
                                        formatD = "#,##0.00"
                                    End If
                                Catch ex As Exception

                                End Try

                                ' Only a numeric, positive PO is shown. Zero, negative or
                                ' non-numeric values display as N/A.
                                If IsNumeric(o3BBO.PO) AndAlso CDbl(o3BBO.PO) > 0 Then
                                    strPOTemp = Format(CDbl(o3BBO.PO), formatD)
                                Else
                                    strPOTemp = "N/A"
                                End If
                                RefreshTextMatrix(8, 1, strPOTemp)
                            End If
                        End If
                    End If

                Case "3N"
                    ' 3N carries settlement price and open interest, and optionally price limits
                    ' and a spec type.
                    vSymbol = oMsg.GetValue(Message.TFEX_3N.SYMBOL)

                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If vSymbol = m_SymbolList Then
                                With o3BBO
                                    .Settle = ChkVal(oMsg.GetValue(Message.TFEX_3N.SETTLE))
                                    .OpenInt = ChkVal(oMsg.GetValue(Message.TFEX_3N.OPENINT))
                                    ' In messages with more than 17 fields, the settle is kept
                                    ' only for spec types SM and FS and is zeroed for any other
                                    ' type. Shorter messages keep it as sent.
                                    If oMsg.GetFieldCount > 17 Then
                                        If oMsg.GetValue(Message.TFEX_3N.SPECTYPE).Trim <> "SM" AndAlso oMsg.GetValue(Message.TFEX_3N.SPECTYPE).Trim <> "FS" Then
                                            .Settle = 0
                                        End If
                                    End If
                                    ' Ceiling and floor are present only in messages with more
                                    ' than 15 fields. Shorter messages keep the existing limits.
                                    If oMsg.GetFieldCount > 15 Then
                                        .Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3N.CEILING))
                                        .Floor = ChkVal(oMsg.GetValue(Message.TFEX_3N.FLOOR))
                                    End If
                                    ' Change is recomputed from settle only when there is a
                                    ' nonzero settle and traded volume. Otherwise Chg and PChg
                                    ' keep the values set by the last 3S.
                                    If CDbl(.Settle) <> 0 AndAlso .AccVol > 0 Then
                                        If ChkVal(.PriorSettle) > 0 Then
                                            ' Change against prior settle, e.g. Settle 1010 with
                                            ' PriorSettle 1000 gives Chg 10 and PChg 1.
                                            .Chg = .Settle - ChkVal(.PriorSettle)

                                            If ChkVal(.Chg) <> 0 AndAlso ChkVal(.PriorSettle) > 0 Then
                                                .PChg = ChkVal(.Chg) * 100 / ChkVal(.PriorSettle)
                                            Else
                                                .Chg = 0
                                                .PChg = 0
                                            End If
                                        Else
                                            .Chg = 0
                                            .PChg = 0

                                        End If
                                    End If
                                End With
                                SetFontColor()
                                If Not o3BBO Is Nothing Then
                                    o3BBO.RefreshTextMatrix(Me)
                                End If
                            End If
                        End If
                    End If
                ' LE updates the underlying shown beside the series. The symbol is matched against
                ' DisplayUnderLyingID with both sides trimmed and upper-cased.
                Case "LE"
                    '3BBO For SET-BID/OFFER with HIGH-LOW
                    vSymbol = oMsg.GetValue(Message.SET_LE.SYMBOL) ' 0
                    If Not o3BBO Is Nothing Then
                        If Trim(o3BBO.DisplayUnderLyingID.ToUpper) = Trim(vSymbol.ToUpper) Then
                            ' Needs a series to be loaded, and skips an underlying of GOLDPRICE.
                            ' The COMMOD branch below also matches on DisplayUnderLyingID.
                            If m_SymbolList <> "" AndAlso o3BBO.DisplayUnderLyingID.ToUpper <> "GOLDPRICE" Then
                                With o3BBO
                                    curLast = .UnderLyingLast
                                    .UnderLyingLast = oMsg.GetValue(Message.SET_LE.LAST)
                                    .UnderLyingPChg = oMsg.GetValue(Message.SET_LE.PCHG)
                                    .UnderLyingPrev = oMsg.GetValue(Message.SET_LE.PRIOR) ' 9
                                    ' Underlying ceiling and floor come from the third-to-last and
                                    ' second-to-last fields by position.
                                    .UnderLyingCeiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                    .UnderLyingFloor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                End With
                                SetFontColor()
                                o3BBO.RefreshTextMatrix(Me)
                                If Flash Then
                                    ' The underlying cell at 6,1 flashes only when the last price
                                    ' differs at two decimals.
                                    If Format(curLast, "#,##0.00") <> Format(CDbl(o3BBO.UnderLyingLast), "#,##0.00") Then
                                        oGridList.FlashActive(6, 1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "IS"
                    ' IS is an index message. It applies only when the panel's underlying is
                    ' SET50, and only for instrument A with indices code 95.
                    vSymbol = "SET50"
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If Trim(o3BBO.DisplayUnderLyingID.ToUpper) = vSymbol Then
                                If oMsg.GetValue(Message.SET_IS.INSTRUMENT) = "A" Then
                                    If oMsg.GetValue(Message.SET_IS.INDICES_CODE) = "95" Then
                                        With o3BBO
                                            curLast = .UnderLyingLast
                                            .UnderLyingLast = oMsg.GetValue(Message.SET_IS.LAST)
                                            .UnderLyingPChg = oMsg.GetValue(Message.SET_IS.PCHG)
                                            ' The index prior close is derived as last minus
                                            ' change, e.g. last 950.50 and change 5.50 give
                                            ' 945.00. The index message supplies no limits, so
                                            ' ceiling and floor are set to 0.
                                            .UnderLyingPrev = ChkVal(oMsg.GetValue(Message.SET_IS.LAST)) - ChkVal(oMsg.GetValue(Message.SET_IS.CHG))
                                            .UnderLyingCeiling = 0
                                            .UnderLyingFloor = 0
                                        End With
                                        SetFontColor()
                                        o3BBO.RefreshTextMatrix(Me)
                                        If Flash Then
                                            If Format(curLast, "#,##0.00") <> Format(CDbl(o3BBO.UnderLyingLast), "#,##0.00") Then
                                                oGridList.FlashActive(6, 1)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "COMMOD"
                    ' *** Add For 3BBO Commodity Spot
                    vSymbol = oMsg.GetValue(Message.FOREIGN_COMMOD.SYMBOL)
                    ' COMMOD updates a commodity underlying. Unlike LE, it matches
                    ' DisplayUnderLyingID exactly, with case and spaces counted, and it clears
                    ' ceiling and floor to 0.
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If o3BBO.DisplayUnderLyingID = vSymbol Then
                                With o3BBO
                                    curLast = .UnderLyingLast
                                    .UnderLyingLast = oMsg.GetValue(Message.FOREIGN_COMMOD.LAST)
                                    .UnderLyingPChg = oMsg.GetValue(Message.FOREIGN_COMMOD.PCHG)
                                    .UnderLyingPrev = oMsg.GetValue(Message.FOREIGN_COMMOD.PRIOR)
                                    .UnderLyingCeiling = 0
                                    .UnderLyingFloor = 0
                                End With
                                SetFontColor()
                                o3BBO.RefreshTextMatrix(Me)
                                If Flash Then
                                    If Format(curLast, "#,##0.00") <> Format(CDbl(o3BBO.UnderLyingLast), "#,##0.00") Then
                                        oGridList.FlashActive(6, 1)
                                    End If
                                End If
                            End If
                        End If
                    End If

#Region "TfexGrid"
                Case "3X"
                    ' 3X sets the market status and price limits for the series, then raises
                    ' TextFormChange so the hosting form can show the new status.
                    vSymbol = oMsg.GetValue(Message.TFEX_3X.SYMBOL)
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If vSymbol = m_SymbolList Then
                                o3BBO.StatusTfex = oMsg.GetValue(Message.TFEX_3X.MARKETSTATUS)
                                o3BBO.Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3X.CEILING))
                                o3BBO.Floor = ChkVal(oMsg.GetValue(Message.TFEX_3X.FLOOR))
                                RaiseEvent TextFormChange(m_SymbolList, "TFEX", o3BBO.StatusTfex)
                                SetFontColor()
                                If Not o3BBO Is Nothing Then
                                    o3BBO.RefreshTextMatrix(Me)
                                End If
                            End If
                        End If
                    End If
                Case "3M"
                    ' 3M changes only the market status and raises the same event. It does not
                    ' recolor or repaint the grid.
                    vSymbol = oMsg.GetValue(Message.TFEX_3M.SYMBOL)
                    If Not o3BBO Is Nothing Then
                        If Not o3BBO.Symbol = "" Then
                            If vSymbol = m_SymbolList Then
                                o3BBO.StatusTfex = oMsg.GetValue(Message.TFEX_3M.MARKETSTATUS)
                                RaiseEvent TextFormChange(m_SymbolList, "TFEX", o3BBO.StatusTfex)
                            End If
                        End If
                    End If
#End Region
            End Select
            ' Clearing the type marks the message as handled. If an exception is thrown earlier,
            ' this line is skipped and MsgType keeps its value.
            oMsg.MsgType = ""
        Catch ex As Exception
            ' *** Log by WS15
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub
#End Region
End Class
