' Applies one incoming market-data message, already parsed into the shared oMsg field, to the
' three-best-bid/offer display of a UserControl. DataInTfex picks a branch by oMsg.MsgType and,
' when the message's symbol matches the one shown, writes prices, volumes, statistics or status
' into the o3BBO object. Most branches then call SetFontColor before o3BBO.RefreshTextMatrix(Me),
' so colours are set before the grid is redrawn. Several branches save a value before overwriting
' it, then compare it with the new value to decide whether oGridList flashes a cell. Errors are
' reported through the SendErrorMsg event rather than thrown.
Imports TorneRel.Libraries.BroadcastMsg
Imports Newtonsoft.Json

Partial Public Class wcThreeBBO
    Inherits UserControl

    ''' <summary>
    ''' Reads everything from oMsg, so the caller must load the current message there first. Most
    ''' branches do nothing when o3BBO is Nothing, its Symbol is empty or the message symbol
    ''' differs. The 3H branch still updates server time and PO colouring for any symbol.
    ''' </summary>
    Private Sub DataInTfex(ByVal Text As String)
        ' Any failure inside a branch lands in the Catch at the end. That includes CInt/CDbl on a
        ' non-numeric field or a missing field index. Fields assigned before the failure keep
        ' their new values, and the MsgType reset after the Select is skipped.
        Try
            Dim OldLast As Double
            Dim symbol As String
            Dim stSymbol As String
            Dim loc As Integer
            Dim NumPo As String
            Dim ArrStr As String
            Dim ArrStr3 As String
            Dim oldVol As String
            Dim PBidOff As String
            Dim sTime As String
            Dim StrTime As String
            Dim StrPO As String
            Dim Digit As String

            ' A message type not listed here changes nothing and only has its MsgType cleared
            ' afterwards.
            Select Case oMsg.MsgType
                Case "3G"
                    '3G|<SYMBOL>|<BLOCKTRADETYPE>|<VOLUME>|<PRICE>|<DEALNO>|<DEALSIDE>|<DEALTIME>|<STATUS>
                    '3G|TFC5609F|K|1000|60.00|1101|N|2013-05-27 15:20:30|N
                    symbol = oMsg.GetValue(Message.TFEX_3G.Symbol)
                    ' All three guards must pass before the block-trade total is touched. The
                    ' symbol match against m_SymbolList is an exact, case-sensitive string
                    ' comparison.
                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If m_SymbolList = symbol Then
                                ' The volume field is held in stSymbol and only converted once it
                                ' has been checked as numeric.
                                stSymbol = oMsg.GetValue(Message.TFEX_3G.vol)

                                ' The IsNumeric check keeps CInt from throwing on an empty or text
                                ' volume. A decimal such as 1000.6 passes and is rounded by CInt
                                ' to 1001.
                                If stSymbol <> "" AndAlso IsNumeric(stSymbol) Then
                                    loc = CInt(stSymbol)
                                    ' The total only grows when both the stored total and the new
                                    ' volume are non-negative. For example, 2000 plus 1000 gives
                                    ' 3000, while a volume of -5 is ignored. The grid is
                                    ' recoloured and redrawn either way.
                                    If o3BBO.BlockTrade >= 0 AndAlso loc >= 0 Then
                                        o3BBO.BlockTrade += loc
                                    End If
                                    SetFontColor()
                                    o3BBO.RefreshTextMatrix(Me)
                                End If
                            End If
                        End If
                    End If

                ' Mirrors 3G but subtracts the deal's volume from the running block-trade total.
                Case "36"
                    '36|<SYMBOL>|<BLOCKTRADETYPE>|<VOLUME>|<PRICE>|<DEALNO>|<DEALSIDE>|<DEALTIME>|<STATUS>|<CHANGETYPE>
                    '36|TFC5609F|K|1000|60.00|1101|N|2013-05-27 15:20:30|C
                    symbol = oMsg.GetValue(Message.TFEX_36.Symbol)
                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If m_SymbolList = symbol Then
                                stSymbol = oMsg.GetValue(Message.TFEX_36.vol)
                                If stSymbol <> "" AndAlso IsNumeric(stSymbol) Then
                                    loc = CInt(stSymbol)
                                    ' Subtracts only when the result cannot go below zero. For
                                    ' example, a total of 3000 minus 1000 leaves 2000. A total of
                                    ' 500 minus 1000, or any negative volume, resets the total to
                                    ' 0.
                                    If o3BBO.BlockTrade >= 0 AndAlso o3BBO.BlockTrade >= loc AndAlso loc >= 0 Then
                                        o3BBO.BlockTrade -= loc
                                    Else
                                        o3BBO.BlockTrade = 0
                                    End If

                                    SetFontColor()
                                    o3BBO.RefreshTextMatrix(Me)
                                End If
                            End If
                        End If
                    End If


                ' Updates one price level of one side. Unlike the other TFEX branches, fields are
                ' read by position, and the symbol is matched against o3BBO.Symbol after trimming
                ' and upper-casing both.
                Case "5P"

                    '5P|<SYMBOL>|<TYPE>|<NO>|<PRICE>|<VOLUME>|<UPDATETIME>
                    '5P|TFFX1303Z|B|1|32.65|3329|09:59:01
                    symbol = oMsg.GetValue(0)
                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If symbol.Trim.ToUpper = o3BBO.Symbol.Trim.ToUpper Then
                                ArrStr = oMsg.GetValue(1)
                                ' Positions after the symbol are side (B/S), level, price and
                                ' volume. In the sample, ArrStr is "B", ArrStr3 is 1, NumPo is
                                ' 32.65 and oldVol is 3329.
                                ArrStr3 = ChkVal(oMsg.GetValue(2))
                                NumPo = ChkVal(oMsg.GetValue(3))
                                oldVol = ChkVal(oMsg.GetValue(4))
                                ' PBidOff is cleared so that a side other than B/S, or a level
                                ' outside 1 to 5, leaves it empty. It then goes through ChkVal
                                ' before the CDbl in the flash call below.
                                PBidOff = ""

                                With o3BBO

                                    ' For the sample message, PBidOff takes the current BidVol1,
                                    ' Bid1 is built from 32.65 and 3329, and BidVol1 becomes 3329.
                                    If ArrStr = "B" Then
                                        ' CInt throws on a non-numeric level, which ends the
                                        ' message in the outer Catch. A numeric level outside 1 to
                                        ' 5 matches no Case and changes no field.
                                        Select Case CInt(ArrStr3)
                                            Case 1
                                                PBidOff = .BidVol1
                                                ' Only level 1 passes its price through
                                                ' CompareATOATC together with the new volume, as in
                                                ' the 3P branch. Deeper levels take the price field
                                                ' directly.
                                                .Bid1 = CompareATOATC(NumPo, oldVol)
                                                .BidVol1 = oldVol
                                            Case 2
                                                PBidOff = .BidVol2
                                                .Bid2 = NumPo
                                                .BidVol2 = oldVol
                                            Case 3
                                                PBidOff = .BidVol3
                                                .Bid3 = NumPo
                                                .BidVol3 = oldVol
                                            Case 4
                                                PBidOff = .BidVol4
                                                .Bid4 = CDbl(NumPo)
                                                .BidVol4 = oldVol
                                            Case 5
                                                PBidOff = .BidVol5
                                                .Bid5 = CDbl(NumPo)
                                                .BidVol5 = oldVol
                                        End Select
                                    End If


                                    ' The offer side mirrors the bid branch exactly, using the Off
                                    ' and OffVol fields. The previous volume is again kept in
                                    ' PBidOff.
                                    If ArrStr = "S" Then
                                        Select Case CInt(ArrStr3)
                                            Case 1
                                                PBidOff = .OffVol1
                                                .Off1 = CompareATOATC(NumPo, oldVol)
                                                .OffVol1 = oldVol
                                            Case 2
                                                PBidOff = .OffVol2
                                                .Off2 = NumPo
                                                .OffVol2 = oldVol
                                            Case 3
                                                PBidOff = .OffVol3
                                                .Off3 = NumPo
                                                .OffVol3 = oldVol
                                            Case 4
                                                PBidOff = .OffVol4
                                                .Off4 = CDbl(NumPo)
                                                .OffVol4 = oldVol
                                            Case 5
                                                PBidOff = .OffVol5
                                                .Off5 = CDbl(NumPo)
                                                .OffVol5 = oldVol
                                        End Select
                                    End If

                                End With


                                ' The graph, colours and grid are refreshed only after the level
                                ' has been written, so they reflect the new volume.
                                CalculatePBidOffVolGraph()
                                SetFontColor()
                                If o3BBO IsNot Nothing Then
                                    o3BBO.RefreshTextMatrix(Me)
                                End If

                                PBidOff = ChkVal(PBidOff)

                                ' Passes the level, the side, the new volume and the volume held
                                ' before the update. For example, level 1 bid going from 3000 to
                                ' 3329 sends 3329 and 3000.
                                Call DisplayFlashActiveVolumeTFEX(CInt(ArrStr3), ArrStr, CDbl(oldVol), CDbl(PBidOff))
                            End If
                        End If

                    End If

                ' Replaces a whole side of the book in one message. Levels 1 to 3 are required,
                ' and levels 4 to 5 are read only if present.
                Case "3P"

                    '3P|<SYMBOL>|<TYPE>|<VOLUME>|<PRICE>|<VOLUME>|<PRICE>|<VOLUME>|<TIME OPEN 3 BIDS> 
                    '3P|TFC5609F|S|356|60.00|543|60.25|867|60.50|162816

                    symbol = oMsg.GetValue(Message.TFEX_3P.Symbol)
                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If m_SymbolList = symbol Then
                                ' "S" updates the offer side and "B" the bid side. Any other value
                                ' leaves the book untouched.
                                If oMsg.GetValue(Message.TFEX_3P.OfferBid) = "S" Then
                                    With o3BBO
                                        ' The five current volumes must be copied into the
                                        ' class-level oldOffVolTFEX fields before being
                                        ' overwritten. The flash checks after the refresh compare
                                        ' them with the new values.
                                        oldOffVolTFEX1 = .OffVol1
                                        oldOffVolTFEX2 = .OffVol2
                                        oldOffVolTFEX3 = .OffVol3
                                        oldOffVolTFEX4 = .OffVol4
                                        oldOffVolTFEX5 = .OffVol5
                                        .OffVol1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol1))
                                        .OffVol2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol2))
                                        .OffVol3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol3))
                                        sTime = oMsg.GetValue(Message.TFEX_3P.Time)

                                        ' A time that parses is prefixed with today's local date
                                        ' before being stored in strTimeOfServer. For example,
                                        ' 10:15:30 becomes the current date, a space and 10:15:30.
                                        ' An unparseable time leaves strTimeOfServer unchanged.
                                        If IsDate(sTime) Then
                                            sTime = Now.ToString("yyyy-MM-dd") & " " & sTime
                                            strTimeOfServer = sTime
                                        End If

                                        ' OffVol1 is assigned above before this line, so
                                        ' CompareATOATC receives the new level-1 volume, not the
                                        ' previous one.
                                        .Off1 = CompareATOATC(ChkVal(oMsg.GetValue(Message.TFEX_3P.Price1)), .OffVol1)
                                        .Off2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.price2))
                                        .Off3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.price3))

                                        ' Any exception while reading levels 4 and 5 is swallowed,
                                        ' so a message with only three levels still refreshes
                                        ' levels 1 to 3. Assignments made before the failing one
                                        ' stay in place, and later ones keep their old values.
                                        Try
                                            .OffVol4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol4))
                                            .OffVol5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol5))
                                            .Off4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Price4))
                                            .Off5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.price5))
                                        Catch ex As Exception

                                        End Try

                                    End With

                                    CalculatePBidOffVolGraph()
                                    SetFontColor()
                                    If o3BBO IsNot Nothing Then
                                        o3BBO.RefreshTextMatrix(Me)
                                    End If


                                    ' Parameter sets how many levels are checked, so Parameter 3
                                    ' checks levels 1 to 3 only. Volumes are compared as "#,##0"
                                    ' text, so 1000.4 against 1000 (both "1,000") does not flash.
                                    If Parameter >= 1 Then
                                        If o3BBO.OffVol1.ToString("#,##0") <> oldOffVolTFEX1.ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                ' The colour depends on old then new volume. Offer
                                                ' levels 1 to 5 flash rows 2 to 6 of column 8.
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX1, o3BBO.OffVol1)
                                                oGridList.FlashActiveBidOffVol(2, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 2 Then
                                        ' Level 2 of the offer side uses row 3 of column 8, with
                                        ' the same formatted comparison as level 1.
                                        If o3BBO.OffVol2.ToString("#,##0") <> oldOffVolTFEX2.ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX2, o3BBO.OffVol2)
                                                oGridList.FlashActiveBidOffVol(3, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 3 Then
                                        ' Level 3 of the offer side uses row 4 of column 8.
                                        If o3BBO.OffVol3.ToString("#,##0") <> oldOffVolTFEX3.ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX3, o3BBO.OffVol3)
                                                oGridList.FlashActiveBidOffVol(4, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 4 Then
                                        ' Level 4 offer volume is compared even when the message
                                        ' carried no fourth level. In that case the old and new
                                        ' values are usually equal and nothing flashes.
                                        If o3BBO.OffVol4.ToString("#,##0") <> oldOffVolTFEX4.ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX4, o3BBO.OffVol4)
                                                oGridList.FlashActiveBidOffVol(5, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 5 Then
                                        ' Level 5 of the offer side uses row 6 of column 8.
                                        If o3BBO.OffVol5.ToString("#,##0") <> oldOffVolTFEX5.ToString("#,##0") Then
                                            If FlashBidOffVol Then
                                                colorBidOffVol = GetCompareBidOffVolColor(oldOffVolTFEX5, o3BBO.OffVol5)
                                                oGridList.FlashActiveBidOffVol(6, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If

                                Else
                                    ' The bid side mirrors the offer side: old volumes are saved
                                    ' first, then levels 1 to 3 are written, then optional levels
                                    ' 4 and 5.
                                    If oMsg.GetValue(Message.TFEX_3P.OfferBid) = "B" Then
                                        With o3BBO
                                            ' These copies feed the bid-side flash checks below
                                            ' and must be taken before BidVol1 to BidVol5 are
                                            ' replaced.
                                            oldBidVolTFEX1 = .BidVol1
                                            oldBidVolTFEX2 = .BidVol2
                                            oldBidVolTFEX3 = .BidVol3
                                            oldBidVolTFEX4 = .BidVol4
                                            oldBidVolTFEX5 = .BidVol5
                                            .BidVol1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol1))
                                            .BidVol2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol2))
                                            .BidVol3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol3))
                                            sTime = oMsg.GetValue(Message.TFEX_3P.Time)

                                            ' Same time handling as the offer side: today's date
                                            ' is prefixed to a parseable time before it is stored
                                            ' in strTimeOfServer.
                                            If IsDate(sTime) Then
                                                sTime = Now.ToString("yyyy-MM-dd") & " " & sTime
                                                strTimeOfServer = sTime
                                            End If

                                            ' BidVol1 is assigned before this call, so
                                            ' CompareATOATC sees the new level-1 bid volume.
                                            .Bid1 = CompareATOATC(ChkVal(oMsg.GetValue(Message.TFEX_3P.Price1)), .BidVol1)
                                            .Bid2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.price2))
                                            .Bid3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.price3))

                                            ' As on the offer side, missing level-4/5 fields are
                                            ' tolerated, and any reading error here is swallowed.
                                            Try
                                                .BidVol4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol4))
                                                .BidVol5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Vol5))
                                                .Bid4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.Price4))
                                                .Bid5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.price5))
                                            Catch ex As Exception
                                            End Try

                                        End With

                                        CalculatePBidOffVolGraph()
                                        SetFontColor()
                                        If o3BBO IsNot Nothing Then
                                            o3BBO.RefreshTextMatrix(Me)
                                        End If


                                        ' Bid-side flashes use column 5, with levels 1 to 5 on
                                        ' rows 2 to 6, limited by Parameter as on the offer side.
                                        If Parameter >= 1 Then
                                            If o3BBO.BidVol1.ToString("#,##0") <> oldBidVolTFEX1.ToString("#,##0") Then
                                                If FlashBidOffVol Then
                                                    colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX1, o3BBO.BidVol1)
                                                    oGridList.FlashActiveBidOffVol(2, 5, timeFlashActive, colorBidOffVol)
                                                End If
                                            End If
                                        End If
                                        If Parameter >= 2 Then
                                            If o3BBO.BidVol2.ToString("#,##0") <> oldBidVolTFEX2.ToString("#,##0") Then
                                                If FlashBidOffVol Then
                                                    colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX2, o3BBO.BidVol2)
                                                    oGridList.FlashActiveBidOffVol(3, 5, timeFlashActive, colorBidOffVol)
                                                End If
                                            End If
                                        End If
                                        If Parameter >= 3 Then
                                            If o3BBO.BidVol3.ToString("#,##0") <> oldBidVolTFEX3.ToString("#,##0") Then
                                                If FlashBidOffVol Then
                                                    colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX3, o3BBO.BidVol3)
                                                    oGridList.FlashActiveBidOffVol(4, 5, timeFlashActive, colorBidOffVol)
                                                End If
                                            End If
                                        End If
                                        If Parameter >= 4 Then
                                            If o3BBO.BidVol4.ToString("#,##0") <> oldBidVolTFEX4.ToString("#,##0") Then
                                                If FlashBidOffVol Then
                                                    colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX4, o3BBO.BidVol4)
                                                    oGridList.FlashActiveBidOffVol(5, 5, timeFlashActive, colorBidOffVol)
                                                End If
                                            End If
                                        End If
                                        If Parameter >= 5 Then
                                            If o3BBO.BidVol5.ToString("#,##0") <> oldBidVolTFEX5.ToString("#,##0") Then
                                                If FlashBidOffVol Then
                                                    colorBidOffVol = GetCompareBidOffVolColor(oldBidVolTFEX5, o3BBO.BidVol5)
                                                    oGridList.FlashActiveBidOffVol(6, 5, timeFlashActive, colorBidOffVol)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If

                ' Applies a trade summary: last price, change, accumulated value and volume, high,
                ' low, open, limits and buy/sell split.
                Case "3S"
                    '3S|<SYMBOL>|<POINT>|<LASTPRICE>|<CHG>|<ChangeType>|<BuyVol>|<SellVol>|<EXPIREDDATE>
                    '3S|TFC5609F|14:43:32|402.00|+1.00|0|1513|2045|29 MAR 12
                    symbol = oMsg.GetValue(Message.TFEX_3S.Symbol)
                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If symbol = m_SymbolList Then
                                With o3BBO
                                    ' The previous last price is kept as a Double, so the flash
                                    ' check after the refresh can compare it with the new one.
                                    OldLast = CDbl(.Last)
                                    .Last = ChkVal(oMsg.GetValue(Message.TFEX_3S.last))
                                    .Chg = ChkVal(oMsg.GetValue(Message.TFEX_3S.Chg))
                                    .Time = oMsg.GetValue(Message.TFEX_3S.Time)
                                    .AccVal = ChkVal(oMsg.GetValue(Message.TFEX_3S.AccVal))
                                    .AccVol = ChkVal(oMsg.GetValue(Message.TFEX_3S.AccVol))
                                    .High = ChkVal(oMsg.GetValue(Message.TFEX_3S.High))
                                    .Low = ChkVal(oMsg.GetValue(Message.TFEX_3S.Low))
                                    .Open = ChkVal(oMsg.GetValue(Message.TFEX_3S.Open))
                                    ' Ceiling and floor are taken from the last two fields counted
                                    ' from the end, whatever comes before them. With 20 fields,
                                    ' indexes 18 and 19 are read.
                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1))
                                    ' Each 3S message for the shown symbol adds one to Deals.
                                    .Deals += 1
                                    ' A parseable time is normalised to HH:mm:ss, and anything
                                    ' else is kept as received.
                                    If IsDate(.Time) Then
                                        .Time = Format(CDate(.Time), "HH:mm:ss")
                                    End If

                                    ' Messages with more than 21 fields carry the average
                                    ' directly. Otherwise it is AccVal / Multiplier / AccVol:
                                    ' 5,000,000 / 200 / 100 gives 250. It is 0 when any of the
                                    ' three is zero, which avoids dividing by zero.
                                    If oMsg.GetFieldCount > 21 Then
                                        .Avg = ChkVal(oMsg.GetValue(Message.TFEX_3S.Avg))
                                    ElseIf .AccVol <> 0 AndAlso .AccVal <> 0 AndAlso .Multiplier <> 0 Then
                                        .Avg = .AccVal / .Multiplier / .AccVol
                                    Else
                                        .Avg = 0
                                    End If

                                    .BuyVol = ChkVal(oMsg.GetValue(Message.TFEX_3S.BuyVol))
                                    .SellVol = ChkVal(oMsg.GetValue(Message.TFEX_3S.SellVol))

                                    ' For example, BuyVol 1513 with AccVol 3558 gives about 42.52
                                    ' percent. A zero on either side gives 0 instead of a division
                                    ' by zero.
                                    If .BuyVol <> 0 AndAlso .AccVol <> 0 Then
                                        .PBuyVol = (CDbl(.BuyVol) / CDbl(.AccVol)) * 100
                                    Else
                                        .PBuyVol = 0
                                    End If
                                    ' The sell share is computed the same way. The two percentages
                                    ' need not add to 100 because AccVol may include volume that
                                    ' is neither buy nor sell.
                                    If .SellVol <> 0 AndAlso .AccVol <> 0 Then
                                        .PSellVol = (CDbl(.SellVol) / CDbl(.AccVol)) * 100
                                    Else
                                        .PSellVol = 0
                                    End If

                                    ' Percent change is Chg * 100 / PriorSettle. For example, a
                                    ' change of 1.00 on a prior settle of 401.00 gives about
                                    ' 0.2494. Without a positive prior settle or with a zero
                                    ' change, both Chg and PChg are forced to "0".
                                    If CDbl(ChkVal(.PriorSettle)) > 0 AndAlso ChkVal(.Chg) <> 0 Then
                                        .PChg = CStr((CDbl(ChkVal(.Chg)) * 100) / CDbl(ChkVal(.PriorSettle)))
                                    Else
                                        .Chg = "0"
                                        .PChg = "0"
                                    End If

                                End With

                                SetFontColor()
                                If o3BBO IsNot Nothing Then
                                    o3BBO.RefreshTextMatrix(Me)
                                End If

                                ' The old and new last prices are compared at two decimals, and
                                ' cell (2,2) flashes only when they differ and Flash is on.
                                If CDbl(o3BBO.Last).ToString("#,##0.00") <> OldLast.ToString("#,##0.00") Then
                                    If Flash Then
                                        oGridList.FlashActive(2, 2)
                                    End If
                                End If
                            End If
                        End If

                    End If


                ' Updates the projected open for the shown symbol and always refreshes the PO cell
                ' colouring, whatever the symbol.
                Case "3H"
                    '3H|<SYMBOL>|<PO>|<TIME>
                    '3H|TFFX1501Z|32.14|12:16:33
                    StrPO = "N/A"
                    ' The time is handled before the symbol check, so any 3H message moves
                    ' strTimeOfServer and MaxPoTimeStamp. A parseable time is rewritten as today's
                    ' date plus HH:mm:ss.
                    StrTime = oMsg.GetValue(Message.TFEX_3H.Time)
                    If IsDate(StrTime) Then
                        StrTime = Now.ToString("yyyy-MM-dd") & " " & CDate(StrTime).ToString("HH:mm:ss")
                        strTimeOfServer = StrTime
                        MaxPoTimeStamp = StrTime
                    End If
                    symbol = oMsg.GetValue(Message.TFEX_3H.Symbol)
                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If symbol = m_SymbolList Then
                                With o3BBO
                                    ' The raw PO text is stored and then passed through ChkVal.
                                    ' POTime receives the date-prefixed time, or the raw time when
                                    ' it did not parse.
                                    .PO = oMsg.GetValue(Message.TFEX_3H.PO)
                                    .PO = ChkVal(.PO)
                                    oGridList.TextUnderlineMatrix(8, 1) = False
                                    o3BBO.POTime = StrTime
                                End With
                            End If
                        End If

                    End If

                    ' Only when dictDisplayMP holds no entries is the PO time deactivated and the
                    ' PO display re-set.
                    If dictDisplayMP.Count <= 0 Then
                        SetActivePOTime(False)
                        SetDisplayPOPC()
                    End If
                    RefreshFontColor(7, 1, m_PoColor)
                    RefreshFontColor(8, 1, m_PoColor)

                    ' The number of decimals follows the last-price cell (2,2). More than three
                    ' digits after its first "." selects four decimals, so 32.1400 uses
                    ' "#,##0.0000" and 402.00 uses "#,##0.00". A value with no "." makes
                    ' Split(...)(1) throw, and the Catch keeps two decimals.
                    If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.PO <> "" Then
                        Digit = "#,##0.00"
                        Try
                            If oGridList.TextMatrix(2, 2).Split("."c)(1).Length > 3 Then
                                Digit = "#,##0.0000"
                            Else
                                Digit = "#,##0.00"
                            End If
                        Catch ex As Exception
                        End Try

                        ' Only a numeric, positive PO is formatted. For example, 32.14 shows as
                        ' 32.14, while zero or text shows N/A in cell (8,1).
                        If IsNumeric(o3BBO.PO) AndAlso o3BBO.PO > 0 Then
                            StrPO = Format(CDbl(o3BBO.PO), Digit)
                        Else
                            StrPO = "N/A"
                        End If
                        RefreshTextMatrix(8, 1, StrPO)
                    End If


                ' Applies settlement data: settle price, open interest and, when present, ceiling
                ' and floor. It then recomputes the change against the prior settle.
                Case "3N"
                    '3N|ALTF|35.00|0.250000|60.50|60.87|36.12|66.67|1000.00|5453000.00|4324|10:00:58|59.00|61.00
                    symbol = oMsg.GetValue(Message.TFEX_3N.Symbol)
                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If symbol = m_SymbolList Then
                                With o3BBO
                                    .Settle = ChkVal(oMsg.GetValue(Message.TFEX_3N.Last))
                                    .OpenInt = ChkVal(oMsg.GetValue(Message.TFEX_3N.OpenInt))
                                    ' With more than 17 fields, the settle price is kept only when
                                    ' ChangeType is "SM" or "FS". Otherwise it is reset to 0,
                                    ' which also skips the change calculation below.
                                    If oMsg.GetFieldCount > 17 AndAlso oMsg.GetValue(Message.TFEX_3N.ChangeType).Trim <> "SM" AndAlso oMsg.GetValue(Message.TFEX_3N.ChangeType).Trim <> "FS" Then
                                        .Settle = 0
                                    End If

                                    ' Ceiling and floor are updated only when the message has more
                                    ' than 15 fields. Shorter messages leave the existing limits
                                    ' in place.
                                    If oMsg.GetFieldCount > 15 Then
                                        .Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3N.Ceiling))
                                        .Floor = ChkVal(oMsg.GetValue(Message.TFEX_3N.Floor))
                                    End If

                                    ' The change is recomputed only when a settle price exists and
                                    ' AccVol is positive. Otherwise Chg and PChg keep the values
                                    ' from earlier messages. For example, a settle of 60.87 on a
                                    ' prior settle of 60.50 gives a Chg of about 0.37 and a PChg
                                    ' of about 0.6116.
                                    If CDbl(.Settle) <> 0 AndAlso .AccVol > 0 Then
                                        If CDbl(ChkVal(.PriorSettle)) > 0 Then
                                            .Chg = CStr(CDbl(.Settle) - CDbl(ChkVal(.PriorSettle)))

                                            If CDbl(ChkVal(.Chg)) <> 0 AndAlso CDbl(ChkVal(.PriorSettle)) > 0 Then
                                                .PChg = CStr((CDbl(ChkVal(.Chg)) * 100) / CDbl(ChkVal(.PriorSettle)))
                                            Else
                                                .Chg = "0"
                                                .PChg = "0"
                                            End If
                                        Else
                                            .Chg = "0"
                                            .PChg = "0"
                                        End If

                                    End If

                                End With
                                SetFontColor()
                                If o3BBO IsNot Nothing Then
                                    o3BBO.RefreshTextMatrix(Me)
                                End If
                            End If
                        End If

                    End If

                ' Updates the underlying-stock values shown for the contract, matched against
                ' DisplayUnderLyingID after trimming and upper-casing.
                Case "LE"

                    '&LE|<SymbolID>|<LastPrice>|<BidPrice>|<OfferPrice>|<Volume>|<Value>|<Change>|<Net Change>|<Prior Price>|<Open>|<High>|<Low>|<TBid>|<TOffer>|<Status>|<ATO/ATC>|<High/Low52Weeks(Begin with 0)>|<Count>|<NewHigh/NewLow>|<XRef>|<XD>

                    symbol = oMsg.GetValue(Message.SET_LE.SymbolID)
                    If o3BBO IsNot Nothing Then
                        If Trim(o3BBO.DisplayUnderLyingID.ToUpper) = Trim(symbol.ToUpper) Then
                            ' Requires a non-empty m_SymbolList and skips the update when the
                            ' underlying ID is GOLDPRICE.
                            If m_SymbolList <> "" AndAlso o3BBO.DisplayUnderLyingID.ToUpper <> "GOLDPRICE" Then
                                With o3BBO
                                    ' The old underlying last is kept so a change at two decimals
                                    ' can flash cell (6,1) after the redraw.
                                    OldLast = .UnderLyingLast
                                    .UnderLyingLast = oMsg.GetValue(Message.SET_LE.last)
                                    .UnderLyingPChg = oMsg.GetValue(Message.SET_LE.pricechange)
                                    .UnderLyingPrev = oMsg.GetValue(Message.SET_LE.Previous)
                                    ' Underlying ceiling and floor are the third- and
                                    ' second-from-last fields, so the final field is not used for
                                    ' either.
                                    .UnderLyingCeiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                    .UnderLyingFloor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                End With

                                SetFontColor()
                                Call o3BBO.RefreshTextMatrix(Me)

                                If Flash Then
                                    If Format(OldLast, "#,##0.00") <> Format(CDbl(o3BBO.UnderLyingLast), "#,##0.00") Then
                                        Call oGridList.FlashActive(6, 1)
                                    End If
                                End If
                            End If
                        End If

                    End If

                ' Updates an index underlying, applied only when the display's underlying ID is
                ' SET50.
                Case "IS"

                    '&IS|<U/A(Should be A)>|<VolBuy>|<VolSell>|<Symbol(Should be S50/S100)>|<LastPrice>|<Amount>|<PriveChange>|<%PriceChange>|<Status>
                    symbol = "SET50"
                    If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                        If Trim(o3BBO.DisplayUnderLyingID.ToUpper) = symbol Then
                            ' Both the security-type field and the symbol field must match these
                            ' exact strings before anything changes.
                            If oMsg.GetValue(Message.SET_IS.SecType) = "A" Then
                                If oMsg.GetValue(Message.SET_IS.Symbol) = "95" Then

                                    With o3BBO
                                        OldLast = .UnderLyingLast
                                        .UnderLyingLast = oMsg.GetValue(Message.SET_IS.LastPrice)
                                        .UnderLyingPChg = oMsg.GetValue(Message.SET_IS.PriceChg)
                                        ' The message has no previous value, so it is derived as
                                        ' last minus change. For example, a last of 950.00 with a
                                        ' change of 5.00 gives 945.00. Limits are set to 0.
                                        .UnderLyingPrev = ChkVal(oMsg.GetValue(Message.SET_IS.LastPrice)) - ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                                        .UnderLyingCeiling = 0
                                        .UnderLyingFloor = 0
                                    End With

                                    SetFontColor()
                                    Call o3BBO.RefreshTextMatrix(Me)
                                    If Flash Then
                                        If Format(OldLast, "#,##0.00") <> Format(CDbl(o3BBO.UnderLyingLast), "#,##0.00") Then
                                            Call oGridList.FlashActive(6, 1)
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End If

                ' Updates a commodity underlying. The commodity name must equal
                ' DisplayUnderLyingID exactly, with case and spaces included.
                Case "COMMOD"
                    ' COMMOD|<Commodity>|<PrevClose>|<Open>|<High>|<Low>|<Last>|<Change>|<PerChange>
                    '90: COMMOD|GOLDCOMEX|1338.00|1347.30|1352.70|1336.00|1345.90|+7.90|0.59
                    '93: COMMOD|GOLDCOMEX|1338.00|1347.30|1352.70|1336.00|1345.90|7.90|0.59
                    symbol = oMsg.GetValue(Message.FOREIGN_COMMOD.Commodity)
                    If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                        If o3BBO.DisplayUnderLyingID = symbol Then
                            With o3BBO
                                ' With the sample, the previous close becomes 1338.00 and the last
                                ' 1345.90. Cell (6,1) flashes if the old last differs at two
                                ' decimals.
                                OldLast = .UnderLyingLast
                                .UnderLyingLast = oMsg.GetValue(Message.FOREIGN_COMMOD.LastPrice)
                                .UnderLyingPChg = oMsg.GetValue(Message.FOREIGN_COMMOD.PriceChg)
                                .UnderLyingPrev = oMsg.GetValue(Message.FOREIGN_COMMOD.PreviousClose)
                                .UnderLyingCeiling = 0
                                .UnderLyingFloor = 0
                            End With

                            SetFontColor()
                            Call o3BBO.RefreshTextMatrix(Me)
                            If Flash Then
                                If Format(OldLast, "#,##0.00") <> Format(CDbl(o3BBO.UnderLyingLast), "#,##0.00") Then
                                    Call oGridList.FlashActive(6, 1)
                                End If
                            End If
                        End If
                    End If
                ' Applies a trading-status change together with the current ceiling and floor.
                Case "3X"
                    '3X|<SYMBOL>|<STATUS>
                    '3X|TFC5609F|HALT
                    Dim tmpStatus As String

                    symbol = oMsg.GetValue(Message.TFEX_3X.Symbol)

                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If symbol = m_SymbolList Then
                                tmpStatus = oMsg.GetValue(Message.TFEX_3X.status)
                                o3BBO.StatusTfex = tmpStatus
                                o3BBO.Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3X.Ceiling))
                                o3BBO.Floor = ChkVal(oMsg.GetValue(Message.TFEX_3X.Floor))

                                ' The TextFormChange event fires with the symbol, "TFEX" and the
                                ' new status before the grid is redrawn.
                                RaiseEvent TextFormChange(m_SymbolList, "TFEX", o3BBO.StatusTfex)

                                SetFontColor()
                                If o3BBO IsNot Nothing Then
                                    o3BBO.RefreshTextMatrix(Me)
                                End If
                            End If
                        End If

                    End If

                ' Only records the status and raises TextFormChange. No colours or grid cells are
                ' refreshed here.
                Case "3M"
                    '3M|<SYMBOL>|<ORDER (D/S)>|<BATCH ID>|<DEPTH>|<STATUS>
                    '3M|PTTGC1309A|D|0000717024|5|N
                    symbol = oMsg.GetValue(Message.TFEX_3M.Symbol)
                    If o3BBO IsNot Nothing Then
                        If o3BBO.Symbol <> "" Then
                            If symbol = m_SymbolList Then
                                o3BBO.StatusTfex = oMsg.GetValue(Message.TFEX_3M.status)
                                RaiseEvent TextFormChange(m_SymbolList, "TFEX", o3BBO.StatusTfex)
                            End If
                        End If
                    End If

            End Select

            ' Clearing MsgType runs for every message type, handled or not, but is skipped when an
            ' exception is caught.
            oMsg.MsgType = ""
        Catch ex As Exception
            ' The error message goes out through SendErrorMsg with this method's name, and the
            ' control stays running.
            RaiseEvent SendErrorMsg("Sub DataInTfex ", ex.Message)
        End Try
    End Sub

End Class
