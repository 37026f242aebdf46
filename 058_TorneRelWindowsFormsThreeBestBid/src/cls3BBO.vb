' Keeps one symbol's quote fields and paints them into a wcThreeBBO grid. LoadTextMatrix does the
' first paint for a newly loaded symbol: it picks the decimal format from Last, sets colours and
' text on oGridList directly, and leaves oFormatString set for later calls. RefreshTextMatrix
' repaints later updates through the control's Refresh methods and keeps that format. Both methods
' fill the open price cells through SetDisplayOpenPrice before the main cells. Both call
' SetUnderLineTextMatrix last, because it reads back the bid and offer text they wrote.
' BidOfferType decides whether SET or TFEX data fills the cells that the two boards share.
Imports System.Drawing
Imports TorneRel.Windows.Forms.StockGridView

''' <summary>
''' Holds one quote's fields and paints them into a wcThreeBBO grid. Cells are addressed as (row,
''' column), and row 12 holds the underlying name, exchange and conversion ratio.
''' </summary>
Public Class cls3BBO

    ''' <summary>
    ''' Repaints the panel for a new quote. It goes through wc3BBO's Refresh methods, while
    ''' LoadTextMatrix writes oGridList directly. Nothing is done while o3BBO is Nothing. Any error
    ''' is rethrown as a new Exception that keeps only the message, prefixed with this method's
    ''' name.
    ''' </summary>
    Sub RefreshTextMatrix(ByVal wc3BBO As wcThreeBBO)
        ' Every exception raised inside this block ends in the single Catch at the end of the
        ' method, including a CDbl failure on text and a Long overflow.
        Try
            If Not wc3BBO.o3BBO Is Nothing Then
                ' Inside this With block, names with a leading dot read wc3BBO. Bare names such as
                ' Last, Chg, Prev and BoardLot read this cls3BBO instance.
                With wc3BBO
                    Dim i As Byte
                    ' Parameter is the number of depth rows shown. Level i uses grid row i + 1, so
                    ' levels 1 to 5 map to rows 2 to 6, and levels above Parameter are left
                    ' untouched.
                    For i = 1 To 5
                        If .Parameter >= i Then
                            ' Column 5 holds the bid volume and column 8 the offer volume at each
                            ' level, as the volume writes further down show.
                            .RefreshFontColor(i + 1, 5, .VolumeColor)
                            .RefreshFontColor(i + 1, 8, .VolumeColor)
                        End If
                    Next
                    ' (4,1) receives the average price text further down, and (3,1) above it takes
                    ' the same colour. The colour comes from GetCheckColorComplete applied to Avg.
                    .RefreshFontColor(3, 1, .GetCheckColorComplete(Avg))
                    .RefreshFontColor(4, 1, .GetCheckColorComplete(Avg))
                    ' Row 8, columns 3 to 6, hold buy volume, buy percent, sell volume and sell
                    ' percent, as the DisplayBuySell block below writes them.
                    .RefreshFontColor(8, 3, .BuyColor) 'Buy
                    .RefreshFontColor(8, 4, .BuyColor)
                    .RefreshFontColor(8, 5, .SellColor) 'Sell
                    .RefreshFontColor(8, 6, .SellColor)
                    .RefreshFontColor(8, 7, .VolumeColor) 'vol,val
                    .RefreshFontColor(8, 8, .ValueColor)
                    ' Row 10, columns 1 to 4, hold the time, ceiling, floor and previous close,
                    ' which match the text writes near the end of the With block.
                    .RefreshFontColor(10, 1, .DateTimeColor)
                    .RefreshFontColor(10, 2, .CeilingColor)
                    .RefreshFontColor(10, 3, .FloorColor)
                    .RefreshFontColor(10, 4, .PrevColor)
                    ' The symbol text is written here and again at the end of the With block,
                    ' after (2,1) has taken the colour of (2,2).
                    .RefreshTextMatrix(2, 1, .SymbolList)
                    ' The last price is always underlined. Bids and offers are underlined only
                    ' when they equal it.
                    .oGridList.TextUnderlineMatrix(2, 2) = True
                    ' If Last were Nothing, Split would throw. The Catch would then still select
                    ' two decimals, so no exception leaves this inner block.
                    Try
                        ' The format is chosen only once, while oFormatString is still empty. More
                        ' than three digits after the point selects four decimals, for example
                        ' "12.3450" gives "#,##0.0000". Otherwise two decimals are used, for
                        ' example "12.50" gives "#,##0.00".
                        If oFormatString = "" Then
                            ' Split receives a one-character String where a Char is expected, so
                            ' it splits on the period. For example, "1,234.5" gives "1,234" and
                            ' "5".
                            Dim oDigit() As String = Last.Split(".")
                            ' The Length check keeps a price without a decimal point out of
                            ' oDigit(1). Such a price falls to two decimals without going through
                            ' the Catch.
                            If oDigit.Length > 1 AndAlso oDigit(1).Length > 3 Then
                                oFormatString = "#,##0.0000"
                            Else
                                oFormatString = "#,##0.00"
                            End If
                        End If
                    Catch ex As Exception
                        ' Every path through this block either keeps an existing format or assigns
                        ' one, so oFormatString is never empty after it.
                        oFormatString = "#,##0.00"
                    End Try

                    ' CDbl(Last) throws for non-numeric text. Last defaults to "0.00", which shows
                    ' as zero before the first update.
                    .RefreshTextMatrix(2, 2, Format(CDbl(Last), oFormatString))

                    ' This is called before the rest of the refresh so that the SET open price
                    ' cells are filled along with the others.
                    SetDisplayOpenPrice(wc3BBO)

                    'ชื่อหลักทรัพย์อ้างอิง
                    If UnderlyingDescription = "" Then
                        ' A missing underlying name shows N/A in the normal colour. With a URL,
                        ' the name is shown as a blue underlined link.
                        .RefreshFontColor(12, 1, .NormalColor)
                        .RefreshTextMatrix(12, 1, "N/A")
                    Else
                        .RefreshFontColor(12, 1, .NormalColor)
                        If Not UrlOfSecurity = "" Then
                            ' The link colour is applied after the normal colour, so it replaces
                            ' it when UrlOfSecurity is not empty.
                            .RefreshFontColor(12, 1, ColorTranslator.FromHtml("#0083cd"))
                            .oGridList.TextUnderlineMatrix(12, 1) = True
                        End If
                        .RefreshTextMatrix(12, 1, UnderlyingDescription)
                    End If

                    'ตลาดอ้างอิง
                    If UnderlyingExchange = "" Then
                        ' Only an empty string becomes N/A. Any other text, including spaces, is
                        ' written unchanged.
                        .RefreshTextMatrix(12, 4, "N/A")
                    Else
                        .RefreshTextMatrix(12, 4, UnderlyingExchange)
                    End If

                    'อัตราแลกเปลี่ยน
                    If ConversionExchangeRatio = "" Then
                        ' ConversionExchangeRatio is kept as text, so it is written without any
                        ' number formatting.
                        .RefreshTextMatrix(12, 7, "N/A")
                    Else
                        .RefreshTextMatrix(12, 7, ConversionExchangeRatio)
                    End If

                    'changevalue
                    Call .oGridList.DrawCell(5, 3)
                    ' Both branches write the same text and differ only in whether (2,3) is
                    ' underlined. SET shows N/A when Prev and IPO are both zero, because there is
                    ' no reference price. For any other board type the cell is left unchanged.
                    If IsNumeric(Chg) Then
                        .oGridList.TextUnderlineMatrix(2, 3) = True
                        ' TFEX shows a change only when the prior settle is a positive number. SET
                        ' shows one only when Prev or IPO is non-zero.
                        If .BidOfferType = enumBidOfferType.BBOTfex Then
                            ' AndAlso short-circuits, so CDbl(PriorSettle) runs only on numeric
                            ' text. A missing or non-positive prior settle shows N/A for TFEX.
                            If IsNumeric(PriorSettle) AndAlso CDbl(PriorSettle) > 0 Then
                                ' Chg is text. CDbl converts it, and oFormatString gives it the
                                ' same decimals as the last price, for example "-0.5" with
                                ' "#,##0.00" shows "-0.50".
                                .RefreshTextMatrix(2, 3, Format(CDbl(Chg), oFormatString))
                            Else
                                .RefreshTextMatrix(2, 3, "N/A")
                            End If
                        ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev = 0 AndAlso IPO = 0 Then
                                .RefreshTextMatrix(2, 3, "N/A")
                            Else
                                .RefreshTextMatrix(2, 3, Format(CDbl(Chg), oFormatString))
                            End If
                        End If

                    Else
                        ' When Chg is not numeric, each branch below that formats it throws
                        ' InvalidCastException from CDbl. Only the N/A branches avoid the
                        ' conversion.
                        .oGridList.TextUnderlineMatrix(2, 3) = False
                        If .BidOfferType = enumBidOfferType.BBOTfex Then
                            If IsNumeric(PriorSettle) AndAlso CDbl(PriorSettle) > 0 Then
                                .RefreshTextMatrix(2, 3, Format(CDbl(Chg), oFormatString))
                            Else
                                .RefreshTextMatrix(2, 3, "N/A")
                            End If
                        ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev = 0 AndAlso IPO = 0 Then
                                .RefreshTextMatrix(2, 3, "N/A")
                            Else
                                .RefreshTextMatrix(2, 3, Format(CDbl(Chg), oFormatString))
                            End If
                        End If

                    End If
                    'changePER
                    If IsNumeric(PChg) Then
                        ' The percent change follows the same board rules as the change, but this
                        ' method never sets an underline on (2,4).
                        If .BidOfferType = enumBidOfferType.BBOTfex Then
                            If IsNumeric(PriorSettle) AndAlso CDbl(PriorSettle) > 0 Then
                                .RefreshTextMatrix(2, 4, Format(CDbl(PChg), oFormatString))
                            Else
                                .RefreshTextMatrix(2, 4, "N/A")
                            End If
                        ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev = 0 AndAlso IPO = 0 Then
                                .RefreshTextMatrix(2, 4, "N/A")
                            Else
                                .RefreshTextMatrix(2, 4, Format(CDbl(PChg), oFormatString))
                            End If
                        End If

                    Else
                        ' A non-numeric PChg reaches CDbl only when the N/A test fails, and the
                        ' conversion then throws to the outer Catch.
                        If .BidOfferType = enumBidOfferType.BBOTfex Then
                            If IsNumeric(PriorSettle) AndAlso CDbl(PriorSettle) > 0 Then
                                .RefreshTextMatrix(2, 4, Format(CDbl(PChg), oFormatString))
                            Else
                                .RefreshTextMatrix(2, 4, "N/A")
                            End If
                        ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev = 0 AndAlso IPO = 0 Then
                                .RefreshTextMatrix(2, 4, "N/A")
                            Else
                                .RefreshTextMatrix(2, 4, Format(CDbl(PChg), oFormatString))
                            End If
                        End If

                    End If

                    'ATO/ATC
                    If .Parameter >= 1 Then
                        ' CompareATOATC may return either a price or a text marker. Only numeric
                        ' results are formatted, and text is shown as-is. A marker here is never
                        ' underlined, because SetUnderLineTextMatrix ignores non-numeric cells.
                        Dim sCompareValue As String = .CompareATOATC(ChkVal(Bid1), BidVol1)
                        If IsNumeric(sCompareValue) Then
                            .RefreshTextMatrix(2, 6, Format(CDbl(sCompareValue), oFormatString))
                        Else
                            .RefreshTextMatrix(2, 6, sCompareValue)
                        End If
                        ' The offer side repeats the same test with Off1 and OffVol1, and writes
                        ' column 7 instead of column 6.
                        Dim sCompareORValue As String = .CompareATOATC(ChkVal(Off1), OffVol1)
                        If IsNumeric(sCompareORValue) Then
                            .RefreshTextMatrix(2, 7, Format(CDbl(sCompareORValue), oFormatString))
                        Else
                            .RefreshTextMatrix(2, 7, sCompareORValue)
                        End If
                    End If

                    ' With DisplayVolume true, iVol stays 1 for both boards and the stored volumes
                    ' are shown unchanged.
                    Dim iVol As Integer = 1
                    If Not .DisplayVolume Then
                        ' BoardLot is a Long and is assigned to the Integer iVol. A board lot
                        ' beyond Integer range therefore throws OverflowException into the outer
                        ' Catch.
                        If .BidOfferType = enumBidOfferType.BBOSet Then
                            ' Only the SET board scales volumes. When volumes are not shown as raw
                            ' values, each one is multiplied by BoardLot, for example BidVol1 25
                            ' with BoardLot 100 shows "2,500". TFEX volumes always use a factor of
                            ' 1.
                            iVol = BoardLot
                        End If

                    End If
                    'Vol
                    Dim dblOffVol, dblBidVol As Long

                    ' dblVal holds the traded value for (8,8). Its scaling depends on board type
                    ' further down.
                    Dim dblVal As Double
                    If .Parameter >= 1 Then
                        ' Long times Integer stays Long. A product beyond Long range throws
                        ' OverflowException, which reaches the outer Catch and is rethrown with
                        ' this method's name.
                        dblOffVol = OffVol1 * iVol
                        dblBidVol = BidVol1 * iVol
                        ' "#,##0" adds thousands separators and drops decimals, for example
                        ' 1234567 shows "1,234,567".
                        .RefreshTextMatrix(2, 8, Format(dblOffVol, "#,##0"))
                        .RefreshTextMatrix(2, 5, Format(dblBidVol, "#,##0"))

                    End If
                    ' Each deeper level is written only when Parameter reaches it. Rows past
                    ' Parameter keep whatever text they already held.
                    If .Parameter >= 2 Then
                        dblOffVol = OffVol2 * iVol
                        dblBidVol = BidVol2 * iVol
                        .RefreshTextMatrix(3, 8, Format(dblOffVol, "#,##0"))
                        .RefreshTextMatrix(3, 5, Format(dblBidVol, "#,##0"))

                    End If
                    If .Parameter >= 3 Then
                        dblOffVol = OffVol3 * iVol
                        dblBidVol = BidVol3 * iVol
                        .RefreshTextMatrix(4, 8, Format(dblOffVol, "#,##0"))
                        .RefreshTextMatrix(4, 5, Format(dblBidVol, "#,##0"))
                    End If
                    If .Parameter >= 4 Then
                        dblOffVol = OffVol4 * iVol
                        dblBidVol = BidVol4 * iVol
                        .RefreshTextMatrix(5, 5, Format(dblBidVol, "#,##0"))
                        .RefreshTextMatrix(5, 8, Format(dblOffVol, "#,##0"))
                    End If
                    If .Parameter >= 5 Then
                        dblOffVol = OffVol5 * iVol
                        dblBidVol = BidVol5 * iVol
                        .RefreshTextMatrix(6, 5, Format(dblBidVol, "#,##0"))
                        .RefreshTextMatrix(6, 8, Format(dblOffVol, "#,##0"))
                    End If
                    ' When the buy/sell breakdown is off, all four buy and sell cells show N/A.
                    ' When it is on, volumes are scaled by iVol but the percentages are not.
                    If wc3BBO.DisplayBuySell Then
                        ' BuyVol * iVol multiplies a Long by an Integer, giving a Long. The sell
                        ' side wraps the product in CDbl, which formats to the same digits.
                        ' Percentages keep two decimals, for example PBuyVol 62.5 shows "62.50".
                        .RefreshTextMatrix(8, 3, Format(BuyVol * iVol, "#,##0"))
                        .RefreshTextMatrix(8, 4, Format(CDbl(PBuyVol), "#,##0.00"))
                        .RefreshTextMatrix(8, 5, Format(CDbl(SellVol * iVol), "#,##0"))
                        .RefreshTextMatrix(8, 6, Format(CDbl(PSellVol), "#,##0.00"))
                    Else
                        .RefreshTextMatrix(8, 3, "N/A")
                        .RefreshTextMatrix(8, 4, "N/A")
                        .RefreshTextMatrix(8, 5, "N/A")
                        .RefreshTextMatrix(8, 6, "N/A")
                    End If

                    If .Parameter >= 2 Then
                        ' Bid2 and Off2 are String properties over Double fields, so CDbl turns
                        ' the text back into a number before it is formatted.
                        .RefreshTextMatrix(3, 6, Format(CDbl(Bid2), oFormatString))
                        .RefreshTextMatrix(3, 7, Format(CDbl(Off2), oFormatString))
                    End If
                    If .Parameter >= 3 Then
                        .RefreshTextMatrix(4, 6, Format(CDbl(Bid3), oFormatString))
                        .RefreshTextMatrix(4, 7, Format(CDbl(Off3), oFormatString))
                    End If
                    If .Parameter >= 4 Then
                        ' Bid4, Bid5, Off4 and Off5 are Double properties, so they are formatted
                        ' without CDbl. Levels 2 and 3 are text and are converted first.
                        .RefreshTextMatrix(5, 6, Format(Bid4, oFormatString))
                        .RefreshTextMatrix(5, 7, Format(Off4, oFormatString))
                    End If
                    If .Parameter >= 5 Then
                        .RefreshTextMatrix(6, 6, Format(Bid5, oFormatString))
                        .RefreshTextMatrix(6, 7, Format(Off5, oFormatString))
                    End If
                    ' Avg is a Double, so IsNumeric is always true here and only the zero test
                    ' decides between the price and N/A.
                    If IsNumeric(Avg) AndAlso Avg <> 0 Then
                        .RefreshTextMatrix(4, 1, Format(Avg, oFormatString))
                    Else
                        .RefreshTextMatrix(4, 1, Format(Avg, "N/A"))
                    End If
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        ' TFEX value is shown in thousands with two decimals. For example, AccVal
                        ' 1,234,567 displays as "1,234.57". AccVal is a Long, so the division
                        ' yields a Double.
                        dblVal = AccVal / 1000
                        .RefreshTextMatrix(8, 8, Format(dblVal, "#,##0.00"))
                    End If
                    If .BidOfferType = enumBidOfferType.BBOSet Then
                        ' SET value is shown as a whole number without scaling.
                        dblVal = AccVal
                        .RefreshTextMatrix(8, 8, Format(dblVal, "#,##0"))
                    End If
                    .RefreshTextMatrix(10, 1, Time)

                    ' A zero ceiling or floor is treated as not available and shows N/A.
                    If Ceiling <> 0 Then
                        ' Ceiling and floor use the same decimals as the last price, for example
                        ' Ceiling 32.5 with "#,##0.00" shows "32.50".
                        .RefreshTextMatrix(10, 2, Format(Ceiling, oFormatString))
                    Else
                        .RefreshTextMatrix(10, 2, "N/A")
                    End If
                    If Floor <> 0 Then
                        .RefreshTextMatrix(10, 3, Format(Floor, oFormatString))
                    Else
                        .RefreshTextMatrix(10, 3, "N/A")
                    End If
                    ' A SET symbol without a previous close shows its IPO price in the
                    ' previous-close cell instead. The same fallback is used for colouring in
                    ' LoadTextMatrix.
                    If .BidOfferType = enumBidOfferType.BBOSet AndAlso Prev = 0 AndAlso IPO <> 0 Then
                        .RefreshTextMatrix(10, 4, Format(IPO, oFormatString))
                    Else
                        ' TFEX, and SET with a non-zero Prev, show Prev here. A SET symbol with
                        ' both Prev and IPO at zero shows "0.00".
                        .RefreshTextMatrix(10, 4, Format(Prev, oFormatString))
                    End If

                    ' Only TFEX writes the open price here. The SET open price is handled by
                    ' SetDisplayOpenPrice, which writes the same cells (9,5) and (10,5).
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        .RefreshTextMatrix(10, 5, Format(Open, oFormatString))
                    End If
                    ' High and Low are formatted even when zero, so a symbol with no trades shows
                    ' "0.00" rather than N/A.
                    .RefreshTextMatrix(10, 6, Format(High, oFormatString))
                    .RefreshTextMatrix(10, 7, Format(Low, oFormatString))


                    ' Only BBOSet and BBOTfex have cases. Any other BidOfferType leaves all the
                    ' board-specific cells unchanged.
                    Select Case .BidOfferType
                        Case enumBidOfferType.BBOSet
                            ' Without order book state support, ETF symbols get ValueColor and all
                            ' others get PremiumColor. With support, a non-ETF symbol gets
                            ' PremiumColor only in the Premium state. Otherwise it gets
                            ' FontHeaderColor, because (4,2) then holds market status text instead
                            ' of a number.
                            If Not bSupportOrderBookState Then
                                ' This colour test looks up SymbolList in dictETFFunds, while the
                                ' text branch further down looks up Symbol.
                                If Not Symbol = "" AndAlso .dictETFFunds.ContainsKey(.SymbolList) Then
                                    'Premium
                                    .RefreshFontColor(4, 2, .ValueColor)
                                Else
                                    .RefreshFontColor(4, 2, .PremiumColor)
                                End If
                            Else
                                If Not Symbol = "" AndAlso .dictETFFunds.ContainsKey(.SymbolList) Then
                                    'Premium
                                    .RefreshFontColor(4, 2, .ValueColor)
                                Else
                                    If .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                        .RefreshFontColor(4, 2, .PremiumColor)
                                    Else
                                        .RefreshFontColor(4, 2, .FontHeaderColor)
                                    End If

                                End If
                            End If

                            ' Exactly one branch below replaces this starting value, so the
                            ' initial no-change colour only gives the variable a value.
                            Dim oColorPO As Color = .NoChgColor
                            ' OrElse short-circuits, so CDbl(PO) runs only after IsNumeric(PO) has
                            ' passed. A text PO, a zero PO or a zero BasePrice all get the
                            ' no-change colour.
                            If Not IsNumeric(PO) OrElse BasePrice = 0 OrElse CDbl(PO) = 0 Then
                                oColorPO = .NoChgColor
                            ElseIf CDbl(PO) = Ceiling Then
                                ' A projected open equal to the ceiling or floor takes the limit
                                ' colour before any comparison with BasePrice.
                                oColorPO = .CeilingColor
                            ElseIf CDbl(PO) = Floor Then
                                oColorPO = .FloorColor
                            Else
                                ' GetCompareColor receives BasePrice and the PO text.
                                ' LoadTextMatrix passes the same pair, so both paints colour PO
                                ' the same way.
                                oColorPO = .GetCompareColor(BasePrice, PO)
                            End If

                            ' (3,4) and (4,4) share the colour, and (4,4) receives the PO text
                            ' just below.
                            .RefreshFontColor(3, 4, oColorPO)
                            .RefreshFontColor(4, 4, oColorPO)

                            ' For SET these four cells are reset to the volume colour on every
                            ' refresh. The TFEX case gives (8,1) PoColor instead.
                            .RefreshFontColor(8, 1, .VolumeColor)
                            .RefreshFontColor(8, 2, .VolumeColor)
                            .RefreshFontColor(8, 7, .VolumeColor)
                            .RefreshFontColor(10, 8, .VolumeColor)

                            ' A numeric PO is formatted with the price decimals. Any other text is
                            ' written unchanged.
                            If IsNumeric(PO) Then
                                .RefreshTextMatrix(4, 4, Format(CDbl(PO), oFormatString))
                            Else
                                .RefreshTextMatrix(4, 4, PO)
                            End If

                            ' Symbols in dictETFFunds take the Else branch and show INAV or market
                            ' status instead of a premium. An empty Symbol also takes the Else
                            ' branch.
                            If Not Symbol = "" AndAlso Not .dictETFFunds.ContainsKey(Symbol) Then
                                If Not bSupportOrderBookState Then
                                    ' Premium is shown only for symbols that contain "-W" or
                                    ' contain no dash at all. For example "ABC-W1" and "ABC" show
                                    ' a premium, while "ABC-F" shows N/A.
                                    If InStr(Symbol.ToUpper(), "-W", CompareMethod.Text) >= 1 OrElse InStr(Symbol, "-", CompareMethod.Text) <= 0 Then
                                        ' Premium must be non-empty and numeric. It is shown with
                                        ' three decimals, for example "1.5" shows "1.500".
                                        If Not Premium = "" AndAlso IsNumeric(Premium) Then
                                            .RefreshTextMatrix(4, 2, Format(CDbl(Premium), "#,##0.000"))
                                        Else
                                            .RefreshTextMatrix(4, 2, "N/A")
                                        End If

                                    Else
                                        .RefreshTextMatrix(4, 2, "N/A")
                                    End If
                                Else
                                    ' With order book state support, the premium is shown only in
                                    ' the Premium state. In any other state (4,2) shows the text
                                    ' from GetMarketStatus.
                                    If .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                        If InStr(Symbol.ToUpper(), "-W", CompareMethod.Text) >= 1 OrElse InStr(Symbol, "-", CompareMethod.Text) <= 0 Then
                                            If Not Premium = "" AndAlso IsNumeric(Premium) Then
                                                .RefreshTextMatrix(4, 2, Format(CDbl(Premium), "#,##0.000"))
                                            Else
                                                .RefreshTextMatrix(4, 2, "N/A")
                                            End If
                                        Else
                                            .RefreshTextMatrix(4, 2, "N/A")
                                        End If
                                    Else
                                        .RefreshTextMatrix(4, 2, GetMarketStatus(OrderBookStateCode))

                                    End If
                                End If
                            Else
                                ' ETF cell: INAV with four decimals in the Premium state,
                                ' otherwise market status. The underline is cleared in both cases.
                                If .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                    .RefreshTextUnderlineMatrix(4, 2, False)
                                    ' INAV is a Double and is formatted without conversion, for
                                    ' example 10.5 shows "10.5000".
                                    .RefreshTextMatrix(4, 2, Format(INAV, "#,##0.0000"))
                                Else
                                    .RefreshTextUnderlineMatrix(4, 2, False)
                                    .RefreshTextMatrix(4, 2, GetMarketStatus(OrderBookStateCode))
                                End If

                            End If

                            'แฟล็ก
                            .RefreshFontColor(4, 3, .NormalColor)
                            ' Trim makes a flag of only spaces count as empty, so it shows N/A.
                            If Not Trim(Flag) = "" Then
                                ' The underline is set in one branch and cleared in the other, so
                                ' each refresh leaves (4,3) in a state that matches its current
                                ' text.
                                .RefreshTextUnderlineMatrix(4, 3, True)
                                .RefreshTextMatrix(4, 3, Flag)
                            Else
                                .RefreshTextUnderlineMatrix(4, 3, False)
                                .RefreshTextMatrix(4, 3, "N/A")
                            End If

                            '52 สัปดาห์
                            If High52wk > 0 Then
                                ' A 52-week high or low of zero or less shows N/A. Positive values
                                ' use the price decimals.
                                .RefreshTextMatrix(6, 1, Format(High52wk, oFormatString))
                            Else
                                .RefreshTextMatrix(6, 1, "N/A")
                            End If
                            If Low52wk > 0 Then
                                .RefreshTextMatrix(6, 2, Format(Low52wk, oFormatString))
                            Else
                                .RefreshTextMatrix(6, 2, "N/A")
                            End If

                            ' The percent of ATO/ATC volume is shown only when the buy/sell
                            ' breakdown is enabled. Otherwise it shows N/A.
                            If .DisplayBuySell Then
                                .RefreshTextMatrix(8, 2, Format(CDbl(PAtoCVol), "#,##0.00"))
                            Else
                                .RefreshTextMatrix(8, 2, "N/A")
                            End If

                            If Not .DisplayVolume Then
                                Dim dblPOVolAccVol As Long
                                ' The style chooses between accumulated volume and projected open
                                ' volume for (8,7). Both are multiplied by BoardLot when raw
                                ' volumes are hidden.
                                If .POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                    ' This scales by BoardLot for either choice of
                                    ' POVolAccVolStyle. POVol is an Integer and BoardLot a Long,
                                    ' so the product is a Long.
                                    dblPOVolAccVol = AccVol * BoardLot
                                Else
                                    dblPOVolAccVol = POVol * BoardLot
                                End If
                                ' For example, AccVol 1,200 with BoardLot 100 shows "120,000".
                                .RefreshTextMatrix(8, 7, Format(dblPOVolAccVol, "#,##0"))

                                If .DisplayBuySell Then
                                    ' AtoCVol is scaled only when the buy/sell breakdown is shown.
                                    ' Otherwise (8,1) reads N/A.
                                    Dim dblAtoCVol As Long = AtoCVol * BoardLot
                                    .RefreshTextMatrix(8, 1, Format(dblAtoCVol, "#,##0"))
                                Else
                                    .RefreshTextMatrix(8, 1, "N/A")
                                End If
                            Else
                                If .POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                    ' With DisplayVolume on, (8,7) shows the stored AccVol or
                                    ' POVol unchanged.
                                    .RefreshTextMatrix(8, 7, Format(AccVol, "#,##0"))
                                Else
                                    .RefreshTextMatrix(8, 7, Format(POVol, "#,##0"))
                                End If
                                If .DisplayBuySell Then
                                    .RefreshTextMatrix(8, 1, Format(AtoCVol, "#,##0"))
                                Else
                                    .RefreshTextMatrix(8, 1, "N/A")
                                End If
                            End If

                            ' BigLot is a Long, so CStr never gives an empty string and IsNumeric
                            ' is always true. Only the sign test below decides what is shown.
                            If Not CStr(BigLot) = "" AndAlso IsNumeric(BigLot) Then
                                ' Only a positive big lot is underlined and shown. Zero or a
                                ' negative value shows N/A without underline.
                                If BigLot > 0 Then
                                    .oGridList.TextUnderlineMatrix(10, 8) = True
                                    Dim dblValue As Long
                                    If Not .DisplayVolume Then
                                        ' The big lot is scaled by BoardLot in the same way as the
                                        ' other volumes when raw volumes are not shown.
                                        dblValue = BigLot * BoardLot
                                        .RefreshTextMatrix(10, 8, Format(dblValue, "#,##0"))
                                    Else
                                        .RefreshTextMatrix(10, 8, Format(BigLot, "#,##0"))
                                    End If

                                Else
                                    .oGridList.TextUnderlineMatrix(10, 8) = False
                                    .RefreshTextMatrix(10, 8, "N/A")
                                End If
                            Else
                                .oGridList.TextUnderlineMatrix(10, 8) = False
                                .RefreshTextMatrix(10, 8, "N/A")
                            End If

                        ' TFEX reuses the SET cells for other data. (4,2) is open interest, (4,3)
                        ' prior settle, (4,4) settle, (6,1) and (6,2) underlying last and percent
                        ' change, (8,1) PO, (8,2) deal count, and (10,8) block trade.
                        Case enumBidOfferType.BBOTfex
                            ' TFEX recolours its reused cells on every refresh, so these colours
                            ' do not depend on the first paint.
                            .RefreshFontColor(4, 2, .VolumeColor)
                            .RefreshFontColor(8, 1, .PoColor)
                            .RefreshFontColor(4, 3, .PrevColor)

                            .RefreshFontColor(8, 2, .VolumeColor)
                            .RefreshFontColor(8, 7, .VolumeColor)
                            .RefreshFontColor(10, 8, .VolumeColor)
                            ' OpenInt is text, and CDbl throws for non-numeric text into the outer
                            ' Catch. The default "0.00" shows "0".
                            .RefreshTextMatrix(4, 2, Format(CDbl(OpenInt), "#,##0"))
                            ' A zero underlying last shows N/A, and the percent change in (6,2)
                            ' below follows that result.
                            If Not UnderLyingLast = 0 Then
                                .RefreshTextMatrix(6, 1, Format(UnderLyingLast, oFormatString))
                            Else
                                .RefreshTextMatrix(6, 1, "N/A")
                            End If

                            ' This reads back the text written to (6,1) just above, so it must
                            ' stay after that write. When the underlying last is zero, (6,1) holds
                            ' "N/A" and the percent change is also shown as N/A.
                            If IsNumeric(.oGridList.TextMatrix(6, 1)) Then
                                .RefreshTextMatrix(6, 2, Format(UnderLyingPChg, oFormatString))
                            Else
                                .RefreshTextMatrix(6, 2, "N/A")
                            End If

                            ' Settle and PriorSettle pass through ChkVal before they are compared,
                            ' and CDbl converts what ChkVal returns.
                            Dim oIndexColor As Color
                            ' A zero settle gets the no-change colour. Limits are tested before
                            ' the comparison with PriorSettle, so a settle at the ceiling or floor
                            ' always shows the limit colour.
                            If ChkVal(Settle) = 0 Then
                                oIndexColor = .NoChgColor
                            ElseIf ChkVal(Settle) = Ceiling Then
                                oIndexColor = .CeilingColor
                            ElseIf ChkVal(Settle) = Floor Then
                                oIndexColor = .FloorColor
                            Else
                                oIndexColor = .GetCompareColor(CDbl(ChkVal(PriorSettle)), CDbl(ChkVal(Settle)))
                            End If


                            ' Rows 3 and 4 of column 4 share the settle colour, and (4,4) holds
                            ' the settle text written below.
                            .RefreshFontColor(3, 4, oIndexColor)
                            .RefreshFontColor(4, 4, oIndexColor)

                            ' The prior settle cell in (4,3) is never underlined for TFEX.
                            .oGridList.TextUnderlineMatrix(4, 3) = False

                            ' A prior settle that is not numeric shows N/A, so no exception is
                            ' raised for a missing value.
                            Dim strPrivSettlee As String = "N/A"
                            If IsNumeric(PriorSettle) Then
                                strPrivSettlee = Format(CDbl(PriorSettle), oFormatString)
                            Else
                                strPrivSettlee = "N/A"
                            End If
                            .RefreshTextMatrix(4, 3, strPrivSettlee)
                            ' Settle is converted with CDbl, so it must hold numeric text. Its
                            ' default is "0.00".
                            .RefreshTextMatrix(4, 4, Format(CDbl(Settle), oFormatString))

                            ' BlockTrade is an Integer. A positive count is underlined and shown
                            ' with separators, and zero or a negative count shows N/A.
                            If BlockTrade > 0 Then
                                .oGridList.TextUnderlineMatrix(10, 8) = True
                                .RefreshTextMatrix(10, 8, Format(BlockTrade, "#,##0"))
                            Else
                                .oGridList.TextUnderlineMatrix(10, 8) = False
                                .RefreshTextMatrix(10, 8, "N/A")
                            End If


                            ' Deals and AccVol are whole numbers converted to Double only for
                            ' formatting. TFEX volume here is never multiplied by BoardLot.
                            .RefreshTextMatrix(8, 2, Format(CDbl(Deals), "#,##0"))
                            .RefreshTextMatrix(8, 7, Format(CDbl(AccVol), "#,##0"))

                            ' A zero or non-numeric PO is written as-is instead of being
                            ' formatted, so the default "0.00" appears unchanged.
                            If IsNumeric(PO) AndAlso CDbl(PO) <> 0 Then
                                .RefreshTextMatrix(8, 1, Format(CDbl(PO), oFormatString))
                            Else
                                .RefreshTextMatrix(8, 1, PO)
                            End If

                    End Select

                    ' The symbol cell takes whatever colour the last-price cell (2,2) already has.
                    ' This method never recolours (2,2), so that colour is the one set by
                    ' LoadTextMatrix.
                    .RefreshFontColor(2, 1, .oGridList.ForeColorMatrix(2, 2))
                    ' The text is written again after the colour change, with the same SymbolList
                    ' used at the start of the block.
                    .RefreshTextMatrix(2, 1, .SymbolList)
                End With
                ' This runs after the With block because SetUnderLineTextMatrix reads back the bid
                ' and offer text written in columns 6 and 7.
                SetUnderLineTextMatrix(wc3BBO)
            End If

        Catch ex As Exception
            ' Only the message is kept, so callers see a plain Exception whose message starts with
            ' "Sub RefreshTextMatrix cls3BBO". The original exception type and stack trace are
            ' dropped.
            Throw New Exception("Sub RefreshTextMatrix cls3BBO " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Underlines a bid (column 6) or offer (column 7) in rows 2 to 6 when its shown price equals
    ''' Last. Zero, empty and non-numeric cells such as ATO/ATC text are never underlined. The
    ''' comparison uses the formatted cell text, so a price matches only as it appears after
    ''' formatting. A non-numeric Last makes CDbl throw.
    ''' </summary>
    Private Sub SetUnderLineTextMatrix(ByVal wc3BBO As wcThreeBBO)
        ' dblMatch and dblMatch2 hold the bid and offer of the current row as numbers, or zero
        ' when the cell is empty or not numeric.
        Dim dblMatch As Double, dblMatch2 As Double
        Dim i As Integer, j As Integer

        ' Any exception here, including a CDbl failure on Last, is rethrown with this method's
        ' name as a prefix.
        Try
            With wc3BBO
                ' The branch depends on the control's SymbolList, not on this instance's Symbol.
                If Not .SymbolList = "" Then
                    ' Rows 2 to 6 are checked whatever Parameter is, so a row beyond Parameter is
                    ' compared using the text it still holds.
                    For i = 2 To 6
                        dblMatch = 0
                        If Not .oGridList.TextMatrix(i, 6) = "" Then
                            If IsNumeric(.oGridList.TextMatrix(i, 6)) Then
                                ' CDbl parses the formatted text, for example "1,234.50" gives
                                ' 1234.5, which is then compared with CDbl(Last).
                                dblMatch = CDbl(.oGridList.TextMatrix(i, 6))
                            End If
                        End If
                        ' Equality is exact on Doubles. A bid shown as "12.50" matches Last
                        ' "12.5". A bid of 12.345 shown as "12.35" does not match Last "12.345",
                        ' because two decimals were chosen for that price.
                        If dblMatch <> 0 AndAlso dblMatch = CDbl(Last) Then
                            .RefreshTextUnderlineMatrix(i, 6, True)
                        Else
                            .RefreshTextUnderlineMatrix(i, 6, False)
                        End If

                        ' The offer column in column 7 goes through the same reset, parse and
                        ' compare steps as the bid column.
                        dblMatch2 = 0
                        If Not .oGridList.TextMatrix(i, 7) = "" Then
                            If IsNumeric(.oGridList.TextMatrix(i, 7)) Then
                                dblMatch2 = CDbl(.oGridList.TextMatrix(i, 7))
                            End If
                        End If
                        If dblMatch2 <> 0 AndAlso dblMatch2 = CDbl(Last) Then
                            .RefreshTextUnderlineMatrix(i, 7, True)
                        Else
                            .RefreshTextUnderlineMatrix(i, 7, False)
                        End If
                    Next
                Else
                    ' With no symbol loaded, every bid and offer underline is cleared, so no stale
                    ' match marks are left from a previous symbol.
                    For j = 2 To 6
                        .RefreshTextUnderlineMatrix(j, 6, False)
                        .RefreshTextUnderlineMatrix(j, 7, False)
                    Next
                End If
            End With
        Catch ex As Exception
            ' The rethrown message starts with "Sub SetUnderLineTextMatrix cls3BBO", followed by
            ' the original message.
            Throw New Exception("Sub SetUnderLineTextMatrix cls3BBO " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the open price cells for the SET board only, and does nothing for TFEX. Symbols in
    ''' oListOfSymbolDRx show Open0 and Open1, while others show Open1 and Open2. The colour is
    ''' taken from wc3BBO.o3BBO while the text comes from this instance's fields.
    ''' </summary>
    Public Sub SetDisplayOpenPrice(ByVal wc3BBO As wcThreeBBO)
        Try
            With wc3BBO
                ' Only the SET board has a branch here. TFEX writes its single open price in
                ' (10,5) inside the callers instead.
                If .BidOfferType = enumBidOfferType.BBOSet Then
                    'SET
                    Dim oColor As Color = Nothing
                    ' Membership in oListOfSymbolDRx is checked against the control's SymbolList,
                    ' not this instance's Symbol.
                    If .oListOfSymbolDRx.Contains(.SymbolList) Then
                        oColor = .GetCheckColorComplete(wc3BBO.o3BBO.Open0)
                        ' RefreshTextMatrixOpenPrice and RefreshFontColorOpenPrice address a
                        ' separate two-row area. In each row, column 2 holds the price and column
                        ' 1 takes the same colour.
                        .RefreshTextMatrixOpenPrice(1, 2, Format(Open0, oFormatString))
                        .RefreshFontColorOpenPrice(1, 2, oColor)
                        .RefreshFontColorOpenPrice(1, 1, oColor)
                        ' Row 2 of the open-price area repeats the pattern for the second opening
                        ' price.
                        oColor = .GetCheckColorComplete(wc3BBO.o3BBO.Open1)
                        .RefreshTextMatrixOpenPrice(2, 2, Format(Open1, oFormatString))
                        .RefreshFontColorOpenPrice(2, 2, oColor)
                        .RefreshFontColorOpenPrice(2, 1, oColor)
                        ' IsOpenStatus chooses which opening price goes into the main grid at
                        ' (9,5) as a label and (10,5) as a value. When it is true, the earlier
                        ' price Open0 is used. When it is false, Open1 is used.
                        If IsOpenStatus Then
                            ' The label in (9,5) names the chosen price, "Open0" or "Open1", so
                            ' the label changes along with IsOpenStatus.
                            oColor = .GetCheckColorComplete(.o3BBO.Open0)
                            .RefreshFontColor(9, 5, oColor)
                            .RefreshFontColor(10, 5, oColor)
                            .RefreshTextMatrix(9, 5, "Open0")
                            .RefreshTextMatrix(10, 5, Format(Open0, oFormatString))
                        Else
                            oColor = .GetCheckColorComplete(.o3BBO.Open1)
                            .RefreshFontColor(9, 5, oColor)
                            .RefreshFontColor(10, 5, oColor)
                            .RefreshTextMatrix(9, 5, "Open1")
                            .RefreshTextMatrix(10, 5, Format(Open1, oFormatString))
                        End If
                    Else
                        ' Outside the list, row 1 of the open-price area shows Open1 and row 2
                        ' shows Open2.
                        oColor = .GetCheckColorComplete(wc3BBO.o3BBO.Open1)
                        .RefreshTextMatrixOpenPrice(1, 2, Format(Open1, oFormatString))
                        .RefreshFontColorOpenPrice(1, 2, oColor)
                        .RefreshFontColorOpenPrice(1, 1, oColor)
                        oColor = .GetCheckColorComplete(wc3BBO.o3BBO.Open2)
                        .RefreshTextMatrixOpenPrice(2, 2, Format(Open2, oFormatString))
                        .RefreshFontColorOpenPrice(2, 2, oColor)
                        .RefreshFontColorOpenPrice(2, 1, oColor)
                        ' For symbols outside oListOfSymbolDRx, IsOpenStatus shows Open2, and
                        ' otherwise Open1.
                        If IsOpenStatus Then
                            oColor = .GetCheckColorComplete(.o3BBO.Open2)
                            .RefreshFontColor(9, 5, oColor)
                            .RefreshFontColor(10, 5, oColor)
                            .RefreshTextMatrix(9, 5, "Open2")
                            .RefreshTextMatrix(10, 5, Format(Open2, oFormatString))
                        Else
                            oColor = .GetCheckColorComplete(.o3BBO.Open1)
                            .RefreshFontColor(9, 5, oColor)
                            .RefreshFontColor(10, 5, oColor)
                            .RefreshTextMatrix(9, 5, "Open1")
                            .RefreshTextMatrix(10, 5, Format(Open1, oFormatString))
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ' The message prefix is "Sub SetDisplayValueOpenPrice cls3BBO", which is the text to
            ' look for when tracing errors from this method.
            Throw New Exception("Sub SetDisplayValueOpenPrice cls3BBO " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does the full first paint for a newly loaded symbol. Besides the text, it sets the movement
    ''' colours of the last price, change, bids, offers, high, low and 52-week cells, which
    ''' RefreshTextMatrix does not recolour. Nothing is done while o3BBO is Nothing.
    ''' </summary>
    Public Sub LoadTextMatrix(ByVal wc3BBO As wcThreeBBO)
        Try
            If Not wc3BBO.o3BBO Is Nothing Then
                With wc3BBO
                    ' oIndexColor is reused for each movement colour below. Each value must be
                    ' written to the grid before the next branch replaces it.
                    Dim oIndexColor As Color = Nothing
                    ' Clearing the format here makes the decimal count be chosen again from the
                    ' newly loaded Last. RefreshTextMatrix only picks a format while oFormatString
                    ' is empty, so every later refresh keeps the decimals decided at load.
                    oFormatString = ""
                    Try

                        Dim oDigit() As String = Last.Split(".")
                        ' When Last has no decimal point, Split returns one element, oDigit(1)
                        ' throws, and the Catch below picks two decimals. This is how whole-number
                        ' prices end up with "#,##0.00".
                        If oDigit(1).Length > 3 Then
                            oFormatString = "#,##0.0000"
                        Else
                            oFormatString = "#,##0.00"
                        End If
                    Catch ex As Exception
                        oFormatString = "#,##0.00"
                    End Try

                    ' The open price cells are filled through the control's open-price methods
                    ' before the direct grid writes that follow.
                    SetDisplayOpenPrice(wc3BBO)

                    'ชื่อหลักทรัพย์อ้างอิง
                    If UnderlyingDescription = "" Then
                        ' (12,1) gets the link colour and underline only when both a description
                        ' and a URL are present.
                        .oGridList.ForeColorMatrix(12, 1) = .NormalColor
                        .oGridList.TextMatrix(12, 1) = "N/A"
                    Else
                        .oGridList.ForeColorMatrix(12, 1) = .NormalColor
                        If Not UrlOfSecurity = "" Then
                            .oGridList.ForeColorMatrix(12, 1) = ColorTranslator.FromHtml("#0083cd")
                            .oGridList.TextUnderlineMatrix(12, 1) = True
                        End If
                        .oGridList.TextMatrix(12, 1) = UnderlyingDescription
                    End If

                    'ตลาดอ้างอิง
                    If UnderlyingExchange = "" Then
                        ' As in the refresh, an empty exchange or ratio becomes N/A, and any other
                        ' text is shown as received.
                        .oGridList.TextMatrix(12, 4) = "N/A"
                    Else
                        .oGridList.TextMatrix(12, 4) = UnderlyingExchange
                    End If

                    'อัตราแลกเปลี่ยน
                    If ConversionExchangeRatio = "" Then
                        .oGridList.TextMatrix(12, 7) = "N/A"
                    Else
                        .oGridList.TextMatrix(12, 7) = ConversionExchangeRatio
                    End If

                    ' A zero last, or no SET reference price, gets the no-change colour. Limits
                    ' are tested before any comparison, so a last at the ceiling or floor always
                    ' shows the limit colour.
                    If CDbl(Last) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        oIndexColor = .NoChgColor
                    ElseIf CDbl(Last) = Ceiling Then
                        ' For example, Ceiling 32.5 and Last "32.5" give the ceiling colour, even
                        ' though the price is also above Prev.
                        oIndexColor = .CeilingColor
                    ElseIf CDbl(Last) = Floor Then
                        oIndexColor = .FloorColor
                    Else
                        ' SET compares against Prev, falling back to IPO. Other boards compare
                        ' against PriorSettle.
                        If .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev <> 0 Then
                                oIndexColor = .GetCompareColor(Prev, Last)
                            ElseIf IPO <> 0 Then
                                oIndexColor = .GetCompareColor(IPO, Last)
                            Else
                                oIndexColor = .NoChgColor
                            End If
                        Else
                            ' The Prev and IPO test above also applies to TFEX, so a TFEX contract
                            ' with both at zero never reaches this PriorSettle comparison.
                            oIndexColor = .GetCompareColor(PriorSettle, CDbl(Last))
                        End If
                    End If

                    ' The symbol cell takes this colour here and is set again from (2,2) at the
                    ' end of the method.
                    .oGridList.ForeColorMatrix(2, 1) = oIndexColor
                    .oGridList.ForeColorMatrix(2, 2) = oIndexColor

                    ' The change and percent change are coloured against zero, so their sign
                    ' decides the colour. SET with neither Prev nor IPO gets the no-change colour.
                    If IsNumeric(Chg) AndAlso Prev = 0 AndAlso IPO = 0 Then
                        ' This colour test does not check BidOfferType, so TFEX with zero Prev and
                        ' IPO also gets the no-change colour for (2,3) and (2,4).
                        .oGridList.ForeColorMatrix(2, 3) = .NoChgColor
                    Else
                        .oGridList.ForeColorMatrix(2, 3) = .GetCompareColor(0, Chg)
                    End If

                    If IsNumeric(PChg) AndAlso Prev = 0 AndAlso IPO = 0 Then
                        .oGridList.ForeColorMatrix(2, 4) = .NoChgColor
                    Else
                        .oGridList.ForeColorMatrix(2, 4) = .GetCompareColor(0, PChg)
                    End If

                    If .Parameter >= 1 Then
                        ' Each level's bid and offer colour comes from GetCheckColorComplete
                        ' applied to the price. Only levels up to Parameter are coloured.
                        .oGridList.ForeColorMatrix(2, 6) = .GetCheckColorComplete(Bid1)
                        .oGridList.ForeColorMatrix(2, 7) = .GetCheckColorComplete(Off1)
                    End If
                    If .Parameter >= 2 Then
                        .oGridList.ForeColorMatrix(3, 6) = .GetCheckColorComplete(Bid2)
                        .oGridList.ForeColorMatrix(3, 7) = .GetCheckColorComplete(Off2)
                    End If
                    If .Parameter >= 3 Then
                        .oGridList.ForeColorMatrix(4, 6) = .GetCheckColorComplete(Bid3)
                        .oGridList.ForeColorMatrix(4, 7) = .GetCheckColorComplete(Off3)
                    End If
                    If .Parameter >= 4 Then
                        .oGridList.ForeColorMatrix(5, 6) = .GetCheckColorComplete(Bid4)
                        .oGridList.ForeColorMatrix(5, 7) = .GetCheckColorComplete(Off4)
                    End If
                    If .Parameter >= 5 Then
                        .oGridList.ForeColorMatrix(6, 7) = .GetCheckColorComplete(Off5)
                        .oGridList.ForeColorMatrix(6, 6) = .GetCheckColorComplete(Bid5)
                    End If

                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        ' For SET, (9,5) and (10,5) are coloured by SetDisplayOpenPrice instead.
                        .oGridList.ForeColorMatrix(9, 5) = .GetCheckColorComplete(Open)
                        .oGridList.ForeColorMatrix(10, 5) = .GetCheckColorComplete(Open)
                    End If

                    ' High and Low are already Doubles, so CDbl does not change their values here.
                    .oGridList.ForeColorMatrix(9, 6) = .GetCheckColorComplete(CDbl(High))
                    .oGridList.ForeColorMatrix(10, 6) = .GetCheckColorComplete(CDbl(High))

                    .oGridList.ForeColorMatrix(9, 7) = .GetCheckColorComplete(CDbl(Low))
                    .oGridList.ForeColorMatrix(10, 7) = .GetCheckColorComplete(CDbl(Low))

                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        ' CDbl(Settle) throws for non-numeric text. The default "0.00" keeps the
                        ' first load on the no-change path.
                        If CDbl(Settle) = 0 Then
                            oIndexColor = .NoChgColor
                        ElseIf CDbl(Settle) = Ceiling Then
                            oIndexColor = .CeilingColor
                        ElseIf CDbl(Settle) = Floor Then
                            oIndexColor = .FloorColor
                        Else
                            oIndexColor = .GetCompareColor(CDbl(ChkVal(PriorSettle)), CDbl(Settle))
                        End If
                        .oGridList.ForeColorMatrix(3, 4) = oIndexColor
                        .oGridList.ForeColorMatrix(4, 4) = oIndexColor
                    End If

                    ' Rows 9 and 10 of columns 2 and 3 take the fixed ceiling and floor colours,
                    ' which no price comparison changes.
                    .oGridList.ForeColorMatrix(9, 2) = .CeilingColor
                    .oGridList.ForeColorMatrix(10, 2) = .CeilingColor

                    .oGridList.ForeColorMatrix(9, 3) = .FloorColor
                    .oGridList.ForeColorMatrix(10, 3) = .FloorColor

                    Dim i As Byte
                    For i = 1 To 5
                        If .Parameter >= i Then
                            .oGridList.ForeColorMatrix(i + 1, 5) = .VolumeColor
                            .oGridList.ForeColorMatrix(i + 1, 8) = .VolumeColor
                        End If
                    Next
                    ' These fixed colours are the same ones RefreshTextMatrix sets at its start,
                    ' so a later refresh keeps them unchanged.
                    .oGridList.ForeColorMatrix(3, 1) = .GetCheckColorComplete(Avg)
                    .oGridList.ForeColorMatrix(4, 1) = .GetCheckColorComplete(Avg)
                    .oGridList.ForeColorMatrix(8, 3) = .BuyColor 'Buy
                    .oGridList.ForeColorMatrix(8, 4) = .BuyColor
                    .oGridList.ForeColorMatrix(8, 5) = .SellColor 'Sell
                    .oGridList.ForeColorMatrix(8, 6) = .SellColor
                    .oGridList.ForeColorMatrix(8, 7) = .VolumeColor 'vol,val
                    .oGridList.ForeColorMatrix(8, 8) = .ValueColor
                    .oGridList.ForeColorMatrix(10, 1) = .DateTimeColor
                    .oGridList.ForeColorMatrix(10, 2) = .CeilingColor
                    .oGridList.ForeColorMatrix(10, 3) = .FloorColor
                    .oGridList.ForeColorMatrix(10, 4) = .PrevColor

                    ' (2,1) first receives Symbol, the upper-cased field of this instance. It is
                    ' overwritten with SymbolList at the end of the method.
                    .oGridList.TextMatrix(2, 1) = Symbol

                    .oGridList.TextUnderlineMatrix(2, 2) = True
                    ' For example, "25.75" shows "25.75", and "0.3450" selects four decimals and
                    ' shows "0.3450".
                    .oGridList.TextMatrix(2, 2) = Format(CDbl(Last), oFormatString)

                    'changevalue
                    If IsNumeric(Chg) Then
                        .oGridList.TextUnderlineMatrix(2, 3) = True
                        If .BidOfferType = enumBidOfferType.BBOTfex Then
                            If IsNumeric(PriorSettle) AndAlso CDbl(PriorSettle) > 0 Then
                                .oGridList.TextMatrix(2, 3) = Format(CDbl(Chg), oFormatString)
                            Else
                                .oGridList.TextMatrix(2, 3) = "N/A"
                            End If
                        ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev = 0 AndAlso IPO = 0 Then
                                .oGridList.TextMatrix(2, 3) = "N/A"
                            Else
                                ' For SET, the change here is formatted with a fixed two-decimal
                                ' pattern, while TFEX uses oFormatString.
                                .oGridList.TextMatrix(2, 3) = Format(CDbl(Chg), "#,##0.00")
                            End If
                        End If

                    Else
                        .oGridList.TextUnderlineMatrix(2, 3) = False
                        If .BidOfferType = enumBidOfferType.BBOTfex Then
                            If IsNumeric(PriorSettle) AndAlso CDbl(PriorSettle) > 0 Then
                                .oGridList.TextMatrix(2, 3) = Format(CDbl(Chg), oFormatString)
                            Else
                                .oGridList.TextMatrix(2, 3) = "N/A"
                            End If
                        ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev = 0 AndAlso IPO = 0 Then
                                .oGridList.TextMatrix(2, 3) = "N/A"
                            Else
                                .oGridList.TextMatrix(2, 3) = Format(CDbl(Chg), "#,##0.00")
                            End If
                        End If

                    End If

                    'changePER
                    If IsNumeric(PChg) Then
                        If .BidOfferType = enumBidOfferType.BBOTfex Then
                            If IsNumeric(PriorSettle) AndAlso CDbl(PriorSettle) > 0 Then
                                .oGridList.TextMatrix(2, 4) = Format(CDbl(PChg), oFormatString)
                            Else
                                .oGridList.TextMatrix(2, 4) = "N/A"
                            End If
                        ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev = 0 AndAlso IPO = 0 Then
                                .oGridList.TextMatrix(2, 4) = "N/A"
                            Else
                                .oGridList.TextMatrix(2, 4) = Format(CDbl(PChg), "#,##0.00")
                            End If
                        End If

                    Else
                        If .BidOfferType = enumBidOfferType.BBOTfex Then
                            If IsNumeric(PriorSettle) AndAlso CDbl(PriorSettle) > 0 Then
                                .oGridList.TextMatrix(2, 4) = Format(CDbl(PChg), oFormatString)
                            Else
                                .oGridList.TextMatrix(2, 4) = "N/A"
                            End If
                        ElseIf .BidOfferType = enumBidOfferType.BBOSet Then
                            If Prev = 0 AndAlso IPO = 0 Then
                                .oGridList.TextMatrix(2, 4) = "N/A"
                            Else
                                .oGridList.TextMatrix(2, 4) = Format(CDbl(PChg), "#,##0.00")
                            End If
                        End If

                    End If

                    'ATO/ATC
                    If .Parameter >= 1 Then
                        ' The ATO/ATC handling matches RefreshTextMatrix, except that the text
                        ' goes straight into TextMatrix.
                        Dim sCompareValue As String = .CompareATOATC(ChkVal(Bid1), BidVol1)
                        If IsNumeric(sCompareValue) Then
                            .oGridList.TextMatrix(2, 6) = Format(CDbl(sCompareValue), oFormatString)
                        Else
                            .oGridList.TextMatrix(2, 6) = sCompareValue
                        End If
                        Dim sCompareORValue As String = .CompareATOATC(ChkVal(Off1), OffVol1)
                        If IsNumeric(sCompareORValue) Then
                            .oGridList.TextMatrix(2, 7) = Format(CDbl(sCompareORValue), oFormatString)
                        Else
                            .oGridList.TextMatrix(2, 7) = sCompareORValue
                        End If
                    End If

                    'Vol
                    Dim dblOffVol, dblBidVol As Long
                    ' iVol follows the same rule as in RefreshTextMatrix, and the same Integer
                    ' range limit on BoardLot applies.
                    Dim iVol As Integer = 1
                    If Not .DisplayVolume Then
                        If .BidOfferType = enumBidOfferType.BBOSet Then
                            iVol = BoardLot
                        End If
                    End If

                    If .Parameter >= 1 Then
                        dblOffVol = OffVol1 * iVol
                        dblBidVol = BidVol1 * iVol
                        .oGridList.TextMatrix(2, 8) = Format(dblOffVol, "#,##0")
                        .oGridList.TextMatrix(2, 5) = Format(dblBidVol, "#,##0")
                    End If

                    If .Parameter >= 2 Then
                        dblOffVol = OffVol2 * iVol
                        dblBidVol = BidVol2 * iVol
                        .oGridList.TextMatrix(3, 8) = Format(dblOffVol, "#,##0")
                        .oGridList.TextMatrix(3, 5) = Format(dblBidVol, "#,##0")
                    End If

                    If .Parameter >= 3 Then
                        dblOffVol = OffVol3 * iVol
                        dblBidVol = BidVol3 * iVol
                        .oGridList.TextMatrix(4, 8) = Format(dblOffVol, "#,##0")
                        .oGridList.TextMatrix(4, 5) = Format(dblBidVol, "#,##0")
                    End If
                    If .Parameter >= 4 Then
                        dblOffVol = OffVol4 * iVol
                        dblBidVol = BidVol4 * iVol
                        .oGridList.TextMatrix(5, 5) = Format(dblBidVol, "#,##0")
                        .oGridList.TextMatrix(5, 8) = Format(dblOffVol, "#,##0")
                    End If
                    If .Parameter >= 5 Then
                        dblBidVol = BidVol5 * iVol
                        dblOffVol = OffVol5 * iVol
                        .oGridList.TextMatrix(6, 5) = Format(dblBidVol, "#,##0")
                        .oGridList.TextMatrix(6, 8) = Format(dblOffVol, "#,##0")
                    End If
                    If wc3BBO.DisplayBuySell Then
                        .oGridList.TextMatrix(8, 3) = Format(BuyVol * iVol, "#,##0")
                        .oGridList.TextMatrix(8, 4) = Format(CDbl(PBuyVol), "#,##0.00")
                        .oGridList.TextMatrix(8, 5) = Format(CDbl(SellVol * iVol), "#,##0")
                        .oGridList.TextMatrix(8, 6) = Format(CDbl(PSellVol), "#,##0.00")
                    Else
                        .oGridList.TextMatrix(8, 3) = "N/A"
                        .oGridList.TextMatrix(8, 4) = "N/A"
                        .oGridList.TextMatrix(8, 5) = "N/A"
                        .oGridList.TextMatrix(8, 6) = "N/A"
                    End If

                    'Bid,Offer
                    If .Parameter >= 2 Then
                        .oGridList.TextMatrix(3, 6) = Format(CDbl(Bid2), oFormatString)
                        .oGridList.TextMatrix(3, 7) = Format(CDbl(Off2), oFormatString)
                    End If
                    If .Parameter >= 3 Then
                        .oGridList.TextMatrix(4, 6) = Format(CDbl(Bid3), oFormatString)
                        .oGridList.TextMatrix(4, 7) = Format(CDbl(Off3), oFormatString)
                    End If
                    If .Parameter >= 4 Then
                        .oGridList.TextMatrix(5, 6) = Format(Bid4, oFormatString)
                        .oGridList.TextMatrix(5, 7) = Format(Off4, oFormatString)
                    End If
                    If .Parameter >= 5 Then
                        .oGridList.TextMatrix(6, 7) = Format(Off5, oFormatString)
                        .oGridList.TextMatrix(6, 6) = Format(Bid5, oFormatString)
                    End If

                    'Avg
                    If IsNumeric(Avg) AndAlso Avg <> 0 Then
                        .oGridList.TextMatrix(4, 1) = Format(Avg, oFormatString)
                    Else
                        .oGridList.TextMatrix(4, 1) = Format(Avg, "N/A")
                    End If
                    ' dblVal starts at zero, and (8,8) is written only for the two known board
                    ' types.
                    Dim dblVal As Double = 0
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        dblVal = AccVal / 1000
                        .oGridList.TextMatrix(8, 8) = Format(dblVal, "#,##0.00")
                    End If
                    If .BidOfferType = enumBidOfferType.BBOSet Then
                        dblVal = AccVal
                        .oGridList.TextMatrix(8, 8) = Format(dblVal, "#,##0")
                    End If

                    'Time
                    .oGridList.TextMatrix(10, 1) = Time

                    'Ceiling
                    If Ceiling <> 0 Then
                        .oGridList.TextMatrix(10, 2) = Format(Ceiling, oFormatString)
                    Else
                        .oGridList.TextMatrix(10, 2) = "N/A"
                    End If
                    'Floor
                    If Floor <> 0 Then
                        .oGridList.TextMatrix(10, 3) = Format(Floor, oFormatString)
                    Else
                        .oGridList.TextMatrix(10, 3) = "N/A"
                    End If

                    'Prev
                    If .BidOfferType = enumBidOfferType.BBOSet AndAlso Prev = 0 AndAlso IPO <> 0 Then
                        ' The SET IPO fallback here uses a fixed two-decimal pattern, whatever
                        ' oFormatString holds.
                        .oGridList.TextMatrix(10, 4) = Format(IPO, "#,##0.00")
                    Else
                        .oGridList.TextMatrix(10, 4) = Format(Prev, oFormatString)
                    End If

                    'Open
                    If .BidOfferType = enumBidOfferType.BBOTfex Then
                        .oGridList.TextMatrix(10, 5) = Format(Open, oFormatString)
                    End If

                    'High,Low
                    .oGridList.TextMatrix(10, 6) = Format(High, oFormatString)
                    .oGridList.TextMatrix(10, 7) = Format(Low, oFormatString)

                    Select Case .BidOfferType
                        Case enumBidOfferType.BBOSet
                            If Not bSupportOrderBookState Then
                                ' Without order book state support, this colour test looks up
                                ' Symbol. With support, the next branch looks up SymbolList.
                                If Not Symbol = "" AndAlso .dictETFFunds.ContainsKey(Symbol) Then
                                    'Premium
                                    .oGridList.ForeColorMatrix(4, 2) = .ValueColor
                                Else
                                    .oGridList.ForeColorMatrix(4, 2) = .PremiumColor
                                End If

                            Else
                                If Not Symbol = "" AndAlso .dictETFFunds.ContainsKey(.SymbolList) Then
                                    'Premium
                                    .oGridList.ForeColorMatrix(4, 2) = .ValueColor
                                Else
                                    If .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                        .oGridList.ForeColorMatrix(4, 2) = .PremiumColor
                                    Else
                                        .oGridList.ForeColorMatrix(4, 2) = .FontHeaderColor
                                    End If
                                End If
                            End If
                            ' The flag cell's colour is set once here, and its text and underline
                            ' are written further down.
                            .oGridList.ForeColorMatrix(4, 3) = .NormalColor
                            ' The PO colour rules are the same as in RefreshTextMatrix: text, zero
                            ' or a zero BasePrice give no change, and the limits are tested before
                            ' the comparison.
                            If Not IsNumeric(PO) OrElse BasePrice = 0 OrElse CDbl(PO) = 0 Then
                                oIndexColor = .NoChgColor
                            ElseIf CDbl(PO) = Ceiling Then
                                oIndexColor = .CeilingColor
                            ElseIf CDbl(PO) = Floor Then
                                oIndexColor = .FloorColor
                            Else
                                oIndexColor = .GetCompareColor(BasePrice, PO)
                            End If

                            ' Only (4,4) is coloured here, while RefreshTextMatrix colours (3,4)
                            ' and (4,4).
                            .oGridList.ForeColorMatrix(4, 4) = oIndexColor

                            .oGridList.ForeColorMatrix(8, 1) = .VolumeColor
                            .oGridList.ForeColorMatrix(8, 2) = .VolumeColor
                            .oGridList.ForeColorMatrix(8, 7) = .VolumeColor
                            .oGridList.ForeColorMatrix(10, 8) = .VolumeColor

                            If IsNumeric(PO) Then
                                .oGridList.TextMatrix(4, 4) = Format(CDbl(PO), oFormatString)
                            Else
                                .oGridList.TextMatrix(4, 4) = PO
                            End If
                            If Not bSupportOrderBookState Then
                                ' Without order book state support, the ETF test for the text
                                ' looks up Symbol. An ETF or an empty Symbol takes the INAV branch
                                ' below.
                                If Not Symbol = "" AndAlso Not .dictETFFunds.ContainsKey(Symbol) Then
                                    If InStr(Symbol.ToUpper(), "-W", CompareMethod.Text) >= 1 OrElse InStr(Symbol, "-", CompareMethod.Text) <= 0 Then
                                        If Not Premium = "" AndAlso IsNumeric(Premium) Then
                                            .oGridList.TextMatrix(4, 2) = Format(CDbl(Premium), "#,##0.000")
                                        Else
                                            .oGridList.TextMatrix(4, 2) = "N/A"
                                        End If
                                    Else
                                        .oGridList.TextMatrix(4, 2) = "N/A"
                                    End If
                                Else
                                    ' Without order book state support, an ETF or empty Symbol
                                    ' shows INAV with four decimals.
                                    .oGridList.TextUnderlineMatrix(4, 2) = False
                                    .oGridList.TextMatrix(4, 2) = Format(INAV, "#,##0.0000")
                                End If
                            Else
                                If .PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                    ' AndAlso binds tighter than OrElse. So the ETF exclusion
                                    ' applies only to the no-dash test, and a symbol containing
                                    ' "-W" takes this branch even if it is in dictETFFunds.
                                    If InStr(Symbol.ToUpper(), "-W", CompareMethod.Text) >= 1 OrElse InStr(Symbol, "-", CompareMethod.Text) <= 0 AndAlso Not .dictETFFunds.ContainsKey(Symbol) Then
                                        If Not Premium = "" AndAlso IsNumeric(Premium) Then
                                            .oGridList.TextMatrix(4, 2) = Format(CDbl(Premium), "#,##0.000")
                                        Else
                                            .oGridList.TextMatrix(4, 2) = "N/A"
                                        End If
                                    ' In the Premium state an ETF shows INAV with three decimals,
                                    ' and INAV is converted with CDbl first.
                                    ElseIf .dictETFFunds.ContainsKey(Symbol) Then
                                        .oGridList.TextMatrix(4, 2) = Format(CDbl(INAV), "#,##0.000")
                                    Else
                                        .oGridList.TextMatrix(4, 2) = "N/A"
                                    End If

                                Else
                                    .oGridList.TextUnderlineMatrix(4, 2) = False
                                    ' Outside the Premium state, the text from GetMarketStatus
                                    ' replaces any number, for ETF and non-ETF symbols alike.
                                    .oGridList.TextMatrix(4, 2) = GetMarketStatus(OrderBookStateCode)
                                End If
                            End If
                            ' A flag of only spaces counts as empty and shows N/A without
                            ' underline.
                            If Not Trim(Flag) = "" Then
                                .oGridList.TextUnderlineMatrix(4, 3) = True
                                .oGridList.TextMatrix(4, 3) = Flag
                            Else
                                .oGridList.TextUnderlineMatrix(4, 3) = False
                                .oGridList.TextMatrix(4, 3) = "N/A"
                            End If

                            'High52wk
                            If High52wk = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                                oIndexColor = .NoChgColor
                            ElseIf CDbl(High52wk) = Ceiling Then
                                oIndexColor = .CeilingColor
                            ElseIf CDbl(High52wk) = Floor Then
                                oIndexColor = .FloorColor
                            Else
                                If Prev <> 0 Then
                                    ' Prev is the preferred reference and IPO the fallback, in the
                                    ' same order used for the last price colour.
                                    oIndexColor = .GetCompareColor(Prev, High52wk)
                                ElseIf IPO <> 0 Then
                                    oIndexColor = .GetCompareColor(IPO, High52wk)
                                Else
                                    oIndexColor = .NoChgColor
                                End If
                            End If
                            .oGridList.ForeColorMatrix(6, 1) = oIndexColor
                            ' The text follows the refresh rule: zero or less shows N/A, and
                            ' positive values use the price decimals.
                            If High52wk > 0 Then
                                .oGridList.TextMatrix(6, 1) = Format(High52wk, oFormatString)
                            Else
                                .oGridList.TextMatrix(6, 1) = "N/A"
                            End If

                            'Low52wk
                            If Low52wk = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                                oIndexColor = .NoChgColor
                            ElseIf CDbl(Low52wk) = Ceiling Then
                                oIndexColor = .CeilingColor
                            ElseIf CDbl(Low52wk) = Floor Then
                                oIndexColor = .FloorColor
                            Else
                                If Prev <> 0 Then
                                    oIndexColor = .GetCompareColor(Prev, Low52wk)
                                ElseIf IPO <> 0 Then
                                    oIndexColor = .GetCompareColor(IPO, Low52wk)
                                Else
                                    oIndexColor = .NoChgColor
                                End If
                            End If
                            .oGridList.ForeColorMatrix(6, 2) = oIndexColor
                            If Low52wk > 0 Then
                                .oGridList.TextMatrix(6, 2) = Format(Low52wk, oFormatString)
                            Else
                                .oGridList.TextMatrix(6, 2) = "N/A"
                            End If

                            If .DisplayBuySell Then
                                .oGridList.TextMatrix(8, 2) = Format(CDbl(PAtoCVol), "#,##0.00")
                            Else
                                .oGridList.TextMatrix(8, 2) = "N/A"
                            End If

                            ' The volume scaling by BoardLot and the N/A rules for (8,1) match the
                            ' SET case of RefreshTextMatrix.
                            If Not .DisplayVolume Then
                                Dim dblPOVolAccVol As Long
                                If .POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                    dblPOVolAccVol = AccVol * BoardLot
                                Else
                                    dblPOVolAccVol = POVol * BoardLot
                                End If
                                .oGridList.TextMatrix(8, 7) = Format(dblPOVolAccVol, "#,##0")
                                If .DisplayBuySell Then
                                    Dim dblAtoCVol As Long = AtoCVol * BoardLot
                                    .oGridList.TextMatrix(8, 1) = Format(dblAtoCVol, "#,##0")
                                Else
                                    .oGridList.TextMatrix(8, 1) = "N/A"
                                End If
                            Else
                                If .POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                    .oGridList.TextMatrix(8, 7) = Format(AccVol, "#,##0")
                                Else
                                    .oGridList.TextMatrix(8, 7) = Format(POVol, "#,##0")
                                End If
                                If .DisplayBuySell Then
                                    .oGridList.TextMatrix(8, 1) = Format(AtoCVol, "#,##0")
                                Else
                                    .oGridList.TextMatrix(8, 1) = "N/A"
                                End If
                            End If

                            ' As in the refresh, BigLot is a Long, so the sign test alone decides
                            ' between a value and N/A.
                            If Not CStr(BigLot) = "" AndAlso IsNumeric(BigLot) Then
                                If BigLot > 0 Then
                                    .oGridList.TextUnderlineMatrix(10, 8) = True
                                    Dim dblValue As Long
                                    If Not .DisplayVolume Then
                                        dblValue = BigLot * BoardLot
                                        .oGridList.TextMatrix(10, 8) = Format(dblValue, "#,##0")
                                    Else
                                        .oGridList.TextMatrix(10, 8) = Format(BigLot, "#,##0")
                                    End If

                                Else
                                    .oGridList.TextUnderlineMatrix(10, 8) = False
                                    .oGridList.TextMatrix(10, 8) = "N/A"
                                End If
                            Else
                                .oGridList.TextUnderlineMatrix(10, 8) = False
                                .oGridList.TextMatrix(10, 8) = "N/A"
                            End If
                        ' The cell layout matches the TFEX case in RefreshTextMatrix. Colours are
                        ' set here once, and refresh only rewrites the fixed colours and the
                        ' settle colour.
                        Case enumBidOfferType.BBOTfex
                            .oGridList.ForeColorMatrix(4, 2) = .VolumeColor
                            .oGridList.ForeColorMatrix(8, 1) = .PoColor
                            .oGridList.ForeColorMatrix(4, 3) = .PrevColor

                            .oGridList.ForeColorMatrix(8, 2) = .VolumeColor
                            .oGridList.ForeColorMatrix(8, 7) = .VolumeColor
                            .oGridList.ForeColorMatrix(10, 8) = .PoColor
                            ' CDbl throws for non-numeric OpenInt text into the outer Catch.
                            .oGridList.TextMatrix(4, 2) = Format(CDbl(OpenInt), "#,##0")
                            .oGridList.TextUnderlineMatrix(4, 3) = False
                            ' The underlying colour uses the underlying's own ceiling, floor and
                            ' previous price, not the contract's. A zero last gets the no-change
                            ' colour.
                            If UnderLyingLast = 0 Then
                                oIndexColor = .NoChgColor
                            ElseIf CDbl(UnderLyingLast) = CDbl(UnderLyingCeiling) Then
                                oIndexColor = .CeilingColor
                            ElseIf CDbl(UnderLyingLast) = CDbl(UnderLyingFloor) Then
                                oIndexColor = .FloorColor
                            Else
                                ' For example, UnderLyingPrev 900 and UnderLyingLast 905 are
                                ' passed to GetCompareColor, unless 905 equals the underlying
                                ' ceiling or floor.
                                oIndexColor = .GetCompareColor(CDbl(UnderLyingPrev), CDbl(UnderLyingLast))
                            End If


                            .oGridList.ForeColorMatrix(6, 1) = oIndexColor
                            If Not UnderLyingLast = 0 Then
                                .oGridList.TextMatrix(6, 1) = Format(UnderLyingLast, oFormatString)
                            Else
                                .oGridList.TextMatrix(6, 1) = "N/A"
                            End If

                            ' UnderLyingPChg is a Double, so IsNumeric is always true, and the
                            ' comparison with zero sets the colour from the sign.
                            If IsNumeric(UnderLyingPChg) Then
                                oIndexColor = .GetCompareColor(0, UnderLyingPChg)
                            Else
                                oIndexColor = .NoChgColor
                            End If
                            .oGridList.ForeColorMatrix(6, 2) = oIndexColor

                            ' The text in (6,1) has to be written first, because this reads it
                            ' back. An "N/A" there forces (6,2) to N/A as well.
                            If IsNumeric(.oGridList.TextMatrix(6, 1)) Then
                                .oGridList.TextMatrix(6, 2) = Format(UnderLyingPChg, oFormatString)
                            Else
                                .oGridList.TextMatrix(6, 2) = "N/A"
                            End If

                            ' A non-numeric prior settle shows N/A instead of throwing, as in
                            ' RefreshTextMatrix.
                            Dim strPrivSettlee As String = "N/A"
                            If IsNumeric(PriorSettle) Then
                                strPrivSettlee = Format(CDbl(PriorSettle), oFormatString)
                            Else
                                strPrivSettlee = "N/A"
                            End If

                            .oGridList.TextMatrix(4, 3) = strPrivSettlee
                            .oGridList.TextMatrix(4, 4) = Format(CDbl(Settle), oFormatString)
                            ' The block trade text goes through the control's RefreshTextMatrix,
                            ' unlike the direct grid writes around it.
                            If BlockTrade > 0 Then
                                .oGridList.TextUnderlineMatrix(10, 8) = True
                                .RefreshTextMatrix(10, 8, Format(BlockTrade, "#,##0"))
                            Else
                                .oGridList.TextUnderlineMatrix(10, 8) = False
                                .RefreshTextMatrix(10, 8, "N/A")
                            End If

                            .oGridList.TextMatrix(8, 2) = Format(CDbl(Deals), "#,##0")
                            .oGridList.TextMatrix(8, 7) = Format(CDbl(AccVol), "#,##0")

                            ' A zero or non-numeric PO is written unchanged, so the default "0.00"
                            ' appears as it is.
                            If IsNumeric(PO) AndAlso CDbl(PO) <> 0 Then
                                .oGridList.TextMatrix(8, 1) = Format(CDbl(PO), oFormatString)
                            Else
                                .oGridList.TextMatrix(8, 1) = PO
                            End If


                    End Select

                    ' This must run after (2,2) is coloured above, so that the symbol and the last
                    ' price share the same movement colour.
                    .oGridList.ForeColorMatrix(2, 1) = .oGridList.ForeColorMatrix(2, 2)

                    .oGridList.TextMatrix(2, 1) = .SymbolList
                End With
                ' As in RefreshTextMatrix, underlining must follow the writes to columns 6 and 7,
                ' because it compares their text with Last.
                SetUnderLineTextMatrix(wc3BBO)
            End If
        Catch ex As Exception
            ' The rethrown message starts with "Sub LoadTextMatrix cls3BBO", and only the original
            ' message text is kept.
            Throw New Exception("Sub LoadTextMatrix cls3BBO " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' This is the reference price used to colour the SET projected open. A value of zero gives the
    ''' no-change colour.
    ''' </summary>
    Public Property BasePrice() As Double
        Get
            Return dblBasePrice
        End Get
        Set(ByVal value As Double)
            dblBasePrice = value
        End Set
    End Property
    ''' <summary>
    ''' The backing field starts as "SET50" rather than empty.
    ''' </summary>
    Public Property UnderLyingSymbol() As String
        Get
            Return strUnderLyingSymbol
        End Get
        Set(ByVal value As String)
            strUnderLyingSymbol = value
        End Set
    End Property
    Public Property InstrumentClassId() As String
        Get
            Return strInstrumentClassId
        End Get
        Set(ByVal value As String)
            strInstrumentClassId = value
        End Set
    End Property
    Public Property MarketCodeId() As String
        Get
            Return strMarketCodeId
        End Get
        Set(ByVal value As String)
            strMarketCodeId = value
        End Set
    End Property
    ''' <summary>
    ''' INAV is shown in (4,2) for ETF symbols. RefreshTextMatrix uses four decimals, and
    ''' LoadTextMatrix uses three in the Premium state.
    ''' </summary>
    Public Property INAV() As Double
        Get
            Return dblINAV
        End Get
        Set(ByVal value As Double)
            dblINAV = value
        End Set
    End Property
    ''' <summary>
    ''' IPO is the SET reference price when Prev is zero. It is also shown in the previous-close
    ''' cell in that case.
    ''' </summary>
    Public Property IPO() As Double
        Get
            Return dblIPO
        End Get
        Set(ByVal value As Double)
            dblIPO = value
        End Set
    End Property
    Public Property LastStkPrice() As Double
        Get
            Return dblLastStkPrice
        End Get
        Set(ByVal value As Double)
            dblLastStkPrice = value
        End Set
    End Property
    Public Property ConversionRatio() As Double
        Get
            Return dblConversionRatio
        End Get
        Set(value As Double)
            dblConversionRatio = value
        End Set
    End Property
    Public Property ExcercisePrice() As Double
        Get
            Return dblExcercisePrice
        End Get
        Set(ByVal value As Double)
            dblExcercisePrice = value
        End Set
    End Property
    Public Property Multiplier() As Double
        Get
            Return dblMultiplier
        End Get
        Set(ByVal value As Double)
            dblMultiplier = value
        End Set
    End Property
    ''' <summary>
    ''' A value of zero or less is shown as N/A in (6,1).
    ''' </summary>
    Public Property High52wk() As Double
        Get
            Return dblHigh52wk
        End Get
        Set(ByVal value As Double)
            dblHigh52wk = value
        End Set
    End Property
    ''' <summary>
    ''' A value of zero or less is shown as N/A in (6,2).
    ''' </summary>
    Public Property Low52wk() As Double
        Get
            Return dblLow52wk
        End Get
        Set(ByVal value As Double)
            dblLow52wk = value
        End Set
    End Property
    ''' <summary>
    ''' The underlying ceiling, floor and previous price are read only by the TFEX colour test in
    ''' LoadTextMatrix.
    ''' </summary>
    Public Property UnderLyingCeiling() As Double
        Get
            Return dblUnderLyingCeiling
        End Get
        Set(ByVal value As Double)
            dblUnderLyingCeiling = value
        End Set
    End Property
    Public Property IsShare() As Boolean
        Get
            Return bIsShare
        End Get
        Set(ByVal value As Boolean)
            bIsShare = value
        End Set
    End Property
    Public Property IsWarrant() As Boolean
        Get
            Return bIsWarrant
        End Get
        Set(ByVal value As Boolean)
            bIsWarrant = value
        End Set
    End Property

    Public Property UnderLyingFloor() As Double
        Get
            Return dblUnderLyingFloor
        End Get
        Set(ByVal value As Double)
            dblUnderLyingFloor = value
        End Set
    End Property
    Public Property UnderLyingPrev() As Double
        Get
            Return dblUnderLyingPrev
        End Get
        Set(ByVal value As Double)
            dblUnderLyingPrev = value
        End Set
    End Property
    Public Property UnderLyingPChg() As Double
        Get
            Return dblUnderLyingPChg
        End Get
        Set(ByVal value As Double)
            dblUnderLyingPChg = value
        End Set
    End Property

    ''' <summary>
    ''' BlockTrade fills (10,8) for TFEX, and it is shown only when it is positive.
    ''' </summary>
    Public Property BlockTrade() As Integer
        Get
            Return intBlockTrade
        End Get
        Set(ByVal value As Integer)
            intBlockTrade = value
        End Set
    End Property
    ''' <summary>
    ''' The backing field starts as "SET50".
    ''' </summary>
    Public Property DisplayUnderLyingID() As String
        Get
            Return strDisplayUnderLyingID
        End Get
        Set(ByVal value As String)
            strDisplayUnderLyingID = value
        End Set
    End Property
    ''' <summary>
    ''' UnderLyingLast fills (6,1) for TFEX. Zero shows N/A, and that N/A also forces (6,2) to N/A.
    ''' </summary>
    Public Property UnderLyingLast() As Double
        Get
            Return dblUnderLyingLast
        End Get
        Set(ByVal value As Double)
            dblUnderLyingLast = value
        End Set
    End Property
    Private dblUnderLyingLast As Double
    Private dblUnderLyingCeiling As Double
    Private dblUnderLyingFloor As Double
    Private dblUnderLyingPrev As Double
    Private dblUnderLyingPChg As Double

    ''' <summary>
    ''' The default underlying ID is "SET50", the same as the default underlying symbol.
    ''' </summary>
    Private strDisplayUnderLyingID As String = "SET50"
    Private strSymbol As String = ""
    ''' <summary>
    ''' The default "0.00" lets CDbl(Last) and the decimal detection work before the first update,
    ''' and it selects two decimals.
    ''' </summary>
    Private strLast As String = "0.00"
    ''' <summary>
    ''' Chg and PChg default to "0", which is numeric, so the first paint formats a zero change
    ''' instead of throwing.
    ''' </summary>
    Private strChg As String = "0"
    Private strPChg As String = "0"

    ''' <summary>
    ''' Despite their prefix, these volume fields are declared Long.
    ''' </summary>
    Private intBidVol1 As Long, intBidVol2 As Long, intBidVol3 As Long
    Public Property OffVol4() As Long
        Get
            Return intOffVol4
        End Get
        Set(ByVal value As Long)
            intOffVol4 = value
        End Set
    End Property
    Public Property OffVol5() As Long
        Get
            Return intOffVol5
        End Get
        Set(ByVal value As Long)
            intOffVol5 = value
        End Set
    End Property
    ''' <summary>
    ''' Off4 and Off5 are plain Double properties and are formatted without conversion.
    ''' </summary>
    Public Property Off4() As Double
        Get
            Return dblOff4
        End Get
        Set(ByVal value As Double)
            dblOff4 = value
        End Set
    End Property
    Public Property Off5() As Double
        Get
            Return dblOff5
        End Get
        Set(ByVal value As Double)
            dblOff5 = value
        End Set
    End Property
    Private intBidVol4 As Long, intBidVol5 As Long

    ''' <summary>
    ''' strPOTime has no initializer, so POTime returns Nothing until it is set.
    ''' </summary>
    Public Property POTime() As String
        Get
            Return strPOTime
        End Get
        Set(ByVal value As String)
            strPOTime = value
        End Set
    End Property
    Public Property Bid4() As Double
        Get
            Return dblBid4
        End Get
        Set(ByVal value As Double)
            dblBid4 = value
        End Set
    End Property
    Public Property Bid5() As Double
        Get
            Return dblBid5
        End Get
        Set(ByVal value As Double)
            dblBid5 = value
        End Set
    End Property
    Public Property BidVol4() As Long
        Get
            Return intBidVol4
        End Get
        Set(ByVal value As Long)
            intBidVol4 = value
        End Set
    End Property
    Public Property BidVol5() As Long
        Get
            Return intBidVol5
        End Get
        Set(ByVal value As Long)
            intBidVol5 = value
        End Set
    End Property
    ''' <summary>
    ''' The code is passed to GetMarketStatus, and the result fills (4,2) when the board is not in
    ''' the Premium state.
    ''' </summary>
    Public Property OrderBookStateCode() As String
        Get
            Return strOrderBookStateCode
        End Get
        Set(ByVal value As String)
            strOrderBookStateCode = value
        End Set
    End Property
    ''' <summary>
    ''' The backing field starts at 50, and PBidVol starts at 50 as well.
    ''' </summary>
    Public Property POffVol() As Double
        Get
            Return dblPOffVol
        End Get
        Set(ByVal value As Double)
            dblPOffVol = value
        End Set
    End Property
    Public Property PBidVol() As Double
        Get
            Return dblPBidVol
        End Get
        Set(ByVal value As Double)
            dblPBidVol = value
        End Set
    End Property
    Public Property TotalVol() As Double
        Get
            Return dblTotalVol
        End Get
        Set(ByVal value As Double)
            dblTotalVol = value
        End Set
    End Property
    ''' <summary>
    ''' The getter upper-cases and stores the symbol, so comparisons with "-W" and dictETFFunds keys
    ''' see upper case after the first read.
    ''' </summary>
    Public Property Symbol() As String
        Get
            If Not strSymbol = "" Then
                strSymbol = strSymbol.ToUpper()
            End If
            Return strSymbol
        End Get
        Set(ByVal value As String)
            strSymbol = value
        End Set
    End Property
    ''' <summary>
    ''' These offer volume fields are Long, like the bid volume fields.
    ''' </summary>
    Private intOffVol1 As Long, intOffVol2 As Long, intOffVol3 As Long
    Private intOffVol4 As Long, intOffVol5 As Long

    ''' <summary>
    ''' Bid1 is text, so CompareATOATC can receive a non-numeric marker. Its default "0.00" is
    ''' numeric.
    ''' </summary>
    Private strBid1 As String = "0.00"
    ''' <summary>
    ''' The As clause applies to every name in the list, so all four of these fields are Double.
    ''' </summary>
    Private dblBid2, dblBid3, dblBid4, dblBid5 As Double
    ''' <summary>
    ''' Off1 is kept as text like Bid1, unlike Off2 to Off5, so ATO/ATC markers can pass through to
    ''' CompareATOATC.
    ''' </summary>
    Private dblOff1 As String = "0.00"
    ''' <summary>
    ''' All four of these fields are Double, while Off1 above is a String.
    ''' </summary>
    Private dblOff2, dblOff3, dblOff4, dblOff5 As Double
    Private dblAvg As Double
    Private strPremium As String = ""
    Private strFlag As String = ""
    ''' <summary>
    ''' OpenInt, PriorSettle and Settle default to "0.00", so CDbl on them succeeds before the first
    ''' update.
    ''' </summary>
    Private strOpenInt As String = "0.00"
    Private strPriorSettle As String = "0.00"
    Private strSettle As String = "0.00"
    Private intAccVol As Long
    Private strLastTrade As String = ""
    Private intDeals As Long
    Private intAtoCVol As Long
    Private dblPAtoCVol As Double
    ''' <summary>
    ''' Both intBuyVol and intSellVol are Long, because the As clause covers the whole list.
    ''' </summary>
    Private intBuyVol, intSellVol As Long
    Private dblPBuyVol, dblPSellVol As Double
    ''' <summary>
    ''' Despite its prefix, dblAccVal is a Long, matching the AccVal property.
    ''' </summary>
    Private dblAccVal As Long
    Private strTime As String = ""
    ''' <summary>
    ''' Ceiling and Floor start at zero, which both paint methods show as N/A.
    ''' </summary>
    Private dblCeiling, dblFloor As Double
    Private dblPrev As Double
    Private dblOpen As Double
    ''' <summary>
    ''' The opening volumes start at zero and are not read by the paint methods.
    ''' </summary>
    Private dblOpenVol0 As Double = 0.0
    Private dblOpenVol1 As Double = 0.0
    Private dblOpenVol2 As Double = 0.0
    Private dblHigh, dblLow As Double
    Private strConversionExchangeRatio As String = ""
    Private strUnderlyingDescription As String = ""
    Private strUnderlyingExchange As String = ""
    Private strUrlOfSecurity As String = ""

    ''' <summary>
    ''' BigLot starts at zero, which shows N/A in (10,8).
    ''' </summary>
    Private intBigLot As Long
    ''' <summary>
    ''' BoardLot starts at zero. With DisplayVolume off, a SET symbol without a board lot therefore
    ''' shows every scaled volume as "0".
    ''' </summary>
    Private intBoardLot As Long

    ''' <summary>
    ''' PO defaults to "0.00". For TFEX that text is written unchanged, because a zero PO is not
    ''' formatted.
    ''' </summary>
    Private strPO As String = "0.00"
    Private strSecnum As String = ""
    ''' <summary>
    ''' CommID starts at 1.
    ''' </summary>
    Private intCommID As Integer = 1
    Private bIsOpenStatus As Boolean = False
    Private dblTotalVol As Double
    Private dblPBidVol As Double = 50
    Private dblPOffVol As Double = 50

    Private dblOpen0 As Double = 0.0
    Private dblOpen1 As Double = 0.0
    Private dblOpen2 As Double = 0.0

    ''' <summary>
    ''' POVol is an Integer, so multiplying it by the Long BoardLot gives a Long.
    ''' </summary>
    Private intPOVol As Integer
    Private intBlockTrade As Integer
    Private dblINAV As Double
    Private dblBasePrice As Double
    Private strInstrumentClassId As String = ""
    Private strMarketCodeId As String = ""
    Private bReceivedOrderBookStateFromSC As Boolean = False
    Private strStatusTfex As String = ""
    Private dblLastStkPrice As Double
    Private dblConversionRatio As Double
    Private dblExcercisePrice As Double
    Private dblIPO As Double
    Private strPOTime As String
    Private strUnderLyingSymbol As String = "SET50"
    Private bIsWarrant As Boolean
    Private bIsShare As Boolean
    Private dblMultiplier As Double
    Private dblHigh52wk, dblLow52wk As Double
    ''' <summary>
    ''' An empty state code is still passed to GetMarketStatus when the market status text is shown.
    ''' </summary>
    Private strOrderBookStateCode As String = ""
    ''' <summary>
    ''' An empty value means the decimal format is not chosen yet. LoadTextMatrix clears it, and the
    ''' next format step fills it.
    ''' </summary>
    Public oFormatString As String = ""
#Region "Property Declaration for 3BBO"

    ''' <summary>
    ''' Last is text. Both paint methods call CDbl on it, and its digits after the period choose two
    ''' or four decimals.
    ''' </summary>
    Public Property Last() As String

        Get
            Return strLast
        End Get
        Set(ByVal value As String)
            strLast = value
        End Set
    End Property

    Public Property ExcForeign() As Double
        Get
            Return dblExcForeign
        End Get
        Set(ByVal value As Double)
            dblExcForeign = value
        End Set
    End Property
    Private dblExcForeign As Double

    ''' <summary>
    ''' Chg is text. IsNumeric decides only the underline, and CDbl converts it when it is
    ''' formatted.
    ''' </summary>
    Public Property Chg() As String
        Get
            Return strChg
        End Get
        Set(ByVal value As String)
            strChg = value
        End Set
    End Property

    ''' <summary>
    ''' PChg is text and follows the same conversion rules as Chg.
    ''' </summary>
    Public Property PChg() As String
        Get
            Return strPChg
        End Get
        Set(ByVal value As String)
            strPChg = value
        End Set
    End Property

    ''' <summary>
    ''' Bid volumes are Long and are multiplied by the Integer factor iVol when shown.
    ''' </summary>
    Public Property BidVol1() As Long
        Get
            Return intBidVol1
        End Get
        Set(ByVal value As Long)
            intBidVol1 = value
        End Set
    End Property

    Public Property BidVol2() As Long
        Get
            Return intBidVol2
        End Get
        Set(ByVal value As Long)
            intBidVol2 = value
        End Set
    End Property

    Public Property BidVol3() As Long
        Get
            Return intBidVol3
        End Get
        Set(ByVal value As Long)
            intBidVol3 = value
        End Set
    End Property


    Public Property OffVol1() As Long
        Get
            Return intOffVol1
        End Get
        Set(ByVal value As Long)
            intOffVol1 = value
        End Set
    End Property

    Public Property OffVol2() As Long
        Get
            Return intOffVol2
        End Get
        Set(ByVal value As Long)
            intOffVol2 = value
        End Set
    End Property

    Public Property OffVol3() As Long
        Get
            Return intOffVol3
        End Get
        Set(ByVal value As Long)
            intOffVol3 = value
        End Set
    End Property

    ''' <summary>
    ''' Bid1 is passed to CompareATOATC through ChkVal, and the result may be a price or text.
    ''' </summary>
    Public Property Bid1() As String
        Get
            Return strBid1
        End Get
        Set(ByVal value As String)
            strBid1 = value
        End Set
    End Property

    ''' <summary>
    ''' This String property stores into a Double. A non-numeric value therefore throws
    ''' InvalidCastException on set, and the getter returns the number as text in the current
    ''' culture.
    ''' </summary>
    Public Property Bid2() As String
        Get
            Return dblBid2
        End Get
        Set(ByVal value As String)
            dblBid2 = value
        End Set
    End Property

    ''' <summary>
    ''' Bid3 stores its text into a Double field in the same way as Bid2.
    ''' </summary>
    Public Property Bid3() As String
        Get
            Return dblBid3
        End Get
        Set(ByVal value As String)
            dblBid3 = value
        End Set
    End Property

    ''' <summary>
    ''' Off1 stores its text into a String field, so any text is kept as given.
    ''' </summary>
    Public Property Off1() As String
        Get
            Return dblOff1
        End Get
        Set(ByVal value As String)
            dblOff1 = value
        End Set
    End Property

    ''' <summary>
    ''' Off2 and Off3 store their text into Double fields in the same way as Bid2.
    ''' </summary>
    Public Property Off2() As String
        Get
            Return dblOff2
        End Get
        Set(ByVal value As String)
            dblOff2 = value
        End Set
    End Property

    Public Property Off3() As String
        Get
            Return dblOff3
        End Get
        Set(ByVal value As String)
            dblOff3 = value
        End Set
    End Property

    ''' <summary>
    ''' A zero average shows N/A in (4,1).
    ''' </summary>
    Public Property Avg() As Double
        Get
            Return dblAvg
        End Get
        Set(ByVal value As Double)
            dblAvg = value
        End Set
    End Property

    ''' <summary>
    ''' Premium is shown with three decimals only when it is non-empty and numeric. Otherwise (4,2)
    ''' shows N/A.
    ''' </summary>
    Public Property Premium() As String
        Get
            Return strPremium
        End Get
        Set(ByVal value As String)
            strPremium = value
        End Set
    End Property

    ''' <summary>
    ''' The flag text is shown and underlined unless it trims to empty.
    ''' </summary>
    Public Property Flag() As String
        Get
            Return strFlag
        End Get
        Set(ByVal value As String)
            strFlag = value
        End Set
    End Property

    ''' <summary>
    ''' OpenInt fills (4,2) for TFEX and must hold numeric text for CDbl.
    ''' </summary>
    Public Property OpenInt() As String
        Get
            Return strOpenInt
        End Get
        Set(ByVal value As String)
            strOpenInt = value
        End Set
    End Property

    ''' <summary>
    ''' PriorSettle is text. For TFEX, a missing or non-positive value turns the change cells into
    ''' N/A.
    ''' </summary>
    Public Property PriorSettle() As String
        Get
            Return strPriorSettle
        End Get
        Set(ByVal value As String)
            strPriorSettle = value
        End Set
    End Property

    ''' <summary>
    ''' Settle must hold numeric text, because both paint methods convert it with CDbl.
    ''' </summary>
    Public Property Settle() As String
        Get
            Return strSettle
        End Get
        Set(ByVal value As String)
            strSettle = value
        End Set
    End Property
    ''' <summary>
    ''' AccVol fills (8,7). It is multiplied by BoardLot only for SET with raw volumes hidden.
    ''' </summary>
    Public Property AccVol() As Long
        Get
            Return intAccVol
        End Get
        Set(ByVal value As Long)
            intAccVol = value
        End Set
    End Property
    Public Property LastTrade() As String
        Get
            Return strLastTrade
        End Get
        Set(ByVal value As String)
            strLastTrade = value
        End Set
    End Property
    ''' <summary>
    ''' Deals is an Integer and fills (8,2) for TFEX.
    ''' </summary>
    Public Property Deals() As Integer
        Get
            Return intDeals
        End Get
        Set(ByVal value As Integer)
            intDeals = value
        End Set
    End Property
    ''' <summary>
    ''' AtoCVol fills (8,1) for SET when the buy/sell breakdown is shown.
    ''' </summary>
    Public Property AtoCVol() As Long
        Get
            Return intAtoCVol
        End Get
        Set(ByVal value As Long)
            intAtoCVol = value
        End Set
    End Property
    ''' <summary>
    ''' PAtoCVol fills (8,2) for SET with two decimals when the buy/sell breakdown is shown.
    ''' </summary>
    Public Property PAtoCVol() As Double
        Get
            Return dblPAtoCVol
        End Get
        Set(ByVal value As Double)
            dblPAtoCVol = value
        End Set
    End Property
    Public Property BuyVol() As Long
        Get
            Return intBuyVol
        End Get
        Set(ByVal value As Long)
            intBuyVol = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer volume is multiplied by BoardLot into a Long when scaled.
    ''' </summary>
    Public Property POVol() As Integer
        Get
            Return intPOVol
        End Get
        Set(ByVal value As Integer)
            intPOVol = value
        End Set
    End Property
    ''' <summary>
    ''' PBuyVol and PSellVol are percentages shown with two decimals and are never multiplied by
    ''' BoardLot.
    ''' </summary>
    Public Property PBuyVol() As Double
        Get
            Return dblPBuyVol
        End Get
        Set(ByVal value As Double)
            dblPBuyVol = value
        End Set
    End Property
    Public Property SellVol() As Long
        Get
            Return intSellVol
        End Get
        Set(ByVal value As Long)
            intSellVol = value
        End Set
    End Property
    Public Property PSellVol() As Double
        Get
            Return dblPSellVol
        End Get
        Set(ByVal value As Double)
            dblPSellVol = value
        End Set
    End Property
    ''' <summary>
    ''' A Long value is shown whole for SET and divided by 1000 for TFEX.
    ''' </summary>
    Public Property AccVal() As Long
        Get
            Return dblAccVal
        End Get
        Set(ByVal value As Long)
            dblAccVal = value
        End Set
    End Property
    Public Property Time() As String
        Get
            ' An empty time reads as "-", so the time cell is never blank.
            If Me.strTime = "" Then
                Return "-"
            Else
                Return strTime
            End If
        End Get
        Set(ByVal value As String)
            Me.strTime = value
        End Set
    End Property

    ''' <summary>
    ''' A zero ceiling shows N/A. A price equal to the ceiling takes the ceiling colour.
    ''' </summary>
    Public Property Ceiling() As Double
        Get
            Return dblCeiling
        End Get
        Set(ByVal value As Double)
            dblCeiling = value
        End Set
    End Property
    ''' <summary>
    ''' A zero floor shows N/A. A price equal to the floor takes the floor colour.
    ''' </summary>
    Public Property Floor() As Double
        Get
            Return dblFloor
        End Get
        Set(ByVal value As Double)
            dblFloor = value
        End Set
    End Property
    ''' <summary>
    ''' Prev is the SET reference price for the movement colours. When both Prev and IPO are zero,
    ''' the colour is no change.
    ''' </summary>
    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(ByVal value As Double)
            dblPrev = value
        End Set
    End Property
    ''' <summary>
    ''' Open fills (10,5) only for TFEX. For SET, that cell comes from Open0, Open1 or Open2.
    ''' </summary>
    Public Property Open() As Double
        Get
            Return dblOpen
        End Get
        Set(ByVal value As Double)
            dblOpen = value
        End Set
    End Property

    Public Property OpenVol0() As Double
        Get
            Return dblOpenVol0
        End Get
        Set(ByVal value As Double)
            dblOpenVol0 = value
        End Set
    End Property
    Public Property OpenVol1() As Double
        Get
            Return dblOpenVol1
        End Get
        Set(ByVal value As Double)
            dblOpenVol1 = value
        End Set
    End Property
    Public Property OpenVol2() As Double
        Get
            Return dblOpenVol2
        End Get
        Set(ByVal value As Double)
            dblOpenVol2 = value
        End Set
    End Property
    Public Property High() As Double
        Get
            Return dblHigh
        End Get
        Set(ByVal value As Double)
            dblHigh = value
        End Set
    End Property
    Public Property Low() As Double
        Get
            Return dblLow
        End Get
        Set(ByVal value As Double)
            dblLow = value
        End Set
    End Property
    ''' <summary>
    ''' BigLot is shown only when it is positive, and it is multiplied by BoardLot when raw volumes
    ''' are hidden.
    ''' </summary>
    Public Property BigLot() As Long
        Get
            Return intBigLot
        End Get
        Set(ByVal value As Long)
            intBigLot = value
        End Set
    End Property
    ''' <summary>
    ''' BoardLot is the factor applied to SET volumes when DisplayVolume is off. It must fit in an
    ''' Integer where it is assigned to iVol.
    ''' </summary>
    Public Property BoardLot() As Long
        Get
            Return intBoardLot
        End Get
        Set(ByVal value As Long)
            intBoardLot = value
        End Set
    End Property
    ''' <summary>
    ''' PO is text, so a non-numeric value is shown as given instead of being formatted.
    ''' </summary>
    Public Property PO() As String
        Get
            Return strPO
        End Get
        Set(ByVal value As String)
            strPO = value
        End Set
    End Property
    Public Property Secnum() As String
        Get
            Return strSecnum
        End Get
        Set(ByVal value As String)
            strSecnum = value
        End Set
    End Property
    Public Property CommID() As Integer
        Get
            Return intCommID
        End Get
        Set(ByVal value As Integer)
            intCommID = value
        End Set
    End Property
    Public Property ConversionExchangeRatio() As String
        Get
            Return strConversionExchangeRatio
        End Get
        Set(ByVal value As String)
            strConversionExchangeRatio = value
        End Set
    End Property
    Public Property UnderlyingDescription() As String
        Get
            Return strUnderlyingDescription
        End Get
        Set(ByVal value As String)
            strUnderlyingDescription = value
        End Set
    End Property
    Public Property UnderlyingExchange() As String
        Get
            Return strUnderlyingExchange
        End Get
        Set(ByVal value As String)
            strUnderlyingExchange = value
        End Set
    End Property
    Public Property UrlOfSecurity() As String
        Get
            Return strUrlOfSecurity
        End Get
        Set(ByVal value As String)
            strUrlOfSecurity = value
        End Set
    End Property
    ''' <summary>
    ''' IsOpenStatus selects which opening price SetDisplayOpenPrice places in the main grid at
    ''' (9,5) and (10,5).
    ''' </summary>
    Public Property IsOpenStatus() As Boolean
        Get
            Return bIsOpenStatus
        End Get
        Set(ByVal value As Boolean)
            bIsOpenStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Open0 is shown only for symbols in oListOfSymbolDRx.
    ''' </summary>
    Public Property Open0() As Double
        Get
            Return dblOpen0
        End Get
        Set(ByVal value As Double)
            dblOpen0 = value
        End Set
    End Property
    Public Property Open1() As Double
        Get
            Return dblOpen1
        End Get
        Set(ByVal value As Double)
            dblOpen1 = value
        End Set
    End Property
    ''' <summary>
    ''' Open2 is shown only for symbols outside oListOfSymbolDRx.
    ''' </summary>
    Public Property Open2() As Double
        Get
            Return dblOpen2
        End Get
        Set(ByVal value As Double)
            dblOpen2 = value
        End Set
    End Property
    Public Property ReceivedOrderBookStateFromSC() As Boolean
        Get
            Return bReceivedOrderBookStateFromSC
        End Get
        Set(ByVal value As Boolean)
            bReceivedOrderBookStateFromSC = value
        End Set
    End Property
    Public Property StatusTfex() As String
        Get
            Return strStatusTfex
        End Get
        Set(ByVal value As String)
            strStatusTfex = value
        End Set
    End Property
#End Region
End Class
