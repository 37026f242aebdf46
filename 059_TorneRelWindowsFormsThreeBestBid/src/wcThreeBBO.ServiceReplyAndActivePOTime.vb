' Handles the web service reply for the current symbol. The reply is split on semicolons into a
' new cls3BBO, using the SET or the TFEX field layout. The handler then derives change and volume
' percentages, picks whether the projected open volume or the accumulated volume is shown, and
' writes everything to the grid: a full load the first time, a refresh after that. SetActivePOTime
' clears the projected open price and volume, but only when called from a data-in path and the
' current order book state or market status is set to clear them. The Finally block runs on every
' exit, success or failure: it sets FlagGetWs and raises LoadComplete.
#Region "Imports"
Imports System.Reflection
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.EncryptCharacter
Imports System.Drawing.Drawing2D
Imports TorneRel.Libraries.BroadcastMsg

#End Region

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

#End Region

    ''' <summary>
    ''' Runs when the asynchronous ReturnValue call completes. Any failure after the result is read
    ''' is logged by the outer Catch, which skips the grid update, while the Finally block still
    ''' raises the completion events.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim arrSymbol() As String
        Dim arrRet As String = ""
        Try
            ' Reading Result on a completed async call throws when the call failed or was
            ' cancelled. The inner Try turns that into the text "error", so the parsing and
            ' display steps are skipped.
            Try
                arrRet = e.Result
            Catch ex As Exception
                arrRet = "error"
            End Try


            ' A fresh object is built for every reply, so no field from an earlier reply or symbol
            ' carries over. Symbol and DisplayUnderLyingID are seeded first so they are set even
            ' when the reply is not parsed.
            o3BBO = Nothing
            o3BBO = New cls3BBO
            o3BBO.DisplayUnderLyingID = DisplayUnderLyingID
            o3BBO.Symbol = SymbolList

            ' Parsing happens only for a non-empty reply that contains no "error" in any letter
            ' case. The display step below tests only for the exact text "error", so an empty
            ' reply still reaches it with the unparsed object.
            If arrRet <> "" AndAlso InStr(arrRet.ToLower, "error", CompareMethod.Text) <= 0 Then
                arrSymbol = Split(arrRet, ";")

                RaiseEvent GetDateTimeServer()
                If m_BidOfferType = enumBidOfferType.BBOSet Then
                    With o3BBO
                        ' In the SET layout the symbol in field 0 is passed through Decode. The
                        ' TFEX layout below uses field 0 as received.
                        .Symbol = oEncryptDecrypt.Decode(arrSymbol(0))
                        .Last = ChkVal(arrSymbol(1))
                        .Chg = arrSymbol(9)
                        .PChg = arrSymbol(10)
                        .Avg = arrSymbol(15)
                        .Bid2 = ChkVal(arrSymbol(18))
                        .Bid3 = ChkVal(arrSymbol(20))

                        .BidVol1 = ChkVal(arrSymbol(17))
                        ' BidVol1 is assigned before Bid1 because CompareATOATC takes that volume
                        ' as its second argument. Off1 follows the same order with OffVol1.
                        .Bid1 = CompareATOATC(ChkVal(arrSymbol(16)), .BidVol1)
                        .BidVol2 = ChkVal(arrSymbol(19))
                        .BidVol3 = ChkVal(arrSymbol(21))

                        .Off2 = ChkVal(arrSymbol(24))
                        .Off3 = ChkVal(arrSymbol(26))
                        .OffVol1 = ChkVal(arrSymbol(23))
                        .Off1 = CompareATOATC(ChkVal(arrSymbol(22)), .OffVol1)
                        .OffVol2 = ChkVal(arrSymbol(25))
                        .OffVol3 = ChkVal(arrSymbol(27))

                        .AccVol = ChkVal(arrSymbol(2))
                        .AccVal = ChkVal(arrSymbol(6))
                        .BuyVol = ChkVal(arrSymbol(13))
                        .SellVol = ChkVal(arrSymbol(14))

                        .Flag = arrSymbol(32)
                        .Secnum = arrSymbol(33)
                        ' CDate throws if field 5 is not a date. The outer Catch then logs the
                        ' error and no grid update happens.
                        .time = Format(CDate(arrSymbol(5)), "HH:mm:ss")
                        .Ceiling = ChkVal(arrSymbol(29))
                        .Floor = ChkVal(arrSymbol(30))
                        .Prev = ChkVal(arrSymbol(8))
                        .Open = ChkVal(arrSymbol(7))
                        .High = ChkVal(arrSymbol(3))
                        .Low = ChkVal(arrSymbol(4))
                        .Premium = arrSymbol(31)
                        .BigLot = ChkVal(arrSymbol(28))
                        ' PO keeps the server text only when it is numeric and greater than zero.
                        ' For example, "12.5" is kept, while "0" or "-" becomes "N/A".
                        If IsNumeric(arrSymbol(35)) AndAlso arrSymbol(35) > 0 Then
                            .PO = arrSymbol(35)
                        Else
                            .PO = "N/A"
                        End If

                        .CommID = ChkVal(arrSymbol(36))
                        .ExcForeign = ChkVal(arrSymbol(37))

                        ' With no previous close, the IPO price is used as the reference. Trace of
                        ' the branches below: if Prev and IPO are both 0, or Last is 0, Chg and
                        ' PChg are reset to 0. If Last is non-zero and Prev is 0 with an IPO of 10
                        ' and a Last of 12, Chg becomes 2 and PChg becomes 20. If Prev is non-zero
                        ' and Last is non-zero, the server's Chg and PChg are kept.
                        If .Prev = 0 Then
                            .IPO = GetIPOPrice(.Symbol)
                        End If
                        If .Prev = 0 AndAlso .IPO = 0 Then
                        ElseIf .Last <> 0 Then
                            GoTo Set_Normal
                        End If

                        .Chg = 0
                        .PChg = 0
                        GoTo Set_Next

Set_Normal:
                        If .Prev = 0 AndAlso .IPO <> 0 Then
                            .Chg = .Last - .IPO
                            .PChg = (.Chg * 100) / .IPO
                        End If

Set_Next:
                        ' Each optional group has its own Try. An index past the end of a shorter
                        ' reply drops only the rest of that group and leaves those properties as
                        ' they were.
                        Try
                            .LastStkPrice = ChkVal(arrSymbol(48))
                            .ConversionRatio = ChkVal(arrSymbol(49))
                            .ExcercisePrice = ChkVal(arrSymbol(50))
                        Catch ex As Exception
                        End Try

                        Try
                            .High52wk = ChkVal(arrSymbol(38))
                            .Low52wk = ChkVal(arrSymbol(39))

                            .Bid4 = ChkVal(arrSymbol(40))
                            .BidVol4 = ChkVal(arrSymbol(41))
                            .Off4 = ChkVal(arrSymbol(42))
                            .OffVol4 = ChkVal(arrSymbol(43))
                            .Bid5 = ChkVal(arrSymbol(44))
                            .BidVol5 = ChkVal(arrSymbol(45))
                            .Off5 = ChkVal(arrSymbol(46))
                            .OffVol5 = ChkVal(arrSymbol(47))

                            .POTime = arrSymbol(52)
                            ' MaxPoTimeStamp is a field of the control, not of o3BBO, so it keeps
                            ' the last value received even when a later reply stops before index
                            ' 51.
                            MaxPoTimeStamp = arrSymbol(51)
                            .POVol = ChkVal(arrSymbol(53))
                        Catch ex As Exception
                        End Try
                        Try
                            .INAV = ChkVal(arrSymbol(54))
                        Catch ex As Exception
                        End Try

                        Try
                            .UnderLyingSymbol = arrSymbol(57).Trim
                            .IsWarrant = arrSymbol(58)
                            .IsShare = arrSymbol(59)
                        Catch ex As Exception
                        End Try
                        Try
                            .BasePrice = arrSymbol(60)
                        Catch ex As Exception
                        End Try
                        ' Premium is reformatted only when numeric. For example, "1234.5" becomes
                        ' "1,234.500".
                        If IsNumeric(.Premium) Then
                            .Premium = Format(CDbl(.Premium), "#,##0.000")
                        End If

                        .BoardLot = ChkVal(arrSymbol(34))

                        ' Percentages are computed only when both operands are non-zero, so there
                        ' is no division by zero. Otherwise they keep the object's initial values.
                        If (.BuyVol <> 0 AndAlso .AccVol <> 0) Then
                            .PBuyVol = .BuyVol / .AccVol * 100
                        End If
                        If .SellVol <> 0 AndAlso .AccVol <> 0 Then
                            .PSellVol = .SellVol / .AccVol * 100
                        End If
                        ' AtoCVol is the volume that is neither buy nor sell. For example, AccVol
                        ' 1000, BuyVol 600 and SellVol 300 give AtoCVol 100 and PAtoCVol 10. If
                        ' buy and sell are both 0, all 1000 count as AtoCVol, which is 100
                        ' percent.
                        If .AccVol <> 0 AndAlso (.BuyVol + .SellVol) <> 0 Then
                            .AtoCVol = .AccVol - (.BuyVol + .SellVol)
                            .PAtoCVol = (.AtoCVol / .AccVol) * 100
                        ElseIf .AccVol <> 0 AndAlso (.BuyVol + .SellVol) = 0 Then
                            .AtoCVol = .AccVol
                            .PAtoCVol = (.AtoCVol / .AccVol) * 100
                        End If

                        ' The fields from index 61 to 80 are read with no guard. A reply with
                        ' fewer than 81 fields throws here, and the grid update is skipped.
                        .Bid6 = ChkVal(arrSymbol(61))
                        .BidVol6 = ChkVal(arrSymbol(62))
                        .Bid7 = ChkVal(arrSymbol(63))
                        .BidVol7 = ChkVal(arrSymbol(64))
                        .Bid8 = ChkVal(arrSymbol(65))
                        .BidVol8 = ChkVal(arrSymbol(66))
                        .Bid9 = ChkVal(arrSymbol(67))
                        .BidVol9 = ChkVal(arrSymbol(68))
                        .Bid10 = ChkVal(arrSymbol(69))
                        .BidVol10 = ChkVal(arrSymbol(70))

                        .Off6 = ChkVal(arrSymbol(71))
                        .OffVol6 = ChkVal(arrSymbol(72))
                        .Off7 = ChkVal(arrSymbol(73))
                        .OffVol7 = ChkVal(arrSymbol(74))
                        .Off8 = ChkVal(arrSymbol(75))
                        .OffVol8 = ChkVal(arrSymbol(76))
                        .Off9 = ChkVal(arrSymbol(77))
                        .OffVol9 = ChkVal(arrSymbol(78))
                        .Off10 = ChkVal(arrSymbol(79))
                        .OffVol10 = ChkVal(arrSymbol(80))

                        Try
                            ' The length checks let a reply that stops before these trailing
                            ' fields still display. Each block needs its last index to exist, for
                            ' example 87 fields for Open0 to Open2.
                            If arrSymbol.Length >= 82 Then
                                .OrderBookStateCode = arrSymbol(81)
                            End If
                        Catch ex As Exception
                        End Try
                        If arrSymbol.Length >= 83 Then
                            .ReceivedOrderBookStateFromSC = arrSymbol(82)
                        End If
                        If arrSymbol.Length >= 84 Then
                            .IsOpenStatus = arrSymbol(83)
                        End If
                        If arrSymbol.Length >= 87 Then
                            .Open0 = ChkVal(arrSymbol(84))
                            .Open1 = ChkVal(arrSymbol(85))
                            .Open2 = ChkVal(arrSymbol(86))
                        End If
                        ' Symbols in oListOfSymbolDRx label the two open price rows Open0 and
                        ' Open1. All other symbols label them Open1 and Open2.
                        If oListOfSymbolDRx.Contains(.Symbol) Then
                            oGridListOpenPrice.TextMatrix(1, 1) = "Open0"
                            oGridListOpenPrice.TextMatrix(2, 1) = "Open1"
                        Else
                            oGridListOpenPrice.TextMatrix(1, 1) = "Open1"
                            oGridListOpenPrice.TextMatrix(2, 1) = "Open2"
                        End If
                        If arrSymbol.Length >= 90 Then
                            .OpenVol0 = ChkVal(arrSymbol(87))
                            .OpenVol1 = ChkVal(arrSymbol(88))
                            .OpenVol2 = ChkVal(arrSymbol(89))
                        End If
                        If arrSymbol.Length >= 94 Then
                            .ConversionExchangeRatio = arrSymbol(90)
                            .UnderlyingDescription = arrSymbol(91)
                            .UnderlyingExchange = arrSymbol(92)
                            .UrlOfSecurity = arrSymbol(93)
                        End If
                    End With
                Else
                    With o3BBO
                        ' The TFEX layout is different. The symbol is not decoded, and each volume
                        ' comes before its price.
                        .Symbol = arrSymbol(0)
                        .Last = ChkVal(arrSymbol(1))
                        .Chg = arrSymbol(2)
                        .PChg = arrSymbol(3)

                        .BidVol1 = ChkVal(arrSymbol(4))
                        .Bid1 = CompareATOATC(ChkVal(arrSymbol(5)), .BidVol1)
                        .BidVol2 = ChkVal(arrSymbol(6))
                        .Bid2 = ChkVal(arrSymbol(7))
                        .BidVol3 = ChkVal(arrSymbol(8))
                        .Bid3 = ChkVal(arrSymbol(9))

                        .OffVol1 = ChkVal(arrSymbol(10))
                        .Off1 = CompareATOATC(ChkVal(arrSymbol(11)), .OffVol1)
                        .OffVol2 = ChkVal(arrSymbol(12))
                        .Off2 = ChkVal(arrSymbol(13))
                        .OffVol3 = ChkVal(arrSymbol(14))
                        .Off3 = ChkVal(arrSymbol(15))

                        .AccVol = ChkVal(arrSymbol(16))
                        .AccVal = ChkVal(arrSymbol(17))

                        .OpenInt = ChkVal(arrSymbol(18))
                        .PriorSettle = arrSymbol(19)
                        .Settle = ChkVal(arrSymbol(20))
                        .time = Format(CDate(arrSymbol(21)), "HH:mm:ss")
                        .Open = ChkVal(arrSymbol(22))
                        .High = ChkVal(arrSymbol(23))
                        .Low = ChkVal(arrSymbol(24))
                        .Prev = ChkVal(arrSymbol(25))
                        .Avg = ChkVal(arrSymbol(26))
                        .LastTrade = NormalizeFormatDate(arrSymbol(27))
                        .Deals = ChkVal(arrSymbol(28))
                        .Ceiling = ChkVal(arrSymbol(31))
                        .Floor = ChkVal(arrSymbol(32))

                        ' Same PO rule as the SET layout, applied to field 33.
                        If IsNumeric(arrSymbol(33)) AndAlso arrSymbol(33) > 0 Then
                            .PO = arrSymbol(33)
                        Else
                            .PO = "N/A"
                        End If

                        ' If the reply stops anywhere from index 34 to 52, the remaining
                        ' assignments in this block are skipped. That includes InstrumentClassId
                        ' and MarketCodeId, which the status lookup below reads.
                        Try
                            .UnderLyingLast = ChkVal(arrSymbol(34))
                            .UnderLyingPChg = ChkVal(arrSymbol(35))
                            .UnderLyingPrev = ChkVal(arrSymbol(36))
                            .UnderLyingCeiling = ChkVal(arrSymbol(37))
                            .UnderLyingFloor = ChkVal(arrSymbol(38))

                            .BidVol4 = ChkVal(arrSymbol(39))
                            .Bid4 = ChkVal(arrSymbol(40))
                            .OffVol4 = ChkVal(arrSymbol(41))
                            .Off4 = ChkVal(arrSymbol(42))

                            .BidVol5 = ChkVal(arrSymbol(43))
                            .Bid5 = ChkVal(arrSymbol(44))
                            .OffVol5 = ChkVal(arrSymbol(45))
                            .Off5 = ChkVal(arrSymbol(46))
                            .Multiplier = ChkVal(arrSymbol(47))
                            MaxPoTimeStamp = arrSymbol(48)
                            .POTime = arrSymbol(49)
                            .BlockTrade = ChkVal(arrSymbol(50))

                            .InstrumentClassId = arrSymbol(51)
                            .MarketCodeId = arrSymbol(52)
                        Catch ex As Exception

                        End Try
                        ' Buy and sell volume are read outside the Try, so they are filled even
                        ' when the extended fields are missing.
                        .BuyVol = ChkVal(arrSymbol(29))
                        .SellVol = ChkVal(arrSymbol(30))
                        If (.BuyVol <> 0 AndAlso .AccVol <> 0) Then
                            .PBuyVol = .BuyVol / .AccVol * 100
                        End If
                        If .SellVol <> 0 AndAlso .AccVol <> 0 Then
                            .PSellVol = .SellVol / .AccVol * 100
                        End If
                        ' Field 54 is read unguarded. A reply with fewer than 55 fields throws to
                        ' the outer Catch.
                        .StatusTfex = arrSymbol(54)
                        ' The market status text comes from the instrument class map first. The
                        ' market code map is used only as a fallback. If neither has a match, the
                        ' status is empty.
                        strCurMarketStatus = ""
                        Dim strTemp As String = ""
                        Try
                            If o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(o3BBO.InstrumentClassId) Then
                                strTemp = dictClassId(o3BBO.InstrumentClassId)
                            End If
                            If strTemp = "" AndAlso o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o3BBO.MarketCodeId) Then
                                strTemp = dictMarketId(o3BBO.MarketCodeId)
                            End If
                        Catch ex2 As Exception

                        End Try
                        CurMarketStatus = strTemp
                    End With
                End If
            End If

            ' SET starts from the accumulated volume style on each reply. It switches to the
            ' projected open volume only while the PO time is active and DisplayPOVol is on. TFEX
            ' keeps whatever style it had before unless that same switch applies.
            If arrRet <> "error" Then
                If BidOfferType = enumBidOfferType.BBOSet Then
                    ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                End If
                ' Called without bCallFromDataIn, so both of its branches leave PO and POVol
                ' untouched here.
                SetActivePOTime()
                Dim bActiveDisplayPoTime As Boolean = IsDisplayPoTime()

                If bActiveDisplayPoTime <> bDisplayPoTime Then
                    bDisplayPoTime = bActiveDisplayPoTime
                End If
                If bActiveDisplayPoTime Then
                    If DisplayPOVol Then
                        If ePOVolAccVolStyle <> enumPOVolAccVol.POVol Then ePOVolAccVolStyle = enumPOVolAccVol.POVol
                    End If
                End If
                ' The three style setters run after the display mode is settled, so they read the
                ' final ePOVolAccVolStyle.
                SetPoBgStyle()
                SetPOVolAccVolStyle()
                SetPOVolAccVolBgStyle()

                ' The volume graph is recalculated before the grid is written.
                CalculatePBidOffVolGraph()
                ' The first reply loads the whole matrix and repaints the picture box. Later
                ' replies only refresh values and reapply the font colours.
                If bIsFirstLoad Then
                    o3BBO.LoadTextMatrix(Me)
                    Me.PictureBox1.Refresh()
                    bIsFirstLoad = False
                Else
                    o3BBO.RefreshTextMatrix(Me)
                    SetFontColor()
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' These statements run on every exit, including a failed or unparsed reply. FlagGetWs
            ' is set, and listeners receive LoadComplete tagged with the market.
            FlagGetWs = True
            If m_BidOfferType = enumBidOfferType.BBOSet Then
                RaiseEvent LoadComplete(m_SymbolList, "SET")
            ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                RaiseEvent LoadComplete(m_SymbolList, "TFEX")
                ' Only TFEX also raises TextFormChange, carrying the status read from field 54.
                RaiseEvent TextFormChange(m_SymbolList, "TFEX", o3BBO.StatusTfex)
            End If
            Me.PictureBox1.Refresh()
            SetDisplayPOPC()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the projected open price and volume when the market state calls for it, then pushes
    ''' the cleared values to the grid. Nothing is cleared unless bCallFromDataIn is True and the
    ''' symbol is loaded.
    ''' </summary>
    Private Sub SetActivePOTime(Optional ByVal bCallFromDataIn As Boolean = False)
        Dim strSymbol As String = "N/A"
        Try
            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                Select Case BidOfferType
                    Case enumBidOfferType.BBOSet
                        ' With order book state support on, the state code decides whether to
                        ' clear. Without it, CurMarketStatus decides. In both cases the lookup
                        ' goes through dictDisplayATOATC and its ClearPOPC flag.
                        If bSupportOrderBookState AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.OrderBookStateCode <> "" AndAlso bCallFromDataIn AndAlso dictDisplayATOATC.ContainsKey(o3BBO.OrderBookStateCode) AndAlso dictDisplayATOATC(o3BBO.OrderBookStateCode).ClearPOPC Then
                                ' PO becomes "N/A" and POVol becomes 0, and both grid cells are
                                ' rewritten at once so the display matches the object.
                                o3BBO.PO = "N/A"
                                o3BBO.POVol = 0
                                RefreshTextMatrix(4, 4, o3BBO.PO)
                                RefreshTextMatrix(12, 3, o3BBO.POVol)
                            End If
                        Else
                            ' The empty Then branch means no action when the status is empty, the
                            ' call is not from data-in, the status has no entry, or the entry's
                            ' ClearPOPC is false. Clearing happens only when all four checks pass.
                            If CurMarketStatus = "" OrElse Not bCallFromDataIn OrElse Not dictDisplayATOATC.ContainsKey(CurMarketStatus) OrElse Not dictDisplayATOATC(CurMarketStatus).ClearPOPC Then

                            Else
                                o3BBO.PO = "N/A"
                                o3BBO.POVol = 0
                                RefreshTextMatrix(4, 4, o3BBO.PO)
                                RefreshTextMatrix(12, 3, o3BBO.POVol)
                            End If
                        End If
                    ' TFEX has no clearing rule, so nothing is done for it.
                    Case enumBidOfferType.BBOTfex
                End Select
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
End Class
