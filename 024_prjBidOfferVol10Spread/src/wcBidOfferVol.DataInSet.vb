' Applies incoming market-data messages to the single order-book object oBidOfferVol shown by this
' control, then redraws it. DataInSet branches on the type of the parsed message in oMsg. TP
' updates one bid or offer level. TPB and TPS replace a whole bid or offer side of five or ten
' levels. LE sets last, previous, board lot and price limits. SS sets the order-book state and may
' reset the limits. Each branch first drops messages for another symbol, flashes changed volumes
' on levels up to Parameter, and ends by calling RefreshTextMatrix(Me) and then
' CalculatePBidOffVol().
Imports clsGridList
Imports TorneRel.Libraries.BroadcastMsg
Imports TPB = TorneRel.Libraries.BroadcastMsg.Message.SET_TPB
Imports TPS = TorneRel.Libraries.BroadcastMsg.Message.SET_TPS
Imports LE = TorneRel.Libraries.BroadcastMsg.Message.SET_LE
Imports SS = TorneRel.Libraries.BroadcastMsg.Message.SET_SS
Partial Public Class wcBidOfferVol
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reads fields from oMsg and uses the raw text only to count its comma- and
    ''' semicolon-separated parts. Any exception not swallowed by an inner Try reaches the outer
    ''' Catch and is logged, so a bad message never propagates to the caller.
    ''' </summary>
    Private Sub DataInSet(ByVal text As String)
        ' Only the SS branch assigns and reads secNum.
        Dim secNum As String = 0

        Try
            ' Message types other than TP, TPB, TPS, LE and SS fall through with no effect.
            Select Case oMsg.MsgType
                Case "TP" '最後五檔買賣價
                    Try
                        ' TP is the only branch that reads fields by raw index (1 to 5) rather
                        ' than through a field enum, and it matches against oBidOfferVol.Symbol,
                        ' not m_SymbolList.
                        Dim Symbol = oMsg.GetValue(1)
                        Dim compVal As String
                        Dim BaOfferVol As String
                        Dim BaOfferPri As String
                        Dim lfOrderside As String
                        Dim strBaSide As String
                        ' These three exits skip the refresh, so the display keeps its previous
                        ' values when the message is not for the shown symbol.
                        If oBidOfferVol Is Nothing Then
                            Exit Sub
                        End If
                        If oBidOfferVol.Symbol = "" Then Exit Sub
                        If oBidOfferVol.Symbol <> Symbol Then Exit Sub

                        ' Field 2 is the side ("B" bid, "S" offer), 3 the level number, 4 the
                        ' price and 5 the volume, as in the sample 2 5;12.20;100 below.
                        strBaSide = oMsg.GetValue(2)
                        lfOrderside = ChkVal(oMsg.GetValue(3))
                        BaOfferPri = ChkVal(oMsg.GetValue(4))
                        BaOfferVol = ChkVal(oMsg.GetValue(5))

                        ' compVal keeps the volume that a level held before this message, so the
                        ' flash check can compare old against new.
                        compVal = ""
                        '單價單量 2 5;12.20;100
                        With oBidOfferVol
                            ' A side other than "B" or "S" changes nothing, but the refresh and
                            ' recalculation below still run.
                            If strBaSide = "B" Then '買盤 
                                ' Only levels 1 to 5 are handled here. Any other number leaves the
                                ' object unchanged, and a value CInt cannot convert throws into
                                ' the inner Catch, which skips the refresh.
                                Select Case CInt(lfOrderside)
                                    Case 1
                                        ' The old volume must be read before the assignment two
                                        ' lines down, or the comparison would always see equal
                                        ' values and never flash.
                                        compVal = .BidVol1
                                        .Bid1 = BaOfferPri
                                        .BidVol1 = BaOfferVol
                                        ' The flash fires only if the level is within Parameter,
                                        ' flashing is enabled, and the volumes differ after
                                        ' rounding to whole numbers. For example, with Parameter
                                        ' 3, old 1,200 and new 1,500 flash level 1, but old 100.2
                                        ' and new 100.4 both format as "100" and do not.
                                        If Parameter >= 1 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol1), "#,##0") Then
                                            ' The foreground colour depends on how the old and new
                                            ' volumes compare. The background is the control's
                                            ' BgColor.
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.BidVol1)
                                            oFlashBidVolSET1.Flash(BgColor, FGColor)
                                        End If
                                    Case 2
                                        compVal = .BidVol2
                                        .Bid2 = BaOfferPri
                                        .BidVol2 = BaOfferVol
                                        If Parameter >= 2 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol2), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.BidVol2)
                                            oFlashBidVolSET2.Flash(BgColor, FGColor)
                                        End If
                                    Case 3
                                        compVal = .BidVol3
                                        .Bid3 = BaOfferPri
                                        .BidVol3 = BaOfferVol
                                        If Parameter >= 3 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol3), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.BidVol3)
                                            oFlashBidVolSET3.Flash(BgColor, FGColor)
                                        End If
                                    Case 4
                                        compVal = .BidVol4
                                        .Bid4 = BaOfferPri
                                        .BidVol4 = BaOfferVol
                                        If Parameter >= 4 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol4), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.BidVol4)
                                            oFlashBidVolSET4.Flash(BgColor, FGColor)
                                        End If
                                    Case 5
                                        compVal = .BidVol5
                                        .Bid5 = BaOfferPri
                                        .BidVol5 = BaOfferVol
                                        If Parameter >= 5 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol5), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.BidVol5)
                                            oFlashBidVolSET5.Flash(BgColor, FGColor)
                                        End If
                                End Select
                            ElseIf strBaSide = "S" Then  '賣盤
                                ' This mirrors the bid branch, writing Off/OffVol and flashing
                                ' through the oFlashOffVolSET objects.
                                Select Case CInt(lfOrderside)
                                    Case 1
                                        compVal = .OffVol1
                                        .Off1 = BaOfferPri
                                        .OffVol1 = BaOfferVol
                                        If Parameter >= 1 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol1), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.OffVol1)
                                            oFlashOffVolSET1.Flash(BgColor, FGColor)
                                        End If
                                    Case 2
                                        compVal = .OffVol2
                                        .Off2 = BaOfferPri
                                        .OffVol2 = BaOfferVol
                                        If Parameter >= 2 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol2), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.OffVol2)
                                            oFlashOffVolSET2.Flash(BgColor, FGColor)
                                        End If
                                    Case 3
                                        compVal = .OffVol3
                                        .Off3 = BaOfferPri
                                        .OffVol3 = BaOfferVol
                                        If Parameter >= 3 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol3), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.OffVol3)
                                            oFlashOffVolSET3.Flash(BgColor, FGColor)
                                        End If
                                    Case 4
                                        compVal = .OffVol4
                                        .Off4 = BaOfferPri
                                        .OffVol4 = BaOfferVol
                                        If Parameter >= 4 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol4), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.OffVol4)
                                            oFlashOffVolSET4.Flash(BgColor, FGColor)
                                        End If
                                    Case 5
                                        compVal = .OffVol5
                                        .Off5 = BaOfferPri
                                        .OffVol5 = BaOfferVol
                                        If Parameter >= 5 AndAlso FlashBidOffVol AndAlso Format(CDbl(compVal), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol5), "#,##0") Then
                                            Dim FGColor = GetCompareBidOffVolColor(compVal, oBidOfferVol.OffVol5)
                                            oFlashOffVolSET5.Flash(BgColor, FGColor)
                                        End If
                                End Select
                            End If
                            ' The refresh runs only after a TP update has been applied without an
                            ' exception, because an exception jumps straight to the inner Catch.
                            .RefreshTextMatrix(Me)
                            CalculatePBidOffVol()
                        End With
                    Catch ex As Exception
                    End Try
                ' TPB replaces the whole bid side at once. Ten levels are written only when the
                ' message carries them.
                Case "TPB" ' 多筆買價一次過帳,,, 買盤一頁五檔
                    Dim IsExtend As Boolean = False
                    Dim sbValueWord() As String = Nothing
                    ' The part after the first comma is split on semicolons. If there are 15 or
                    ' more pieces, levels 6 to 10 are present. For example, 12 pieces keeps
                    ' IsExtend False, so only levels 1 to 5 are written. If the text has no comma,
                    ' IsExtend stays False.
                    Dim aryTmp() As String = Split(text, ",", -1, CompareMethod.Text)
                    If aryTmp.Length >= 2 Then
                        sbValueWord = Split(aryTmp(1).Trim, ";", -1, CompareMethod.Text)
                        If sbValueWord.Length >= 15 Then '表示帳有帶出第十檔的買價量
                            IsExtend = True
                        End If
                    End If
                    With oBidOfferVol
                        ' This checks against m_SymbolList, unlike TP, which checks against
                        ' oBidOfferVol.Symbol.
                        If oMsg.GetValue(TPB.Symbol) <> m_SymbolList Then
                            Exit Sub  '1 商品
                        End If

                        ' Old volumes are snapshotted as Double before any field is overwritten,
                        ' so every flash check below compares pre-message values with post-message
                        ' values.
                        Dim old1BidVol As Double = 0
                        Dim old2BidVol As Double = 0
                        Dim old3BidVol As Double = 0
                        Dim old4BidVol As Double = 0
                        Dim old5BidVol As Double = 0
                        Dim old6BidVol As Double = 0    '配合10檔
                        Dim old7BidVol As Double = 0    
                        Dim old8BidVol As Double = 0    
                        Dim old9BidVol As Double = 0    
                        Dim old10BidVol As Double = 0

                        ' A server time that parses as a date gets today's local date prepended
                        ' before it is stored in strTimeOfServer. For example, "09:30:01" becomes
                        ' "yyyy-MM-dd 09:30:01" with today's date. An unparseable value leaves
                        ' strTimeOfServer unchanged.
                        Dim strTime As String = oMsg.GetValue(TPB.TimeOfServer)
                        If IsDate(strTime) Then
                            strTime = Now.ToString("yyyy-MM-dd") & " " & strTime
                            strTimeOfServer = strTime
                        End If
                        '一頁買五檔 or 十檔
                        old1BidVol = .BidVol1 : old2BidVol = .BidVol2 : old3BidVol = .BidVol3 : old4BidVol = .BidVol4 : old5BidVol = .BidVol5
                        ' Levels 6 to 10 are snapshotted even when the message has only five
                        ' levels. Those fields are then left untouched, so the old and new values
                        ' match and no flash fires for them.
                        old6BidVol = .BidVol6 : old7BidVol = .BidVol7 : old8BidVol = .BidVol8 : old9BidVol = .BidVol9 : old10BidVol = .BidVol10

                        '不管是五檔或是十檔 都要先把五檔買量價或十檔的量價帳入
                        .BidVol1 = ChkVal(oMsg.GetValue(TPB.BidVol1))  '2 買價1張數
                        ' Levels 1 to 3 are assigned outside the inner Try, so a failure here goes
                        ' to the outer Catch, is logged, and skips the flashes and the refresh.
                        .BidVol2 = ChkVal(oMsg.GetValue(TPB.BidVol2))  '4 買價2張數
                        .BidVol3 = ChkVal(oMsg.GetValue(TPB.BidVol3))  '6 買價3張數
                        .Bid1 = ChkVal(oMsg.GetValue(TPB.Bid1))        '1 買價1
                        .Bid2 = ChkVal(oMsg.GetValue(TPB.Bid2))        '3 買價2
                        .Bid3 = ChkVal(oMsg.GetValue(TPB.Bid3))        '5 買價3
                        ' Levels 4 and up are guarded. If one of them fails, the fields assigned
                        ' before the failure keep their new values, the rest keep their old ones,
                        ' and processing continues to the flashes and the refresh.
                        Try
                            .BidVol4 = ChkVal(oMsg.GetValue(TPB.BidVol4))  '10 買價4張數
                            .BidVol5 = ChkVal(oMsg.GetValue(TPB.BidVol5))  '12 買價5張數
                            .Bid4 = ChkVal(oMsg.GetValue(TPB.Bid4))  '9  買價4
                            .Bid5 = ChkVal(oMsg.GetValue(TPB.Bid5))  '11  買價5
                            '十檔買量價
                            If IsExtend Then '有帶出第十檔的買價量
                                ' Fields are read by name from the TPB enum. The trailing numbers
                                ' are the field positions, with prices on odd positions and
                                ' volumes on even ones.
                                .BidVol6 = ChkVal(oMsg.GetValue(TPB.BidVol6))  '14 買價6張數 
                                .BidVol7 = ChkVal(oMsg.GetValue(TPB.BidVol7))  '16 買價7張數 
                                .BidVol8 = ChkVal(oMsg.GetValue(TPB.BidVol8))  '18 買價8張數 
                                .BidVol9 = ChkVal(oMsg.GetValue(TPB.BidVol9))  '20 買價9張數 
                                .BidVol10 = ChkVal(oMsg.GetValue(TPB.BidVol10))  '22 買價10張數
                                .Bid6 = ChkVal(oMsg.GetValue(TPB.Bid6))  '13 買價6 
                                .Bid7 = ChkVal(oMsg.GetValue(TPB.Bid7))  '15 買價7
                                .Bid8 = ChkVal(oMsg.GetValue(TPB.Bid8))  '17 買價8
                                .Bid9 = ChkVal(oMsg.GetValue(TPB.Bid9))  '19 買價9
                                .Bid10 = ChkVal(oMsg.GetValue(TPB.Bid10))  '21 買價10
                            End If
                        Catch ex As Exception
                        End Try

                        '第一筆買價
                        If Parameter >= 1 AndAlso FlashBidOffVol AndAlso Format(CDbl(old1BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol1), "#,##0") Then
                            ' Each level repeats the same check with its own threshold. Parameter
                            ' therefore sets how many levels, counted from the best price, may
                            ' flash.
                            Dim FGColor = GetCompareBidOffVolColor(old1BidVol, oBidOfferVol.BidVol1)
                            oFlashBidVolSET1.Flash(BgColor, FGColor)
                        End If
                        '第二筆買價
                        If Parameter >= 2 AndAlso FlashBidOffVol AndAlso Format(CDbl(old2BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol2), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old2BidVol, oBidOfferVol.BidVol2)
                            oFlashBidVolSET2.Flash(BgColor, FGColor)
                        End If
                        '第三筆買價
                        If Parameter >= 3 AndAlso FlashBidOffVol AndAlso Format(CDbl(old3BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol3), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old3BidVol, oBidOfferVol.BidVol3)
                            oFlashBidVolSET3.Flash(BgColor, FGColor)
                        End If
                        '第四筆買價
                        If Parameter >= 4 AndAlso FlashBidOffVol AndAlso Format(CDbl(old4BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol4), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old4BidVol, oBidOfferVol.BidVol4)
                            oFlashBidVolSET4.Flash(BgColor, FGColor)
                        End If
                        '第五筆買價
                        If Parameter >= 5 AndAlso FlashBidOffVol AndAlso Format(CDbl(old5BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol5), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old5BidVol, oBidOfferVol.BidVol5)
                            oFlashBidVolSET5.Flash(BgColor, FGColor)
                        End If
                        '-----------十檔-----------------------------------
                        '第六筆買價
                        If Parameter >= 6 AndAlso FlashBidOffVol AndAlso Format(CDbl(old6BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol6), "#,##0") Then
                            ' Levels 6 to 10 can flash only when Parameter is 6 or more, and only
                            ' if this message actually changed them, which requires IsExtend.
                            Dim FGColor = GetCompareBidOffVolColor(old6BidVol, oBidOfferVol.BidVol6)
                            oFlashBidVolSET6.Flash(BgColor, FGColor)
                        End If
                        '第七筆買價
                        If Parameter >= 7 AndAlso FlashBidOffVol AndAlso Format(CDbl(old7BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol7), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old7BidVol, oBidOfferVol.BidVol7)
                            oFlashBidVolSET7.Flash(BgColor, FGColor)
                        End If
                        '第八筆買價
                        If Parameter >= 8 AndAlso FlashBidOffVol AndAlso Format(CDbl(old8BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol8), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old8BidVol, oBidOfferVol.BidVol8)
                            oFlashBidVolSET8.Flash(BgColor, FGColor)
                        End If
                        '第九筆買價
                        If Parameter >= 9 AndAlso FlashBidOffVol AndAlso Format(CDbl(old9BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol9), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old9BidVol, oBidOfferVol.BidVol9)
                            oFlashBidVolSET9.Flash(BgColor, FGColor)
                        End If
                        '第十筆買價
                        If Parameter >= 10 AndAlso FlashBidOffVol AndAlso Format(CDbl(old10BidVol), "#,##0") <> Format(CDbl(oBidOfferVol.BidVol10), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old10BidVol, oBidOfferVol.BidVol10)
                            oFlashBidVolSET10.Flash(BgColor, FGColor)
                        End If

                        ' The refresh happens after every level is written and flashed, so the
                        ' grid never shows a half-updated side, unless an exception reached the
                        ' outer Catch.
                        .RefreshTextMatrix(Me)
                        CalculatePBidOffVol()
                    End With
                ' TPS is the offer-side counterpart of TPB. It uses the same 15-piece test for ten
                ' levels, the same snapshot, guarded writes and flash rules, and writes to
                ' Off/OffVol.
                Case "TPS"
                    Dim IsExtend As Boolean = False
                    Dim sbValueWord() As String = Nothing
                    Dim aryTmp() As String = Split(text, ",", -1, CompareMethod.Text)
                    If aryTmp.Length >= 2 Then
                        sbValueWord = Split(aryTmp(1).Trim, ";", -1, CompareMethod.Text)
                        If sbValueWord.Length >= 15 Then '表示帳有帶出第十檔的賣價量
                            IsExtend = True
                        End If
                    End If

                    '      See Also: TPS，多筆賣價一次過帳,,,
                    With oBidOfferVol
                        ' A message for another symbol exits before the snapshot, so nothing is
                        ' written or redrawn.
                        If oMsg.GetValue(TPS.Symbol) <> m_SymbolList Then
                            Exit Sub  '1 商品
                        End If

                        Dim old1OffVol As Double = 0
                        Dim old2OffVol As Double = 0
                        Dim old3OffVol As Double = 0
                        Dim old4OffVol As Double = 0
                        Dim old5OffVol As Double = 0
                        Dim old6OffVol As Double = 0
                        Dim old7OffVol As Double = 0
                        Dim old8OffVol As Double = 0
                        Dim old9OffVol As Double = 0
                        Dim old10OffVol As Double = 0

                        Dim strTime As String = oMsg.GetValue(TPS.TimeOfServer)
                        If IsDate(strTime) Then
                            strTime = Now.ToString("yyyy-MM-dd") & " " & strTime
                            strTimeOfServer = strTime
                        End If
                        '一頁賣五檔 or 十檔

                        old1OffVol = .OffVol1 : old2OffVol = .OffVol2 : old3OffVol = .OffVol3 : old4OffVol = .OffVol4 : old5OffVol = .OffVol5
                        ' The snapshot is taken before any assignment so that levels not written
                        ' by a five-level message do not flash.
                        old6OffVol = .OffVol6 : old7OffVol = .OffVol7 : old8OffVol = .OffVol8 : old9OffVol = .OffVol9 : old10OffVol = .OffVol10

                        '不管是五檔或是十檔 都要先把五檔賣量價或十檔的量價帳入
                        .OffVol1 = ChkVal(oMsg.GetValue(TPS.OffVol1))  '2 Off賣價1張數
                        .OffVol2 = ChkVal(oMsg.GetValue(TPS.OffVol2))  '4 Off賣價2張數
                        .OffVol3 = ChkVal(oMsg.GetValue(TPS.OffVol3))  '6 Off賣價3張數
                        .Off1 = ChkVal(oMsg.GetValue(TPS.Off1))        '1 Off賣價1
                        .Off2 = ChkVal(oMsg.GetValue(TPS.Off2))        '3 Off賣價2
                        .Off3 = ChkVal(oMsg.GetValue(TPS.Off3))        '5 Off賣價3
                        ' A failure in levels 4 to 10 is swallowed here, and levels 1 to 3 keep
                        ' their new values.
                        Try
                            .OffVol4 = ChkVal(oMsg.GetValue(TPS.OffVol4))  '10 Off賣價4張數
                            .OffVol5 = ChkVal(oMsg.GetValue(TPS.OffVol5))  '12 Off賣價5張數
                            .Off4 = ChkVal(oMsg.GetValue(TPS.Off4))  '9  Off賣價4
                            .Off5 = ChkVal(oMsg.GetValue(TPS.Off5))  '11  Off賣價5
                            '十檔賣量價
                            If IsExtend Then '有帶出第十檔的賣價量
                                .OffVol6 = ChkVal(oMsg.GetValue(TPS.OffVol6))  '14 Off賣價6張數 
                                .OffVol7 = ChkVal(oMsg.GetValue(TPS.OffVol7))  '16 Off賣價7張數 
                                .OffVol8 = ChkVal(oMsg.GetValue(TPS.OffVol8))  '18 Off賣價8張數 
                                .OffVol9 = ChkVal(oMsg.GetValue(TPS.OffVol9))  '20 Off賣價9張數 
                                .OffVol10 = ChkVal(oMsg.GetValue(TPS.OffVol10))  '22 Off賣價10張數
                                .Off6 = ChkVal(oMsg.GetValue(TPS.Off6))  '13 Off賣價6 
                                .Off7 = ChkVal(oMsg.GetValue(TPS.Off7))  '15 Off賣價7
                                .Off8 = ChkVal(oMsg.GetValue(TPS.Off8))  '17 Off賣價8
                                .Off9 = ChkVal(oMsg.GetValue(TPS.Off9))  '19 Off賣價9
                                .Off10 = ChkVal(oMsg.GetValue(TPS.Off10))  '21 Off賣價10
                            End If
                        Catch ex As Exception
                        End Try

                        '第一筆賣價
                        If Parameter >= 1 AndAlso FlashBidOffVol AndAlso Format(CDbl(old1OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol1), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old1OffVol, oBidOfferVol.OffVol1)
                            oFlashOffVolSET1.Flash(BgColor, FGColor)
                        End If
                        '第二筆賣價
                        If Parameter >= 2 AndAlso FlashBidOffVol AndAlso Format(CDbl(old2OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol2), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old2OffVol, oBidOfferVol.OffVol2)
                            oFlashOffVolSET2.Flash(BgColor, FGColor)
                        End If
                        '第三筆賣價
                        If Parameter >= 3 AndAlso FlashBidOffVol AndAlso Format(CDbl(old3OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol3), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old3OffVol, oBidOfferVol.OffVol3)
                            oFlashOffVolSET3.Flash(BgColor, FGColor)
                        End If
                        '第四筆賣價
                        If Parameter >= 4 AndAlso FlashBidOffVol AndAlso Format(CDbl(old4OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol4), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old4OffVol, oBidOfferVol.OffVol4)
                            oFlashOffVolSET4.Flash(BgColor, FGColor)
                        End If
                        '第五筆賣價
                        If Parameter >= 5 AndAlso FlashBidOffVol AndAlso Format(CDbl(old5OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol5), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old5OffVol, oBidOfferVol.OffVol5)
                            oFlashOffVolSET5.Flash(BgColor, FGColor)
                        End If
                        '-----------十檔-----------------------------------
                        '第六筆賣價
                        If Parameter >= 6 AndAlso FlashBidOffVol AndAlso Format(CDbl(old6OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol6), "#,##0") Then
                            ' The oFlashOffVolSET objects for levels 6 to 10 are used only when
                            ' Parameter is 6 or more.
                            Dim FGColor = GetCompareBidOffVolColor(old6OffVol, oBidOfferVol.OffVol6)
                            oFlashOffVolSET6.Flash(BgColor, FGColor)
                        End If
                        '第七筆賣價
                        If Parameter >= 7 AndAlso FlashBidOffVol AndAlso Format(CDbl(old7OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol7), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old7OffVol, oBidOfferVol.OffVol7)
                            oFlashOffVolSET7.Flash(BgColor, FGColor)
                        End If
                        '第八筆賣價
                        If Parameter >= 8 AndAlso FlashBidOffVol AndAlso Format(CDbl(old8OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol8), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old8OffVol, oBidOfferVol.OffVol8)
                            oFlashOffVolSET8.Flash(BgColor, FGColor)
                        End If
                        '第九筆賣價
                        If Parameter >= 9 AndAlso FlashBidOffVol AndAlso Format(CDbl(old9OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol9), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old9OffVol, oBidOfferVol.OffVol9)
                            oFlashOffVolSET9.Flash(BgColor, FGColor)
                        End If
                        '第十筆賣價
                        If Parameter >= 10 AndAlso FlashBidOffVol AndAlso Format(CDbl(old10OffVol), "#,##0") <> Format(CDbl(oBidOfferVol.OffVol10), "#,##0") Then
                            Dim FGColor = GetCompareBidOffVolColor(old10OffVol, oBidOfferVol.OffVol10)
                            oFlashOffVolSET10.Flash(BgColor, FGColor)
                        End If

                        ' Both the bid and offer sides feed CalculatePBidOffVol, which is
                        ' recalculated after every side update.
                        .RefreshTextMatrix(Me)
                        CalculatePBidOffVol()
                    End With
                ' LE sets last price, previous price, board lot and limits, but no bid or offer
                ' levels.
                Case "LE"
                    With oBidOfferVol
                        If oMsg.GetValue(LE.Symbol) <> m_SymbolList Then
                            Exit Sub  '1 商品
                        End If
                        .Last = ChkVal(oMsg.GetValue(LE.LastDealPrice))
                        ' Board lot, ceiling and floor are counted from the end of the message, so
                        ' their position does not depend on how many fields come before them. For
                        ' example, with 30 fields they are read from indexes 25, 27 and 28.
                        .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                        .Prev = ChkVal(oMsg.GetValue(LE.PrevPrice))
                        .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                        ' A zero ceiling is replaced with 99999, so .Ceiling never stays zero
                        ' after an LE message.
                        If .Ceiling = 0 Then .Ceiling = 99999
                        .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                        ' A zero floor is replaced with -0.01, so .Floor never stays zero either.
                        If .Floor = 0 Then .Floor = -0.01
                        .RefreshTextMatrix(Me)
                        CalculatePBidOffVol()
                    End With
                ' SS identifies the instrument by a code that is looked up in dictSymbolSecnum. It
                ' is then matched against .Symbol, not m_SymbolList.
                Case "SS"
                    With oBidOfferVol

                        Dim sbValueWord() As String = Nothing
                        Dim strTemp As String = ""

                        ' The value is kept as the lookup key, and the symbol name is resolved on
                        ' the next lines.
                        secNum = oMsg.GetValue(SS.Symbol) '$SS,"3406",0,"F",0,0,0,0,,,,,,,,,,,,,,,,,
                        Dim getSymbol As String = ""
                        ' A code that is not in the dictionary leaves getSymbol empty, and the
                        ' branch exits without refreshing.
                        If dictSymbolSecnum.ContainsKey(secNum) = True Then
                            getSymbol = dictSymbolSecnum(secNum)
                        End If
                        If getSymbol = "" Then Exit Sub
                        If getSymbol <> .Symbol Then Exit Sub

                        ' The comma split result is overwritten right away. The field count below
                        ' comes from splitting everything after the first three characters on
                        ' semicolons. Text shorter than three characters makes Substring throw
                        ' into the outer Catch.
                        sbValueWord = Split(text, ",", -1, CompareMethod.Text)
                        strTemp = text.Substring(3, text.Length - 3)
                        sbValueWord = Split(strTemp, ";", -1, CompareMethod.Text)
                        ' The state code is applied only when there are at least 26 pieces, and
                        ' the RESET check only when there are at least 28, so shorter messages
                        ' leave those values unchanged.
                        If sbValueWord.Length >= 26 Then
                            .OrderBookStateCode = oMsg.GetValue(SS.StateCode)
                        End If
                        If sbValueWord.Length >= 28 Then '40040; 2;1;0; ; RESET
                            'SS 的.Ramark 第29個原來是帶0，而且已經寫成常數在資料庫, 顏色才對，RESET , 見重設價格狀態
                            If sbValueWord(27).Trim <> "" Then
                                ' Piece 27 (the 28th) is compared case-insensitively after
                                ' trimming, so " reset " also matches. Only then are the ceiling
                                ' and floor taken from the SS fields.
                                If sbValueWord(27).Trim.ToUpper = "RESET" Then '見重設價格狀態
                                    .Ceiling = ChkVal(oMsg.GetValue(SS.Ceiling))    '  ceiling 
                                    .Floor = ChkVal(oMsg.GetValue(SS.Floor))  '  floor
                                    ' The session statistics are cleared only on RESET, and this
                                    ' happens after the new limits are stored.
                                    ClearDRxSessionStat()                           ' MoldfoBidOff 這時要clear 
                                End If
                            End If
                        End If

                        ' The font colour is set for every accepted SS message, whether or not a
                        ' reset occurred.
                        SetFontColor()

                        .RefreshTextMatrix(Me)
                        CalculatePBidOffVol()
                    End With
            End Select

        Catch ex As Exception
            ' The logged source is built from the declaring type and method signature at run time,
            ' so the log names this method without a hard-coded string.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
 
    End Sub
End Class
