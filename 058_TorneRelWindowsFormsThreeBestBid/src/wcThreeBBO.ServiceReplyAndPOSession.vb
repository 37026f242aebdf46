' Receives the asynchronous web-service reply for this control and turns it into a fresh cls3BBO
' quote object. The reply is a semicolon-separated string read by position, with one field layout
' for SET and another for TFEX. After parsing, helper routines set the PO and volume display
' styles, and the grid text is either loaded (first time) or refreshed. SetActivePOTime and
' SetDisplayPOPC use the order book state code or the current market status to decide whether PO
' values are cleared and what the PO and volume headers read. These steps share o3BBO,
' CurMarketStatus, ePOVolAccVolStyle, bDisplayPoTime and bIsFirstLoad.
Imports System.Runtime.InteropServices, System.IO
Imports System.Collections.Generic
Imports TorneRel.Libraries.StockGridView
Imports System.Xml, System.Text
Imports System.Web.Services

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs once per completed web-service call. It parses the reply, updates the display styles
    ''' and grid, and then, in the Finally block, always raises the load events and repaints, even
    ''' when parsing failed.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim listSymbol() As String
        Dim ReceiveData As String = ""
        Try
            ' Reading e.Result rethrows the error of a failed call, so any failure becomes the
            ' literal string "error". That string skips both parsing and the display steps further
            ' down.
            Try
                ReceiveData = e.Result
            Catch ex As Exception
                ReceiveData = "error"
            End Try

            ' A new object is built for every reply, so no field from the previous quote survives.
            ' The display ID and requested symbol list are set first, so even an empty or error
            ' reply leaves an object carrying the requested symbol.
            o3BBO = Nothing
            o3BBO = New cls3BBO
            o3BBO.DisplayUnderLyingID = DisplayUnderLyingID
            o3BBO.Symbol = SymbolList

            ' InStr returns 0 when the text is absent. A reply such as "Error: timeout" is
            ' lowercased, found to contain "error", and is therefore not parsed.
            If (ReceiveData <> "" And InStr(ReceiveData.ToLower, "error", vbTextCompare) <= 0) Then
                ' Fields are identified only by their position. The same index means different
                ' things in the SET and TFEX layouts below.
                listSymbol = Split(ReceiveData, ";")
                RaiseEvent GetDateTimeServer()
                If m_BidOfferType = enumBidOfferType.BBOSet Then
                    With o3BBO
                        ' In the SET layout the symbol arrives encoded and is decoded here. The
                        ' TFEX branch uses field 0 as it stands.
                        .Symbol = oEncryptDecrypt.Decode(listSymbol(0))
                        .Last = ChkVal(listSymbol(1))
                        .Chg = listSymbol(9)
                        .PChg = listSymbol(10)
                        .Avg = listSymbol(15)
                        .Bid2 = ChkVal(listSymbol(18))
                        .Bid3 = ChkVal(listSymbol(20))
                        .BidVol1 = ChkVal(listSymbol(17))
                        ' The level-one volume is assigned before the price because CompareATOATC
                        ' takes that volume as its second argument. The same applies to the offer
                        ' side.
                        .Bid1 = CompareATOATC(ChkVal(listSymbol(16)), .BidVol1)
                        .BidVol2 = ChkVal(listSymbol(19))
                        .BidVol3 = ChkVal(listSymbol(21))

                        .Off2 = ChkVal(listSymbol(24))
                        .Off3 = ChkVal(listSymbol(26))
                        .OffVol1 = ChkVal(listSymbol(23))
                        .Off1 = CompareATOATC(ChkVal(listSymbol(22)), .OffVol1)
                        .OffVol2 = ChkVal(listSymbol(25))
                        .OffVol3 = ChkVal(listSymbol(27))
                        .AccVol = ChkVal(listSymbol(2))
                        .AccVal = ChkVal(listSymbol(6))
                        .BuyVol = ChkVal(listSymbol(13))
                        .SellVol = ChkVal(listSymbol(14))
                        .Flag = listSymbol(32)
                        .Secnum = listSymbol(33)
                        ' CDate throws if field 5 is not a date. That aborts the rest of parsing
                        ' and the display refresh, and goes to the outer Catch, although the
                        ' Finally block still runs.
                        .Time = Format(CDate(listSymbol(5)), "HH:mm:ss")
                        .Ceiling = ChkVal(listSymbol(29))
                        .Floor = ChkVal(listSymbol(30))
                        .Prev = ChkVal(listSymbol(8))
                        .Open = ChkVal(listSymbol(7))
                        .High = ChkVal(listSymbol(3))
                        .Low = ChkVal(listSymbol(4))
                        .Premium = listSymbol(31)
                        .BigLot = ChkVal(listSymbol(28))

                        ' PO is kept only when it is numeric and positive, so "0", "" or any
                        ' non-number is shown as "N/A".
                        If (IsNumeric(listSymbol(35)) AndAlso CDbl(listSymbol(35)) > 0) Then
                            .PO = listSymbol(35)
                        Else
                            .PO = "N/A"
                        End If

                        .CommID = ChkVal(listSymbol(36))
                        .ExcForeign = ChkVal(listSymbol(37))
                        ' The IPO price is looked up only when there is no previous close. It then
                        ' serves as the base for change.
                        If (.Prev = 0) Then
                            .IPO = GetIPOPrice(.Symbol)
                        End If
                        ' Example: with Prev 0, IPO 10 and Last 12, Chg is 2 and PChg is 20. If
                        ' Last is 0, both are forced to 0 whatever the other values are.
                        If (.Prev = 0 AndAlso .IPO = 0) OrElse .Last = 0 Then
                            .Chg = 0
                            .PChg = 0
                        ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                            .Chg = .Last - .IPO
                            .PChg = (.Chg * 100) / .IPO
                        End If
                        ' Optional trailing fields are read in separate Try blocks, so a shorter
                        ' reply loses only those fields. A throw partway through a block also
                        ' skips the rest of that block.
                        Try
                            .LastStkPrice = ChkVal(listSymbol(48))
                            .ConversionRatio = ChkVal(listSymbol(49))
                            .ExcercisePrice = ChkVal(listSymbol(50))
                        Catch ex As Exception

                        End Try

                        ' With exactly 52 fields, reading index 52 for POTime throws. POTime,
                        ' MaxPoTimeStamp and POVol are then left unassigned, while the 52-week and
                        ' depth fields above are kept.
                        Try
                            .High52wk = ChkVal(listSymbol(38))
                            .Low52wk = ChkVal(listSymbol(39))
                            .Bid4 = ChkVal(listSymbol(40))
                            .BidVol4 = ChkVal(listSymbol(41))
                            .Off4 = ChkVal(listSymbol(42))
                            .OffVol4 = ChkVal(listSymbol(43))
                            .Bid5 = ChkVal(listSymbol(44))
                            .BidVol5 = ChkVal(listSymbol(45))
                            .Off5 = ChkVal(listSymbol(46))
                            .OffVol5 = ChkVal(listSymbol(47))
                            .POTime = listSymbol(52)
                            MaxPoTimeStamp = listSymbol(51)
                            .POVol = ChkVal(listSymbol(53))
                        Catch ex As Exception
                        End Try

                        Try
                            .INAV = ChkVal(listSymbol(54))
                        Catch ex As Exception
                        End Try

                        Try
                            .UnderLyingSymbol = listSymbol(57).Trim
                            .IsWarrant = listSymbol(58)
                            .IsShare = listSymbol(59)
                        Catch ex As Exception

                        End Try

                        Try
                            .BasePrice = listSymbol(60)
                        Catch ex As Exception

                        End Try

                        Try
                            ' From here on, later fields are guarded by explicit length checks
                            ' instead of Try. A length of at least 82 means index 81 exists.
                            If listSymbol.Length >= 82 Then
                                .OrderBookStateCode = listSymbol(81)
                            End If
                        Catch ex As Exception

                        End Try

                        ' A numeric premium is reformatted with a thousands separator and three
                        ' decimals, so "1234.5" becomes "1,234.500". A non-numeric value is left
                        ' as received.
                        If IsNumeric(.Premium) Then
                            .Premium = Format(CDbl(.Premium), "#,##0.000")
                        End If
                        .BoardLot = ChkVal(listSymbol(34))
                        ' Example: BuyVol 300, SellVol 500 and AccVol 1000 give PBuyVol 30 and
                        ' PSellVol 50. When AccVol is 0, none of these percentages are assigned.
                        If (.BuyVol <> 0 AndAlso .AccVol <> 0) Then
                            .PBuyVol = CDbl(.BuyVol / .AccVol) * 100
                        End If
                        If (.SellVol <> 0 AndAlso .AccVol <> 0) Then
                            .PSellVol = .SellVol / .AccVol * 100
                        End If
                        ' The volume not explained by buys and sells is counted as AtoCVol. In the
                        ' example above that is 200, or 20 percent.
                        If .AccVol <> 0 AndAlso .BuyVol + .SellVol <> 0 Then
                            .AtoCVol = .AccVol - (.BuyVol + .SellVol)
                            .PAtoCVol = CDbl(.AtoCVol / .AccVol) * 100
                        ' With no buy or sell volume at all, the whole accumulated volume counts
                        ' as AtoCVol, giving 100 percent.
                        ElseIf .AccVol <> 0 AndAlso .BuyVol + .SellVol = 0 Then
                            .AtoCVol = .AccVol
                            .PAtoCVol = CDbl(.AtoCVol / .AccVol) * 100
                        End If
                        If listSymbol.Length >= 83 Then
                            .ReceivedOrderBookStateFromSC = listSymbol(82)
                        End If

                        If listSymbol.Length >= 84 Then
                            .IsOpenStatus = listSymbol(83)
                        End If

                        If listSymbol.Length >= 87 Then
                            .Open0 = ChkVal(listSymbol(84))
                            .Open1 = ChkVal(listSymbol(85))
                            .Open2 = ChkVal(listSymbol(86))
                        End If

                        ' The row labels of the open-price grid depend on membership in
                        ' oListOfSymbolDRx. Listed symbols show Open0 and Open1, all others Open1
                        ' and Open2.
                        If oListOfSymbolDRx.Contains(.Symbol) Then
                            oGridListOpenPrice.TextMatrix(1, 1) = "Open0"
                            oGridListOpenPrice.TextMatrix(2, 1) = "Open1"
                        Else
                            oGridListOpenPrice.TextMatrix(1, 1) = "Open1"
                            oGridListOpenPrice.TextMatrix(2, 1) = "Open2"
                        End If

                        If (listSymbol.Length >= 90) Then

                            .OpenVol0 = ChkVal(listSymbol(87))
                            .OpenVol1 = ChkVal(listSymbol(88))
                            .OpenVol2 = ChkVal(listSymbol(89))
                        End If

                        If (listSymbol.Length >= 94) Then
                            .ConversionExchangeRatio = listSymbol(90)
                            .UnderlyingDescription = listSymbol(91)
                            .UnderlyingExchange = listSymbol(92)
                            .UrlOfSecurity = listSymbol(93)
                        End If
                    End With
                Else
                    ' Every type other than BBOSet is parsed with this layout. The Finally block
                    ' only treats BBOTfex as TFEX when raising its events.
                    With o3BBO
                        .Symbol = listSymbol(0)
                        .Last = ChkVal(listSymbol(1))
                        ' Change and percent change are taken as raw strings here, with no IPO
                        ' fallback as in the SET layout.
                        .Chg = listSymbol(2)
                        .PChg = listSymbol(3)
                        .BidVol1 = ChkVal(listSymbol(4))
                        .Bid1 = CompareATOATC(ChkVal(listSymbol(5)), .BidVol1)

                        .BidVol2 = ChkVal(listSymbol(6))
                        .Bid2 = ChkVal(listSymbol(7))
                        .BidVol3 = ChkVal(listSymbol(8))
                        .Bid3 = ChkVal(listSymbol(9))
                        .OffVol1 = ChkVal(listSymbol(10))
                        .Off1 = CompareATOATC(ChkVal(listSymbol(11)), .OffVol1)

                        .OffVol2 = ChkVal(listSymbol(12))
                        .Off2 = ChkVal(listSymbol(13))
                        .OffVol3 = ChkVal(listSymbol(14))
                        .Off3 = ChkVal(listSymbol(15))
                        .AccVol = ChkVal(listSymbol(16))
                        .AccVal = ChkVal(listSymbol(17))
                        .OpenInt = ChkVal(listSymbol(18))
                        .PriorSettle = listSymbol(19)
                        .Settle = ChkVal(listSymbol(20))
                        .Time = Format(CDate(listSymbol(21)), "HH:mm:ss")
                        .Open = ChkVal(listSymbol(22))
                        .High = ChkVal(listSymbol(23))
                        .Low = ChkVal(listSymbol(24))
                        .Prev = ChkVal(listSymbol(25))
                        .Avg = ChkVal(listSymbol(26))
                        .LastTrade = NormalizeFormatDate(listSymbol(27))
                        .Deals = ChkVal(listSymbol(28))
                        .Ceiling = ChkVal(listSymbol(31))
                        .Floor = ChkVal(listSymbol(32))

                        If (IsNumeric(listSymbol(33)) AndAlso CDbl(listSymbol(33)) > 0) Then
                            .PO = listSymbol(33)
                        Else
                            .PO = "N/A"
                        End If

                        ' A reply that ends early stops at the first missing index. Later fields
                        ' such as InstrumentClassId and MarketCodeId then stay unassigned, which
                        ' affects the class lookup below.
                        Try
                            .UnderLyingLast = ChkVal(listSymbol(34))
                            .UnderLyingPChg = ChkVal(listSymbol(35))
                            .UnderLyingPrev = ChkVal(listSymbol(36))
                            .UnderLyingCeiling = ChkVal(listSymbol(37))
                            .UnderLyingFloor = ChkVal(listSymbol(38))
                            .BidVol4 = ChkVal(listSymbol(39))
                            .Bid4 = ChkVal(listSymbol(40))
                            .OffVol4 = ChkVal(listSymbol(41))
                            .Off4 = ChkVal(listSymbol(42))
                            .BidVol5 = ChkVal(listSymbol(43))
                            .Bid5 = ChkVal(listSymbol(44))
                            .OffVol5 = ChkVal(listSymbol(45))
                            .Off5 = ChkVal(listSymbol(46))
                            .Multiplier = ChkVal(listSymbol(47))
                            MaxPoTimeStamp = listSymbol(48)
                            .POTime = listSymbol(49)
                            .BlockTrade = ChkVal(listSymbol(50))
                            .InstrumentClassId = listSymbol(51)
                            .MarketCodeId = listSymbol(52)
                        Catch exp As Exception
                        End Try


                        ' Buy and sell volumes sit at positions 29 and 30 but are read after the
                        ' optional block. The TFEX layout computes no AtoC volume.
                        .BuyVol = ChkVal(listSymbol(29))
                        .SellVol = ChkVal(listSymbol(30))
                        If (.BuyVol <> 0 AndAlso .AccVol <> 0) Then
                            .PBuyVol = CDbl(.BuyVol / .AccVol) * 100
                        End If
                        If (.SellVol <> 0 AndAlso .AccVol <> 0) Then
                            .PSellVol = .SellVol / .AccVol * 100
                        End If
                        ' Index 54 is read outside any inner Try, so a reply shorter than 55
                        ' fields throws into the outer Catch and skips the display refresh.
                        .StatusTfex = listSymbol(54)

                        ' The class is resolved first from InstrumentClassId and then, if that
                        ' yields nothing, from MarketCodeId. When neither maps, CurMarketStatus
                        ' becomes an empty string.
                        strCurMarketStatus = ""
                        Dim strClassId As String = ""
                        Try
                            If .InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(.InstrumentClassId) Then
                                strClassId = dictClassId(.InstrumentClassId)
                            End If
                            If strClassId = "" AndAlso .MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(.MarketCodeId) Then
                                strClassId = dictMarketId(.MarketCodeId)
                            End If
                        Catch exp As Exception
                        End Try

                        CurMarketStatus = strClassId
                    End With
                End If
            End If

            ' Only the exact string "error" stops this step. An empty reply, or one that merely
            ' contains "error", still reaches it with o3BBO holding only the requested symbol.
            If ReceiveData <> "error" Then
                If BidOfferType = enumBidOfferType.BBOSet Then
                    ' SET always restarts from the AccVol style. It switches to POVol below only
                    ' when PO time is being displayed and DisplayPOVol is set.
                    ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                End If
                ' Called with the default False, so the PO-clearing branches inside
                ' SetActivePOTime do not run from this path.
                SetActivePOTime()

                Dim bCurDisplayPoTime As Boolean = False
                bCurDisplayPoTime = IsDisplayPoTime()
                If bCurDisplayPoTime <> bDisplayPoTime Then
                    bDisplayPoTime = bCurDisplayPoTime
                End If

                If bCurDisplayPoTime AndAlso DisplayPOVol Then
                    If ePOVolAccVolStyle <> enumPOVolAccVol.POVol Then
                        ePOVolAccVolStyle = enumPOVolAccVol.POVol
                    End If
                End If
                ' The style helpers run after the PO/volume style has been decided and before the
                ' grid text is written.
                SetPoBgStyle()
                SetPOVolAccVolStyle()
                SetPOVolAccVolBgStyle()
                CalculatePBidOffVolGraph()

                ' bIsFirstLoad is cleared only here, so replies that stop before this point keep
                ' the next successful one on the full-load path.
                If bIsFirstLoad = True Then
                    o3BBO.LoadTextMatrix(Me)
                    PictureBox1.Refresh()
                    bIsFirstLoad = False
                Else
                    o3BBO.RefreshTextMatrix(Me)
                    SetFontColor()
                End If
            End If
        Catch ex As Exception
            ' Any parsing or display failure is logged under the declaring type's name. The
            ' Finally block still completes the cycle.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            ' Runs for every reply, including failed ones. For TFEX it also passes StatusTfex,
            ' which exists because o3BBO is created before anything in the Try block can throw.
            FlagGetWs = True
            If m_BidOfferType = enumBidOfferType.BBOSet Then
                RaiseEvent LoadComplete(m_SymbolList, "SET")
            ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                RaiseEvent LoadComplete(m_SymbolList, "TFEX")
                RaiseEvent TextFormChange(m_SymbolList, "TFEX", o3BBO.StatusTfex)
            End If
            PictureBox1.Refresh()
            ' Runs last in every case, after the grid has been loaded or refreshed, so the PO
            ' header text reflects the state just parsed.
            SetDisplayPOPC()
        End Try
    End Sub

    ''' <summary>
    ''' When order book state is supported and a symbol is loaded, the market-status block is
    ''' skipped and the state code decides. Otherwise CurMarketStatus decides. Clearing happens only
    ''' when bCallFromDataIn is True and the matching entry has ClearPOPC set; it sets PO to "N/A"
    ''' and POVol to 0, and writes both to grid cells (4,4) and (8,7).
    ''' </summary>
    Private Sub SetActivePOTime(Optional ByVal bCallFromDataIn As Boolean = False)
        Dim strDisplay As String = "N/A"
        Try
            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                Select Case BidOfferType
                    Case enumBidOfferType.BBOSet
                        If bSupportOrderBookState = True Then
                            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                                GoTo Next_
                            End If
                        End If
                        If CurMarketStatus IsNot Nothing AndAlso CurMarketStatus <> "" Then
                            If bCallFromDataIn Then
                                If dictDisplayATOATC.ContainsKey(CurMarketStatus) Then
                                    If dictDisplayATOATC(CurMarketStatus).ClearPOPC = True Then

                                        o3BBO.PO = "N/A"
                                        o3BBO.POVol = 0
                                        RefreshTextMatrix(4, 4, o3BBO.PO)
                                        RefreshTextMatrix(8, 7, o3BBO.POVol)
                                    End If
                                End If
                            End If
                        End If
' The order-book block checks bSupportOrderBookState again, so falling through from the
' market-status block without support does nothing more.
Next_:
                        If bSupportOrderBookState = True Then
                            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.OrderBookStateCode <> "" Then
                                If bCallFromDataIn Then
                                    If dictDisplayATOATC.ContainsKey(o3BBO.OrderBookStateCode) Then
                                        If dictDisplayATOATC(o3BBO.OrderBookStateCode).ClearPOPC = True Then
                                            'clear po
                                            o3BBO.PO = "N/A"
                                            o3BBO.POVol = 0
                                            RefreshTextMatrix(4, 4, o3BBO.PO)
                                            RefreshTextMatrix(8, 7, o3BBO.POVol)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' TFEX has no PO-time handling here.
                    Case enumBidOfferType.BBOTfex

                End Select
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For SET the label defaults to "PO" and is replaced by the dictDisplayPOPC entry for the
    ''' order book state code or for CurMarketStatus. The label goes to cell (3,4), and cell (7,7)
    ''' gets label plus "Vol" in POVol style or "AccVol" otherwise. Example: a mapped label "PC"
    ''' with POVol style writes "PC" and "PCVol".
    ''' </summary>
    Private Sub SetDisplayPOPC()
        Dim strDisplay As String = ""
        Try
            If BidOfferType = enumBidOfferType.BBOSet Then
                strDisplay = "PO"
                If bSupportOrderBookState = True Then
                    If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                        GoTo Next_
                    End If
                End If
                If CurMarketStatus IsNot Nothing AndAlso CurMarketStatus <> "" AndAlso dictDisplayPOPC.ContainsKey(CurMarketStatus) Then
                    strDisplay = dictDisplayPOPC(CurMarketStatus)
                    RefreshTextMatrix(3, 4, strDisplay)
                    If ePOVolAccVolStyle = enumPOVolAccVol.POVol Then
                        RefreshTextMatrix(7, 7, strDisplay & "Vol")
                    Else
                        RefreshTextMatrix(7, 7, "AccVol")
                    End If
                Else
                    RefreshTextMatrix(3, 4, strDisplay)
                    If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                        RefreshTextMatrix(7, 7, "AccVol")
                    Else
                        RefreshTextMatrix(7, 7, strDisplay & "Vol")
                    End If
                End If
                ' Returning here keeps the market-status path from running the order-book block
                ' below. That block is reached only through the GoTo.
                Return
Next_:
                ' An empty order book state code, or one not found in the dictionary, falls back
                ' to the default "PO" label.
                If bSupportOrderBookState = True Then
                    If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.OrderBookStateCode <> "" Then
                        If dictDisplayPOPC.ContainsKey(o3BBO.OrderBookStateCode) Then
                            strDisplay = dictDisplayPOPC(o3BBO.OrderBookStateCode)
                            RefreshTextMatrix(3, 4, strDisplay)
                            If ePOVolAccVolStyle = enumPOVolAccVol.POVol Then
                                RefreshTextMatrix(7, 7, strDisplay & "Vol")
                            Else
                                RefreshTextMatrix(7, 7, "AccVol")
                            End If
                        Else
                            RefreshTextMatrix(3, 4, strDisplay)
                            If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                RefreshTextMatrix(7, 7, "AccVol")
                            Else
                                RefreshTextMatrix(7, 7, strDisplay & "Vol")
                            End If
                        End If
                    Else
                        RefreshTextMatrix(3, 4, strDisplay)
                        If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                            RefreshTextMatrix(7, 7, "AccVol")
                        Else
                            RefreshTextMatrix(7, 7, strDisplay & "Vol")
                        End If
                    End If
                End If
            ElseIf BidOfferType = enumBidOfferType.BBOTfex Then
                strDisplay = "PO"
                Dim strClassId As String = ""
                If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                    If o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(o3BBO.InstrumentClassId) Then
                        strClassId = dictClassId(o3BBO.InstrumentClassId)
                    End If
                    If strClassId = "" AndAlso o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o3BBO.MarketCodeId) Then
                        strClassId = dictMarketId(o3BBO.MarketCodeId)
                    End If
                    If strClassId <> "" AndAlso dictDisplayPOPC.ContainsKey(strClassId) Then
                        strDisplay = dictDisplayPOPC(strClassId)
                    End If
                End If
                If strDisplay <> "" Then
                    RefreshTextMatrix(7, 1, strDisplay)
                End If
                POVolAccVolStyle = enumPOVolAccVol.AccVol
            End If
        Catch ex As Exception
            ' An error here is not logged. Only the PO background-colour timer is stopped.
            If tmClearPoBgColor IsNot Nothing Then
                tmClearPoBgColor.Stop()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resize events before the control has finished loading are ignored. Afterwards
    ''' VisibleComboBox, ResizePictureBox and GetDC run in that order before the picture box is
    ''' repainted.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If Me.bLoaded Then
            VisibleComboBox()
            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If
    End Sub

End Class
