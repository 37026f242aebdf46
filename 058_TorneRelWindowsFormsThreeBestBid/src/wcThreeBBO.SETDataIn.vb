' Applies one already-parsed broadcast message, held in oMsg, to the single quote object o3BBO
' shown by this control, choosing a branch by oMsg.MsgType. Each branch first checks that o3BBO
' exists, has a symbol and matches the message's Symbol or Secnum. It then copies fields into
' o3BBO, recomputes derived values such as premium, depth graph, volume shares and status flags,
' and repaints grid cells through RefreshTextMatrix and RefreshFontColor. The raw text is passed
' in as well, because the LE and SS branches split it themselves to read fields by position.
' Errors caught in most branches are collected in sErr and reported once from the Finally block
' through the SendErrorMsg event, together with the raw text.
Option Explicit On

Imports System.Web
Imports System.Web.HttpUtility
Imports System.Web.HttpServerUtility

Imports Newtonsoft

Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.BroadcastMsg.Message

Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.EncryptCharacter

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region " set "

    ''' <summary>
    ''' Text must be the same message that oMsg was loaded from. Branches read fields through oMsg
    ''' and, in LE and SS, also by splitting Text, and they assume both views agree.
    ''' </summary>
    Private Overloads Sub DataInSet(ByVal Text As String)
        ' An empty sErr means no failure. Each branch's Catch fills sErr, and the Finally block
        ' raises an event only when sErr is non-empty.
        Dim Secnum As String = "0", sErr As String = ""
        Try
            ' Message types not listed here fall into Case Else and leave the control unchanged.
            Select Case oMsg.MsgType
                ' IS carries index values. It only matters when the displayed instrument's
                ' underlying is SET50, and it then feeds LastStkPrice for the premium calculation.
                Case "IS"
                    Dim SEC_NUM As String = "SET50"
                    If Not o3BBO Is Nothing Then
                        ' The underlying symbol is trimmed and upper-cased before the comparison,
                        ' so a stored value of "set50 " still matches.
                        If o3BBO.Symbol <> "" AndAlso Trim(o3BBO.UnderLyingSymbol.ToUpper) = SEC_NUM Then
                            ' Only rows with status "A" and index code "95" are applied; every
                            ' other index row is ignored.
                            If oMsg.GetValue(SET_IS.Status) = "A" AndAlso oMsg.GetValue(SET_IS.IndexCode) = "95" Then
                                With o3BBO
                                    .LastStkPrice = oMsg.GetValue(SET_IS.IndexValue)
                                End With
                                ' CalculatePremuim runs after LastStkPrice is set so the premium
                                ' uses the new price. SetFontColor and RefreshTextMatrix then
                                ' repaint with the updated values.
                                CalculatePremuim()
                                SetFontColor()
                                o3BBO.RefreshTextMatrix(Me)
                            End If
                        End If
                    End If
                ' In NV messages, field 0 is the symbol and field 1 the value stored in INAV. The
                ' value is kept only when the symbol is a key of dictETFFunds.
                Case "NV"
                    Secnum = oMsg.GetValue(0)
                    If Not o3BBO Is Nothing Then
                        If o3BBO.Symbol <> "" AndAlso o3BBO.Symbol = Secnum Then
                            If dictETFFunds.ContainsKey(Secnum) Then
                                o3BBO.INAV = ChkVal(oMsg.GetValue(1))
                                Dim Color As Color = Me.ValueColor
                                ' INAV is always stored, but cell (4,2) is only repainted while
                                ' the control is in the Premium state. In other states the new
                                ' value waits for a later full refresh.
                                If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                    Me.RefreshFontColor(4, 2, Color)
                                    ' Four decimals with grouping, so 1234.56789 is shown as
                                    ' "1,234.5679".
                                    Me.RefreshTextMatrix(4, 2, Format(o3BBO.INAV, "#,##0.0000"))
                                End If
                            End If

                        End If
                    End If
                ' AP is matched on Secnum rather than Symbol, so the stored Secnum must be set for
                ' averages to arrive.
                Case "AP"
                    Try
                        Secnum = oMsg.GetValue(SET_AP.Secnum)
                        If Not o3BBO Is Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If Secnum = o3BBO.Secnum Then
                                    o3BBO.Avg = ChkVal(oMsg.GetValue(SET_AP.Average))
                                    ' The label cell in row 3 and the value cell in row 4 of
                                    ' column 1 get the same colour, derived from the new average.
                                    RefreshFontColor(3, 1, GetCheckColorComplete(o3BBO.Avg))
                                    RefreshFontColor(4, 1, GetCheckColorComplete(o3BBO.Avg))
                                    ' A numeric average such as 1234.5 is shown as "1,234.50"; any
                                    ' non-numeric value is shown as "N/A".
                                    If IsNumeric(o3BBO.Avg) Then
                                        RefreshTextMatrix(4, 1, Format(CDbl(o3BBO.Avg), "#,##0.00"))
                                    Else
                                        RefreshTextMatrix(4, 1, "N/A")
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        sErr = "Case AP " + ex.Message
                    End Try
                ' TP updates a single depth level. Its fields are taken by position: 1 symbol, 2
                ' side, 3 level number, 4 price and 5 volume.
                Case "TP"
                    Try
                        Dim Symbol As String = "", Volume As String = "", No As String = "", BP As String = "", Type As String = ""
                        Symbol = oMsg.GetValue(1)
                        If Not o3BBO Is Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If o3BBO.Symbol = Symbol Then
                                    Type = oMsg.GetValue(2)
                                    ' CInt(No) and CLng(Volume) below throw on text they cannot
                                    ' convert. The Catch of this branch does not set sErr, so such
                                    ' a message is dropped without any report.
                                    No = ChkVal(oMsg.GetValue(3))
                                    BP = ChkVal(oMsg.GetValue(4))
                                    Volume = ChkVal(oMsg.GetValue(5))
                                    ' The previous volume of the level is captured before it is
                                    ' overwritten, so the flash call at the end can compare old
                                    ' against new.
                                    Dim oldVol As String = ""
                                    With o3BBO
                                        ' A side other than "B" or "S" changes no level, but the
                                        ' graph, repaint and flash calls below still run.
                                        If Type = "B" Then
                                            ' Level numbers outside 1–5 match no Case and leave
                                            ' the book unchanged.
                                            Select Case CInt(No)
                                                Case 1
                                                    oldVol = .BidVol1
                                                    ' Only the level-1 price goes through CompareATOATC
                                                    ' together with the new volume; levels 2–5 store the
                                                    ' price text as received.
                                                    .Bid1 = CompareATOATC(BP, CLng(Volume))
                                                    .BidVol1 = CLng(Volume)
                                                Case 2
                                                    oldVol = .BidVol2
                                                    .Bid2 = BP
                                                    .BidVol2 = CLng(Volume)
                                                Case 3
                                                    oldVol = .BidVol3
                                                    .Bid3 = BP
                                                    .BidVol3 = CLng(Volume)
                                                Case 4
                                                    oldVol = .BidVol4
                                                    .Bid4 = BP
                                                    .BidVol4 = CLng(Volume)
                                                Case 5
                                                    oldVol = .BidVol5
                                                    .Bid5 = BP
                                                    .BidVol5 = CLng(Volume)
                                            End Select
                                        ElseIf Type = "S" Then
                                            Select Case CInt(No)
                                                Case 1
                                                    oldVol = .OffVol1
                                                    .Off1 = CompareATOATC(BP, CLng(Volume))
                                                    .OffVol1 = CLng(Volume)
                                                Case 2
                                                    oldVol = .OffVol2
                                                    .Off2 = BP
                                                    .OffVol2 = CLng(Volume)
                                                Case 3
                                                    oldVol = .OffVol3
                                                    .Off3 = BP
                                                    .OffVol3 = CLng(Volume)
                                                Case 4
                                                    oldVol = .OffVol4
                                                    .Off4 = BP
                                                    .OffVol4 = CLng(Volume)
                                                Case 5
                                                    oldVol = .OffVol5
                                                    .Off5 = BP
                                                    .OffVol5 = CLng(Volume)
                                            End Select
                                        End If
                                    End With
                                    ' The bid/offer volume graph is recalculated before the
                                    ' repaint, so the redrawn grid shows consistent depth and
                                    ' graph values.
                                    Call CalculatePBidOffVolGraph() : SetFontColor()
                                    If Not o3BBO Is Nothing Then
                                        Call o3BBO.RefreshTextMatrix(Me)
                                    End If
                                    ' oldVol goes through ChkVal before the CDbl below, the same
                                    ' treatment the incoming values received.
                                    oldVol = ChkVal(oldVol)
                                    ' The level, the side and the new and old volumes let
                                    ' DisplayFlashActiveVolumeSET decide which cell to flash and
                                    ' how.
                                    Call DisplayFlashActiveVolumeSET(CInt(No), Type, CDbl(Volume), CDbl(oldVol))
                                End If

                            End If
                        End If
                    Catch ex As Exception
                    End Try
                ' TPB replaces the whole bid side in one message, unlike TP, which touches a
                ' single level.
                Case "TPB"
                    Try
                        Dim Symbol As String = "", TmpValue As String = ""
                        Symbol = oMsg.GetValue(SET_TPB.Shortname)
                        If Not o3BBO Is Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If Symbol = o3BBO.Symbol Then
                                    ' The oldBidVolSET fields are shared with the rest of the
                                    ' class. They hold the volumes as they were before this
                                    ' message, and the flash checks below compare against them.
                                    oldBidVolSET1 = 0 : oldBidVolSET2 = 0 : oldBidVolSET3 = 0 : oldBidVolSET4 = 0 : oldBidVolSET5 = 0
                                    With o3BBO
                                        oldBidVolSET1 = .BidVol1
                                        oldBidVolSET2 = .BidVol2
                                        oldBidVolSET3 = .BidVol3
                                        oldBidVolSET4 = .BidVol4
                                        oldBidVolSET5 = .BidVol5
                                        ' Levels 1–3 are read outside the inner Try, so a failure
                                        ' there aborts the branch and is reported. Levels 4–5 sit
                                        ' in the inner Try, so a message without them still
                                        ' updates the first three levels.
                                        .BidVol1 = ChkVal(oMsg.GetValue(SET_TPB.Bid_VOL1))
                                        .BidVol2 = ChkVal(oMsg.GetValue(SET_TPB.Bid_VOL2))
                                        .BidVol3 = ChkVal(oMsg.GetValue(SET_TPB.Bid_VOL3))
                                        ' A parseable time such as "10:15:30" becomes today's date
                                        ' in yyyy-MM-dd form, a space and "10:15:30". It is then
                                        ' stored in strTimeOfServer; an unparseable time leaves
                                        ' that field unchanged.
                                        TmpValue = oMsg.GetValue(SET_TPB.Time)
                                        If IsDate(TmpValue) Then
                                            TmpValue = Now.ToString("yyyy-MM-dd") + " " + TmpValue
                                            strTimeOfServer = TmpValue
                                        End If
                                        ' Bid1 is computed after BidVol1 has been assigned,
                                        ' because CompareATOATC takes the new level-1 volume.
                                        ' Swapping the order would pass the stale volume.
                                        .Bid1 = CompareATOATC(ChkVal(oMsg.GetValue(SET_TPB.Bid1)), .BidVol1)
                                        .Bid2 = ChkVal(oMsg.GetValue(SET_TPB.Bid2))
                                        .Bid3 = ChkVal(oMsg.GetValue(SET_TPB.Bid3))
                                        ' A failure on levels 4–5 is swallowed here without a
                                        ' report, and any of those four fields assigned before the
                                        ' failure keep their new values.
                                        Try
                                            .BidVol4 = ChkVal(oMsg.GetValue(SET_TPB.Bid_VOL4))
                                            .BidVol5 = ChkVal(oMsg.GetValue(SET_TPB.Bid_VOL5))
                                            .Bid4 = ChkVal(oMsg.GetValue(SET_TPB.Bid4))
                                            .Bid5 = ChkVal(oMsg.GetValue(SET_TPB.Bid5))
                                        Catch ex As Exception
                                        End Try
                                    End With
                                    Call CalculatePBidOffVolGraph() : SetFontColor()
                                    If Not o3BBO Is Nothing Then
                                        Call o3BBO.RefreshTextMatrix(Me)
                                    End If
                                    ' Parameter caps how many levels are checked for flashing.
                                    ' With Parameter 3, only levels 1–3 can flash.
                                    If Parameter >= 1 Then
                                        ' Both volumes are compared as whole numbers with
                                        ' grouping. A change only in the fraction, such as 100.2
                                        ' to 100.4, formats as "100" both times and does not
                                        ' flash.
                                        If CDbl(o3BBO.BidVol1).ToString("#,##0") <> oldBidVolSET1.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldBidVolSET1), CStr(o3BBO.BidVol1))
                                                ' The grid row is the level plus one, so levels 1–5
                                                ' map to rows 2–6, and column 5 holds bid volumes.
                                                oGridList.FlashActiveBidOffVol(2, 5, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 2 Then
                                        If CDbl(o3BBO.BidVol2).ToString("#,##0") <> oldBidVolSET2.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldBidVolSET2), CStr(o3BBO.BidVol2))
                                                oGridList.FlashActiveBidOffVol(3, 5, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 3 Then
                                        If CDbl(o3BBO.BidVol3).ToString("#,##0") <> oldBidVolSET3.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldBidVolSET3), CStr(o3BBO.BidVol3))
                                                oGridList.FlashActiveBidOffVol(4, 5, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 4 Then
                                        If CDbl(o3BBO.BidVol4).ToString("#,##0") <> oldBidVolSET4.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldBidVolSET4), CStr(o3BBO.BidVol4))
                                                oGridList.FlashActiveBidOffVol(5, 5, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                    If Parameter >= 5 Then
                                        If CDbl(o3BBO.BidVol5).ToString("#,##0") <> oldBidVolSET5.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldBidVolSET5), CStr(o3BBO.BidVol5))
                                                oGridList.FlashActiveBidOffVol(6, 5, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        sErr = "Case TPB " + ex.Message
                    End Try
                ' TPS mirrors TPB for the offer side, using the oldOffVolSET fields and grid
                ' column 8.
                Case "TPS"
                    Try
                        Dim Symbol As String = "", TmpValue As String = ""
                        Symbol = oMsg.GetValue(SET_TPS.Shortname)
                        If Not o3BBO Is Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If Symbol = o3BBO.Symbol Then
                                    ' The oldOffVolSET fields keep the offer volumes as they were
                                    ' before this message, for the flash comparisons below.
                                    oldOffVolSET1 = 0 : oldOffVolSET2 = 0 : oldOffVolSET3 = 0 : oldOffVolSET4 = 0 : oldOffVolSET5 = 0
                                    With o3BBO
                                        oldOffVolSET1 = .OffVol1
                                        oldOffVolSET2 = .OffVol2
                                        oldOffVolSET3 = .OffVol3
                                        oldOffVolSET4 = .OffVol4
                                        oldOffVolSET5 = .OffVol5
                                        ' As on the bid side, a failure on levels 1–3 aborts and
                                        ' reports. Levels 4–5 below are read in their own silent
                                        ' Try.
                                        .OffVol1 = ChkVal(oMsg.GetValue(SET_TPS.Off_VOL1))
                                        .OffVol2 = ChkVal(oMsg.GetValue(SET_TPS.Off_VOL2))
                                        .OffVol3 = ChkVal(oMsg.GetValue(SET_TPS.Off_VOL3))
                                        TmpValue = oMsg.GetValue(SET_TPS.Time)
                                        If IsDate(TmpValue) Then
                                            TmpValue = Now.ToString("yyyy-MM-dd") + " " + TmpValue
                                            strTimeOfServer = TmpValue
                                        End If
                                        ' Off1 is computed after OffVol1 is set, since
                                        ' CompareATOATC receives the new level-1 volume.
                                        .Off1 = CompareATOATC(ChkVal(oMsg.GetValue(SET_TPS.Off1)), .OffVol1)
                                        .Off2 = ChkVal(oMsg.GetValue(SET_TPS.Off2))
                                        .Off3 = ChkVal(oMsg.GetValue(SET_TPS.Off3))
                                        Try
                                            .OffVol4 = ChkVal(oMsg.GetValue(SET_TPS.Off_VOL4))
                                            .OffVol5 = ChkVal(oMsg.GetValue(SET_TPS.Off_VOL5))
                                            .Off4 = ChkVal(oMsg.GetValue(SET_TPS.Off4))
                                            .Off5 = ChkVal(oMsg.GetValue(SET_TPS.Off5))
                                        Catch ex As Exception
                                        End Try
                                    End With
                                    Call CalculatePBidOffVolGraph() : SetFontColor()
                                    If Not o3BBO Is Nothing Then o3BBO.RefreshTextMatrix(Me)
                                    ' Flash checks mirror the bid side: Parameter limits the
                                    ' levels checked, and rows 2–6 in column 8 are the offer
                                    ' volume cells.
                                    If Parameter >= 1 Then
                                        If CDbl(o3BBO.OffVol1).ToString("#,##0") <> oldOffVolSET1.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldOffVolSET1), CStr(o3BBO.OffVol1))
                                                oGridList.FlashActiveBidOffVol(2, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If

                                    If Parameter >= 2 Then
                                        If CDbl(o3BBO.OffVol2).ToString("#,##0") <> oldOffVolSET2.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldOffVolSET2), CStr(o3BBO.OffVol2))
                                                oGridList.FlashActiveBidOffVol(3, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If

                                    If Parameter >= 3 Then
                                        If CDbl(o3BBO.OffVol3).ToString("#,##0") <> oldOffVolSET3.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldOffVolSET3), CStr(o3BBO.OffVol3))
                                                oGridList.FlashActiveBidOffVol(4, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If

                                    If Parameter >= 4 Then
                                        If CDbl(o3BBO.OffVol4).ToString("#,##0") <> oldOffVolSET4.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldOffVolSET4), CStr(o3BBO.OffVol4))
                                                oGridList.FlashActiveBidOffVol(5, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If

                                    If Parameter >= 5 Then
                                        If CDbl(o3BBO.OffVol5).ToString("#,##0") <> oldOffVolSET5.ToString("#,##0") Then
                                            If FlashBidOffVol = True Then
                                                colorBidOffVol = GetCompareBidOffVolColor(CStr(oldOffVolSET5), CStr(o3BBO.OffVol5))
                                                oGridList.FlashActiveBidOffVol(6, 8, timeFlashActive, colorBidOffVol)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        sErr = "Case TPS " + ex.Message
                    End Try
                ' LE carries the last-trade summary. It is applied in one of three ways: the
                ' displayed symbol, the same symbol with a "-F" suffix, or the underlying of a
                ' displayed warrant.
                Case "LE"
                    Try
                        Dim Symbol As String = "", oldPrice As Double, TmpValue As String = ""
                        Symbol = oMsg.GetValue(SET_LE.Shortname)
                        ' The first case compares against m_SymbolList, not o3BBO.Symbol, so the
                        ' two must hold the same text for quotes to update.
                        If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso Symbol = m_SymbolList Then
                            With o3BBO
                                ' The last price before this message is kept so a change can
                                ' trigger the flash after the repaint.
                                oldPrice = .Last
                                .Last = ChkVal(oMsg.GetValue(SET_LE.LastPrice))
                                .Chg = ChkVal(oMsg.GetValue(SET_LE.Change))
                                .PChg = ChkVal(oMsg.GetValue(SET_LE.PercentChg))
                                .Time = oMsg.GetValue(SET_LE.Time)
                                .Prev = CDbl(ChkVal(oMsg.GetValue(SET_LE.PreviousClose)))
                                .High = CDbl(ChkVal(oMsg.GetValue(SET_LE.High)))
                                .Low = CDbl(ChkVal(oMsg.GetValue(SET_LE.Low)))
                                .Open = CDbl(ChkVal(oMsg.GetValue(SET_LE.Open)))
                                .AccVol = CLng(ChkVal(oMsg.GetValue(SET_LE.Volume)))
                                .AccVal = CLng(ChkVal(oMsg.GetValue(SET_LE.Value)))
                                .BuyVol = CLng(ChkVal(oMsg.GetValue(SET_LE.BuyVol)))
                                .SellVol = CLng(ChkVal(oMsg.GetValue(SET_LE.SellVol)))
                                ' Ceiling and Floor are read relative to the field count, from the
                                ' third- and second-to-last fields. With 40 fields, these are
                                ' indexes 37 and 38.
                                .Ceiling = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3)))
                                .Floor = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2)))
                                ' A parseable time is normalised to HH:mm:ss; anything else is
                                ' kept as received.
                                If IsDate(.Time) Then .Time = Format(CDate(.Time), "HH:mm:ss")
                                ' With neither a previous close nor an IPO price, or with a zero
                                ' last price, change and percent change are forced to "0", and the
                                ' GoTo skips the IPO-based calculation.
                                If (.Prev = 0 AndAlso .IPO = 0) OrElse .Last = 0 Then
                                    .Chg = "0" : .PChg = "0"
                                    GoTo Chg
                                End If
                                ' Without a previous close but with an IPO price, the change is
                                ' measured from the IPO price. For example, Last 12 and IPO 10
                                ' give Chg "2" and PChg "20".
                                If .Prev = 0 AndAlso .IPO <> 0 Then
                                    .Chg = CStr(.Last - .IPO)
                                    .PChg = CStr((CDbl(.Chg) * 100) / .IPO)
                                End If
Chg:
                                ' The 52-week high and low can only widen here. The >= and <=
                                ' comparisons also rewrite them when the value is unchanged.
                                If .High >= .High52wk Then .High52wk = .High
                                If .Low <= .Low52wk Then .Low52wk = .Low
                                ' Buy and sell shares are percentages of the accumulated volume,
                                ' and zero guards avoid division by zero. For example, AccVol 1000
                                ' and BuyVol 600 give 60.
                                If .BuyVol <> 0 AndAlso .AccVol <> 0 Then
                                    .PBuyVol = CDbl((.BuyVol / .AccVol) * 100)
                                Else
                                    .PBuyVol = 0
                                End If
                                If .SellVol <> 0 AndAlso .AccVol <> 0 Then
                                    .PSellVol = CDbl((.SellVol / .AccVol) * 100)
                                Else
                                    .PSellVol = 0
                                End If
                                ' The remainder that is neither buy nor sell is counted as
                                ' AtoCVol. AccVol 1000, BuyVol 600 and SellVol 300 give AtoCVol
                                ' 100 and PAtoCVol 10. With no buy or sell volume, all 1000 is
                                ' counted.
                                If .AccVol <> 0 AndAlso (.BuyVol + .SellVol) <> 0 Then
                                    .AtoCVol = .AccVol - (.BuyVol + .SellVol)
                                    .PAtoCVol = CDbl((.AtoCVol / .AccVol) * 100)
                                ElseIf .AccVol <> 0 AndAlso (.BuyVol + .SellVol) = 0 Then
                                    .AtoCVol = .AccVol
                                    .PAtoCVol = CDbl((.AtoCVol / .AccVol) * 100)
                                Else
                                    .AtoCVol = 0
                                    .PAtoCVol = 0
                                End If

                                ' The average price is read from field 23 of the raw text split on
                                ' ";". This happens only when there are at least 31 fields and the
                                ' value is numeric; otherwise Avg keeps its previous value, and
                                ' any error is swallowed.
                                Dim dtpro As String = ""
                                Try
                                    dtpro = Text
                                    If dtpro <> "" Then
                                        Dim dtproarr() As String = Nothing
                                        dtproarr = Split(dtpro, ";")
                                        If Not dtproarr Is Nothing AndAlso dtproarr.Length >= 31 Then
                                            TmpValue = dtproarr(23)
                                            If TmpValue <> "" AndAlso IsNumeric(TmpValue) Then
                                                .Avg = CDbl(TmpValue)
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try

                                ' Open0 and Open1 are always overwritten. Open2 is assigned only
                                ' when non-zero, so a zero in the message keeps the previous
                                ' value.
                                .Open0 = CDbl(ChkVal(oMsg.GetValue(SET_LE.Open0)))
                                .Open1 = CDbl(ChkVal(oMsg.GetValue(SET_LE.Open1)))
                                Dim Open2 As Double = CDbl(ChkVal(oMsg.GetValue(SET_LE.Open2)))
                                If Open2 <> 0 Then .Open2 = Open2
                                ' When the message gives a zero Open1 but a non-zero Open, Open1
                                ' takes the Open value.
                                If .Open <> 0 AndAlso .Open1 = 0 Then
                                    .Open1 = .Open
                                End If
                                .OpenVol0 = CDbl(ChkVal(oMsg.GetValue(SET_LE.OpenVol0)))
                                .OpenVol1 = CDbl(ChkVal(oMsg.GetValue(SET_LE.OpenVol1)))
                                .OpenVol2 = CDbl(ChkVal(oMsg.GetValue(SET_LE.OpenVol2)))
                            End With
                            ' The premium is recomputed after Last and the other prices are in
                            ' place; only then are colours and the grid refreshed.
                            CalculatePremuim()
                            SetFontColor()
                            If Not o3BBO Is Nothing Then
                                o3BBO.RefreshTextMatrix(Me)
                            End If
                            ' Cell (2,2) flashes only when Flash is on and the last price differs
                            ' at two decimals. For example, 10.004 and 10.001 both format as
                            ' "10.00" and do not flash.
                            If CDbl(o3BBO.Last).ToString("#,##0.00") <> oldPrice.ToString("#,##0.00") Then
                                If Flash = True Then
                                    oGridList.FlashActive(2, 2)
                                End If
                            End If
                        ElseIf Not o3BBO Is Nothing AndAlso Symbol = m_SymbolList & "-F" Then
                            With o3BBO
                                .ExcForeign = ChkVal(oMsg.GetValue(SET_LE.LastPrice))
                            End With
                            CalculatePremuim()
                            SetFontColor()
                            If Not o3BBO Is Nothing Then
                                o3BBO.RefreshTextMatrix(Me)
                            End If
                        ElseIf Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.IsWarrant AndAlso Symbol = o3BBO.UnderLyingSymbol Then
                            With o3BBO
                                .LastStkPrice = ChkVal(oMsg.GetValue(SET_LE.LastPrice))
                            End With
                            Call CalculatePremuim()
                            SetFontColor()
                            If Not o3BBO Is Nothing Then o3BBO.RefreshTextMatrix(Me)
                        End If
                    Catch ex As Exception
                        sErr = "Case LE " + ex.Message
                    End Try
                ' SS carries security status. It builds Sts_Special, a comma-terminated list of
                ' short codes, which CheckDisplayFlag turns into o3BBO.Flag at the end.
                Case "SS"
                    Try
                        Dim Sts_Special As String = ""
                        Dim arrStatus() As String = Nothing
                        Secnum = oMsg.GetValue(SET_SS.Secnum)
                        If Not o3BBO Is Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If Secnum = o3BBO.Secnum Then
                                    Dim SSN As String = ""
                                    Dim IPO As Double = 0
                                    ' Only the second split is used below. It drops the first
                                    ' three characters of Text and splits the rest on ";", so
                                    ' positions 20, 22 and 27 are counted in that array. Text
                                    ' shorter than three characters throws and is reported.
                                    arrStatus = Split(Text, ",", -1, CompareMethod.Text)
                                    SSN = Text.Substring(3, Text.Length - 3)
                                    arrStatus = Split(SSN, ";", -1, CompareMethod.Text)

                                    ' An empty IPO field means 0. A non-numeric one throws in CDbl
                                    ' and is reported through sErr.
                                    If oMsg.GetValue(SET_SS.IpoFlag) <> "" Then
                                        IPO = CDbl(oMsg.GetValue(SET_SS.IpoFlag))
                                    Else
                                        IPO = 0
                                    End If
                                    o3BBO.IPO = IPO

                                    ' The same IPO-based change as in LE is applied here, so a
                                    ' status message arriving after a quote still corrects Chg and
                                    ' PChg when there is no previous close.
                                    If o3BBO.Prev = 0 AndAlso o3BBO.IPO <> 0 Then
                                        o3BBO.Chg = CStr(o3BBO.Last - o3BBO.IPO)
                                        o3BBO.PChg = CStr((CDbl(o3BBO.Chg) * 100) / o3BBO.IPO)
                                    End If
                                    ' A positive IPO price makes "IPO=" plus the price the whole
                                    ' flag string, for example "IPO=12.50,", and every other flag
                                    ' in the Else part is skipped.
                                    If IPO > 0 Then
                                        Sts_Special = "IPO=" + Format(CDbl(ChkVal(oMsg.GetValue(SET_SS.IpoFlag))), "#,##0.00") + ","
                                    Else
                                        ' "S" yields "SP," and "P" yields "P,". These replace
                                        ' rather than append, but Sts_Special is still empty at
                                        ' this point.
                                        If oMsg.GetValue(SET_SS.C_IE_Flag) <> "" Then
                                            If (Trim(oMsg.GetValue(SET_SS.C_IE_Flag)).ToUpper = "S") Then
                                                Sts_Special = "SP,"
                                            End If
                                            If (Trim(oMsg.GetValue(SET_SS.C_IE_Flag)).ToUpper = "P") Then
                                                Sts_Special = "P,"
                                            End If
                                        End If
                                        ' Each comma-separated cash flag is mapped on its own. "R"
                                        ' becomes "NR", "P" becomes "NP", the other listed codes
                                        ' pass through unchanged, and unknown codes are dropped.
                                        ' For example, "R, CB" adds "NR,CB,".
                                        If oMsg.GetValue(SET_SS.Caf_Cash_flag) <> "" Then
                                            Dim arr() As String = Nothing
                                            Dim strCafCashFlag As String = Trim(oMsg.GetValue(SET_SS.Caf_Cash_flag))
                                            If strCafCashFlag <> "" Then
                                                arr = Split(strCafCashFlag, ",", -1, CompareMethod.Text)
                                                If Not arr Is Nothing Then
                                                    If arr.Length > 0 Then
                                                        For i As Integer = 0 To UBound(arr)
                                                            If arr(i).Trim <> "" Then
                                                                Select Case arr(i).Trim.ToUpper
                                                                    Case "R"
                                                                        Sts_Special = Sts_Special & "NR" & ","
                                                                    Case "P"
                                                                        Sts_Special = Sts_Special & "NP" & ","
                                                                    Case "NRC"
                                                                        Sts_Special = Sts_Special & "NRC" & ","
                                                                    Case "NPC"
                                                                        Sts_Special = Sts_Special & "NPC" & ","
                                                                    Case "C"
                                                                        Sts_Special = Sts_Special & "C" & ","
                                                                    Case "CB"
                                                                        Sts_Special = Sts_Special & "CB" & ","
                                                                    Case "CS"
                                                                        Sts_Special = Sts_Special & "CS" & ","
                                                                    Case "CF"
                                                                        Sts_Special = Sts_Special & "CF" & ","
                                                                    Case "CC"
                                                                        Sts_Special = Sts_Special & "CC" & ","
                                                                End Select
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If
                                        End If
                                        If oMsg.GetValue(SET_SS.Market) <> "" Then
                                            If Trim(oMsg.GetValue(SET_SS.Market)).ToUpper = "M" Then
                                                Sts_Special = Sts_Special & "XM" & ","
                                            End If
                                        End If

                                        ' One option letter adds its code prefixed with "X". The
                                        ' InStr check, which ignores case, prevents the same code
                                        ' from appearing twice.
                                        If oMsg.GetValue(SET_SS.OptionFlag) <> "" Then
                                            Select Case Trim(oMsg.GetValue(SET_SS.OptionFlag)).ToUpper
                                                Case "D"
                                                    If InStr(Sts_Special, "XD", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XD" & ","
                                                    End If
                                                Case "R"
                                                    If InStr(Sts_Special, "XR", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XR" & ","
                                                    End If
                                                Case "A"
                                                    If InStr(Sts_Special, "XA", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XA" & ","
                                                    End If
                                                Case "I"
                                                    If InStr(Sts_Special, "XI", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XI" & ","
                                                    End If
                                                Case "W"
                                                    If InStr(Sts_Special, "XW", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XW" & ","
                                                    End If
                                                Case "N"
                                                    If InStr(Sts_Special, "XN", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XN" & ","
                                                    End If
                                                Case "T"
                                                    If InStr(Sts_Special, "XT", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XT" & ","
                                                    End If
                                                Case "S"
                                                    If InStr(Sts_Special, "XS", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XS" & ","
                                                    End If
                                                Case "B"
                                                    If InStr(Sts_Special, "XB", CompareMethod.Text) <= 0 Then
                                                        Sts_Special = Sts_Special & "XB" & ","
                                                    End If
                                            End Select
                                        End If

                                        Try
                                            Dim SDelta As String = "S"
                                            ' Only a delta flag of "S" adds "S,"; other values are
                                            ' ignored, and a failure here is swallowed.
                                            Dim D_Flag As String = Trim(oMsg.GetValue(SET_SS.C_Delta_Flag)).ToUpper
                                            If D_Flag <> "" Then
                                                Select Case D_Flag
                                                    Case "S"
                                                        Sts_Special = Sts_Special + SDelta + ","
                                                End Select
                                            End If
                                        Catch ex As Exception
                                        End Try

                                        If Sts_Special Is Nothing Then Sts_Special = ""
                                        ' AltFlag is trimmed but not upper-cased, so only an
                                        ' uppercase "H" or "R" adds a code.
                                        If oMsg.GetValue(SET_SS.AltFlag) <> "" Then
                                            Select Case Trim(oMsg.GetValue(SET_SS.AltFlag))
                                                Case "H"
                                                    Sts_Special = Sts_Special & "H" & ","
                                                Case "R"
                                                    Sts_Special = Sts_Special & "R" & ","
                                            End Select
                                        End If

                                        If oMsg.GetValue(SET_SS.FutureFlag) <> "" Then
                                            If Trim(oMsg.GetValue(SET_SS.FutureFlag)).ToUpper = "C" Then
                                                Sts_Special = Sts_Special & "NC" & ","
                                            End If
                                        End If

                                        ' TradingPhase "Z" adds "ST,". This comparison is
                                        ' case-sensitive.
                                        If oMsg.GetValue(SET_SS.TradingPhase) <> "" Then
                                            If Trim(oMsg.GetValue(SET_SS.TradingPhase)) = "Z" Then
                                                Sts_Special = Sts_Special & "ST" & ","
                                            End If
                                        End If

                                        ' Raw field 20, upper-cased, is appended verbatim when it
                                        ' is "Z" or "T". With phase "Z" in both sources, the list
                                        ' therefore gets both "ST," and "Z,".
                                        If arrStatus.Length >= 21 Then
                                            Dim xx As String = ""
                                            xx = arrStatus(20).Trim.ToUpper
                                            If xx = "Z" Then
                                                Sts_Special = Sts_Special + arrStatus(20).Trim.ToUpper + ","
                                            ElseIf xx = "T" Then
                                                Sts_Special = Sts_Special + arrStatus(20).Trim.ToUpper + ","
                                            End If
                                        End If

                                        ' Order book state is handled only when the raw text has
                                        ' at least 26 fields and bSupportOrderBookState is set.
                                        ' The event is raised after CheckMarketStatus, with
                                        ' o3BBO.OrderBookStateCode as it stands at that moment.
                                        If arrStatus.Length >= 26 Then
                                            If bSupportOrderBookState Then
                                                CheckMarketStatus(oMsg.GetValue(SET_SS.Match_Status), True)
                                                RaiseEvent OrderBookStateChanged(o3BBO.OrderBookStateCode)
                                            End If

                                        End If

                                        ' A "RESET" in raw field 27 replaces Ceiling and Floor
                                        ' with the reset lines. Time is set from raw field 22 when
                                        ' it parses, or from the local clock otherwise, and then
                                        ' ClearDRxSessionStat runs.
                                        If arrStatus.Length >= 28 Then
                                            If arrStatus(27).Trim <> "" Then
                                                If arrStatus(27).Trim.ToUpper = "RESET" Then
                                                    If Not o3BBO Is Nothing Then
                                                        o3BBO.Ceiling = ChkVal(oMsg.GetValue(SET_SS.C_Reset_line))
                                                        o3BBO.Floor = ChkVal(oMsg.GetValue(SET_SS.F_Reset_Line))
                                                        If arrStatus(22).Trim <> "" AndAlso IsDate(arrStatus(22).Trim) Then
                                                            o3BBO.Time = CDate(arrStatus(22).Trim).ToString("HH:mm:ss")
                                                        Else
                                                            o3BBO.Time = Now.ToString("HH:mm:ss")
                                                        End If
                                                    End If
                                                    Call ClearDRxSessionStat()
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' The display flag is recomputed from the built string in
                                    ' every matched case, including the IPO-only case.
                                    o3BBO.Flag = CheckDisplayFlag(Sts_Special)

                                    Call SetFontColor()
                                    If Not o3BBO Is Nothing Then o3BBO.RefreshTextMatrix(Me)
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        sErr = "Case SS " + ex.Message
                    End Try
                ' PD adds buy-side volume to BigLot in board lots, formatted to a whole number.
                ' For example, 25,000 shares with a BoardLot of 100 add 250 lots. Sell-side rows
                ' are ignored.
                Case "PD"
                    Try
                        Secnum = oMsg.GetValue(SET_PD.Secnum)
                        If Not o3BBO Is Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If Secnum = o3BBO.Secnum Then
                                    If oMsg.GetValue(SET_PD.Side) = "B" Then
                                        Dim bkbvol As Double = ChkVal(oMsg.GetValue(SET_PD.Volume))
                                        With o3BBO
                                            .BigLot += CDbl(Format(bkbvol / .BoardLot, "#,##0"))
                                        End With
                                        SetFontColor()
                                        If Not o3BBO Is Nothing Then
                                            Call o3BBO.RefreshTextMatrix(Me)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        sErr = "Case PD " + ex.Message
                    End Try
                ' DC reverses PD by subtracting the same lot count from BigLot, never going below
                ' zero.
                Case "DC"
                    Try
                        Secnum = oMsg.GetValue(SET_DC.Secnum)
                        If Not o3BBO Is Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If o3BBO.Secnum = Secnum Then
                                    If oMsg.GetValue(SET_DC.Side) = "B" Then
                                        Dim bkbvol As Double = ChkVal(oMsg.GetValue(SET_DC.Volume))
                                        With o3BBO
                                            ' The guard compares against the unrounded quotient,
                                            ' while the subtraction uses the formatted whole
                                            ' number. With BigLot 3 and 500 shares at a lot of
                                            ' 100, 5 exceeds 3 and BigLot becomes 0.
                                            If .BigLot >= CDbl(bkbvol / .BoardLot) Then
                                                .BigLot -= CDbl(Format(bkbvol / .BoardLot, "#,##0"))
                                            Else
                                                .BigLot = 0
                                            End If
                                        End With
                                        SetFontColor()
                                        If Not o3BBO Is Nothing Then
                                            Call o3BBO.RefreshTextMatrix(Me)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        sErr = "Case DC " + ex.Message
                    End Try
                ' PO updates the shared timestamps strTimeOfServer and MaxPoTimeStamp for any
                ' security, before the Secnum check below.
                Case "PO"
                    Try
                        Dim TmpValue As String = ""
                        TmpValue = oMsg.GetValue(SET_PO.Time)
                        If IsDate(TmpValue) Then
                            TmpValue = Now.ToString("yyyy-MM-dd") + " " + CDate(TmpValue).ToString("HH:mm:ss")
                            strTimeOfServer = TmpValue
                            MaxPoTimeStamp = TmpValue
                        End If

                        Dim bSetPoTime As Boolean
                        ' When dictDisplayATOATC is empty, IsDisplayPoTime decides whether the PO
                        ' time is shown. Styles and backgrounds are reapplied only when that
                        ' decision changes.
                        If dictDisplayATOATC.Count <= 0 Then
                            bSetPoTime = IsDisplayPoTime()
                            If bSetPoTime <> bDisplayPoTime Then
                                bDisplayPoTime = bSetPoTime
                                If bSetPoTime Then
                                    ' This single-line If…Else picks POVol when DisplayPOVol is
                                    ' set and the style is not already POVol, and AccVol in every
                                    ' other case.
                                    If DisplayPOVol AndAlso ePOVolAccVolStyle <> enumPOVolAccVol.POVol Then ePOVolAccVolStyle = enumPOVolAccVol.POVol Else ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                                Else
                                    If ePOVolAccVolStyle <> enumPOVolAccVol.AccVol Then ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                                End If
                                SetPoBgStyle()
                                SetPOVolAccVolStyle()
                                SetPOVolAccVolBgStyle()
                            End If
                            bSetPoTime = False
                        End If

                        Secnum = oMsg.GetValue(SET_PO.Secnum)
                        If Not o3BBO Is Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If o3BBO.Secnum = Secnum Then
                                    ' PO is stored as received. POVol and BasePrice are parsed in
                                    ' separate silent Try blocks, so a bad value in either keeps
                                    ' its previous value without blocking the other.
                                    o3BBO.PO = oMsg.GetValue(SET_PO.Price)
                                    Try : o3BBO.POVol = CInt(oMsg.GetValue(SET_PO.Vol)) : Catch ex As Exception : End Try
                                    Try : o3BBO.BasePrice = CDbl(oMsg.GetValue(SET_PO.BasePrice)) : Catch ex As Exception : End Try
                                    ' A zero or negative price becomes "N/A", which the numeric
                                    ' checks below treat as not numeric.
                                    If o3BBO.PO <= 0 Then o3BBO.PO = "N/A"
                                    ' POTime gets the dated, reformatted stamp when the time
                                    ' parsed, and the raw time field otherwise.
                                    o3BBO.POTime = TmpValue

                                    bSetPoTime = True
                                End If
                            End If
                        End If

                        If dictDisplayATOATC.Count <= 0 Then SetActivePOTime(True)
                        SetDisplayPOPC()

                        If Not o3BBO Is Nothing Then
                            Dim mColor As Color = NoChgColor
                            ' Colour precedence is as follows. A non-numeric price or a zero price
                            ' or base price gives the no-change colour. A price equal to the
                            ' ceiling or floor gives their colours. Anything else is compared with
                            ' the base price.
                            If Not IsNumeric(o3BBO.PO) OrElse CDbl(o3BBO.BasePrice) = 0 OrElse CDbl(o3BBO.PO) = 0 Then
                                mColor = NoChgColor
                            ElseIf CDbl(o3BBO.PO) = o3BBO.Ceiling Then
                                mColor = CeilingColor
                            ElseIf CDbl(o3BBO.PO) = o3BBO.Floor Then
                                mColor = FloorColor
                            Else
                                mColor = GetCompareColor(o3BBO.BasePrice, o3BBO.PO)
                            End If
                            RefreshFontColor(3, 4, mColor)
                            RefreshFontColor(4, 4, mColor)
                        End If

                        If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                            If IsNumeric(o3BBO.PO) Then
                                ' A numeric PO is shown with two decimals, such as "1,234.50";
                                ' "N/A" is shown as is.
                                RefreshTextMatrix(4, 4, Format(CDbl(o3BBO.PO), "#,##0.00"))
                            Else
                                RefreshTextMatrix(4, 4, o3BBO.PO)
                            End If
                        End If

                        If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso ePOVolAccVolStyle = enumPOVolAccVol.POVol Then
                            ' Cell (8,7) is written only in POVol style. When DisplayVolume is
                            ' off, it shows POVol times BoardLot, so 30 lots of 100 give "3,000";
                            ' when it is on, it shows POVol as is.
                            If Not DisplayVolume Then RefreshTextMatrix(8, 7, Format(o3BBO.POVol * o3BBO.BoardLot, "#,##0")) Else RefreshTextMatrix(8, 7, Format(o3BBO.POVol, "#,##0"))
                        End If
                    Catch ex As Exception
                        sErr = "Case PO" + ex.Message
                    End Try
                Case Else
            End Select
        Finally
            ' This runs after every branch, but only a non-empty sErr raises SendErrorMsg,
            ' labelled "Sub DataInTfex " with the raw text appended.
            If sErr <> "" Then
                RaiseEvent SendErrorMsg("Sub DataInTfex ", sErr & " -> " & Text)
            End If
        End Try
    End Sub

#End Region

End Class
