' Applies one incoming broadcast message to the single instrument this control shows, held in
' o3BBO. The parsed message in oMsg selects the branch by MsgType, and several branches also
' re-split the raw line in Text by position, so both are assumed to describe the same message.
' Most branches act only when the message's symbol or security number matches the shown
' instrument. They then store fields, recompute derived values such as premium and the bid/offer
' volume graph, recolor with SetFontColor and repaint through o3BBO.RefreshTextMatrix(Me). Depth
' and last-price changes also flash grid cells, using old values captured before the overwrite and
' class-level fields kept between calls.
Option Explicit On

Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.BroadcastMsg.Message

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region "DataIn"
    ''' <summary>
    ''' Text must be the same raw line that oMsg was parsed from, because the TPB, TPS, LE and SS
    ''' branches split it again by position. Each branch catches and logs its own errors, so one bad
    ''' message does not stop later ones. The NV branch has no Catch, so an exception there leaves
    ''' this method after the Finally runs.
    ''' </summary>
    Private Sub DataInSet(ByVal Text As String)

        Dim sSymbol As String
        Dim sSecnum As String = "0"
        Dim sTime As String
        ' Stays empty unless a branch's Catch fills it. The Finally raises SendErrorMsg only when
        ' it is non-empty, so errors caught in the IS and TP branches are logged but never raised.
        Dim sErrorMsg As String = ""

        Try

            ' Message types with no matching Case fall through with no effect, and the Finally
            ' then has nothing to report.
            Select Case oMsg.MsgType
                'ExchageMarket;IS;Segment;StrikeYear;Call/Put;ExcerciseStyle;UnderlyingSymbol;ContractNumber;ContractSize;UnderlyingContractMultiplier;TypeOfContract;Status;LastMaturitiesOfProduct;LastStockPrice
                Case "IS"
                    Try
                    ' The IS branch only reacts to series whose underlying is this fixed symbol.
                    ' The comparison at the next line trims and upper-cases the stored underlying,
                    ' so " set50" would also match.
                    sSymbol = "SET50"
                    If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") Then
                        ' The message must also carry status "A" and maturity "95" exactly, with
                        ' no trimming, so any other value on either field leaves the stored price
                        ' untouched.
                        If (Trim(o3BBO.UnderLyingSymbol.ToUpper) = sSymbol) AndAlso (oMsg.GetValue(SET_IS.StatusCodeIS) = "A") AndAlso (oMsg.GetValue(SET_IS.Maturity) = "95") Then
                            With o3BBO
                                ' CDbl throws on an empty or non-numeric field. The inner Catch
                                ' then logs the error and skips the premium recalculation and
                                ' repaint.
                                .LastStkPrice = CDbl(oMsg.GetValue(SET_IS.LastStockPrice))
                            End With
                            ' The premium is recalculated before SetFontColor and the repaint, so
                            ' the grid shows values derived from the new underlying price.
                            Call CalculatePremuim()
                            SetFontColor()
                            Call o3BBO.RefreshTextMatrix(Me)
                        End If
                    End If
                    Catch ex As Exception
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try

                'Derivative Net Asset Value
                Case "NV"
                    '0;NV;Date;Symbol;NAV;Volume
                    sSymbol = oMsg.GetValue(0)

                    ' NV values apply only when the shown symbol matches the message symbol and is
                    ' a key of dictETFFunds. In this branch GetValue(0) is read as the symbol and
                    ' GetValue(1) as the value.
                    If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (o3BBO.Symbol = sSymbol) AndAlso (dictETFFunds.ContainsKey(sSymbol) = True) Then
                        ' INAV is stored even when it is not painted below, so the value is
                        ' already in place for a later full refresh.
                        o3BBO.INAV = mdlFunction.ChkVal(oMsg.GetValue(1))
                        Dim this_color As Color = ValueColor

                        ' Only the cell at row 4, column 2 is written, and only in the Premium
                        ' order-book state. In other states the grid keeps whatever it showed.
                        If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                            RefreshFontColor(4, 2, this_color)
                            ' Four decimals with grouping, so 1234.5 shows as "1,234.5000" and
                            ' 12.3456 as "12.3456".
                            RefreshTextMatrix(4, 2, Format(o3BBO.INAV, "#,##0.0000"))
                        End If
                    End If

                Case "AP"
                    'I;AP;SecNum;AvgPrice
                    Try
                        ' AP messages carry a security number instead of a symbol, so the match is
                        ' on o3BBO.Secnum as a string.
                        sSecnum = oMsg.GetValue(SET_AP.SecNum)

                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") Then
                            If sSecnum = o3BBO.Secnum Then
                                ' ChkVal runs before the IsNumeric test below, so whatever it
                                ' returns decides between a formatted price and "N/A".
                                o3BBO.Avg = mdlFunction.ChkVal(oMsg.GetValue(SET_AP.AvgPrice))
                                ' Both the label row 3 and the value row 4 of column 1 take the
                                ' same color, so the pair stays visually consistent.
                                RefreshFontColor(3, 1, GetCheckColorComplete(o3BBO.Avg))
                                RefreshFontColor(4, 1, GetCheckColorComplete(o3BBO.Avg))
                                If IsNumeric(o3BBO.Avg) Then
                                    ' Two decimals with grouping, so an average of 1234.5 shows as
                                    ' "1,234.50".
                                    RefreshTextMatrix(4, 1, Format(CDbl(o3BBO.Avg), "#,##0.00"))
                                Else
                                    ' A non-numeric average is shown as "N/A" instead of letting
                                    ' Format or CDbl throw.
                                    RefreshTextMatrix(4, 1, "N/A")
                                End If

                            End If
                        End If

                    Catch ex As Exception
                        sErrorMsg = "Case AP " & ex.Message
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try

                Case "TP"
                    Try
                        ' TP updates one depth level on one side. GetValue(1) is the symbol, 2 the
                        ' side, 3 the level, 4 the price and 5 the volume.
                        sSymbol = oMsg.GetValue(1)
                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (o3BBO.Symbol = sSymbol) Then

                            'TP,PTTEP,1,B,10.80,10.79,790000
                            'SET TP,PTTEP,1,B,10.80,10.79,790000,,,,,,,,,,,,,,80
                            Dim sSide As String = oMsg.GetValue(2)
                            ' Kept as a string and turned into a number by CInt in the Select. A
                            ' non-numeric level throws there and is logged by the branch's Catch.
                            Dim iIndex As String = mdlFunction.ChkVal(oMsg.GetValue(3))
                            Dim dBid As String = mdlFunction.ChkVal(oMsg.GetValue(4))
                            Dim lBidVol As String = mdlFunction.ChkVal(oMsg.GetValue(5))
                            ' Receives the level's previous volume before it is overwritten, so
                            ' the flash logic at the end can compare old with new.
                            Dim lOldVol As String = ""
                            With o3BBO
                                ' Only "B" and "S" change fields. Any other side, or a level
                                ' outside 1 to 5, leaves o3BBO unchanged but still runs the
                                ' recalculation, repaint and flash call below.
                                If sSide = "B" Then
                                    Select Case CInt(iIndex)
                                        Case 1
                                            lOldVol = .BidVol1
                                            ' Only level 1 passes through CompareATOATC together
                                            ' with its volume. Levels 2 to 5 store the raw price
                                            ' string.
                                            .Bid1 = CompareATOATC(dBid, lBidVol)
                                            ' CLng throws on a non-numeric or out-of-range volume.
                                            ' The price above has already been stored by then.
                                            .BidVol1 = CLng(lBidVol)
                                        Case 2
                                            lOldVol = .BidVol2
                                            .Bid2 = dBid
                                            .BidVol2 = CLng(lBidVol)
                                        Case 3
                                            lOldVol = .BidVol3
                                            .Bid3 = dBid
                                            .BidVol3 = CLng(lBidVol)
                                        Case 4
                                            lOldVol = .BidVol4
                                            .Bid4 = dBid
                                            .BidVol4 = CLng(lBidVol)
                                        Case 5
                                            lOldVol = .BidVol5
                                            .Bid5 = dBid
                                            .BidVol5 = CLng(lBidVol)
                                    End Select
                                ElseIf sSide = "S" Then
                                    Select Case CInt(iIndex)
                                        Case 1
                                            lOldVol = .OffVol1
                                            ' Mirrors the bid side. For example, side "S", level
                                            ' 2, price 10.5 and volume 3000 save the old OffVol2,
                                            ' then set Off2 to "10.5" and OffVol2 to 3000.
                                            .Off1 = CompareATOATC(dBid, lBidVol)
                                            .OffVol1 = CLng(lBidVol)
                                        Case 2
                                            lOldVol = .OffVol2
                                            .Off2 = dBid
                                            .OffVol2 = CLng(lBidVol)
                                        Case 3
                                            lOldVol = .OffVol3
                                            .Off3 = dBid
                                            .OffVol3 = CLng(lBidVol)
                                        Case 4
                                            lOldVol = .OffVol4
                                            .Off4 = dBid
                                            .OffVol4 = CLng(lBidVol)
                                        Case 5
                                            lOldVol = .OffVol5
                                            .Off5 = dBid
                                            .OffVol5 = CLng(lBidVol)
                                    End Select
                                End If
                                ' The graph is recomputed, colors reset and the grid repainted
                                ' before the flash, so the flash lands on the refreshed cell.
                                Call CalculatePBidOffVolGraph()
                                Call SetFontColor()
                                If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)
                                ' The saved old volume is passed through ChkVal before CDbl
                                ' converts it for the flash call.
                                lOldVol = mdlFunction.ChkVal(lOldVol)

                                ' Receives the level, the side and the new and old volumes. For
                                ' example, level 1 on "B" with old 500 and new 800 passes (1, "B",
                                ' 800, 500).
                                Call DisplayFlashActiveVolumeSET(CInt(iIndex), sSide, CDbl(lBidVol), CDbl(lOldVol))
                            End With
                        End If
                    Catch ex As Exception
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try
                Case "TPB"

                    Try
                        Dim bContainsTPB As Boolean = False
                        Dim sArrFieldTPB() As String = Nothing
                        Dim sArrDataTPB() As String = Nothing
                        ' The raw line is split on commas only to decide below whether the message
                        ' carries ten depth levels or five.
                        sArrFieldTPB = Split(Text, ",", , CompareMethod.Text)

                        'TPB,1436,Q;1,405.35,406,419.2,408.4,661.6,1351.8,659.8,1351.4,659.6,800608.5,09:37:11.258,Sell,Buy,,409.4,409.2,408.8,408.6,408.4,1358.4,1351.8,1350.6,1352.2,659.8,0.306

                        ' 0 TPB      
                        ' 1 1413    
                        ' 2 Q;20,22.6,21.2,22.4,0,0,0,0 
                        ' 3 5400
                        ' 4 22
                        ' 5 22
                        ' 6 0
                        ' 7 0
                        ' 8 0
                        ' 9 0
                        ' 10 47.1748
                        ' 11 09:57:48.586
                        ' 12 Buy
                        ' 13 Buy
                        ' 14 
                        ' 15 22.4
                        ' 16 0

                        If (sArrFieldTPB.Length >= 2) Then

                            ' Field 1 of the comma split is split again on semicolons. For
                            ' example, "TPB,1436,Q;1,..." has "1436" as field 1, which yields one
                            ' part, so only levels 1 to 5 are read.
                            sArrDataTPB = Split(sArrFieldTPB(1).Trim, ";", , CompareMethod.Text)

                            ' Fifteen or more semicolon parts switch on levels 6 to 10, both for
                            ' reading values and for flashing.
                            If (sArrDataTPB.Length >= 15) Then
                                bContainsTPB = True
                            End If

                        End If

                        ' The symbol comes from the parsed message, not from the raw split above.
                        sSymbol = oMsg.GetValue(SET_TPB.Symbol)

                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (sSymbol = o3BBO.Symbol) Then

                            ' These are class-level fields, so they are zeroed and then refilled
                            ' from the current depth before any new values are written.
                            oldBidVolSET1 = 0 : oldBidVolSET2 = 0 : oldBidVolSET3 = 0 : oldBidVolSET4 = 0 : oldBidVolSET5 = 0
                            oldBidVolSET6 = 0 : oldBidVolSET7 = 0 : oldBidVolSET8 = 0 : oldBidVolSET9 = 0 : oldBidVolSET10 = 0

                            With o3BBO
                                ' Old volumes for all ten levels are captured even for a
                                ' five-level message. Levels 6 to 10 are only compared later when
                                ' bContainsTPB is set.
                                oldBidVolSET1 = .BidVol1
                                oldBidVolSET2 = .BidVol2
                                oldBidVolSET3 = .BidVol3
                                oldBidVolSET4 = .BidVol4
                                oldBidVolSET5 = .BidVol5

                                oldBidVolSET6 = .BidVol6
                                oldBidVolSET7 = .BidVol7
                                oldBidVolSET8 = .BidVol8
                                oldBidVolSET9 = .BidVol9
                                oldBidVolSET10 = .BidVol10

                                ' Volumes are written before prices because level 1's price is
                                ' passed through CompareATOATC together with .BidVol1, which must
                                ' already hold the new value.
                                .BidVol1 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid1Vol))
                                .BidVol2 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid2Vol))
                                .BidVol3 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid3Vol))

                                sTime = oMsg.GetValue(SET_TPB.Time)
                                ' If the message time parses as a date, today's date in yyyy-MM-dd
                                ' form is prefixed and the result stored as the server time. For
                                ' example, "09:57:48" becomes "<today> 09:57:48". Otherwise
                                ' strTimeOfServer keeps its previous value.
                                If (IsDate(sTime)) Then
                                    sTime = Now.ToString("yyyy-MM-dd") & " " & sTime
                                    strTimeOfServer = sTime
                                End If
                                ' Only the best bid goes through CompareATOATC. Bids 2 and 3 store
                                ' the checked value directly.
                                .Bid1 = CompareATOATC(mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid1)), .BidVol1)
                                .Bid2 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid2))
                                .Bid3 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid3))
                                ' Levels 4 to 10 sit in their own Try. A failure there is logged,
                                ' but levels 1 to 3 are already stored and the repaint and flashes
                                ' below still run.
                                Try
                                    .BidVol4 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid4Vol))
                                    .BidVol5 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid5Vol))
                                    .Bid4 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid4))
                                    .Bid5 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid5))

                                    ' Levels 6 to 10 are read only for messages found to carry ten
                                    ' levels. Otherwise those fields keep their previous values.
                                    If (bContainsTPB = True) Then

                                        .BidVol6 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid6Vol))
                                        .BidVol7 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid7Vol))
                                        .BidVol8 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid8Vol))
                                        .BidVol9 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid9Vol))
                                        .BidVol10 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid10Vol))

                                        .Bid6 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid6))
                                        .Bid7 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid7))
                                        .Bid8 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid8))
                                        .Bid9 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid9))
                                        .Bid10 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPB.Bid10))

                                    End If
                                Catch ex As Exception
                                    Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                                End Try


                            End With

                            ' Derived graph values, colors and the grid are refreshed once for the
                            ' whole message, after all levels are stored.
                            Call CalculatePBidOffVolGraph()
                            Call SetFontColor()
                            If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)

                            ' Parameter is the number of depth levels being displayed. For
                            ' example, Parameter 3 checks levels 1 to 3 and never flashes levels 4
                            ' and up.
                            If Parameter >= 1 Then
                                ' Old and new volumes are compared as whole-number grouped
                                ' strings, so a change that rounds away, such as 1000 to 1000.4
                                ' (both "1,000"), does not flash.
                                If CDbl(o3BBO.BidVol1).ToString("#,##0") <> CDbl(oldBidVolSET1).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        ' The color depends on the direction of the change from
                                        ' old to new volume, and is stored in a class-level field
                                        ' before the flash call.
                                        colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET1, o3BBO.BidVol1)
                                        ' Bid volume level n flashes at grid row 17 + n, column 1,
                                        ' so level 1 is row 18 and level 5 is row 22.
                                        oGridList.FlashActiveBidOffVol(18, 1, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            If Parameter >= 2 Then
                                If CDbl(o3BBO.BidVol2).ToString("#,##0") <> CDbl(oldBidVolSET2).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET2, o3BBO.BidVol2)
                                        oGridList.FlashActiveBidOffVol(19, 1, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            If Parameter >= 3 Then
                                If CDbl(o3BBO.BidVol3).ToString("#,##0") <> CDbl(oldBidVolSET3).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET3, o3BBO.BidVol3)
                                        oGridList.FlashActiveBidOffVol(20, 1, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            If Parameter >= 4 Then
                                If CDbl(o3BBO.BidVol4).ToString("#,##0") <> CDbl(oldBidVolSET4).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET4, o3BBO.BidVol4)
                                        oGridList.FlashActiveBidOffVol(21, 1, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            If Parameter >= 5 Then
                                If CDbl(o3BBO.BidVol5).ToString("#,##0") <> CDbl(oldBidVolSET5).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET5, o3BBO.BidVol5)
                                        oGridList.FlashActiveBidOffVol(22, 1, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            'Added MO 8 products
                            If (bContainsTPB = True) Then

                                ' Levels 6 to 10 continue the row numbering at rows 23 to 27. They
                                ' are checked only for ten-level messages and only as far as
                                ' Parameter allows.
                                If Parameter >= 6 Then
                                    If CDbl(o3BBO.BidVol6).ToString("#,##0") <> CDbl(oldBidVolSET6).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET6, o3BBO.BidVol6)
                                            oGridList.FlashActiveBidOffVol(23, 1, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                                If Parameter >= 7 Then
                                    If CDbl(o3BBO.BidVol7).ToString("#,##0") <> CDbl(oldBidVolSET7).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET7, o3BBO.BidVol7)
                                            oGridList.FlashActiveBidOffVol(24, 1, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                                If Parameter >= 8 Then
                                    If CDbl(o3BBO.BidVol8).ToString("#,##0") <> CDbl(oldBidVolSET8).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET8, o3BBO.BidVol8)
                                            oGridList.FlashActiveBidOffVol(25, 1, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                                If Parameter >= 9 Then
                                    If CDbl(o3BBO.BidVol9).ToString("#,##0") <> CDbl(oldBidVolSET9).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET9, o3BBO.BidVol9)
                                            oGridList.FlashActiveBidOffVol(26, 1, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                                If Parameter >= 10 Then
                                    If CDbl(o3BBO.BidVol10).ToString("#,##0") <> CDbl(oldBidVolSET10).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldBidVolSET10, o3BBO.BidVol10)
                                            oGridList.FlashActiveBidOffVol(27, 1, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                            End If


                        End If

                    Catch ex As Exception
                        sErrorMsg = "Case TPB " & ex.Message
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try

                Case "TPS"
                    'SET TPS,PTTEP,1,S,10.8,10.79,790000,123,456,7890,,,,,,,,,,,,76,i45
                    Try

                        Dim bContainsTPS As Boolean = False
                        Dim sArrFieldTPS() As String = Nothing
                        Dim sArrDataTPS() As String = Nothing
                        ' Same ten-level test as TPB: semicolon parts of comma field 1 must number
                        ' at least 15.
                        sArrFieldTPS = Split(Text, ",", , CompareMethod.Text)

                        'TPB,1436,Q;1,405.35,406,419.2,408.4,661.6,1351.8,659.8,1351.4,659.6,800608.5,09:37:11.258,Sell,Buy,,409.4,409.2,408.8,408.6,408.4,1358.4,1351.8,1350.6,1352.2,659.8,0.306

                        ' 0 TPS      
                        ' 1 1413    
                        ' 2 Q;20,22.6,21.2,22.4,0,0,0,0 
                        ' 3 5400
                        ' 4 22
                        ' 5 22
                        ' 6 0
                        ' 7 0
                        ' 8 0
                        ' 9 0
                        ' 10 47.1748
                        ' 11 09:57:48.586
                        ' 12 Buy
                        ' 13 Buy
                        ' 14 
                        ' 15 22.4
                        ' 16 0

                        If (sArrFieldTPS.Length >= 2) Then

                            sArrDataTPS = Split(sArrFieldTPS(1).Trim, ";", , CompareMethod.Text)

                            If (sArrDataTPS.Length >= 15) Then
                                bContainsTPS = True
                            End If

                        End If

                        ' The offer side is matched by the symbol from the parsed message, exactly
                        ' as on the bid side.
                        sSymbol = oMsg.GetValue(SET_TPS.Symbol)

                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (sSymbol = o3BBO.Symbol) Then

                            ' Class-level old offer volumes are reset and then refilled from the
                            ' current depth, mirroring the bid side.
                            oldOffVolSET1 = 0 : oldOffVolSET2 = 0 : oldOffVolSET3 = 0 : oldOffVolSET4 = 0 : oldOffVolSET5 = 0
                            oldOffVolSET6 = 0 : oldOffVolSET7 = 0 : oldOffVolSET8 = 0 : oldOffVolSET9 = 0 : oldOffVolSET10 = 0

                            With o3BBO
                                oldOffVolSET1 = .OffVol1
                                oldOffVolSET2 = .OffVol2
                                oldOffVolSET3 = .OffVol3
                                oldOffVolSET4 = .OffVol4
                                oldOffVolSET5 = .OffVol5

                                oldOffVolSET6 = .OffVol6
                                oldOffVolSET7 = .OffVol7
                                oldOffVolSET8 = .OffVol8
                                oldOffVolSET9 = .OffVol9
                                oldOffVolSET10 = .OffVol10


                                ' Offer volumes come before prices so that .OffVol1 is current
                                ' when the best offer goes through CompareATOATC.
                                .OffVol1 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off1Vol))
                                .OffVol2 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off2Vol))
                                .OffVol3 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off3Vol))

                                sTime = oMsg.GetValue(SET_TPS.Time)
                                ' Same time handling as TPB. A date-parsable time gets today's
                                ' date prefixed and becomes strTimeOfServer.
                                If (IsDate(sTime)) Then
                                    sTime = Now.ToString("yyyy-MM-dd") & " " & sTime
                                    strTimeOfServer = sTime
                                End If
                                ' Only the best offer passes through CompareATOATC. Offers 2 to 10
                                ' store the checked value directly.
                                .Off1 = CompareATOATC(mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off1)), .OffVol1)
                                .Off2 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off2))
                                .Off3 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off3))
                                ' Offer levels 4 to 10 are isolated in a Try, so a failure there
                                ' still leaves levels 1 to 3 updated and the repaint running.
                                Try
                                    .OffVol4 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off4Vol))
                                    .OffVol5 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off5Vol))
                                    .Off4 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off4))
                                    .Off5 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off5))

                                    If (bContainsTPS = True) Then

                                        .OffVol6 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off6Vol))
                                        .OffVol7 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off7Vol))
                                        .OffVol8 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off8Vol))
                                        .OffVol9 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off9Vol))
                                        .OffVol10 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off10Vol))

                                        .Off6 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off6))
                                        .Off7 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off7))
                                        .Off8 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off8))
                                        .Off9 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off9))
                                        .Off10 = mdlFunction.ChkVal(oMsg.GetValue(SET_TPS.Off10))

                                    End If


                                Catch ex As Exception
                                    Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                                End Try

                            End With

                            ' Graph, colors and grid are refreshed once after all offer levels are
                            ' written, before any flashes.
                            Call CalculatePBidOffVolGraph()
                            Call SetFontColor()
                            If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)

                            ' Offer level n flashes at row 17 + n like the bid side, but in column
                            ' 4 instead of column 1.
                            If Parameter >= 1 Then
                                If CDbl(o3BBO.OffVol1).ToString("#,##0") <> CDbl(oldOffVolSET1).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET1, o3BBO.OffVol1)
                                        oGridList.FlashActiveBidOffVol(18, 4, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            If Parameter >= 2 Then
                                If CDbl(o3BBO.OffVol2).ToString("#,##0") <> CDbl(oldOffVolSET2).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET2, o3BBO.OffVol2)
                                        oGridList.FlashActiveBidOffVol(19, 4, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            If Parameter >= 3 Then
                                If CDbl(o3BBO.OffVol3).ToString("#,##0") <> CDbl(oldOffVolSET3).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET3, o3BBO.OffVol3)
                                        oGridList.FlashActiveBidOffVol(20, 4, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            If Parameter >= 4 Then
                                If CDbl(o3BBO.OffVol4).ToString("#,##0") <> CDbl(oldOffVolSET4).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET4, o3BBO.OffVol4)
                                        oGridList.FlashActiveBidOffVol(21, 4, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            If Parameter >= 5 Then
                                If CDbl(o3BBO.OffVol5).ToString("#,##0") <> CDbl(oldOffVolSET5).ToString("#,##0") Then
                                    If (FlashBidOffVol) Then
                                        colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET5, o3BBO.OffVol5)
                                        oGridList.FlashActiveBidOffVol(22, 4, timeFlashActive, colorBidOffVol)
                                    End If
                                End If
                            End If

                            'Added MO 8 products

                            If (bContainsTPS = True) Then

                                ' Offer levels 6 to 10 map to rows 23 to 27 in column 4 and need
                                ' both a ten-level message and a large enough Parameter.
                                If Parameter >= 6 Then
                                    If CDbl(o3BBO.OffVol6).ToString("#,##0") <> CDbl(oldOffVolSET6).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET6, o3BBO.OffVol6)
                                            oGridList.FlashActiveBidOffVol(23, 4, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                                If Parameter >= 7 Then
                                    If CDbl(o3BBO.OffVol7).ToString("#,##0") <> CDbl(oldOffVolSET7).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET7, o3BBO.OffVol7)
                                            oGridList.FlashActiveBidOffVol(24, 4, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                                If Parameter >= 8 Then
                                    If CDbl(o3BBO.OffVol8).ToString("#,##0") <> CDbl(oldOffVolSET8).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET8, o3BBO.OffVol8)
                                            oGridList.FlashActiveBidOffVol(25, 4, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                                If Parameter >= 9 Then
                                    If CDbl(o3BBO.OffVol9).ToString("#,##0") <> CDbl(oldOffVolSET9).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET9, o3BBO.OffVol9)
                                            oGridList.FlashActiveBidOffVol(26, 4, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                                If Parameter >= 10 Then
                                    If CDbl(o3BBO.OffVol10).ToString("#,##0") <> CDbl(oldOffVolSET10).ToString("#,##0") Then
                                        If (FlashBidOffVol) Then
                                            colorBidOffVol = GetCompareBidOffVolColor(oldOffVolSET10, o3BBO.OffVol10)
                                            oGridList.FlashActiveBidOffVol(27, 4, timeFlashActive, colorBidOffVol)
                                        End If
                                    End If
                                End If

                            End If


                        End If

                    Catch ex As Exception
                        sErrorMsg = "Case TPS " & ex.Message
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try


                Case "LE"
                    Try
                        sSymbol = oMsg.GetValue(SET_LE.Symbol)
                        ' LE is matched against m_SymbolList rather than o3BBO.Symbol. The ElseIf
                        ' branches below are tried only when this one fails, so the first matching
                        ' case wins.
                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (sSymbol = m_SymbolList) Then
                            ' Holds Last as it was before this message, for the flash test after
                            ' the repaint.
                            Dim bTemp As Double
                            With o3BBO
                                'TFEX;LE;1001;Symbol;Last/LastMatchPrice;LastMatchVol;Accum Vol;Accum Val;LastMatchTime;Prev;Open;High;Low;Ref1;Ref2;Ref3;Chg;%Chg;Avg;Accum Buy Vol;Accum Sell Vol;BuyVol;SellVol;Ceiling;Floor
                                'TFEX;LE;1001;GFH3;388.13;2;191;74,166.13;14:46:53;288;288;388.13;388;288;288;388.13;100.13;34.73;0;191;0;0;426.8;147.2

                                'SET;LE;1430;GFM4;390;0;61;23,790;11:20:51;389;389;390;390;389;389;390;1;0.26;389;46;15;46;0;425.5;147.2
                                'TFEX;LE;1001;ITM4;3652.44;0;5;18,262.20;11:07:22;3666.94;3643.3;3652.44;3652.44;3631.86;3653.94;3652.44;-14.49;-0.4;0;3;2;3;78692;3999.8;3279.7
                                bTemp = .Last

                                ' Last, Chg and PChg take the message values here and may be
                                ' overridden by the IPO rules below.
                                .Last = mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Last))
                                .Chg = mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Chg))
                                .PChg = mdlFunction.ChkVal(oMsg.GetValue(SET_LE.PercentChg))
                                .Time = oMsg.GetValue(SET_LE.Time)

                                .Prev = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Prev)))
                                .High = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.High)))
                                .Low = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Low)))
                                .Open = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Open)))
                                ' CLng throws if a volume or value field is not numeric or exceeds
                                ' the Long range. The outer Catch then logs the error and skips
                                ' the rest of the branch, including the repaint.
                                .AccVol = CLng(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.AccVol)))
                                .AccVal = CLng(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.AccVal)))
                                .BuyVol = CLng(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.BuyVol)))
                                .SellVol = CLng(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.SellVol)))
                                ' Ceiling and floor are taken by position from the end of the
                                ' message: the third-to-last and second-to-last fields. For
                                ' example, with 25 fields they are indexes 22 and 23, so these
                                ' reads depend on the trailing field layout.
                                .Ceiling = CDbl(mdlFunction.ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3)))
                                .Floor = CDbl(mdlFunction.ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2)))

                                ' A parsable time is normalized to HH:mm:ss. For example,
                                ' "11:20:51" stays "11:20:51". An unparsable value is kept as
                                ' received.
                                If IsDate(.Time) Then
                                    .Time = Format(CDate(.Time), "HH:mm:ss")
                                End If

                                ' With no previous close and no IPO price, or with no last price,
                                ' the change is forced to "0". With no previous close but an IPO
                                ' price, the change is measured against the IPO price. For
                                ' example, Last 12 and IPO 10 give Chg "2" and PChg "20".
                                ' Otherwise the message's own Chg and PChg stand.
                                If ((.Prev = 0) AndAlso (.IPO = 0)) OrElse (.Last = 0) Then
                                    .Chg = "0"
                                    .PChg = "0"
                                ElseIf (.Prev = 0) AndAlso (.IPO <> 0) Then
                                    .Chg = CStr(CDbl(.Last) - .IPO)
                                    .PChg = CStr(CDbl(.Chg) * 100 / .IPO)
                                End If

                                ' The 52-week high is raised when today's high reaches or passes
                                ' it. The low is lowered when today's low is at or below the
                                ' stored low.
                                If .High >= .High52wk Then .High52wk = .High
                                If .Low <= .Low52wk Then .Low52wk = .Low

                                ' Buy and sell shares are percentages of accumulated volume. For
                                ' example, AccVol 100, BuyVol 40 and SellVol 50 give PBuyVol 40
                                ' and PSellVol 50. Either percentage is 0 when its volume or
                                ' AccVol is 0.
                                If (.BuyVol <> 0) AndAlso (.AccVol <> 0) Then
                                    .PBuyVol = CDbl(.BuyVol) / CDbl(.AccVol) * 100
                                Else
                                    .PBuyVol = 0
                                End If

                                If (.SellVol <> 0) AndAlso (.AccVol <> 0) Then
                                    .PSellVol = CDbl(.SellVol) / CDbl(.AccVol) * 100
                                Else
                                    .PSellVol = 0
                                End If


                                ' The remainder of AccVol not counted as buy or sell goes to
                                ' AtoCVol. Continuing the example, 100 - (40 + 50) = 10, so
                                ' PAtoCVol is 10. If buy and sell are both 0, all of AccVol is
                                ' counted, giving 100%. If AccVol is 0, both are 0.
                                If (.AccVol <> 0) AndAlso (.BuyVol + .SellVol <> 0) Then
                                    .AtoCVol = .AccVol - (.BuyVol + .SellVol)
                                    .PAtoCVol = CDbl(.AtoCVol) / CDbl(.AccVol) * 100
                                ElseIf (.AccVol <> 0) AndAlso (.BuyVol + .SellVol = 0) Then
                                    .AtoCVol = .AccVol
                                    .PAtoCVol = CDbl(.AtoCVol) / CDbl(.AccVol) * 100
                                Else
                                    .AtoCVol = 0
                                    .PAtoCVol = 0
                                End If

                                ' The average price is read from the raw line by position instead
                                ' of from oMsg. A failure here is logged on its own and does not
                                ' stop the opening fields and repaint that follow.
                                Try

                                    Dim sLineMessage As String = Text
                                    Dim sLineArr() As String
                                    Dim sAvg As String

                                    If (sLineMessage <> "") Then

                                        ' 0 LE
                                        ' 1 Symbol 
                                        ' 2 8.3
                                        ' 3 1
                                        ' 4 249
                                        ' 5 
                                        ' 6 13:39:19.477 
                                        ' 7 198,178,818.7
                                        ' 8 8.25
                                        ' 9 8.25
                                        ' 30 2
                                        ' 31 8.63 
                                        ' 32 8.73 
                                        ' 33 8.57 
                                        ' 34 8.25 
                                        ' 35 1 
                                        ' 36 0.121212121212121
                                        ' 37
                                        ' Index 38
                                        ' 39 0
                                        ' 40 0
                                        ' 41 125,500

                                        sLineArr = Split(sLineMessage, ";", , CompareMethod.Binary)

                                        ' The raw line must split into at least 31 semicolon parts
                                        ' before index 23 is read as the average.
                                        If (Not sLineArr Is Nothing) AndAlso (sLineArr.Length >= 31) Then 'SET 41

                                            sAvg = sLineArr(23)

                                            ' An empty or non-numeric value keeps the previous Avg
                                            ' instead of clearing it.
                                            If sAvg <> "" Then
                                                If IsNumeric(sAvg) Then
                                                    .Avg = CDbl(sAvg)
                                                End If

                                            End If
                                        End If


                                    End If

                                Catch ex As Exception
                                    Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                                End Try


                                '================================ New Big Player ====================================
                                .Open0 = mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Open0)) 'SET
                                ' Open0 and Open1 are overwritten on every LE message, but Open2
                                ' only when the message carries a non-zero value, so a stored
                                ' Open2 survives messages that send 0.
                                .Open1 = mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Open1)) 'SET
                                Dim dTempOpen2 As Double = mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Open2)) 'SET 
                                If dTempOpen2 <> 0 Then .Open2 = dTempOpen2
                                ' If the message gives no Open1 but an Open price is known, Open1
                                ' falls back to Open.
                                If (.Open <> 0) AndAlso (.Open1 = 0) Then .Open1 = .Open

                                ' Opening volumes are converted with CDbl, so a non-numeric field
                                ' throws into the branch's Catch and skips the repaint.
                                .OpenVol0 = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.OpenVol0)))
                                .OpenVol1 = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.OpenVol1)))
                                .OpenVol2 = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.OpenVol2)))

                            End With
                            ' The premium is recomputed after Last changes so the repaint below
                            ' shows values based on the new price.
                            Call CalculatePremuim()
                            Call SetFontColor()
                            If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)

                            ' The last-price cell at row 2, column 2 flashes only when the price
                            ' changes at two decimals and Flash is on. For example, 388.10 to
                            ' 388.13 flashes, while 388.131 against 388.13 does not.
                            If (CDbl(o3BBO.Last).ToString("#,##0.00") <> bTemp.ToString("#,##0.00")) Then
                                If Flash Then
                                    oGridList.FlashActive(2, 2)
                                End If
                            End If

                        ElseIf (Not o3BBO Is Nothing) AndAlso (sSymbol = (m_SymbolList + "-F")) Then
                            With o3BBO
                                .ExcForeign = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Last)))
                            End With
                            Call CalculatePremuim()
                            Call SetFontColor()
                            If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)

                        ElseIf (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (o3BBO.IsWarrant) AndAlso (sSymbol = o3BBO.UnderLyingSymbol) Then
                            With o3BBO
                                .LastStkPrice = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_LE.Last)))
                                Call CalculatePremuim()
                            End With
                            Call SetFontColor()
                            If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)
                        End If
                    Catch ex As Exception
                        sErrorMsg = "Case LE " & ex.Message
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try

                Case "SS"
                    Try

                        Dim sTemp() As String = Nothing
                        Dim sOverBought As String = ""

                        sSecnum = oMsg.GetValue(SET_SS.SecNum)

                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (sSecnum = o3BBO.Secnum) Then

                            Dim sAdditionalDisplay As String = ""
                            Dim dAdditional As Double = 0
                            sTemp = Split(Text, ",", , CompareMethod.Text)
                            ' The first three characters of the raw line are dropped and the rest
                            ' is split on semicolons into sTemp, which the checks at indexes 20,
                            ' 22, 26 and 27 below read by position. A line shorter than three
                            ' characters makes Substring throw into the branch's Catch.
                            sOverBought = Text.Substring(3, Text.Length - 3)

                            sTemp = Split(sOverBought, ";", , CompareMethod.Text)

                            ' An empty IPO field means 0. A non-empty non-numeric one makes CDbl
                            ' throw.
                            If oMsg.GetValue(SET_SS.IPO) <> "" Then
                                dAdditional = CDbl(oMsg.GetValue(SET_SS.IPO))
                            Else
                                dAdditional = 0
                            End If

                            o3BBO.IPO = dAdditional

                            ' Same rule as in LE: with no previous close but an IPO price, the
                            ' change is measured against the IPO price.
                            If (o3BBO.Prev = 0) AndAlso (o3BBO.IPO <> 0) Then
                                o3BBO.Chg = CStr(CDbl(o3BBO.Last) - o3BBO.IPO)
                                o3BBO.PChg = CStr(CDbl(o3BBO.Chg) * 100 / o3BBO.IPO)
                            End If
                            ' A positive IPO makes the display string just "IPO=<price>," with two
                            ' decimals, such as "IPO=1,234.00,". All the status, order-book-state
                            ' and RESET handling in the Else is then skipped for this message.
                            If dAdditional > 0 Then
                                sAdditionalDisplay = "IPO=" & Format(CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_SS.IPO))), "#,##0.00") & ","
                            Else
                                If (oMsg.GetValue(SET_SS.SpecialStatus) <> "") Then
                                    ' SpecialStatus is trimmed and upper-cased. "S" adds "SP" and
                                    ' "P" adds "P", and any other value adds nothing.
                                    If (Trim$(oMsg.GetValue(SET_SS.SpecialStatus)).ToUpper = "S") Then 'Short Sell don't flash
                                        sAdditionalDisplay = "SP" & ","
                                    ElseIf (Trim$(oMsg.GetValue(SET_SS.SpecialStatus)).ToUpper = "P") Then 'pre-openning
                                        sAdditionalDisplay = "P" & ","
                                    End If
                                End If

                                If (oMsg.GetValue(SET_SS.Other) <> "") Then
                                    Dim sOtherSplit() As String = Nothing
                                    Dim sOther As String = Trim$(oMsg.GetValue(SET_SS.Other))

                                    If (sOther <> "") Then
                                        ' The Other field is a comma list of codes. "R" and "P"
                                        ' are shown as "NR" and "NP", the other listed codes pass
                                        ' through unchanged, and unknown codes are dropped. For
                                        ' example, "R, C" appends "NR,C,".
                                        sOtherSplit = Split(sOther, ",", , CompareMethod.Text)
                                        If (Not sOtherSplit Is Nothing) AndAlso (sOtherSplit.Length > 0) Then
                                            For iIndex As Integer = 0 To UBound(sOtherSplit)
                                                If (sOtherSplit(iIndex).Trim <> "") Then
                                                    Select Case sOtherSplit(iIndex).Trim.ToUpper
                                                        Case "R"
                                                            sAdditionalDisplay = sAdditionalDisplay & "NR" & ","
                                                        Case "P"
                                                            sAdditionalDisplay = sAdditionalDisplay & "NP" & ","
                                                        Case "NRC"
                                                            sAdditionalDisplay = sAdditionalDisplay & "NRC" & ","
                                                        Case "NPC"
                                                            sAdditionalDisplay = sAdditionalDisplay & "NPC" & ","
                                                        Case "C"
                                                            sAdditionalDisplay = sAdditionalDisplay & "C" & ","
                                                        Case "CB"
                                                            sAdditionalDisplay = sAdditionalDisplay & "CB" & ","
                                                        Case "CS"
                                                            sAdditionalDisplay = sAdditionalDisplay & "CS" & ","
                                                        Case "CF"
                                                            sAdditionalDisplay = sAdditionalDisplay & "CF" & ","
                                                        Case "CC"
                                                            sAdditionalDisplay = sAdditionalDisplay & "CC" & ","

                                                    End Select
                                                End If
                                            Next
                                        End If

                                    End If

                                End If

                                If (oMsg.GetValue(SET_SS.OrderBookType) <> "") Then
                                    Dim sTemporaryChar As String = Trim$(oMsg.GetValue(SET_SS.OrderBookType)).ToUpper
                                    ' Order book type "M", after trimming and upper-casing,
                                    ' appends "XM".
                                    If (sTemporaryChar = "M") Then
                                        sAdditionalDisplay = sAdditionalDisplay & "XM" & ","
                                    End If
                                End If

                                If (oMsg.GetValue(SET_SS.Precaution) <> "") Then
                                    Dim sTemporaryChar As String = Trim$(oMsg.GetValue(SET_SS.Precaution)).ToUpper
                                    If (sTemporaryChar = "D") Then
                                        ' Each precaution letter maps to "X" plus that letter. The
                                        ' InStr test skips it if that code is already in the
                                        ' string. For example, "SP," with precaution "D" becomes
                                        ' "SP,XD,". Letters outside D, R, A, I, W, N, T, S and B
                                        ' add nothing.
                                        If (InStr(sAdditionalDisplay, "XD", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XD" & ","
                                        End If

                                    ElseIf (sTemporaryChar = "R") Then
                                        If (InStr(sAdditionalDisplay, "XR", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XR" & ","
                                        End If

                                    ElseIf (sTemporaryChar = "A") Then
                                        If (InStr(sAdditionalDisplay, "XA", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XA" & ","
                                        End If

                                    ElseIf (sTemporaryChar = "I") Then
                                        If (InStr(sAdditionalDisplay, "XI", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XI" & ","
                                        End If

                                    ElseIf (sTemporaryChar = "W") Then
                                        If (InStr(sAdditionalDisplay, "XW", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XW" & ","
                                        End If

                                    ElseIf (sTemporaryChar = "N") Then
                                        If (InStr(sAdditionalDisplay, "XN", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XN" & ","
                                        End If

                                    ElseIf (sTemporaryChar = "T") Then
                                        If (InStr(sAdditionalDisplay, "XT", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XT" & ","
                                        End If

                                    ElseIf (sTemporaryChar = "S") Then
                                        If (InStr(sAdditionalDisplay, "XS", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XS" & ","
                                        End If

                                    ElseIf (sTemporaryChar = "B") Then
                                        If (InStr(sAdditionalDisplay, "XB", CompareMethod.Text) <= 0) Then
                                            sAdditionalDisplay = sAdditionalDisplay & "XB" & ","
                                        End If

                                    End If
                                End If

                                ' An ETFName of "S" appends "S,". Any exception while reading it
                                ' is swallowed without logging, leaving the string as built so
                                ' far.
                                Try
                                    Dim sTemporaryStr As String = "S"
                                    Dim sTemporaryChar As String = Trim$(oMsg.GetValue(SET_SS.ETFName)).ToUpper
                                    If sTemporaryChar <> "" Then
                                        Select Case sTemporaryChar
                                            Case "S"
                                                sAdditionalDisplay = sAdditionalDisplay & sTemporaryStr & ","
                                        End Select
                                    End If


                                Catch ex As Exception

                                End Try

                                ' Keeps later concatenation and CheckDisplayFlag from working on
                                ' Nothing.
                                If sAdditionalDisplay Is Nothing Then
                                    sAdditionalDisplay = ""
                                End If

                                If (oMsg.GetValue(SET_SS.Halt) <> "") Then 'SET
                                    ' The halt code is trimmed but not upper-cased, so only exact
                                    ' "H" or "R" are appended.
                                    Select Case Trim$(oMsg.GetValue(SET_SS.Halt))
                                        Case "H"
                                            sAdditionalDisplay = sAdditionalDisplay & "H" & ","
                                        Case "R"
                                            sAdditionalDisplay = sAdditionalDisplay & "R" & ","
                                    End Select
                                End If

                                If oMsg.GetValue(SET_SS.NVDR) <> "" Then

                                    ' An NVDR value of "C", in either case, appends "NC".
                                    If Trim(oMsg.GetValue(SET_SS.NVDR)).ToUpper = "C" Then
                                        sAdditionalDisplay = sAdditionalDisplay & "NC" & ","
                                    End If

                                End If

                                If (oMsg.GetValue(SET_SS.STWarning) <> "") Then
                                    ' Trimmed but case-sensitive: only "Z" adds "ST".
                                    If Trim(oMsg.GetValue(SET_SS.STWarning)) = "Z" Then
                                        sAdditionalDisplay = sAdditionalDisplay & "ST" & ","
                                    End If
                                End If

                                ' Position 20 of the semicolon split is read directly. "Z" or "T",
                                ' in either case, is appended upper-cased.
                                If (sTemp.Length >= 21) Then
                                    Select Case sTemp(20).Trim.ToUpper
                                        Case "Z"
                                            sAdditionalDisplay = sAdditionalDisplay & sTemp(20).Trim.ToUpper & ","
                                        Case "T"
                                            sAdditionalDisplay = sAdditionalDisplay & sTemp(20).Trim.ToUpper & ","
                                    End Select

                                End If

                                ' The order-book state is processed only when the line has at
                                ' least 26 semicolon parts and the feature is enabled. The event
                                ' is raised after CheckMarketStatus runs, with the code then held
                                ' in o3BBO.
                                If (sTemp.Length >= 26) AndAlso (bSupportOrderBookState = True) Then

                                    Call CheckMarketStatus(oMsg.GetValue(SET_SS.OrderBookStateCode), True)
                                    RaiseEvent OrderBookStateChanged(o3BBO.OrderBookStateCode)

                                End If

                                ' A "RESET" marker at position 27 reloads ceiling and floor from
                                ' the message, sets the time from position 22 or, if that is empty
                                ' or unparsable, the current time, and then clears session
                                ' statistics through ClearDRxSessionStat.
                                If (sTemp.Length >= 28) AndAlso (sTemp(27).Trim <> "") AndAlso (sTemp(27).Trim.ToUpper = "RESET") Then

                                    If (Not o3BBO Is Nothing) Then

                                        With o3BBO
                                            .Ceiling = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_SS.Ceiling)))
                                            .Floor = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_SS.Floor)))
                                            If (sTemp(22).Trim <> "") AndAlso (IsDate(sTemp(22).Trim)) Then
                                                .Time = CDate(sTemp(22).Trim).ToString("HH:mm:ss")
                                            Else
                                                .Time = Now.ToString("HH:mm:ss")
                                            End If
                                        End With

                                    End If

                                    Call ClearDRxSessionStat()
                                End If

                            End If
                            ' Runs for both the IPO and non-IPO paths, turning the accumulated
                            ' comma list, for example "SP,XD,", into the stored flag before the
                            ' recolor and repaint.
                            o3BBO.Flag = CheckDisplayFlag(sAdditionalDisplay)

                            Call SetFontColor()
                            If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)

                        End If
                    Catch ex As Exception
                        sErrorMsg = "Case SS " & ex.Message
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try

                Case "PD"

                    Try
                        ' PD is matched by security number and counts only side "B". Other sides
                        ' are ignored.
                        sSecnum = oMsg.GetValue(SET_PD.SecNum)
                        'PD;Seqno;SecNum;Vol;Prc;Side;Time - SET 7
                        'SET PD,1536,AAV,30000,6.75,S,16:41:24.983,30,1 ',41

                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (sSecnum = o3BBO.Secnum) AndAlso (oMsg.GetValue(SET_PD.Side) = "B") Then
                            Dim dVol As Double = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_PD.Vol)))
                            ' The volume is turned into whole board lots by formatting with no
                            ' decimals and converting back, then added to BigLot. For example,
                            ' 30000 at a board lot of 100 adds 300, and 270 at a board lot of 100
                            ' adds 3.
                            o3BBO.BigLot = o3BBO.BigLot + CDbl(Format(CDbl(dVol / o3BBO.BoardLot), "#,##0"))

                            SetFontColor()
                            If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)
                        End If

                    Catch ex As Exception
                        sErrorMsg = "Case PD " & ex.Message
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try

                Case "DC"
                    Try
                        sSecnum = oMsg.GetValue(SET_DC.SecNum)

                        ' DC reverses a PD: same security-number match, same side "B" filter.
                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (o3BBO.Secnum = sSecnum) AndAlso (oMsg.GetValue(SET_DC.Side) = "B") Then

                            Dim dVol As Double = CDbl(mdlFunction.ChkVal(oMsg.GetValue(SET_DC.Vol)))

                            ' The test uses the unrounded lot count, but the subtraction uses the
                            ' rounded one, and BigLot never goes below 0. For example, BigLot 5
                            ' with volume 200 at lot 100 becomes 3, and with volume 700 it becomes
                            ' 0.
                            If (o3BBO.BigLot >= CDbl(dVol / o3BBO.BoardLot)) Then
                                o3BBO.BigLot = o3BBO.BigLot - (CDbl(Format(CDbl(dVol / o3BBO.BoardLot), "#,##0")))
                            Else
                                o3BBO.BigLot = 0
                            End If

                            SetFontColor()
                            If (Not o3BBO Is Nothing) Then Call o3BBO.RefreshTextMatrix(Me)

                        End If

                    Catch ex As Exception
                        sErrorMsg = "Case DC " & ex.Message
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try

                Case "PO"
                    Try
                        sTime = oMsg.GetValue(SET_PO.RcvTime)

                        ' A parsable receive time is reduced to HH:mm:ss, prefixed with today's
                        ' date and recorded as both the server time and MaxPoTimeStamp. Otherwise
                        ' sTime keeps the raw value, which still becomes POTime below.
                        If IsDate(sTime) Then
                            sTime = Now.ToString("yyyy-MM-dd") & " " & CDate(sTime).ToString("HH:mm:ss")
                            strTimeOfServer = sTime
                            MaxPoTimeStamp = sTime
                        End If

                        ' The display-mode check runs only while dictDisplayATOATC is empty.
                        ' Styles are rebuilt only when IsDisplayPoTime's result differs from the
                        ' stored bDisplayPoTime.
                        If dictDisplayATOATC.Count <= 0 Then
                            Dim bCalDisplayPoTime As Boolean = IsDisplayPoTime()

                            If bCalDisplayPoTime <> bDisplayPoTime Then
                                bDisplayPoTime = bCalDisplayPoTime

                                If bCalDisplayPoTime Then
                                    ' When the mode turns on, the style becomes POVol only if
                                    ' DisplayPOVol is set and the style was not already POVol. In
                                    ' every other case, including when it was already POVol, it
                                    ' becomes AccVol. When the mode turns off, the style is always
                                    ' AccVol.
                                    If (DisplayPOVol) AndAlso (ePOVolAccVolStyle <> enumPOVolAccVol.POVol) Then
                                        ePOVolAccVolStyle = enumPOVolAccVol.POVol
                                    Else
                                        ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                                    End If
                                Else
                                    If ePOVolAccVolStyle <> enumPOVolAccVol.AccVol Then
                                        ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                                    End If
                                End If

                                ' Background, column style and column background are reapplied
                                ' together after any style change, so the three stay in step.
                                SetPoBgStyle()
                                SetPOVolAccVolStyle()
                                SetPOVolAccVolBgStyle()
                            End If

                            bCalDisplayPoTime = False
                        End If

                        sSecnum = oMsg.GetValue(SET_PO.SecNum)

                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (o3BBO.Secnum = sSecnum) Then

                            ' PO is stored as the raw string. It is normalized to "N/A" below when
                            ' not positive.
                            o3BBO.PO = oMsg.GetValue(SET_PO.PO)

                            Try

                                ' A non-integer or empty POVol is silently ignored, keeping the
                                ' previous value.
                                o3BBO.POVol = CInt(oMsg.GetValue(SET_PO.POVol))

                            Catch ex2 As Exception

                            End Try

                            Try

                                ' A BasePrice that cannot be stored is silently ignored, keeping
                                ' the previous value.
                                o3BBO.BasePrice = oMsg.GetValue(SET_PO.BasePrice)

                            Catch ex2 As Exception

                            End Try

                            ' A zero or negative price becomes "N/A". A non-numeric PO makes CDbl
                            ' throw into the branch's Catch, skipping the time, coloring and
                            ' repaint below.
                            If CDbl(o3BBO.PO) <= 0 Then
                                o3BBO.PO = "N/A"
                            End If

                            o3BBO.POTime = sTime
                        End If

                        If dictDisplayATOATC.Count <= 0 Then
                            SetActivePOTime(True)
                        End If

                        ' Runs for every PO message, matched or not, as does the coloring below,
                        ' which uses whatever PO is currently stored.
                        SetDisplayPOPC()
                        Dim new_color As Color

                        new_color = NoChgColor

                        If (Not o3BBO Is Nothing) AndAlso IsNumeric(o3BBO.PO) Then

                            ' Color rules: a zero base price or zero PO gives NoChgColor, equality
                            ' with Ceiling or Floor gives those colors, and anything else is
                            ' colored by GetCompareColor against BasePrice. For example, BasePrice
                            ' 10, PO 10.5 and Ceiling 13 use GetCompareColor.
                            If ((o3BBO.BasePrice = 0) OrElse (CDbl(o3BBO.PO) = 0)) Then
                                new_color = NoChgColor
                            Else
                                If CDbl(o3BBO.PO) = o3BBO.Ceiling Then
                                    new_color = CeilingColor
                                ElseIf CDbl(o3BBO.PO) = o3BBO.Floor Then
                                    new_color = FloorColor
                                Else
                                    new_color = GetCompareColor(o3BBO.BasePrice, o3BBO.PO)
                                End If
                            End If

                        End If

                        ' Label row 3 and value row 4 of column 4 share the computed color.
                        RefreshFontColor(3, 4, new_color)
                        RefreshFontColor(4, 4, new_color)

                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") Then

                            If IsNumeric(o3BBO.PO) Then
                                ' Numeric prices show with two decimals, such as 1234.5 as
                                ' "1,234.50". "N/A" is shown as is.
                                RefreshTextMatrix(4, 4, Format(CDbl(o3BBO.PO), "#,##0.00"))
                            Else
                                RefreshTextMatrix(4, 4, o3BBO.PO)
                            End If

                        End If

                        If (Not o3BBO Is Nothing) AndAlso (o3BBO.Symbol <> "") AndAlso (ePOVolAccVolStyle = enumPOVolAccVol.POVol) Then

                            ' The column at row 12, column 3 shows POVol only in POVol style. With
                            ' DisplayVolume off it is multiplied by BoardLot, so POVol 25 at lot
                            ' 100 shows "2,500". With it on, it shows "25".
                            If DisplayVolume = False Then
                                RefreshTextMatrix(12, 3, Format(o3BBO.POVol * o3BBO.BoardLot, "#,##0"))
                            Else
                                RefreshTextMatrix(12, 3, Format(o3BBO.POVol, "#,##0"))
                            End If

                        End If

                    Catch ex As Exception
                        sErrorMsg = "Case PO" & ex.Message
                        Call mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
                    End Try

            End Select

        Finally
            ' Runs even when a branch threw, and reports the collected message together with the
            ' raw line so the offending input appears in the event.
            If sErrorMsg <> "" Then _
                RaiseEvent SendErrorMsg("Sub DataInTfex ", sErrorMsg & " -> " & Text)
        End Try

    End Sub

#End Region

End Class
