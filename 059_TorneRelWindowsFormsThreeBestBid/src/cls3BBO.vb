''' <summary>
''' Holds one instrument's quote snapshot and renders it into the grid of a wcThreeBBO control. The
''' snapshot covers last price and change, up to ten bid and offer levels with volumes, session
''' figures and underlying data. LoadTextMatrix writes every cell and its color straight into
''' oGridList and first picks oFormatString from the decimals of Last. RefreshTextMatrix rewrites
''' the same cells through the control's RefreshTextMatrix and RefreshFontColor wrappers, and reuses
''' that format string and the last-price color Load left in cell (2,2). Both call
''' SetDisplayOpenPrice early and SetUnderLineTextMatrix last; the latter reads the written price
''' cells back. Output depends on the control's BidOfferType (BBOSet or BBOTfex), its Parameter
''' depth and its volume and buy/sell display flags.
''' </summary>
Public Class cls3BBO
    ''' <summary>
    ''' Stored as given; the Symbol getter upper-cases it in place on each read.
    ''' </summary>
    Private strSymbol As String = ""
    ''' <summary>
    ''' Starts as "0.00" so CDbl(Last) in both render methods and in SetUnderLineTextMatrix succeeds
    ''' before the first quote is stored. Its number of decimals decides oFormatString.
    ''' </summary>
    Private strLast As String = "0.00"
    ''' <summary>
    ''' Change and percent change are text. The render methods test IsNumeric on them before
    ''' choosing underline and color.
    ''' </summary>
    Private strChg As String = "0"
    Private strPChg As String = "0"
    ''' <summary>
    ''' Per-level volumes for depth levels 1 to 5. They go into column 1 (bid) and column 4 (offer)
    ''' of grid rows 18 to 22. They are multiplied by BoardLot when a BBOSet control has
    ''' DisplayVolume off.
    ''' </summary>
    Private intBidVol1 As Int64
    Private intBidVol2 As Int64
    Private intBidVol3 As Int64
    Private intBidVol4 As Int64
    Private intBidVol5 As Int64
    Private intOffVol1 As Int64
    Private intOffVol2 As Int64
    Private intOffVol3 As Int64
    Private intOffVol4 As Int64
    Private intOffVol5 As Int64
    ''' <summary>
    ''' The level-1 bid price is kept as text, unlike levels 2 to 10. It passes through ChkVal and
    ''' the control's CompareATOATC before display, and a non-numeric result from that call is shown
    ''' unchanged.
    ''' </summary>
    Private strBid1 As String = "0.00"
    ''' <summary>
    ''' Backing for the String-typed Bid2 and Bid3 properties, so Visual Basic converts between text
    ''' and Double on every get and set.
    ''' </summary>
    Private dblBid2 As Double
    Private dblBid3 As Double
    Private dblBid4 As Double
    Private dblBid5 As Double
    ''' <summary>
    ''' Holds text despite its prefix; it backs the String property Off1 and is handled like
    ''' strBid1.
    ''' </summary>
    Private dblOff1 As String = "0.00"
    Private dblOff2 As Double
    Private dblOff3 As Double
    Private dblOff4 As Double
    Private dblOff5 As Double


    '10 best
    Private intBidVol6 As Int64
    Private intBidVol7 As Int64
    Private intBidVol8 As Int64
    Private intBidVol9 As Int64
    Private intBidVol10 As Int64
    Private intOffVol6 As Int64
    Private intOffVol7 As Int64
    Private intOffVol8 As Int64
    Private intOffVol9 As Int64
    Private intOffVol10 As Int64

    ''' <summary>
    ''' Prices for depth levels 6 to 10, shown in rows 23 to 27. A level is written only when the
    ''' control's Parameter is at least its number.
    ''' </summary>
    Private dblBid6 As Double
    Private dblBid7 As Double
    Private dblBid8 As Double
    Private dblBid9 As Double
    Private dblBid10 As Double
    Private dblOff6 As Double
    Private dblOff7 As Double
    Private dblOff8 As Double
    Private dblOff9 As Double
    Private dblOff10 As Double

    ''' <summary>
    ''' Average price. It is shown in cell (4,1) when nonzero, and GetCheckColorComplete(Avg) colors
    ''' cells (3,1) and (4,1).
    ''' </summary>
    Private dblAvg As Double
    ''' <summary>
    ''' Premium text. It is formatted with three decimals only when non-empty and numeric; otherwise
    ''' the premium cell reads N/A.
    ''' </summary>
    Private strPremium As String = ""
    Private strFlag As String = ""
    ''' <summary>
    ''' Text defaults of "0.00" let CDbl and IsNumeric on open interest, prior settlement and
    ''' settlement succeed before real values arrive.
    ''' </summary>
    Private strOpenInt As String = "0.00"
    Private strPriorSettle As String = "0.00"
    Private strSettle As String = "0.00"
    ''' <summary>
    ''' Accumulated volume in lots. The BBOSet path multiplies it by BoardLot when DisplayVolume is
    ''' off.
    ''' </summary>
    Private intAccVol As Int64
    Private strLastTrade As String = ""
    Private intDeals As Int64
    Private intAtoCVol As Int64
    Private dblPAtoCVol As Double
    Private intBuyVol As Int64
    Private dblPBuyVol As Double
    Private intSellVol As Int64
    Private dblPSellVol As Double
    ''' <summary>
    ''' Accumulated value, an Int64 despite its prefix. Tfex shows it divided by 1000 with two
    ''' decimals; Set shows it whole.
    ''' </summary>
    Private dblAccVal As Int64
    ''' <summary>
    ''' Empty until a time is stored; the Time getter returns "-" in that case.
    ''' </summary>
    Private strTime As String = ""

    ''' <summary>
    ''' Daily price limits. A zero value is shown as N/A, and a price equal to one of them gets
    ''' CeilingColor or FloorColor instead of a comparison color.
    ''' </summary>
    Private dblCeiling As Double
    Private dblFloor As Double
    ''' <summary>
    ''' Previous close. When both Prev and IPO are zero a BBOSet instrument has no reference price,
    ''' and its change cells show N/A.
    ''' </summary>
    Private dblPrev As Double
    Private dblOpen As Double
    Private dblHigh As Double
    Private dblLow As Double
    ''' <summary>
    ''' BoardLot converts lot counts into shares: volumes, AtoCVol, AccVol, POVol and BigLot are
    ''' multiplied by it when DisplayVolume is off.
    ''' </summary>
    Private intBigLot As Int64
    Private intBoardLot As Int64

    ''' <summary>
    ''' PO is text so that a non-numeric value can be shown as is. Numeric values are formatted,
    ''' compared with BasePrice and checked against Ceiling and Floor.
    ''' </summary>
    Private strPO As String = "0.00"
    Private strSecnum As String = ""
    Private intCommID As Integer = 1

    Private dblTotalVol As Double
    Private dblPBidVol As Double = 50
    Private dblPOffVol As Double = 50

    Private dblUnderLyingLast As Double
    Private strDisplayUnderLyingID As String = "SET50"
    Private dblUnderLyingPChg As Double
    Private dblUnderLyingCeiling As Double
    Private dblUnderLyingFloor As Double
    Private dblUnderLyingPrev As Double
    Private dblHigh52wk As Double
    Private dblLow52wk As Double

    Private dblMultiplier As Double
    Private dblExcForeign As Double
    Private dblLastStkPrice As Double

    Private dblConversionRatio As Double
    Private dblExcercisePrice As Double
    Private dblIPO As Double
    Private strPOTime As String
    Private strUnderLyingSymbol As String = "SET50"
    Private bIsWarrant As Boolean
    Private bIsShare As Boolean
    ''' <summary>
    ''' Shown in cell (12,3) instead of AccVol when the control's POVolAccVolStyle is not AccVol.
    ''' </summary>
    Private intPOVol As Integer
    ''' <summary>
    ''' A value above zero is shown underlined in cell (14,4) on Tfex; zero shows N/A.
    ''' </summary>
    Private intBlockTrade As Integer
    ''' <summary>
    ''' Shown with four decimals in the premium cell for symbols found in the control's
    ''' dictETFFunds.
    ''' </summary>
    Private dblINAV As Double
    Private strInstrumentClassId As String = ""
    Private strMarketCodeId As String = ""
    Private strStatusTfex As String = ""

    ''' <summary>
    ''' Reference for coloring the PO price on Set. With BasePrice zero the PO cells fall back to
    ''' NoChgColor.
    ''' </summary>
    Private dblBasePrice As Double
    ''' <summary>
    ''' Passed to GetMarketStatus to fill the premium cell when order-book state support is on and
    ''' the control is not in Premium state.
    ''' </summary>
    Private strOrderBookStateCode As String = ""
    ''' <summary>
    ''' Public format pattern for every price cell; an empty value means none has been chosen.
    ''' LoadTextMatrix clears it and derives it again from Last each time. RefreshTextMatrix derives
    ''' it only while it is still empty. Outside code may also set it.
    ''' </summary>
    Public oFormatString As String = ""


    Private dblOpenVol0 As Double = 0
    Private dblOpenVol1 As Double = 0
    Private dblOpenVol2 As Double = 0

    ''' <summary>
    ''' These three texts fill row 16 verbatim, and each shows N/A when empty.
    ''' </summary>
    Private strConversionExchangeRatio As String = ""
    Private strUnderlyingDescription As String = ""
    Private strUnderlyingExchange As String = ""
    Private strUrlOfSecurity As String = ""

    ''' <summary>
    ''' Picks which open price appears in cells (13,1) and (14,1) on Set: Open0 or Open1 for symbols
    ''' in oListOfSymbolDRx, Open2 or Open1 for other symbols.
    ''' </summary>
    Private bIsOpenStatus As Boolean = False


    ''' <summary>
    ''' Session open prices used only by SetDisplayOpenPrice; they start at zero.
    ''' </summary>
    Private dblOpen0 As Double = 0
    Private dblOpen1 As Double = 0
    Private dblOpen2 As Double = 0

    Private bReceivedOrderBookStateFromSC As Boolean = False

    ''' <summary>
    ''' Repaints an already loaded grid from the current snapshot through the control's wrapper
    ''' methods, which set text and color per cell. It does not compute the comparison colors for
    ''' last price, change or bid and offer prices. Instead it copies the color already in cell
    ''' (2,2) onto the symbol cell, so LoadTextMatrix is expected to have run first. Any error is
    ''' rethrown with this method's name prefixed.
    ''' </summary>
    Public Sub RefreshTextMatrix(wc3BBO As wcThreeBBO)
        Try
            ' Returns at once when the control has no snapshot attached. The test is on the
            ' control's o3BBO reference, not on this instance.
            If wc3BBO.o3BBO Is Nothing Then Exit Sub
            Dim sBid1 As String
            Dim sOff1 As String
            With wc3BBO
                Dim i As Byte
                ' Rows 18 to 27 hold depth levels 1 to 10 (row = level + 17). Column 1 is bid
                ' volume, 2 bid price, 3 offer price and 4 offer volume. With Parameter 5, only
                ' rows 18 to 22 get VolumeColor here.
                For i = 1 To 10
                    If .Parameter >= i Then
                        .RefreshFontColor(i + 17, 1, .VolumeColor)
                        .RefreshFontColor(i + 17, 4, .VolumeColor)
                    End If
                Next
                ' Fixed colors are re-applied on each refresh, since the control may have been
                ' restyled since the last load.
                .RefreshFontColor(3, 1, .GetCheckColorComplete(Avg))
                .RefreshFontColor(4, 1, .GetCheckColorComplete(Avg))
                .RefreshFontColor(8, 3, .BuyColor)
                .RefreshFontColor(10, 3, .BuyColor)
                .RefreshFontColor(8, 4, .SellColor)
                .RefreshFontColor(10, 4, .SellColor)
                .RefreshFontColor(12, 3, .VolumeColor)
                .RefreshFontColor(12, 4, .ValueColor)
                .RefreshFontColor(10, 1, .DateTimeColor)
                .RefreshFontColor(10, 2, .CeilingColor)
                .RefreshFontColor(12, 1, .PrevColor)
                .RefreshFontColor(12, 2, .FloorColor)
                ' The symbol text is written here and again at the end, after its color has been
                ' synced to the last-price cell.
                .RefreshTextMatrix(2, 1, .SymbolList)
                .oGridList.TextUnderlineMatrix(2, 2) = True

                ' Fills the open-price panel and cells (13,1) and (14,1) before the rest; on Tfex
                ' those cells are overwritten further down.
                SetDisplayOpenPrice(wc3BBO)

                ' With no description, cell (16,1) reads N/A in normal color. With a description
                ' it is normal text, or link-styled when UrlOfSecurity is set.
                If UnderlyingDescription = "" Then
                    .RefreshFontColor(16, 1, .NormalColor)
                    .RefreshTextMatrix(16, 1, "N/A")
                Else
                    .RefreshFontColor(16, 1, .NormalColor)
                    If UrlOfSecurity <> "" Then
                        ' A non-empty UrlOfSecurity gives the description a fixed HTML color and
                        ' an underline.
                        .RefreshFontColor(16, 1, ColorTranslator.FromHtml("#0083cd"))
                        .oGridList.TextUnderlineMatrix(16, 1) = True
                    End If
                    .RefreshTextMatrix(16, 1, UnderlyingDescription)
                End If

                If UnderlyingExchange = "" Then
                    .RefreshTextMatrix(16, 2, "N/A")
                Else
                    .RefreshTextMatrix(16, 2, UnderlyingExchange)
                End If

                If ConversionExchangeRatio = "" Then
                    .RefreshTextMatrix(16, 4, "N/A")
                Else
                    .RefreshTextMatrix(16, 4, Me.ConversionExchangeRatio)
                End If

                ' Only an empty oFormatString is derived here. Example: Last "12.3456" splits into
                ' "12" and "3456"; four decimals are more than three, so "#,##0.0000" is used.
                ' "12.50" gets "#,##0.00".
                Try
                    If Me.oFormatString = "" Then
                        Dim arrLast() = Me.Last.Split(".")
                        ' The length check handles Last without a decimal point: "12" splits into
                        ' one part and gets two decimals.
                        If (arrLast.Length > 1) AndAlso (arrLast(1).Length > 3) Then
                            Me.oFormatString = "#,##0.0000"
                        Else
                            Me.oFormatString = "#,##0.00"
                        End If
                    End If
                Catch ex As Exception
                    ' Any failure while inspecting Last, such as a Nothing value, falls back to
                    ' two decimals.
                    Me.oFormatString = "#,##0.00"
                End Try
                ' CDbl raises on non-numeric Last; the outer handler then wraps that error.
                .RefreshTextMatrix(2, 2, Format(CDbl(Me.Last), Me.oFormatString))
                .oGridList.DrawCell(5, 3)

                ' The numeric and non-numeric branches differ only in the underline of cell (2,3).
                ' On Tfex the change is shown only when PriorSettle is numeric and above zero. On
                ' Set it is shown unless both Prev and IPO are zero; otherwise the cell reads N/A.
                If IsNumeric(Chg) Then
                    .oGridList.TextUnderlineMatrix(2, 3) = True
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        ' PriorSettle is text. AndAlso keeps the "> 0" comparison, which converts
                        ' the text, from running when it is not numeric.
                        If IsNumeric(PriorSettle) AndAlso Me.PriorSettle > 0 Then
                            .RefreshTextMatrix(2, 3, Format(CDbl(Me.Chg), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(2, 3, "N/A")
                        End If
                    ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                        If (Me.Prev = 0) AndAlso (Me.IPO = 0) Then
                            .RefreshTextMatrix(2, 3, "N/A")
                        Else
                            .RefreshTextMatrix(2, 3, Format(CDbl(Me.Chg), Me.oFormatString))
                        End If
                    End If
                Else
                    .oGridList.TextUnderlineMatrix(2, 3) = False
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        If IsNumeric(PriorSettle) AndAlso Me.PriorSettle > 0 Then
                            .RefreshTextMatrix(2, 3, Format(CDbl(Me.Chg), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(2, 3, "N/A")
                        End If
                    ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                        If (Me.Prev = 0) AndAlso (Me.IPO = 0) Then
                            .RefreshTextMatrix(2, 3, "N/A")
                        Else
                            .RefreshTextMatrix(2, 3, Format(CDbl(Me.Chg), Me.oFormatString))
                        End If
                    End If
                End If

                ' Percent change follows the same Tfex and Set rules as the change cell, but cell
                ' (2,4) gets no underline in either branch.
                If IsNumeric(PChg) Then
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        If IsNumeric(PriorSettle) AndAlso Me.PriorSettle > 0 Then
                            .RefreshTextMatrix(2, 4, Format(CDbl(Me.PChg), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(2, 4, "N/A")
                        End If
                    ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                        If (Me.Prev = 0) AndAlso (Me.IPO = 0) Then
                            .RefreshTextMatrix(2, 4, "N/A")
                        Else
                            .RefreshTextMatrix(2, 4, Format(CDbl(Me.PChg), Me.oFormatString))
                        End If
                    End If
                Else
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        If IsNumeric(PriorSettle) AndAlso Me.PriorSettle > 0 Then
                            .RefreshTextMatrix(2, 4, Format(CDbl(Me.PChg), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(2, 4, "N/A")
                        End If
                    ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                        If (Me.Prev = 0) AndAlso (Me.IPO = 0) Then
                            .RefreshTextMatrix(2, 4, "N/A")
                        Else
                            .RefreshTextMatrix(2, 4, Format(CDbl(Me.PChg), Me.oFormatString))
                        End If
                    End If
                End If


                ' The level-1 price goes through ChkVal and then, together with its volume,
                ' through the control's CompareATOATC. A numeric result is formatted with
                ' oFormatString; any other text is written as returned.
                If .Parameter >= 1 Then
                    sBid1 = .CompareATOATC(ChkVal(Me.Bid1), Me.BidVol1)
                    If IsNumeric(sBid1) Then
                        .RefreshTextMatrix(18, 2, Format(CDbl(sBid1), Me.oFormatString))
                    Else
                        .RefreshTextMatrix(18, 2, sBid1)
                    End If
                    sOff1 = .CompareATOATC(ChkVal(Me.Off1), Me.OffVol1)
                    If IsNumeric(sOff1) Then
                        .RefreshTextMatrix(18, 3, Format(CDbl(sOff1), Me.oFormatString))
                    Else
                        .RefreshTextMatrix(18, 3, sOff1)
                    End If
                End If

                ' Volumes stay in lots by default. Only a BBOSet control with DisplayVolume off
                ' multiplies them by BoardLot: BidVol1 = 25 with BoardLot = 100 shows "2,500".
                Dim oVolumeFactor As Integer = 1
                If (.DisplayVolume = False) AndAlso (.BidOfferType = enumBidOfferType.BBOSet) Then
                    ' oVolumeFactor is an Integer while BoardLot is Int64, so a board lot beyond
                    ' the Integer range raises an overflow here.
                    oVolumeFactor = Me.BoardLot
                End If

                ' Each level is written only when Parameter reaches it. Levels above Parameter
                ' keep whatever text the grid already holds.
                If .Parameter >= 1 Then
                    Dim iOffVol As Int64 = Me.OffVol1 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol1 * oVolumeFactor
                    .RefreshTextMatrix(18, 4, Format(iOffVol, "#,##0"))
                    .RefreshTextMatrix(18, 1, Format(iBidVol, "#,##0"))
                End If
                If .Parameter >= 2 Then
                    Dim iOffVol As Int64 = Me.OffVol2 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol2 * oVolumeFactor

                    .RefreshTextMatrix(19, 4, Format(iOffVol, "#,##0"))
                    .RefreshTextMatrix(19, 1, Format(iBidVol, "#,##0"))
                End If
                If .Parameter >= 3 Then
                    Dim iOffVol As Int64 = Me.OffVol3 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol3 * oVolumeFactor
                    .RefreshTextMatrix(20, 4, Format(iOffVol, "#,##0"))
                    .RefreshTextMatrix(20, 1, Format(iBidVol, "#,##0"))
                End If
                If .Parameter >= 4 Then
                    Dim iOffVol As Int64 = Me.OffVol4 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol4 * oVolumeFactor
                    .RefreshTextMatrix(21, 1, Format(iBidVol, "#,##0"))
                    .RefreshTextMatrix(21, 4, Format(iOffVol, "#,##0"))
                End If
                If .Parameter >= 5 Then
                    Dim iOffVol As Int64 = Me.OffVol5 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol5 * oVolumeFactor
                    .RefreshTextMatrix(22, 1, Format(iBidVol, "#,##0"))
                    .RefreshTextMatrix(22, 4, Format(iOffVol, "#,##0"))
                End If

                ' 10 best
                If .Parameter >= 6 Then
                    Dim iOffVol As Int64 = Me.OffVol6 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol6 * oVolumeFactor
                    .RefreshTextMatrix(23, 4, Format(iOffVol, "#,##0"))
                    .RefreshTextMatrix(23, 1, Format(iBidVol, "#,##0"))
                End If
                If .Parameter >= 7 Then
                    Dim iOffVol As Int64 = Me.OffVol7 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol7 * oVolumeFactor

                    .RefreshTextMatrix(24, 4, Format(iOffVol, "#,##0"))
                    .RefreshTextMatrix(24, 1, Format(iBidVol, "#,##0"))
                End If
                If .Parameter >= 8 Then
                    Dim iOffVol As Int64 = Me.OffVol8 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol8 * oVolumeFactor

                    .RefreshTextMatrix(25, 4, Format(iOffVol, "#,##0"))
                    .RefreshTextMatrix(25, 1, Format(iBidVol, "#,##0"))
                End If
                If .Parameter >= 9 Then
                    Dim iOffVol As Int64 = Me.OffVol9 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol9 * oVolumeFactor

                    .RefreshTextMatrix(26, 1, Format(iBidVol, "#,##0"))
                    .RefreshTextMatrix(26, 4, Format(iOffVol, "#,##0"))
                End If
                If .Parameter >= 10 Then
                    Dim iOffVol As Int64 = Me.OffVol10 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol10 * oVolumeFactor

                    .RefreshTextMatrix(27, 1, Format(iBidVol, "#,##0"))
                    .RefreshTextMatrix(27, 4, Format(iOffVol, "#,##0"))
                End If


                ' When buy/sell display is on, buy and sell volumes are scaled like the depth
                ' volumes and their percentages shown with two decimals. Otherwise all four cells
                ' read N/A.
                If wc3BBO.DisplayBuySell = True Then
                    ' The product BuyVol * oVolumeFactor is computed in Int64; CDbl only converts
                    ' the result for Format.
                    .RefreshTextMatrix(8, 3, Format(CDbl(Me.BuyVol * oVolumeFactor), "#,##0"))
                    .RefreshTextMatrix(10, 3, Format(CDbl(Me.PBuyVol), "#,##0.00"))

                    .RefreshTextMatrix(8, 4, Format(CDbl(Me.SellVol * oVolumeFactor), "#,##0"))
                    .RefreshTextMatrix(10, 4, Format(CDbl(Me.PSellVol), "#,##0.00"))
                Else
                    .RefreshTextMatrix(8, 3, "N/A")
                    .RefreshTextMatrix(10, 3, "N/A")
                    .RefreshTextMatrix(8, 4, "N/A")
                    .RefreshTextMatrix(10, 4, "N/A")
                End If


                ' Prices for levels 2 to 10 are formatted directly. Unlike level 1 they do not
                ' pass through CompareATOATC, so a zero price shows as 0.00 or 0.0000.
                If .Parameter >= 2 Then
                    .RefreshTextMatrix(19, 2, Format(CDbl(Me.Bid2), Me.oFormatString))
                    .RefreshTextMatrix(19, 3, Format(CDbl(Me.Off2), Me.oFormatString))
                End If
                If .Parameter >= 3 Then
                    .RefreshTextMatrix(20, 2, Format(CDbl(Me.Bid3), Me.oFormatString))
                    .RefreshTextMatrix(20, 3, Format(CDbl(Me.Off3), Me.oFormatString))
                End If
                If .Parameter >= 4 Then
                    .RefreshTextMatrix(21, 2, Format(CDbl(Me.Bid4), Me.oFormatString))
                    .RefreshTextMatrix(21, 3, Format(CDbl(Me.Off4), Me.oFormatString))
                End If
                If .Parameter >= 5 Then
                    .RefreshTextMatrix(22, 2, Format(CDbl(Me.Bid5), Me.oFormatString))
                    .RefreshTextMatrix(22, 3, Format(CDbl(Me.Off5), Me.oFormatString))
                End If

                '10 best
                If .Parameter >= 6 Then
                    .RefreshTextMatrix(23, 2, Format(CDbl(Me.Bid6), Me.oFormatString))
                    .RefreshTextMatrix(23, 3, Format(CDbl(Me.Off6), Me.oFormatString))
                End If
                If .Parameter >= 7 Then
                    .RefreshTextMatrix(24, 2, Format(CDbl(Me.Bid7), Me.oFormatString))
                    .RefreshTextMatrix(24, 3, Format(CDbl(Me.Off7), Me.oFormatString))
                End If
                If .Parameter >= 8 Then
                    .RefreshTextMatrix(25, 2, Format(CDbl(Me.Bid8), Me.oFormatString))
                    .RefreshTextMatrix(25, 3, Format(CDbl(Me.Off8), Me.oFormatString))
                End If
                If .Parameter >= 9 Then
                    .RefreshTextMatrix(26, 2, Format(CDbl(Me.Bid9), Me.oFormatString))
                    .RefreshTextMatrix(26, 3, Format(CDbl(Me.Off9), Me.oFormatString))
                End If
                If .Parameter >= 10 Then
                    .RefreshTextMatrix(27, 2, Format(CDbl(Me.Bid10), Me.oFormatString))
                    .RefreshTextMatrix(27, 3, Format(CDbl(Me.Off10), Me.oFormatString))
                End If
                ' TRS-129
                If (IsNumeric(Me.Avg) AndAlso Me.Avg <> 0) Then
                    ' A nonzero average is shown with the price format.
                    .RefreshTextMatrix(4, 1, Format(CDbl(Me.Avg), Me.oFormatString))
                Else
                    .RefreshTextMatrix(4, 1, Format(CDbl(Me.Avg), "N/A"))
                End If

                ' On Tfex accumulated value is shown in thousands: 1,234,567 becomes 1,234.57.
                Dim v As Double
                If (.BidOfferType = enumBidOfferType.BBOTfex) Then
                    v = CDbl(Me.AccVal) / 1000.0
                    .RefreshTextMatrix(12, 4, Format(v, "#,##0.00"))
                End If

                ' On Set the value is shown whole with thousands separators and no decimals.
                If (.BidOfferType = enumBidOfferType.BBOSet) Then
                    v = CDbl(Me.AccVal)
                    .RefreshTextMatrix(12, 4, Format(v, "#,##0"))
                End If
                ' Time returns "-" when nothing has been stored.
                .RefreshTextMatrix(10, 1, Me.Time)

                ' A zero ceiling or floor means no limit is stored, and the cell reads N/A.
                If Me.Ceiling <> 0 Then
                    .RefreshTextMatrix(10, 2, Format(CDbl(Me.Ceiling), Me.oFormatString))
                Else
                    .RefreshTextMatrix(10, 2, "N/A")
                End If
                If Me.Floor <> 0 Then
                    .RefreshTextMatrix(12, 2, Format(CDbl(Me.Floor), Me.oFormatString))
                Else
                    .RefreshTextMatrix(12, 2, "N/A")
                End If

                ' A Set instrument with no previous close but an IPO price shows the IPO price in
                ' the previous-close cell. Otherwise Prev is shown, even when it is zero.
                If (.BidOfferType = enumBidOfferType.BBOSet) AndAlso (Me.Prev = 0) AndAlso (Me.IPO <> 0) Then
                    .RefreshTextMatrix(12, 1, Format(CDbl(Me.IPO), Me.oFormatString))
                Else
                    .RefreshTextMatrix(12, 1, Format(CDbl(Me.Prev), Me.oFormatString))
                End If


                ' Only Tfex writes Open into (14,1). On Set that cell was filled by
                ' SetDisplayOpenPrice.
                If .BidOfferType = enumBidOfferType.BBOTfex Then
                    .RefreshTextMatrix(14, 1, Format(CDbl(Me.Open), Me.oFormatString))
                End If
                .RefreshTextMatrix(14, 2, Format(CDbl(Me.High), Me.oFormatString))
                .RefreshTextMatrix(14, 3, Format(CDbl(Me.Low), Me.oFormatString))

                ' Each exchange type fills its own instrument-specific cells; for any other
                ' BidOfferType this block writes nothing.
                Select Case .BidOfferType
                    Case enumBidOfferType.BBOSet
                        ' Color of the premium cell (4,2). Without order-book state support, ETF
                        ' symbols get ValueColor and all others PremiumColor. With support, ETFs
                        ' get ValueColor, other symbols get PremiumColor in Premium state and the
                        ' header color otherwise.
                        If bSupportOrderBookState = False Then 'n/a
                            If Me.Symbol <> "" Then
                                If .dictETFFunds.ContainsKey(.SymbolList) Then
                                    .RefreshFontColor(4, 2, .ValueColor)
                                Else
                                    .RefreshFontColor(4, 2, .PremiumColor)
                                End If
                            Else
                                .RefreshFontColor(4, 2, .PremiumColor)
                            End If
                        Else
                            If Me.Symbol <> "" AndAlso .dictETFFunds.ContainsKey(.SymbolList) Then
                                .RefreshFontColor(4, 2, .ValueColor)
                            ElseIf .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                .RefreshFontColor(4, 2, .PremiumColor)
                            Else
                                .RefreshFontColor(4, 2, .FontHeaderColor)
                            End If
                        End If

                        ' PO is colored only when it is numeric and both it and BasePrice are
                        ' nonzero. PO equal to Ceiling or Floor takes those colors; otherwise it
                        ' is compared with BasePrice, e.g. BasePrice 10 and PO "10.50".
                        Dim c As Color = .NoChgColor
                        If IsNumeric(Me.PO) AndAlso (Me.BasePrice <> 0 AndAlso Me.PO <> 0) Then
                            If CDbl(Me.PO) = Me.Ceiling Then
                                c = .CeilingColor
                            ElseIf CDbl(Me.PO) = Me.Floor Then
                                c = .FloorColor
                            Else
                                c = .GetCompareColor(Me.BasePrice, Me.PO)
                            End If
                        Else
                            c = .NoChgColor
                        End If
                        .RefreshFontColor(3, 4, c)
                        .RefreshFontColor(4, 4, c)

                        .RefreshFontColor(8, 1, .VolumeColor)
                        .RefreshFontColor(8, 2, .VolumeColor)
                        .RefreshFontColor(12, 3, .VolumeColor)
                        .RefreshFontColor(14, 4, .VolumeColor)

                        ' Numeric PO is formatted; any other text is shown unchanged in cell
                        ' (4,4).
                        If IsNumeric(Me.PO) Then
                            .RefreshTextMatrix(4, 4, Format(CDbl(Me.PO), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(4, 4, Me.PO)
                        End If

                        'Premium
                        If Me.Symbol <> "" AndAlso .dictETFFunds.ContainsKey(Me.Symbol) = False Then
                            ' Applies to non-ETF symbols only. Without order-book state support, a
                            ' symbol with a dash but no "-W" shows N/A, e.g. "ABC-F". "ABC-W1" and
                            ' "ABC" show Premium with three decimals when it is numeric.
                            If bSupportOrderBookState = False Then 'n/a
                                If InStr(Me.Symbol.ToUpper, "-W", CompareMethod.Text) < 1 AndAlso InStr(Me.Symbol, "-", CompareMethod.Text) > 0 Then
                                    .RefreshTextMatrix(4, 2, "N/A")
                                ElseIf Me.Premium <> "" AndAlso IsNumeric(Me.Premium) Then
                                    .RefreshTextMatrix(4, 2, Format(CDbl(Me.Premium), "#,##0.000"))
                                Else
                                    .RefreshTextMatrix(4, 2, "N/A")
                                End If
                            ' With order-book state support in Premium state, only "-W" symbols
                            ' (and undashed symbols found in dictETFFunds) show a premium. Outside
                            ' Premium state the cell shows GetMarketStatus for OrderBookStateCode.
                            ElseIf .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                If InStr(Me.Symbol.ToUpper, "-W", CompareMethod.Text) >= 1 OrElse (InStr(Me.Symbol, "-", CompareMethod.Text) <= 0 AndAlso .dictETFFunds.ContainsKey(Me.Symbol)) Then
                                    If Me.Premium <> "" AndAlso IsNumeric(Me.Premium) Then
                                        .RefreshTextMatrix(4, 2, Format(CDbl(Me.Premium), "#,##0.000"))
                                    Else
                                        .RefreshTextMatrix(4, 2, "N/A")
                                    End If
                                Else
                                    .RefreshTextMatrix(4, 2, "N/A")
                                End If
                            Else
                                .RefreshTextMatrix(4, 2, GetMarketStatus(Me.OrderBookStateCode))
                            End If
                        ' ETF symbols and an empty symbol land here. In Premium state they show
                        ' INAV with four decimals, otherwise the market status; the underline is
                        ' cleared in both cases.
                        ElseIf .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                            .RefreshTextUnderlineMatrix(4, 2, False)
                            .RefreshTextMatrix(4, 2, Format(CDbl(Me.INAV), "#,##0.0000"))
                        Else
                            .RefreshTextUnderlineMatrix(4, 2, False)
                            .RefreshTextMatrix(4, 2, GetMarketStatus(Me.OrderBookStateCode))
                        End If

                        .RefreshFontColor(4, 3, .NormalColor)
                        ' A blank or whitespace-only Flag shows N/A without underline. Any other
                        ' flag text is shown underlined as given.
                        If Trim(Me.Flag) <> "" Then
                            .RefreshTextUnderlineMatrix(4, 3, True)
                            .RefreshTextMatrix(4, 3, Me.Flag)
                        Else
                            .RefreshTextUnderlineMatrix(4, 3, False)
                            .RefreshTextMatrix(4, 3, "N/A")
                        End If


                        ' 52-week extremes are shown only when positive. Zero or negative values
                        ' read N/A, and their colors are left as LoadTextMatrix set them.
                        If Me.High52wk > 0 Then
                            .RefreshTextMatrix(6, 1, Format(CDbl(Me.High52wk), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(6, 1, "N/A")
                        End If
                        If Me.Low52wk > 0 Then
                            .RefreshTextMatrix(6, 2, Format(CDbl(Me.Low52wk), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(6, 2, "N/A")
                        End If

                        ' The ATO/ATC percentage follows the same DisplayBuySell switch as the
                        ' buy/sell cells.
                        If .DisplayBuySell = True Then
                            .RefreshTextMatrix(8, 2, Format(CDbl(Me.PAtoCVol), "#,##0.00"))
                        Else
                            .RefreshTextMatrix(8, 2, "N/A")
                        End If

                        ' Cell (12,3) shows AccVol or POVol depending on POVolAccVolStyle, in
                        ' shares when DisplayVolume is off. Example: AccVol 1,200 lots with
                        ' BoardLot 100 shows 120,000.
                        If .DisplayVolume = False Then
                            Dim iBoardlot As Int64
                            Dim nVolume As Int64
                            If .POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                nVolume = Me.AccVol * Me.BoardLot
                                .RefreshTextMatrix(12, 3, Format(nVolume, "#,##0"))
                            Else
                                nVolume = Me.POVol * Me.BoardLot
                                .RefreshTextMatrix(12, 3, Format(nVolume, "#,##0"))
                            End If

                            If (.DisplayBuySell = True) Then
                                iBoardlot = Me.AtoCVol * Me.BoardLot
                                .RefreshTextMatrix(8, 1, Format(iBoardlot, "#,##0"))
                            Else
                                .RefreshTextMatrix(8, 1, "N/A")
                            End If
                        Else
                            If .POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                .RefreshTextMatrix(12, 3, Format(Me.AccVol, "#,##0"))
                            Else
                                .RefreshTextMatrix(12, 3, Format(Me.POVol, "#,##0"))
                            End If
                            If (.DisplayBuySell = True) Then
                                .RefreshTextMatrix(8, 1, Format(CDbl(Me.AtoCVol), "#,##0"))
                            Else
                                .RefreshTextMatrix(8, 1, "N/A")
                            End If
                        End If

                        'PO Volume
                        If Me.BigLot > 0 Then
                            ' A positive BigLot is shown underlined, scaled by BoardLot when
                            ' DisplayVolume is off; zero or less reads N/A without underline.
                            .oGridList.TextUnderlineMatrix(14, 4) = True
                            If .DisplayVolume = False Then
                                Dim nBigLot As Int64 = Me.BigLot * Me.BoardLot
                                .RefreshTextMatrix(14, 4, Format(nBigLot, "#,##0"))
                            Else
                                .RefreshTextMatrix(14, 4, Format(Me.BigLot, "#,##0"))
                            End If
                        Else
                            .oGridList.TextUnderlineMatrix(14, 4) = False
                            .RefreshTextMatrix(14, 4, "N/A")
                        End If

                    ' Tfex cells show open interest, underlying price and change, prior
                    ' settlement, settlement, block trades, deal count and PO.
                    Case enumBidOfferType.BBOTfex

                        .RefreshFontColor(4, 2, .VolumeColor)
                        .RefreshFontColor(8, 1, .PoColor)
                        .RefreshFontColor(4, 3, .PrevColor)
                        .RefreshFontColor(8, 2, .VolumeColor)
                        .RefreshFontColor(12, 3, .VolumeColor)
                        .RefreshFontColor(14, 4, .VolumeColor)

                        ' OpenInt is text; CDbl raises if it is not numeric.
                        .RefreshTextMatrix(4, 2, Format(CDbl(Me.OpenInt), "#,##0"))
                        If Me.UnderLyingLast <> 0 Then
                            .RefreshTextMatrix(6, 1, Format(CDbl(Me.UnderLyingLast), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(6, 1, "N/A")
                        End If

                        ' Reads back the cell just written. The underlying percent change is shown
                        ' only when (6,1) holds a number, so a zero UnderLyingLast (shown as N/A)
                        ' also hides the change.
                        If IsNumeric(.oGridList.TextMatrix(6, 1)) Then
                            .RefreshTextMatrix(6, 2, Format(CDbl(Me.UnderLyingPChg), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(6, 2, "N/A")
                        End If

                        Dim c As Color
                        ' Settlement color: zero gives NoChgColor, equal to Ceiling or Floor gives
                        ' those colors, anything else is compared with PriorSettle after both pass
                        ' through ChkVal.
                        If ChkVal(Me.Settle) = 0 Then
                            c = .NoChgColor
                        ElseIf ChkVal(Me.Settle) = Me.Ceiling Then
                            c = .CeilingColor
                        ElseIf ChkVal(Me.Settle) = Me.Floor Then
                            c = .FloorColor
                        Else
                            c = .GetCompareColor(CDbl(ChkVal(Me.PriorSettle)), CDbl(ChkVal(Me.Settle)))
                        End If
                        .RefreshFontColor(3, 4, c)
                        .RefreshFontColor(4, 4, c)

                        'fix bug TRS-11
                        .oGridList.TextUnderlineMatrix(4, 3) = False
                        ' Non-numeric prior settlement text shows N/A rather than raising in CDbl.
                        Dim bPriorSettle As String = "N/A"
                        If IsNumeric(Me.PriorSettle) Then
                            bPriorSettle = Format(CDbl(Me.PriorSettle), Me.oFormatString)
                        Else
                            bPriorSettle = "N/A"
                        End If
                        .RefreshTextMatrix(4, 3, bPriorSettle)

                        .RefreshTextMatrix(4, 4, Format(CDbl(Me.Settle), Me.oFormatString))

                        ' Positive block-trade counts are underlined; zero shows N/A.
                        If Me.BlockTrade > 0 Then
                            .oGridList.TextUnderlineMatrix(14, 4) = True
                            .RefreshTextMatrix(14, 4, Format(Me.BlockTrade, "#,##0"))
                        Else
                            .oGridList.TextUnderlineMatrix(14, 4) = False

                            .RefreshTextMatrix(14, 4, "N/A")
                        End If

                        .RefreshTextMatrix(8, 2, Format(CDbl(Me.Deals), "#,##0"))
                        .RefreshTextMatrix(12, 3, Format(CDbl(Me.AccVol), "#,##0"))

                        ' IsNumeric is tested first so the "<> 0" comparison never converts
                        ' non-numeric PO text. Zero or text is written as the raw PO string.
                        If IsNumeric(Me.PO) AndAlso (Me.PO <> 0) Then
                            .RefreshTextMatrix(8, 1, Format(CDbl(Me.PO), Me.oFormatString))
                        Else
                            .RefreshTextMatrix(8, 1, Me.PO)
                        End If

                End Select

                ' The symbol cell takes whatever color the last-price cell holds, set earlier by
                ' LoadTextMatrix or an outside caller.
                .RefreshFontColor(2, 1, .oGridList.ForeColorMatrix(2, 2))
                .RefreshTextMatrix(2, 1, .SymbolList)

            End With
            ' Runs after all price cells are written because it compares their displayed text with
            ' Last.
            SetUnderLineTextMatrix(wc3BBO)

        Catch ex As Exception
            ' Only the message text is passed on, with this method's name in front.
            Throw New Exception("Sub RefreshTextMatrix cls3BBO " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Underlines bid and offer price cells in rows 18 to 27 whose displayed value equals Last.
    ''' Example: Last "12.50" and cell (19,3) "12.50" gives an underlined offer at level 2. Cells
    ''' are read as text, so a price that formats to a different value than Last does not match.
    ''' With no symbol selected every underline is cleared.
    ''' </summary>
    Private Sub SetUnderLineTextMatrix(wc3BBO As wcThreeBBO)
        Try
            With wc3BBO
                If .SymbolList <> "" Then
                    Dim dblColTextMatrix2 As Double
                    Dim dblColTextMatrix3 As Double
                    For row As Integer = 18 To 27
                        dblColTextMatrix2 = 0
                        ' Blank or non-numeric cells, such as N/A or a CompareATOATC label, count
                        ' as zero and are never underlined.
                        If (.oGridList.TextMatrix(row, 2) <> "") AndAlso IsNumeric(.oGridList.TextMatrix(row, 2)) Then
                            dblColTextMatrix2 = CDbl(.oGridList.TextMatrix(row, 2))
                        End If
                        ' A zero price is never underlined, even when Last is zero. CDbl(Last)
                        ' raises on non-numeric Last.
                        If (dblColTextMatrix2 <> 0) AndAlso (dblColTextMatrix2 = CDbl(Me.Last)) Then
                            .RefreshTextUnderlineMatrix(row, 2, True)
                        Else
                            .RefreshTextUnderlineMatrix(row, 2, False)
                        End If

                        dblColTextMatrix3 = 0
                        If (.oGridList.TextMatrix(row, 3) <> "") AndAlso IsNumeric(.oGridList.TextMatrix(row, 3)) Then
                            dblColTextMatrix3 = CDbl(.oGridList.TextMatrix(row, 3))
                        End If
                        If (dblColTextMatrix3 <> 0) AndAlso (dblColTextMatrix3 = CDbl(Me.Last)) Then
                            .RefreshTextUnderlineMatrix(row, 3, True)
                        Else
                            .RefreshTextUnderlineMatrix(row, 3, False)
                        End If
                    Next
                Else
                    ' Clears all ten rows, including rows beyond Parameter.
                    For row As Integer = 18 To 27
                        .RefreshTextUnderlineMatrix(row, 2, False)
                        .RefreshTextUnderlineMatrix(row, 3, False)
                    Next
                End If
            End With
        Catch ex As Exception
            Throw New Exception("Sub SetUnderLineTextMatrix cls3BBO " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the two-row open-price panel and the open cells (13,1)/(14,1) on Set controls only;
    ''' Tfex shows Open in LoadTextMatrix and RefreshTextMatrix instead. Symbols in oListOfSymbolDRx
    ''' use Open0 and Open1; other symbols use Open1 and Open2. Each value's color from
    ''' GetCheckColorComplete is applied to both its label and value cells.
    ''' </summary>
    Public Sub SetDisplayOpenPrice(wc3BBO As wcThreeBBO)
        Try
            With wc3BBO
                If (.BidOfferType = enumBidOfferType.BBOSet) Then
                    Dim c As Color = New Color
                    ' Membership is checked against the control's SymbolList, not this instance's
                    ' Symbol.
                    If (.oListOfSymbolDRx.Contains(.SymbolList)) Then

                        ' The color is computed from the control's o3BBO while the text comes from
                        ' Me. Both match only when o3BBO is this instance.
                        c = .GetCheckColorComplete(wc3BBO.o3BBO.Open0)
                        .RefreshTextMatrixOpenPrice(1, 2, Format(CDbl(Me.Open0), Me.oFormatString))
                        .RefreshFontColorOpenPrice(1, 2, c)
                        .RefreshFontColorOpenPrice(1, 1, c)

                        c = .GetCheckColorComplete(wc3BBO.o3BBO.Open1)
                        .RefreshTextMatrixOpenPrice(2, 2, Format(CDbl(Me.Open1), Me.oFormatString))
                        .RefreshFontColorOpenPrice(2, 2, c)
                        .RefreshFontColorOpenPrice(2, 1, c)


                        ' IsOpenStatus true shows Open0 with label "Open0"; false shows Open1 with
                        ' label "Open1".
                        If Me.IsOpenStatus = True Then
                            c = .GetCheckColorComplete(.o3BBO.Open0)
                            .RefreshFontColor(13, 1, c)
                            .RefreshFontColor(14, 1, c)

                            .RefreshTextMatrix(13, 1, "Open0")
                            .RefreshTextMatrix(14, 1, Format(CDbl(Me.Open0), Me.oFormatString))
                        Else
                            c = .GetCheckColorComplete(.o3BBO.Open1)
                            .RefreshFontColor(13, 1, c)
                            .RefreshFontColor(14, 1, c)
                            .RefreshTextMatrix(13, 1, "Open1")
                            .RefreshTextMatrix(14, 1, Format(CDbl(Me.Open1), Me.oFormatString))

                        End If

                    Else

                        ' For other symbols the panel shows Open1 then Open2.
                        c = .GetCheckColorComplete(wc3BBO.o3BBO.Open1)
                        .RefreshTextMatrixOpenPrice(1, 2, Format(CDbl(Me.Open1), Me.oFormatString))
                        .RefreshFontColorOpenPrice(1, 2, c)
                        .RefreshFontColorOpenPrice(1, 1, c)

                        c = .GetCheckColorComplete(wc3BBO.o3BBO.Open2)
                        .RefreshTextMatrixOpenPrice(2, 2, Format(CDbl(Me.Open2), Me.oFormatString))
                        .RefreshFontColorOpenPrice(2, 2, c)
                        .RefreshFontColorOpenPrice(2, 1, c)

                        ' IsOpenStatus true shows Open2 with label "Open2"; false shows Open1.
                        If Me.IsOpenStatus = True Then
                            c = .GetCheckColorComplete(.o3BBO.Open2)
                            .RefreshFontColor(13, 1, c)
                            .RefreshFontColor(14, 1, c)

                            .RefreshTextMatrix(13, 1, "Open2")
                            .RefreshTextMatrix(14, 1, Format(CDbl(Me.Open2), Me.oFormatString))
                        Else
                            c = .GetCheckColorComplete(.o3BBO.Open1)
                            .RefreshFontColor(13, 1, c)
                            .RefreshFontColor(14, 1, c)

                            .RefreshTextMatrix(13, 1, "Open1")
                            .RefreshTextMatrix(14, 1, Format(CDbl(Me.Open1), Me.oFormatString))
                        End If

                    End If
                End If
            End With
        Catch ex As Exception
            Throw New Exception("Sub SetDisplayValueOpenPrice cls3BBO " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Performs the full first paint of the grid. It sets oFormatString, writes all text, and
    ''' computes the comparison colors that RefreshTextMatrix does not recompute: last price,
    ''' change, each bid and offer price, High, Low, 52-week extremes and the underlying price.
    ''' Cells are written through oGridList directly rather than the control's Refresh wrappers.
    ''' Errors are rethrown with this method's name prefixed.
    ''' </summary>
    Public Sub LoadTextMatrix(wc3BBO As wcThreeBBO)
        Try
            If wc3BBO.o3BBO Is Nothing Then Exit Sub

            With wc3BBO
                Dim c As System.Drawing.Color = New Drawing.Color
                ' Clearing first forces the format to be re-derived from the current Last on every
                ' load.
                oFormatString = ""

                Try
                    Dim arrLast() = Me.Last.Split(".")
                    ' Without the length check used in RefreshTextMatrix, a Last with no decimal
                    ' point raises here and the catch selects two decimals. Example: "0.12345"
                    ' gives four decimals, "12" gives two.
                    If (arrLast(1).Length > 3) Then
                        Me.oFormatString = "#,##0.0000"
                    Else
                        Me.oFormatString = "#,##0.00"
                    End If
                Catch ex As Exception
                    Me.oFormatString = "#,##0.00"
                End Try


                ' Called after the format is chosen, so the open prices use the same decimals as
                ' the rest.
                SetDisplayOpenPrice(wc3BBO)

                If UnderlyingDescription = "" Then
                    .oGridList.ForeColorMatrix(16, 1) = .NormalColor
                    .oGridList.TextMatrix(16, 1) = "N/A"
                Else
                    .oGridList.ForeColorMatrix(16, 1) = .NormalColor
                    If UrlOfSecurity <> "" Then
                        .oGridList.ForeColorMatrix(16, 1) = ColorTranslator.FromHtml("#0083cd")
                        .oGridList.TextUnderlineMatrix(16, 1) = True
                    End If
                    .oGridList.TextMatrix(16, 1) = UnderlyingDescription
                End If

                If UnderlyingExchange = "" Then
                    .oGridList.TextMatrix(16, 2) = "N/A"
                Else
                    .oGridList.TextMatrix(16, 2) = Me.UnderlyingExchange
                End If

                If ConversionExchangeRatio = "" Then
                    .oGridList.TextMatrix(16, 4) = "N/A"
                Else
                    .oGridList.TextMatrix(16, 4) = Me.ConversionExchangeRatio
                End If


                ' Last-price color: zero Last or no reference price gives NoChgColor, a Last on
                ' Ceiling or Floor takes those colors. Otherwise Set compares against Prev, or IPO
                ' when Prev is zero, and Tfex compares against PriorSettle. Example: Prev 10.00
                ' and Last "10.50" uses GetCompareColor(10, "10.50").
                If CDbl(Me.Last) = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                    c = .NoChgColor
                ElseIf CDbl(Me.Last) = Me.Ceiling Then
                    c = .CeilingColor
                ElseIf CDbl(Me.Last) = Me.Floor Then
                    c = .FloorColor
                Else
                    If .BidOfferType = enumBidOfferType.BBOSet Then
                        If Me.Prev <> 0 Then
                            c = .GetCompareColor(Me.Prev, Me.Last)
                        ElseIf Me.IPO <> 0 Then
                            c = .GetCompareColor(Me.IPO, Me.Last)
                        Else
                            c = .NoChgColor
                        End If
                    Else
                        c = .GetCompareColor(Me.PriorSettle, CDbl(Me.Last))
                    End If
                End If
                ' The symbol cell takes the same color at the end of this method.
                .oGridList.ForeColorMatrix(2, 1) = c
                .oGridList.ForeColorMatrix(2, 2) = c

                ' Change and percent change get NoChgColor when numeric with no reference price.
                ' Otherwise they are colored by comparison with zero, so a negative change takes
                ' the down color returned by GetCompareColor.
                If IsNumeric(Me.Chg) AndAlso CDbl(Me.Prev) = 0 AndAlso CDbl(Me.IPO) = 0 Then
                    .oGridList.ForeColorMatrix(2, 3) = .NoChgColor
                Else
                    'TRS-116
                    .oGridList.ForeColorMatrix(2, 3) = .GetCompareColor(0, Me.Chg)
                End If
                If IsNumeric(Me.PChg) AndAlso CDbl(Me.Prev) = 0 AndAlso CDbl(Me.IPO) = 0 Then
                    .oGridList.ForeColorMatrix(2, 4) = .NoChgColor
                Else
                    'TRS-116
                    .oGridList.ForeColorMatrix(2, 4) = .GetCompareColor(0, Me.PChg)
                End If

                ' Each shown bid and offer price gets its color from GetCheckColorComplete. Levels
                ' above Parameter keep their old colors.
                If .Parameter >= 1 Then
                    .oGridList.ForeColorMatrix(18, 2) = .GetCheckColorComplete(Me.Bid1)
                    .oGridList.ForeColorMatrix(18, 3) = .GetCheckColorComplete(Me.Off1)
                End If
                If .Parameter >= 2 Then
                    .oGridList.ForeColorMatrix(19, 2) = .GetCheckColorComplete(Me.Bid2)
                    .oGridList.ForeColorMatrix(19, 3) = .GetCheckColorComplete(Me.Off2)
                End If
                If .Parameter >= 3 Then
                    .oGridList.ForeColorMatrix(20, 2) = .GetCheckColorComplete(Me.Bid3)
                    .oGridList.ForeColorMatrix(20, 3) = .GetCheckColorComplete(Me.Off3)
                End If
                If .Parameter >= 4 Then
                    .oGridList.ForeColorMatrix(21, 2) = .GetCheckColorComplete(Me.Bid4)
                    .oGridList.ForeColorMatrix(21, 3) = .GetCheckColorComplete(Me.Off4)
                End If
                If .Parameter >= 5 Then
                    .oGridList.ForeColorMatrix(22, 3) = .GetCheckColorComplete(Me.Off5)
                    .oGridList.ForeColorMatrix(22, 2) = .GetCheckColorComplete(Me.Bid5)
                End If

                '10 best
                If .Parameter >= 6 Then
                    .oGridList.ForeColorMatrix(23, 2) = .GetCheckColorComplete(Me.Bid6)
                    .oGridList.ForeColorMatrix(23, 3) = .GetCheckColorComplete(Me.Off6)
                End If
                If .Parameter >= 7 Then
                    .oGridList.ForeColorMatrix(24, 2) = .GetCheckColorComplete(Me.Bid7)
                    .oGridList.ForeColorMatrix(24, 3) = .GetCheckColorComplete(Me.Off7)
                End If
                If .Parameter >= 8 Then
                    .oGridList.ForeColorMatrix(25, 2) = .GetCheckColorComplete(Me.Bid8)
                    .oGridList.ForeColorMatrix(25, 3) = .GetCheckColorComplete(Me.Off8)
                End If
                If .Parameter >= 9 Then
                    .oGridList.ForeColorMatrix(26, 2) = .GetCheckColorComplete(Me.Bid9)
                    .oGridList.ForeColorMatrix(26, 3) = .GetCheckColorComplete(Me.Off9)
                End If
                If .Parameter >= 10 Then
                    .oGridList.ForeColorMatrix(27, 3) = .GetCheckColorComplete(Me.Off10)
                    .oGridList.ForeColorMatrix(27, 2) = .GetCheckColorComplete(Me.Bid10)
                End If

                ' Open is colored only for Tfex; Set open colors come from SetDisplayOpenPrice.
                If .BidOfferType = enumBidOfferType.BBOTfex Then
                    .oGridList.ForeColorMatrix(13, 1) = .GetCheckColorComplete(Me.Open)
                    .oGridList.ForeColorMatrix(14, 1) = .GetCheckColorComplete(Me.Open)
                End If

                .oGridList.ForeColorMatrix(13, 2) = .GetCheckColorComplete(Me.High)
                .oGridList.ForeColorMatrix(14, 2) = .GetCheckColorComplete(Me.High)

                .oGridList.ForeColorMatrix(13, 3) = .GetCheckColorComplete(Me.Low)
                .oGridList.ForeColorMatrix(14, 3) = .GetCheckColorComplete(Me.Low)


                ' Tfex settlement color uses the same rules as in RefreshTextMatrix: zero,
                ' Ceiling, Floor, or comparison with PriorSettle.
                If .BidOfferType = enumBidOfferType.BBOTfex Then
                    If CDbl(Me.Settle) = 0 Then
                        c = .NoChgColor
                    ElseIf CDbl(Me.Settle) = Me.Ceiling Then
                        c = .CeilingColor
                    ElseIf CDbl(Me.Settle) = Me.Floor Then
                        c = .FloorColor
                    Else
                        c = .GetCompareColor(CDbl(ChkVal(Me.PriorSettle)), CDbl(Me.Settle))
                    End If
                    .oGridList.ForeColorMatrix(3, 4) = c
                    .oGridList.ForeColorMatrix(4, 4) = c
                End If


                ' Rows 9 to 12 of column 2 take the ceiling and floor colors. Rows 10 and 12 are
                ' set again below.
                .oGridList.ForeColorMatrix(9, 2) = .CeilingColor
                .oGridList.ForeColorMatrix(10, 2) = .CeilingColor
                .oGridList.ForeColorMatrix(11, 2) = .FloorColor
                .oGridList.ForeColorMatrix(12, 2) = .FloorColor

                ' Volume columns of levels 1 to Parameter use VolumeColor, as in
                ' RefreshTextMatrix.
                Dim i As Byte
                For i = 1 To 10
                    If .Parameter >= i Then
                        .oGridList.ForeColorMatrix(i + 17, 1) = .VolumeColor
                        .oGridList.ForeColorMatrix(i + 17, 4) = .VolumeColor
                    End If
                Next

                .oGridList.ForeColorMatrix(3, 1) = .GetCheckColorComplete(Me.Avg)
                .oGridList.ForeColorMatrix(4, 1) = .GetCheckColorComplete(Me.Avg)

                .oGridList.ForeColorMatrix(8, 3) = .BuyColor
                .oGridList.ForeColorMatrix(10, 3) = .BuyColor
                .oGridList.ForeColorMatrix(8, 4) = .SellColor
                .oGridList.ForeColorMatrix(10, 4) = .SellColor
                .oGridList.ForeColorMatrix(12, 3) = .VolumeColor
                .oGridList.ForeColorMatrix(12, 4) = .ValueColor

                .oGridList.ForeColorMatrix(10, 1) = .DateTimeColor

                .oGridList.ForeColorMatrix(10, 2) = .CeilingColor
                .oGridList.ForeColorMatrix(12, 1) = .PrevColor
                .oGridList.ForeColorMatrix(12, 2) = .FloorColor

                ' The text written here is replaced by SymbolList at the end of the method.
                .oGridList.TextMatrix(2, 1) = Me.Symbol
                .oGridList.TextUnderlineMatrix(2, 2) = True
                .oGridList.TextMatrix(2, 2) = Format(CDbl(Me.Last), Me.oFormatString)
                ' Same N/A rules as RefreshTextMatrix, except that the Set branch formats change
                ' and percent change with fixed two decimals instead of oFormatString.
                If IsNumeric(Me.Chg) Then
                    .oGridList.TextUnderlineMatrix(2, 3) = True
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        If IsNumeric(PriorSettle) AndAlso Me.PriorSettle > 0 Then
                            .oGridList.TextMatrix(2, 3) = Format(CDbl(Me.Chg), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(2, 3) = "N/A"
                        End If
                    ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                        If (Me.Prev = 0) AndAlso (Me.IPO = 0) Then
                            .oGridList.TextMatrix(2, 3) = "N/A"
                        Else
                            .oGridList.TextMatrix(2, 3) = Format(CDbl(Me.Chg), "#,##0.00")
                        End If
                    End If
                Else
                    .oGridList.TextUnderlineMatrix(2, 3) = False
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        If IsNumeric(PriorSettle) AndAlso Me.PriorSettle > 0 Then
                            .oGridList.TextMatrix(2, 3) = Format(CDbl(Me.Chg), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(2, 3) = "N/A"
                        End If
                    ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                        If (Me.Prev = 0) AndAlso (Me.IPO = 0) Then
                            .oGridList.TextMatrix(2, 3) = "N/A"
                        Else
                            .oGridList.TextMatrix(2, 3) = Format(CDbl(Me.Chg), "#,##0.00")
                        End If
                    End If
                End If
                If IsNumeric(Me.PChg) Then
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        If IsNumeric(PriorSettle) AndAlso Me.PriorSettle > 0 Then
                            .oGridList.TextMatrix(2, 4) = Format(CDbl(Me.PChg), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(2, 4) = "N/A"
                        End If
                    ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                        If (Me.Prev = 0) AndAlso (Me.IPO = 0) Then
                            .oGridList.TextMatrix(2, 4) = "N/A"
                        Else
                            .oGridList.TextMatrix(2, 4) = Format(CDbl(Me.PChg), "#,##0.00")
                        End If
                    End If
                Else
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        If IsNumeric(PriorSettle) AndAlso Me.PriorSettle > 0 Then
                            .oGridList.TextMatrix(2, 4) = Format(CDbl(Me.PChg), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(2, 4) = "N/A"
                        End If
                    ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                        If (Me.Prev = 0) AndAlso (Me.IPO = 0) Then
                            .oGridList.TextMatrix(2, 4) = "N/A"
                        Else
                            .oGridList.TextMatrix(2, 4) = Format(CDbl(Me.PChg), "#,##0.00")
                        End If
                    End If
                End If

                Dim sBid1 As String
                Dim sOff1 As String

                ' Level 1 goes through ChkVal and CompareATOATC; non-numeric results are written
                ' as returned.
                If .Parameter >= 1 Then
                    sBid1 = .CompareATOATC(ChkVal(Me.Bid1), Me.BidVol1)
                    If IsNumeric(sBid1) Then
                        .oGridList.TextMatrix(18, 2) = Format(CDbl(sBid1), Me.oFormatString)
                    Else
                        .oGridList.TextMatrix(18, 2) = sBid1
                    End If
                    sOff1 = .CompareATOATC(ChkVal(Me.Off1), Me.OffVol1)
                    If IsNumeric(sOff1) Then
                        .oGridList.TextMatrix(18, 3) = Format(CDbl(sOff1), Me.oFormatString)
                    Else
                        .oGridList.TextMatrix(18, 3) = sOff1
                    End If
                End If

                ' Same scaling rule as RefreshTextMatrix: shares only on Set with DisplayVolume
                ' off, with the same overflow limit of the Integer factor.
                Dim oVolumeFactor As Integer = 1
                If (.DisplayVolume = False) AndAlso (.BidOfferType = enumBidOfferType.BBOSet) Then
                    oVolumeFactor = Me.BoardLot
                End If
                If .Parameter >= 1 Then
                    Dim iOffVol As Int64 = Me.OffVol1 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol1 * oVolumeFactor
                    .oGridList.TextMatrix(18, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(18, 1) = Format(iBidVol, "#,##0")
                End If
                If .Parameter >= 2 Then
                    Dim iOffVol As Int64 = Me.OffVol2 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol2 * oVolumeFactor

                    .oGridList.TextMatrix(19, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(19, 1) = Format(iBidVol, "#,##0")
                End If
                If .Parameter >= 3 Then
                    Dim iOffVol As Int64 = Me.OffVol3 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol3 * oVolumeFactor
                    .oGridList.TextMatrix(20, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(20, 1) = Format(iBidVol, "#,##0")
                End If
                If .Parameter >= 4 Then
                    Dim iOffVol As Int64 = Me.OffVol4 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol4 * oVolumeFactor
                    .oGridList.TextMatrix(21, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(21, 1) = Format(iBidVol, "#,##0")
                End If
                If .Parameter >= 5 Then
                    Dim iBidVol As Int64 = Me.BidVol5 * oVolumeFactor
                    Dim iOffVol As Int64 = Me.OffVol5 * oVolumeFactor
                    .oGridList.TextMatrix(22, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(22, 1) = Format(iBidVol, "#,##0")
                End If

                '10 best
                If .Parameter >= 6 Then
                    Dim iOffVol As Int64 = Me.OffVol6 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol6 * oVolumeFactor
                    .oGridList.TextMatrix(23, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(23, 1) = Format(iBidVol, "#,##0")
                End If
                If .Parameter >= 7 Then
                    Dim iOffVol As Int64 = Me.OffVol7 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol7 * oVolumeFactor

                    .oGridList.TextMatrix(24, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(24, 1) = Format(iBidVol, "#,##0")
                End If
                If .Parameter >= 8 Then
                    Dim iOffVol As Int64 = Me.OffVol8 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol8 * oVolumeFactor

                    .oGridList.TextMatrix(25, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(25, 1) = Format(iBidVol, "#,##0")

                End If
                If .Parameter >= 9 Then
                    Dim iOffVol As Int64 = Me.OffVol9 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol9 * oVolumeFactor

                    .oGridList.TextMatrix(26, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(26, 1) = Format(iBidVol, "#,##0")
                End If
                If .Parameter >= 10 Then
                    Dim iOffVol As Int64 = Me.OffVol10 * oVolumeFactor
                    Dim iBidVol As Int64 = Me.BidVol10 * oVolumeFactor

                    .oGridList.TextMatrix(27, 4) = Format(iOffVol, "#,##0")
                    .oGridList.TextMatrix(27, 1) = Format(iBidVol, "#,##0")
                End If

                ' Buy/sell cells follow the control's DisplayBuySell switch, with N/A in all four
                ' when it is off.
                If wc3BBO.DisplayBuySell = True Then
                    .oGridList.TextMatrix(8, 3) = Format(CDbl(Me.BuyVol * oVolumeFactor), "#,##0")
                    .oGridList.TextMatrix(10, 3) = Format(CDbl(Me.PBuyVol), "#,##0.00")

                    .oGridList.TextMatrix(8, 4) = Format(CDbl(Me.SellVol * oVolumeFactor), "#,##0")
                    .oGridList.TextMatrix(10, 4) = Format(CDbl(Me.PSellVol), "#,##0.00")
                Else
                    .oGridList.TextMatrix(8, 3) = "N/A"
                    .oGridList.TextMatrix(10, 3) = "N/A"
                    .oGridList.TextMatrix(8, 4) = "N/A"
                    .oGridList.TextMatrix(10, 4) = "N/A"

                End If

                ' Levels 2 to 10 are formatted directly, without CompareATOATC.
                If .Parameter >= 2 Then
                    .oGridList.TextMatrix(19, 2) = Format(CDbl(Me.Bid2), Me.oFormatString)
                    .oGridList.TextMatrix(19, 3) = Format(CDbl(Me.Off2), Me.oFormatString)
                End If
                If .Parameter >= 3 Then
                    .oGridList.TextMatrix(20, 2) = Format(CDbl(Me.Bid3), Me.oFormatString)
                    .oGridList.TextMatrix(20, 3) = Format(CDbl(Me.Off3), Me.oFormatString)
                End If
                If .Parameter >= 4 Then
                    .oGridList.TextMatrix(21, 2) = Format(CDbl(Me.Bid4), Me.oFormatString)
                    .oGridList.TextMatrix(21, 3) = Format(CDbl(Me.Off4), Me.oFormatString)
                End If
                If .Parameter >= 5 Then
                    .oGridList.TextMatrix(22, 3) = Format(CDbl(Me.Off5), Me.oFormatString)
                    .oGridList.TextMatrix(22, 2) = Format(CDbl(Me.Bid5), Me.oFormatString)
                End If

                '10 best
                If .Parameter >= 6 Then
                    .oGridList.TextMatrix(23, 2) = Format(CDbl(Me.Bid6), Me.oFormatString)
                    .oGridList.TextMatrix(23, 3) = Format(CDbl(Me.Off6), Me.oFormatString)
                End If
                If .Parameter >= 7 Then
                    .oGridList.TextMatrix(24, 2) = Format(CDbl(Me.Bid7), Me.oFormatString)
                    .oGridList.TextMatrix(24, 3) = Format(CDbl(Me.Off7), Me.oFormatString)
                End If
                If .Parameter >= 8 Then
                    .oGridList.TextMatrix(25, 2) = Format(CDbl(Me.Bid8), Me.oFormatString)
                    .oGridList.TextMatrix(25, 3) = Format(CDbl(Me.Off8), Me.oFormatString)
                End If
                If .Parameter >= 9 Then
                    .oGridList.TextMatrix(26, 2) = Format(CDbl(Me.Bid9), Me.oFormatString)
                    .oGridList.TextMatrix(26, 3) = Format(CDbl(Me.Off9), Me.oFormatString)
                End If
                If .Parameter >= 10 Then
                    .oGridList.TextMatrix(27, 2) = Format(CDbl(Me.Bid10), Me.oFormatString)
                    .oGridList.TextMatrix(27, 3) = Format(CDbl(Me.Off10), Me.oFormatString)
                End If

                'TRS-129
                If (IsNumeric(Me.Avg) AndAlso Me.Avg <> 0) Then
                    .oGridList.TextMatrix(4, 1) = Format(CDbl(Me.Avg), Me.oFormatString)
                Else
                    .oGridList.TextMatrix(4, 1) = Format(CDbl(Me.Avg), "N/A")
                End If

                Dim v As Double
                ' v starts at zero, so neither exchange branch reads a stale value.
                v = 0
                If (.BidOfferType = enumBidOfferType.BBOTfex) Then
                    v = CDbl(Me.AccVal) / 1000.0
                    .oGridList.TextMatrix(12, 4) = Format(v, "#,##0.00")
                End If

                If (.BidOfferType = enumBidOfferType.BBOSet) Then
                    v = CDbl(Me.AccVal)
                    .oGridList.TextMatrix(12, 4) = Format(v, "#,##0")
                End If
                .oGridList.TextMatrix(10, 1) = Me.Time

                If Me.Ceiling <> 0 Then
                    .oGridList.TextMatrix(10, 2) = Format(CDbl(Me.Ceiling), Me.oFormatString)
                Else
                    .oGridList.TextMatrix(10, 2) = "N/A"
                End If
                If Me.Floor <> 0 Then
                    .oGridList.TextMatrix(12, 2) = Format(CDbl(Me.Floor), Me.oFormatString)
                Else
                    .oGridList.TextMatrix(12, 2) = "N/A"
                End If

                ' The IPO shown in place of Prev uses fixed two decimals here.
                If (.BidOfferType = enumBidOfferType.BBOSet) AndAlso (Me.Prev = 0) AndAlso (Me.IPO <> 0) Then
                    .oGridList.TextMatrix(12, 1) = Format(CDbl(Me.IPO), "#,##0.00")
                Else
                    .oGridList.TextMatrix(12, 1) = Format(CDbl(Me.Prev), Me.oFormatString)
                End If


                If .BidOfferType = enumBidOfferType.BBOTfex Then
                    .oGridList.TextMatrix(14, 1) = Format(CDbl(Me.Open), Me.oFormatString)
                End If
                .oGridList.TextMatrix(14, 2) = Format(CDbl(Me.High), Me.oFormatString)
                .oGridList.TextMatrix(14, 3) = Format(CDbl(Me.Low), Me.oFormatString)

                Select Case .BidOfferType
                    Case enumBidOfferType.BBOSet
                        ' Premium-cell color follows the same rules as in RefreshTextMatrix.
                        ' Without order-book support, ETF membership is checked on Symbol here
                        ' rather than SymbolList.
                        If bSupportOrderBookState = False Then 'n/a
                            If Me.Symbol <> "" Then
                                If .dictETFFunds.ContainsKey(Me.Symbol) Then
                                    .oGridList.ForeColorMatrix(4, 2) = .ValueColor
                                Else
                                    .oGridList.ForeColorMatrix(4, 2) = .PremiumColor
                                End If
                            Else
                                .oGridList.ForeColorMatrix(4, 2) = .PremiumColor
                            End If
                        Else
                            If Me.Symbol <> "" AndAlso .dictETFFunds.ContainsKey(.SymbolList) Then
                                .oGridList.ForeColorMatrix(4, 2) = .ValueColor
                            ElseIf .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                .oGridList.ForeColorMatrix(4, 2) = .PremiumColor
                            Else
                                .oGridList.ForeColorMatrix(4, 2) = .FontHeaderColor
                            End If
                        End If

                        .oGridList.ForeColorMatrix(4, 3) = .NormalColor

                        ' PO color: numeric, nonzero PO with nonzero BasePrice is checked against
                        ' Ceiling and Floor, then compared with BasePrice; otherwise NoChgColor.
                        ' Only (4,4) is colored here.
                        If IsNumeric(Me.PO) AndAlso (Me.BasePrice <> 0 AndAlso Me.PO <> 0) Then
                            If CDbl(Me.PO) = Me.Ceiling Then
                                c = .CeilingColor
                            ElseIf CDbl(Me.PO) = Me.Floor Then
                                c = .FloorColor
                            Else
                                c = .GetCompareColor(Me.BasePrice, Me.PO)
                            End If
                        Else
                            c = .NoChgColor
                        End If
                        .oGridList.ForeColorMatrix(4, 4) = c

                        .oGridList.ForeColorMatrix(8, 1) = .VolumeColor
                        .oGridList.ForeColorMatrix(8, 2) = .VolumeColor
                        .oGridList.ForeColorMatrix(12, 3) = .VolumeColor
                        .oGridList.ForeColorMatrix(14, 4) = .VolumeColor

                        If IsNumeric(Me.PO) Then
                            .oGridList.TextMatrix(4, 4) = Format(CDbl(Me.PO), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(4, 4) = Me.PO
                        End If

                        'Premium

                        If bSupportOrderBookState = False Then 'n/a
                            ' Without order-book support, non-ETF symbols follow the dash rule
                            ' ("ABC-F" gives N/A, "ABC-W1" or "ABC" shows Premium). ETF symbols
                            ' and an empty symbol show INAV with four decimals.
                            If Me.Symbol <> "" Then
                                If .dictETFFunds.ContainsKey(Me.Symbol) = False Then
                                    If InStr(Me.Symbol.ToUpper, "-W", CompareMethod.Text) < 1 AndAlso InStr(Me.Symbol, "-", CompareMethod.Text) > 0 Then
                                        .oGridList.TextMatrix(4, 2) = "N/A"
                                    ElseIf Me.Premium <> "" AndAlso IsNumeric(Me.Premium) Then
                                        .oGridList.TextMatrix(4, 2) = Format(CDbl(Me.Premium), "#,##0.000")
                                    Else
                                        .oGridList.TextMatrix(4, 2) = "N/A"
                                    End If
                                Else
                                    .oGridList.TextUnderlineMatrix(4, 2) = False
                                    .oGridList.TextMatrix(4, 2) = Format(CDbl(Me.INAV), "#,##0.0000")
                                End If
                            Else
                                .oGridList.TextUnderlineMatrix(4, 2) = False
                                .oGridList.TextMatrix(4, 2) = Format(CDbl(Me.INAV), "#,##0.0000")
                            End If
                        Else
                            ' With order-book support in Premium state, a premium is shown for
                            ' "-W" symbols and for undashed non-ETF symbols. ETF symbols show
                            ' INAV, and any other dashed symbol shows N/A. Outside Premium state
                            ' the cell shows the market status.
                            If .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                If InStr(Me.Symbol.ToUpper, "-W", CompareMethod.Text) >= 1 OrElse (InStr(Me.Symbol, "-", CompareMethod.Text) <= 0 AndAlso .dictETFFunds.ContainsKey(Me.Symbol) = False) Then
                                    If Me.Premium <> "" AndAlso IsNumeric(Me.Premium) Then
                                        .oGridList.TextMatrix(4, 2) = Format(CDbl(Me.Premium), "#,##0.000")
                                    Else
                                        .oGridList.TextMatrix(4, 2) = "N/A"
                                    End If
                                ElseIf .dictETFFunds.ContainsKey(Me.Symbol) Then
                                    .oGridList.TextMatrix(4, 2) = Format(CDbl(Me.INAV), "#,##0.0000")
                                Else
                                    .oGridList.TextMatrix(4, 2) = "N/A"
                                End If
                            Else
                                .oGridList.TextUnderlineMatrix(4, 2) = False
                                .oGridList.TextMatrix(4, 2) = GetMarketStatus(Me.OrderBookStateCode)
                            End If
                        End If

                        If Trim(Me.Flag) <> "" Then
                            .oGridList.TextUnderlineMatrix(4, 3) = True
                            .oGridList.TextMatrix(4, 3) = Me.Flag
                        Else
                            .oGridList.TextUnderlineMatrix(4, 3) = False
                            .oGridList.TextMatrix(4, 3) = "N/A"
                        End If

                        ' 52-week high color: zero or no reference price gives NoChgColor, a value
                        ' on Ceiling or Floor takes those colors, otherwise it is compared with
                        ' Prev, or IPO when Prev is zero.
                        If Me.High52wk = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                            c = .NoChgColor
                        ElseIf CDbl(Me.High52wk) = Me.Ceiling Then
                            c = .CeilingColor
                        ElseIf CDbl(Me.High52wk) = Me.Floor Then
                            c = .FloorColor
                        Else
                            If Me.Prev <> 0 Then
                                c = .GetCompareColor(Me.Prev, Me.High52wk)
                            ElseIf Me.IPO <> 0 Then
                                c = .GetCompareColor(Me.IPO, Me.High52wk)
                            Else
                                c = .NoChgColor
                            End If
                        End If
                        .oGridList.ForeColorMatrix(6, 1) = c

                        If Me.High52wk > 0 Then
                            .oGridList.TextMatrix(6, 1) = Format(CDbl(Me.High52wk), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(6, 1) = "N/A"
                        End If

                        ' The 52-week low is colored with the same rules as the high.
                        If Me.Low52wk = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                            c = .NoChgColor
                        ElseIf CDbl(Me.Low52wk) = Me.Ceiling Then
                            c = .CeilingColor
                        ElseIf CDbl(Me.Low52wk) = Me.Floor Then
                            c = .FloorColor
                        Else
                            If Me.Prev <> 0 Then
                                c = .GetCompareColor(Me.Prev, Me.Low52wk)
                            ElseIf Me.IPO <> 0 Then
                                c = .GetCompareColor(Me.IPO, Me.Low52wk)
                            Else
                                c = .NoChgColor
                            End If
                        End If
                        .oGridList.ForeColorMatrix(6, 2) = c

                        If Me.Low52wk > 0 Then
                            .oGridList.TextMatrix(6, 2) = Format(CDbl(Me.Low52wk), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(6, 2) = "N/A"
                        End If

                        If .DisplayBuySell = True Then
                            .oGridList.TextMatrix(8, 2) = Format(CDbl(Me.PAtoCVol), "#,##0.00")
                        Else
                            .oGridList.TextMatrix(8, 2) = "N/A"
                        End If

                        ' Volume cells follow the same AccVol/POVol choice and BoardLot scaling as
                        ' RefreshTextMatrix.
                        If .DisplayVolume = False Then
                            Dim iBoardlot As Int64
                            Dim nVolume As Int64
                            If .POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                nVolume = Me.AccVol * Me.BoardLot
                                .oGridList.TextMatrix(12, 3) = Format(nVolume, "#,##0")
                            Else
                                nVolume = Me.POVol * Me.BoardLot
                                .oGridList.TextMatrix(12, 3) = Format(nVolume, "#,##0")
                            End If

                            If (.DisplayBuySell = True) Then
                                iBoardlot = Me.AtoCVol * Me.BoardLot
                                .oGridList.TextMatrix(8, 1) = Format(iBoardlot, "#,##0")
                            Else
                                .oGridList.TextMatrix(8, 1) = "N/A"
                            End If
                        Else
                            If .POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                .oGridList.TextMatrix(12, 3) = Format(Me.AccVol, "#,##0")
                            Else
                                .oGridList.TextMatrix(12, 3) = Format(Me.POVol, "#,##0")
                            End If

                            If (.DisplayBuySell = True) Then
                                .oGridList.TextMatrix(8, 1) = Format(CDbl(Me.AtoCVol), "#,##0")
                            Else
                                .oGridList.TextMatrix(8, 1) = "N/A"
                            End If
                        End If

                        'PO Volume
                        If Me.BigLot > 0 Then
                            ' A positive BigLot is underlined and scaled by BoardLot when
                            ' DisplayVolume is off; otherwise N/A without underline.
                            .oGridList.TextUnderlineMatrix(14, 4) = True
                            If .DisplayVolume = False Then

                                Dim nBigLot As Int64 = Me.BigLot * Me.BoardLot
                                .oGridList.TextMatrix(14, 4) = Format(nBigLot, "#,##0")
                            Else
                                .oGridList.TextMatrix(14, 4) = Format(Me.BigLot, "#,##0")
                            End If
                        Else
                            .oGridList.TextUnderlineMatrix(14, 4) = False
                            .oGridList.TextMatrix(14, 4) = "N/A"
                        End If

                    ' Tfex colors and texts match RefreshTextMatrix, plus the underlying price and
                    ' change colors computed below.
                    Case enumBidOfferType.BBOTfex
                        .oGridList.ForeColorMatrix(4, 2) = .VolumeColor
                        .oGridList.ForeColorMatrix(8, 1) = .PoColor
                        .oGridList.ForeColorMatrix(4, 3) = .PrevColor
                        .oGridList.ForeColorMatrix(8, 2) = .VolumeColor
                        .oGridList.ForeColorMatrix(12, 3) = .VolumeColor
                        .oGridList.ForeColorMatrix(14, 4) = .PoColor


                        .oGridList.TextMatrix(4, 2) = Format(CDbl(Me.OpenInt), "#,##0")
                        .oGridList.TextUnderlineMatrix(4, 3) = False

                        ' Underlying price color: zero gives NoChgColor, a price on the underlying
                        ' ceiling or floor takes those colors, otherwise it is compared with
                        ' UnderLyingPrev.
                        If Me.UnderLyingLast = 0 Then
                            c = .NoChgColor
                        ElseIf CDbl(Me.UnderLyingLast) = Me.UnderLyingCeiling Then
                            c = .CeilingColor
                        ElseIf CDbl(Me.UnderLyingLast) = Me.UnderLyingFloor Then
                            c = .FloorColor
                        Else
                            c = .GetCompareColor(Me.UnderLyingPrev, Me.UnderLyingLast)
                        End If
                        .oGridList.ForeColorMatrix(6, 1) = c

                        If Me.UnderLyingLast <> 0 Then
                            .oGridList.TextMatrix(6, 1) = Format(CDbl(Me.UnderLyingLast), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(6, 1) = "N/A"
                        End If

                        ' UnderLyingPChg is a Double, so IsNumeric holds and the color always
                        ' comes from comparing it with zero.
                        If IsNumeric(Me.UnderLyingPChg) Then
                            c = .GetCompareColor(0, Me.UnderLyingPChg)
                        Else
                            c = .NoChgColor
                        End If
                        .oGridList.ForeColorMatrix(6, 2) = c

                        ' Reads back (6,1): N/A there, from a zero UnderLyingLast, makes the
                        ' change cell N/A too.
                        If IsNumeric(.oGridList.TextMatrix(6, 1)) Then
                            .oGridList.TextMatrix(6, 2) = Format(CDbl(Me.UnderLyingPChg), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(6, 2) = "N/A"
                        End If

                        'TRS-115
                        Dim bPriorSettle As String = "N/A"
                        ' Non-numeric prior settlement shows N/A instead of raising in CDbl.
                        If IsNumeric(Me.PriorSettle) Then
                            bPriorSettle = Format(CDbl(Me.PriorSettle), Me.oFormatString)
                        Else
                            bPriorSettle = "N/A"
                        End If
                        .oGridList.TextMatrix(4, 3) = bPriorSettle

                        .oGridList.TextMatrix(4, 4) = Format(CDbl(Me.Settle), Me.oFormatString)
                        ' This cell is written through the control's RefreshTextMatrix wrapper
                        ' rather than oGridList directly.
                        If Me.BlockTrade > 0 Then
                            .oGridList.TextUnderlineMatrix(14, 4) = True
                            .RefreshTextMatrix(14, 4, Format(Me.BlockTrade, "#,##0"))
                        Else
                            .oGridList.TextUnderlineMatrix(14, 4) = False
                            .RefreshTextMatrix(14, 4, "N/A")
                        End If

                        .oGridList.TextMatrix(8, 2) = Format(CDbl(Me.Deals), "#,##0")
                        .oGridList.TextMatrix(12, 3) = Format(CDbl(Me.AccVol), "#,##0")

                        ' AndAlso keeps the numeric comparison away from non-numeric PO text,
                        ' which is then shown raw.
                        If IsNumeric(Me.PO) AndAlso (Me.PO <> 0) Then
                            .oGridList.TextMatrix(8, 1) = Format(CDbl(Me.PO), Me.oFormatString)
                        Else
                            .oGridList.TextMatrix(8, 1) = Me.PO
                        End If

                End Select

                ' The symbol cell copies the last-price color computed above and shows the
                ' control's SymbolList.
                .oGridList.ForeColorMatrix(2, 1) = .oGridList.ForeColorMatrix(2, 2)
                .oGridList.TextMatrix(2, 1) = .SymbolList
            End With
            ' Must follow all price writes, since it underlines cells by reading their displayed
            ' text.
            SetUnderLineTextMatrix(wc3BBO)
        Catch ex As Exception
            Throw New Exception("Sub LoadTextMatrix cls3BBO " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reference price for coloring PO on Set; zero disables that coloring.
    ''' </summary>
    Public Property BasePrice() As Double
        Get
            Return dblBasePrice
        End Get
        Set(ByVal Value As Double)
            dblBasePrice = Value
        End Set
    End Property

    Public Property UnderLyingSymbol() As String
        Get
            Return strUnderLyingSymbol
        End Get
        Set(ByVal Value As String)
            strUnderLyingSymbol = Value
        End Set
    End Property

    Public Property InstrumentClassId() As String
        Get
            Return strInstrumentClassId
        End Get
        Set(ByVal Value As String)
            strInstrumentClassId = Value
        End Set
    End Property

    Public Property MarketCodeId() As String
        Get
            Return strMarketCodeId
        End Get
        Set(ByVal Value As String)
            strMarketCodeId = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown with four decimals for ETF symbols in the premium cell.
    ''' </summary>
    Public Property INAV() As Double
        Get
            Return dblINAV
        End Get
        Set(ByVal Value As Double)
            dblINAV = Value
        End Set
    End Property

    ''' <summary>
    ''' Substitutes for Prev as the reference price on Set when Prev is zero; both zero means no
    ''' reference.
    ''' </summary>
    Public Property IPO() As Double
        Get
            Return dblIPO
        End Get
        Set(ByVal Value As Double)
            dblIPO = Value
        End Set
    End Property
    Public Property LastStkPrice() As Double
        Get
            Return dblLastStkPrice
        End Get
        Set(ByVal Value As Double)
            dblLastStkPrice = Value
        End Set
    End Property
    Public Property ConversionRatio() As Double
        Get
            Return dblConversionRatio
        End Get
        Set(ByVal Value As Double)
            dblConversionRatio = Value
        End Set
    End Property

    Public Property ExcercisePrice() As Double
        Get
            Return dblExcercisePrice
        End Get
        Set(ByVal Value As Double)
            dblExcercisePrice = Value
        End Set
    End Property

    Public Property Multiplier() As Double
        Get
            Return dblMultiplier
        End Get
        Set(ByVal Value As Double)
            dblMultiplier = Value
        End Set
    End Property


    ''' <summary>
    ''' Values of zero or less are shown as N/A in row 6 on Set.
    ''' </summary>
    Public Property High52wk() As Double
        Get
            Return dblHigh52wk
        End Get
        Set(ByVal Value As Double)
            dblHigh52wk = Value
        End Set
    End Property
    Public Property Low52wk() As Double
        Get
            Return dblLow52wk
        End Get
        Set(ByVal Value As Double)
            dblLow52wk = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared with UnderLyingLast in LoadTextMatrix to pick CeilingColor; UnderLyingFloor does
    ''' the same for FloorColor.
    ''' </summary>
    Public Property UnderLyingCeiling() As Double
        Get
            Return dblUnderLyingCeiling
        End Get
        Set(ByVal Value As Double)
            dblUnderLyingCeiling = Value
        End Set
    End Property
    Public Property IsShare() As Boolean
        Get
            Return bIsShare
        End Get
        Set(ByVal Value As Boolean)
            bIsShare = Value
        End Set
    End Property
    Public Property IsWarrant() As Boolean
        Get
            Return bIsWarrant
        End Get
        Set(ByVal Value As Boolean)
            bIsWarrant = Value
        End Set
    End Property

    Public Property UnderLyingFloor() As Double
        Get
            Return dblUnderLyingFloor
        End Get
        Set(ByVal Value As Double)
            dblUnderLyingFloor = Value
        End Set
    End Property

    Public Property UnderLyingPrev() As Double
        Get
            Return dblUnderLyingPrev
        End Get
        Set(ByVal Value As Double)
            dblUnderLyingPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown in (6,2) on Tfex only when the underlying price cell holds a number.
    ''' </summary>
    Public Property UnderLyingPChg() As Double
        Get
            Return dblUnderLyingPChg
        End Get
        Set(ByVal Value As Double)
            dblUnderLyingPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Positive values are shown underlined in (14,4) on Tfex.
    ''' </summary>
    Public Property BlockTrade() As Integer
        Get
            Return intBlockTrade
        End Get
        Set(ByVal Value As Integer)
            intBlockTrade = Value
        End Set
    End Property

    Public Property DisplayUnderLyingID() As String
        Get
            Return strDisplayUnderLyingID
        End Get
        Set(ByVal Value As String)
            strDisplayUnderLyingID = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero is shown as N/A and hides the underlying change as well.
    ''' </summary>
    Public Property UnderLyingLast() As Double
        Get
            Return dblUnderLyingLast
        End Get
        Set(ByVal Value As Double)
            dblUnderLyingLast = Value
        End Set
    End Property


    Public Property OffVol4() As Int64
        Get
            Return Me.intOffVol4
        End Get
        Set(ByVal Value As Int64)
            intOffVol4 = Value
        End Set
    End Property
    Public Property OffVol5() As Int64
        Get
            Return Me.intOffVol5
        End Get
        Set(ByVal Value As Int64)
            intOffVol5 = Value
        End Set
    End Property

    Public Property Off4() As Double
        Get
            Return Me.dblOff4
        End Get
        Set(ByVal Value As Double)
            dblOff4 = Value
        End Set
    End Property


    Public Property Off5() As Double
        Get
            Return Me.dblOff5
        End Get
        Set(ByVal Value As Double)
            dblOff5 = Value
        End Set
    End Property

    ' 10 best fields

    Public Property OffVol6() As Int64
        Get
            Return Me.intOffVol6
        End Get
        Set(ByVal Value As Int64)
            intOffVol6 = Value
        End Set
    End Property
    Public Property OffVol7() As Int64
        Get
            Return Me.intOffVol7
        End Get
        Set(ByVal Value As Int64)
            intOffVol7 = Value
        End Set
    End Property
    Public Property OffVol8() As Int64
        Get
            Return Me.intOffVol8
        End Get
        Set(ByVal Value As Int64)
            intOffVol8 = Value
        End Set
    End Property
    Public Property OffVol9() As Int64
        Get
            Return Me.intOffVol9
        End Get
        Set(ByVal Value As Int64)
            intOffVol9 = Value
        End Set
    End Property
    Public Property OffVol10() As Int64
        Get
            Return Me.intOffVol10
        End Get
        Set(ByVal Value As Int64)
            intOffVol10 = Value
        End Set
    End Property

    Public Property Off6() As Double
        Get
            Return Me.dblOff6
        End Get
        Set(ByVal Value As Double)
            dblOff6 = Value
        End Set
    End Property
    Public Property Off7() As Double
        Get
            Return Me.dblOff7
        End Get
        Set(ByVal Value As Double)
            dblOff7 = Value
        End Set
    End Property
    Public Property Off8() As Double
        Get
            Return Me.dblOff8
        End Get
        Set(ByVal Value As Double)
            dblOff8 = Value
        End Set
    End Property
    Public Property Off9() As Double
        Get
            Return Me.dblOff9
        End Get
        Set(ByVal Value As Double)
            dblOff9 = Value
        End Set
    End Property
    Public Property Off10() As Double
        Get
            Return Me.dblOff10
        End Get
        Set(ByVal Value As Double)
            dblOff10 = Value
        End Set
    End Property

    Public Property POTime() As String
        Get
            Return Me.strPOTime
        End Get
        Set(ByVal Value As String)
            strPOTime = Value
        End Set
    End Property


    Public Property Bid4() As Double
        Get
            Return Me.dblBid4
        End Get
        Set(ByVal Value As Double)
            dblBid4 = Value
        End Set
    End Property

    Public Property Bid5() As Double
        Get
            Return Me.dblBid5
        End Get
        Set(ByVal Value As Double)
            dblBid5 = Value
        End Set
    End Property


    Public Property BidVol4() As Int64
        Get
            Return Me.intBidVol4
        End Get
        Set(ByVal Value As Int64)
            intBidVol4 = Value
        End Set
    End Property
    Public Property BidVol5() As Int64
        Get
            Return Me.intBidVol5
        End Get
        Set(ByVal Value As Int64)
            intBidVol5 = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to GetMarketStatus whenever the premium cell shows market status instead of a price.
    ''' </summary>
    Public Property OrderBookStateCode() As String
        Get
            Return strOrderBookStateCode
        End Get
        Set(ByVal Value As String)
            strOrderBookStateCode = Value
        End Set
    End Property

    ' 10 best

    Public Property Bid6() As Double
        Get
            Return Me.dblBid6
        End Get
        Set(ByVal Value As Double)
            dblBid6 = Value
        End Set
    End Property
    Public Property Bid7() As Double
        Get
            Return Me.dblBid7
        End Get
        Set(ByVal Value As Double)
            dblBid7 = Value
        End Set
    End Property
    Public Property Bid8() As Double
        Get
            Return Me.dblBid8
        End Get
        Set(ByVal Value As Double)
            dblBid8 = Value
        End Set
    End Property
    Public Property Bid9() As Double
        Get
            Return Me.dblBid9
        End Get
        Set(ByVal Value As Double)
            dblBid9 = Value
        End Set
    End Property
    Public Property Bid10() As Double
        Get
            Return Me.dblBid10
        End Get
        Set(ByVal Value As Double)
            dblBid10 = Value
        End Set
    End Property

    Public Property BidVol6() As Int64
        Get
            Return Me.intBidVol6
        End Get
        Set(ByVal Value As Int64)
            intBidVol6 = Value
        End Set
    End Property
    Public Property BidVol7() As Int64
        Get
            Return Me.intBidVol7
        End Get
        Set(ByVal Value As Int64)
            intBidVol7 = Value
        End Set
    End Property
    Public Property BidVol8() As Int64
        Get
            Return Me.intBidVol8
        End Get
        Set(ByVal Value As Int64)
            intBidVol8 = Value
        End Set
    End Property
    Public Property BidVol9() As Int64
        Get
            Return Me.intBidVol9
        End Get
        Set(ByVal Value As Int64)
            intBidVol9 = Value
        End Set
    End Property
    Public Property BidVol10() As Int64
        Get
            Return Me.intBidVol10
        End Get
        Set(ByVal Value As Int64)
            intBidVol10 = Value
        End Set
    End Property


    Public Property POffVol() As Double
        Get
            Return dblPOffVol
        End Get
        Set(ByVal Value As Double)
            dblPOffVol = Value
        End Set
    End Property

    Public Property PBidVol() As Double
        Get
            Return dblPBidVol
        End Get
        Set(ByVal Value As Double)
            dblPBidVol = Value
        End Set
    End Property
    Public Property TotalVol() As Double
        Get
            Return dblTotalVol
        End Get
        Set(ByVal Value As Double)
            dblTotalVol = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only callers still change state: each read stores the upper-cased value back, so "abc"
    ''' becomes "ABC" after the first read.
    ''' </summary>
    Public Property Symbol() As String
        Get
            If Me.strSymbol <> "" Then
                Me.strSymbol = Me.strSymbol.ToUpper
            End If
            Return strSymbol
        End Get
        Set(ByVal Value As String)
            strSymbol = Value
        End Set
    End Property

    Public Property OpenVol0() As Double
        Get
            Return dblOpenVol0
        End Get
        Set(ByVal Value As Double)
            dblOpenVol0 = Value
        End Set
    End Property

    Public Property OpenVol1() As Double
        Get
            Return dblOpenVol1
        End Get
        Set(ByVal Value As Double)
            dblOpenVol1 = Value
        End Set
    End Property

    Public Property OpenVol2() As Double
        Get
            Return dblOpenVol2
        End Get
        Set(ByVal Value As Double)
            dblOpenVol2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown verbatim in cell (16,4); an empty string shows N/A.
    ''' </summary>
    Public Property ConversionExchangeRatio() As String
        Get
            Return strConversionExchangeRatio
        End Get
        Set(ByVal Value As String)
            strConversionExchangeRatio = Value
        End Set
    End Property

    Public Property UnderlyingDescription() As String
        Get
            Return strUnderlyingDescription
        End Get
        Set(ByVal Value As String)
            strUnderlyingDescription = Value
        End Set
    End Property

    Public Property UnderlyingExchange() As String
        Get
            Return strUnderlyingExchange
        End Get
        Set(ByVal Value As String)
            strUnderlyingExchange = Value
        End Set
    End Property

    ''' <summary>
    ''' A non-empty value makes the underlying description cell link-styled.
    ''' </summary>
    Public Property UrlOfSecurity() As String
        Get
            Return strUrlOfSecurity
        End Get
        Set(ByVal Value As String)
            strUrlOfSecurity = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the open price used for cells (13,1) and (14,1) in SetDisplayOpenPrice.
    ''' </summary>
    Public Property IsOpenStatus() As Boolean
        Get
            Return bIsOpenStatus
        End Get
        Set(ByVal Value As Boolean)
            bIsOpenStatus = Value
        End Set
    End Property


    ''' <summary>
    ''' Open0 is used only for symbols in oListOfSymbolDRx; Open1 for every symbol; Open2 only for
    ''' symbols outside that list.
    ''' </summary>
    Public Property Open0() As Double
        Get
            Return dblOpen0
        End Get
        Set(ByVal Value As Double)
            dblOpen0 = Value
        End Set
    End Property

    Public Property Open1() As Double
        Get
            Return dblOpen1
        End Get
        Set(ByVal Value As Double)
            dblOpen1 = Value
        End Set
    End Property

    Public Property Open2() As Double
        Get
            Return dblOpen2
        End Get
        Set(ByVal Value As Double)
            dblOpen2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Text; parsed with CDbl by every render method and by SetUnderLineTextMatrix, so it must stay
    ''' numeric. Its decimals choose oFormatString.
    ''' </summary>
    Public Property Last() As String
        Get
            Return strLast
        End Get
        Set(ByVal Value As String)
            strLast = Value
        End Set
    End Property

    Public Property ExcForeign() As Double
        Get
            Return dblExcForeign
        End Get
        Set(ByVal Value As Double)
            dblExcForeign = Value
        End Set
    End Property

    ''' <summary>
    ''' Text so that non-numeric values can be stored. The render methods still run CDbl on it
    ''' unless the N/A rules apply first.
    ''' </summary>
    Public Property Chg() As String
        Get
            Return strChg
        End Get
        Set(ByVal Value As String)
            strChg = Value
        End Set
    End Property
    Public Property PChg() As String
        Get
            Return strPChg
        End Get
        Set(ByVal Value As String)
            strPChg = Value
        End Set
    End Property

    Public Property ReceivedOrderBookStateFromSC() As Boolean
        Get
            Return bReceivedOrderBookStateFromSC
        End Get
        Set(ByVal Value As Boolean)
            bReceivedOrderBookStateFromSC = Value
        End Set
    End Property


    Public Property BidVol1() As Int64
        Get
            Return intBidVol1
        End Get
        Set(ByVal Value As Int64)
            intBidVol1 = Value
        End Set
    End Property

    Public Property BidVol2() As Int64
        Get
            Return intBidVol2
        End Get
        Set(ByVal Value As Int64)
            intBidVol2 = Value
        End Set
    End Property

    Public Property BidVol3() As Int64
        Get
            Return intBidVol3
        End Get
        Set(ByVal Value As Int64)
            intBidVol3 = Value
        End Set
    End Property

    Public Property OffVol1() As Int64
        Get
            Return intOffVol1
        End Get
        Set(ByVal Value As Int64)
            intOffVol1 = Value
        End Set
    End Property

    Public Property OffVol2() As Int64
        Get
            Return intOffVol2
        End Get

        Set(ByVal Value As Int64)
            intOffVol2 = Value
        End Set
    End Property

    Public Property OffVol3() As Int64
        Get
            Return intOffVol3
        End Get
        Set(ByVal Value As Int64)
            intOffVol3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Text handed to ChkVal and CompareATOATC in both render methods.
    ''' </summary>
    Public Property Bid1() As String
        Get
            Return strBid1
        End Get
        Set(ByVal Value As String)
            strBid1 = Value
        End Set
    End Property


    ''' <summary>
    ''' String facade over a Double field: the getter converts the Double to text and the setter
    ''' converts text to Double. A non-numeric string raises on assignment.
    ''' </summary>
    Public Property Bid2() As String
        Get
            Return dblBid2
        End Get
        Set(ByVal Value As String)
            dblBid2 = Value
        End Set
    End Property

    Public Property Bid3() As String
        Get
            Return dblBid3
        End Get
        Set(ByVal Value As String)
            dblBid3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Level-1 offer, stored as text like Bid1 and displayed through CompareATOATC.
    ''' </summary>
    Public Property Off1() As String
        Get
            Return dblOff1
        End Get
        Set(ByVal Value As String)
            dblOff1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Like Bid2, Off2 and Off3 convert between text and their Double fields on each access.
    ''' </summary>
    Public Property Off2() As String
        Get
            Return dblOff2
        End Get
        Set(ByVal Value As String)
            dblOff2 = Value
        End Set
    End Property

    Public Property Off3() As String
        Get
            Return dblOff3
        End Get
        Set(ByVal Value As String)
            dblOff3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero shows no formatted average in cell (4,1); any value also sets that cell's color through
    ''' GetCheckColorComplete.
    ''' </summary>
    Public Property Avg() As Double
        Get
            Return dblAvg
        End Get
        Set(ByVal Value As Double)
            dblAvg = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown with three decimals only when non-empty and numeric.
    ''' </summary>
    Public Property Premium() As String
        Get
            Return strPremium
        End Get
        Set(ByVal Value As String)
            strPremium = Value
        End Set
    End Property

    ''' <summary>
    ''' Trimmed before testing, so whitespace-only flags show N/A.
    ''' </summary>
    Public Property Flag() As String
        Get
            Return strFlag
        End Get
        Set(ByVal Value As String)
            strFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' Formatted through CDbl with no decimals on Tfex, so it must hold numeric text.
    ''' </summary>
    Public Property OpenInt() As String
        Get
            Return strOpenInt
        End Get
        Set(ByVal Value As String)
            strOpenInt = Value
        End Set
    End Property

    ''' <summary>
    ''' Text compared with zero after an IsNumeric check; a numeric value above zero lets Tfex show
    ''' change and percent change.
    ''' </summary>
    Public Property PriorSettle() As String
        Get
            Return strPriorSettle
        End Get
        Set(ByVal Value As String)
            strPriorSettle = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to CDbl directly in both Tfex paths, so it must hold numeric text.
    ''' </summary>
    Public Property Settle() As String
        Get
            Return strSettle
        End Get
        Set(ByVal Value As String)
            strSettle = Value
        End Set
    End Property

    ''' <summary>
    ''' Scaled by BoardLot on Set when DisplayVolume is off; shown unscaled on Tfex.
    ''' </summary>
    Public Property AccVol() As Int64
        Get
            Return intAccVol
        End Get
        Set(ByVal Value As Int64)
            intAccVol = Value
        End Set
    End Property

    Public Property LastTrade() As String
        Get
            Return strLastTrade
        End Get
        Set(ByVal Value As String)
            strLastTrade = Value
        End Set
    End Property


    ''' <summary>
    ''' Shown in cell (8,2) on Tfex with thousands separators.
    ''' </summary>
    Public Property Deals() As Integer
        Get
            Return intDeals
        End Get
        Set(ByVal Value As Integer)
            intDeals = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown in (8,1) on Set only when DisplayBuySell is on, scaled by BoardLot when DisplayVolume
    ''' is off.
    ''' </summary>
    Public Property AtoCVol() As Int64
        Get
            Return intAtoCVol
        End Get
        Set(ByVal Value As Int64)
            intAtoCVol = Value
        End Set
    End Property

    Public Property PAtoCVol() As Double
        Get
            Return dblPAtoCVol
        End Get
        Set(ByVal Value As Double)
            dblPAtoCVol = Value
        End Set
    End Property

    Public Property BuyVol() As Int64
        Get
            Return intBuyVol
        End Get
        Set(ByVal Value As Int64)
            intBuyVol = Value
        End Set
    End Property

    ''' <summary>
    ''' Int32 unlike the other volumes; multiplying by the Int64 BoardLot widens the result to Int64
    ''' before display.
    ''' </summary>
    Public Property POVol() As Int32
        Get
            Return intPOVol
        End Get
        Set(ByVal Value As Int32)
            intPOVol = Value
        End Set
    End Property
    Public Property PBuyVol() As Double
        Get
            Return dblPBuyVol
        End Get
        Set(ByVal Value As Double)
            dblPBuyVol = Value
        End Set
    End Property

    Public Property SellVol() As Int64
        Get
            Return intSellVol
        End Get
        Set(ByVal Value As Int64)
            intSellVol = Value
        End Set
    End Property

    Public Property PSellVol() As Double
        Get
            Return dblPSellVol
        End Get
        Set(ByVal Value As Double)
            dblPSellVol = Value
        End Set
    End Property

    ''' <summary>
    ''' Int64 backed by a field with a Double-style prefix; Tfex shows it divided by 1000.
    ''' </summary>
    Public Property AccVal() As Int64
        Get
            Return dblAccVal
        End Get
        Set(ByVal Value As Int64)
            dblAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty stored time reads as "-", so cell (10,1) is never blank.
    ''' </summary>
    Public Property Time() As String
        Get
            If strTime = "" Then
                Return "-"
            Else
                Return strTime
            End If
        End Get
        Set(ByVal Value As String)
            strTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero means no ceiling is stored and cell (10,2) shows N/A.
    ''' </summary>
    Public Property Ceiling() As Double
        Get
            Return dblCeiling
        End Get

        Set(ByVal Value As Double)
            dblCeiling = Value
        End Set
    End Property

    Public Property Floor() As Double
        Get
            Return dblFloor
        End Get
        Set(ByVal Value As Double)
            dblFloor = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero together with a zero IPO means no reference price for Set coloring and change display.
    ''' </summary>
    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(ByVal Value As Double)
            dblPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' Displayed and colored only on Tfex; Set uses Open0 to Open2 instead.
    ''' </summary>
    Public Property Open() As Double
        Get
            Return dblOpen
        End Get
        Set(ByVal Value As Double)
            dblOpen = Value
        End Set
    End Property

    Public Property High() As Double
        Get
            Return dblHigh
        End Get
        Set(ByVal Value As Double)
            dblHigh = Value
        End Set
    End Property

    Public Property Low() As Double
        Get
            Return dblLow
        End Get
        Set(ByVal Value As Double)
            dblLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Positive values are underlined in (14,4) on Set and scaled by BoardLot when DisplayVolume is
    ''' off.
    ''' </summary>
    Public Property BigLot() As Int64
        Get
            Return intBigLot
        End Get
        Set(ByVal Value As Int64)
            intBigLot = Value
        End Set
    End Property

    ''' <summary>
    ''' Multiplier from lots to shares. It becomes oVolumeFactor, an Integer, in the render methods.
    ''' </summary>
    Public Property BoardLot() As Int64
        Get
            Return intBoardLot
        End Get
        Set(ByVal Value As Int64)
            intBoardLot = Value
        End Set
    End Property

    ''' <summary>
    ''' Text; the render methods test IsNumeric before formatting or comparing it.
    ''' </summary>
    Public Property PO() As String
        Get
            Return strPO
        End Get
        Set(ByVal Value As String)
            strPO = Value
        End Set
    End Property

    Public Property Secnum() As String
        Get
            Return strSecnum
        End Get
        Set(ByVal Value As String)
            strSecnum = Value
        End Set
    End Property

    Public Property CommID() As Integer
        Get
            Return intCommID
        End Get
        Set(ByVal Value As Integer)
            intCommID = Value
        End Set
    End Property

    Public Property StatusTfex() As String
        Get
            Return strStatusTfex
        End Get
        Set(ByVal Value As String)
            strStatusTfex = Value
        End Set
    End Property

End Class
