' Fills one row of the oGridList grid on a wcPriceSETAdvance control with this clsSymbol's data:
' foreground colours, text and underline flags, all addressed by this object's Row. The control
' supplies the permission flags, the display switches, the colour properties and the helpers
' CompareDisplayWording and GetCompareColor. The symbol supplies every price, volume and
' attribute. Two derived values are worked out once near the top: the volume multiplier vol and
' the baseline price refPrice. Every volume cell and price cell below reuses them. Bid1 and Off1
' are rewritten in place before anything reads them, and the final underline pass reads back text
' written into the grid earlier, so the steps rely on running in the order written.
Imports TorneRel.Windows.Forms.PriceSETAdvance.mdlFunctions

Partial Public Class clsSymbol

    ''' <summary>
    ''' Writes the text, colours and underlines of this symbol's row in the grid of wcPriceSet.
    ''' Colours are set first and text second; bid and offer underlines are decided last from the
    ''' written text. A row with no symbol, or outside the user's permissions, has every cell's text
    ''' cleared instead.
    ''' </summary>
    Sub RefreshTextData(ByVal wcPriceSet As wcPriceSETAdvance)
        ' An empty Symbol skips straight to blanking the row.
        If Symbol <> "" Then
            ' A symbol is refreshed only when it is in the SET list with SET permission, or in the
            ' TFEX list with TFEX permission. A symbol in neither list is blanked even if the user
            ' holds both permissions.
            If (arrIsSETSymbols.Contains(Symbol) AndAlso wcPriceSet.IsPermissionSET) OrElse
                (arrIsTFEXSymbols.Contains(Symbol) AndAlso wcPriceSet.IsPermissionTFEX) Then

                ' vol is the multiplier applied to every volume-style cell. It stays 1 unless
                ' BoardLot is numeric and DisplayVolume is off; then volumes are shown times the
                ' board lot. For example, BuyVol 12 with BoardLot 100 shows "1,200". Percentages,
                ' values and prices are never scaled.
                Dim vol As Double = 1
                ' The IsNumeric guard protects the CDbl below: a BoardLot that is not numeric text
                ' leaves vol at 1 instead of raising a conversion error. A numeric BoardLot of 0
                ' with DisplayVolume off gives vol 0, and every scaled volume cell then shows "0".
                If Microsoft.VisualBasic.IsNumeric(BoardLot) Then
                    ' When DisplayVolume is on, volumes are shown as stored and the board lot is
                    ' ignored, even when it is numeric.
                    If Not wcPriceSet.DisplayVolume Then
                        ' The board lot becomes the multiplier for BuyVol, SellVol, AtoCVol,
                        ' AccVol, POVolume, BigLot, Turnover_W and every bid and offer depth
                        ' volume written later. Percentage and value cells do not use it.
                        vol = CDbl(BoardLot)
                    End If
                End If
                ' Bid1 and Off1 are replaced here by the result of CompareDisplayWording before
                ' any colour or text step reads them. Every later test sees the converted value,
                ' not the raw price. That value may no longer be numeric, which is why the
                ' underline checks at the end guard with IsNumeric before comparing. Keep this
                ' step ahead of the colour block and the text writes at the c_Bid and c_Off cells.
                Bid1 = wcPriceSet.CompareDisplayWording(ChkVal(Bid1), BidVol1, SymbolType, InstrumentClassId, MarketCodeId)
                ' Off1 is converted with OffVol1 and the same symbol attributes. From here on, the
                ' colour, text and underline of c_Off all read this result.
                Off1 = wcPriceSet.CompareDisplayWording(ChkVal(Off1), OffVol1, SymbolType, InstrumentClassId, MarketCodeId)
                ' Inside this block, every member that starts with a dot belongs to wcPriceSet:
                ' the grid, the colour properties, GetCompareColor and the display switches. Names
                ' without a dot, such as Last, Prev, Row and the c_ column names, are used as they
                ' stand.
                With wcPriceSet
                    ' The reference price is Prev for SET/mai symbols and PriorSettle for TFEX
                    ' symbols. It stays 0 for any other SymbolType, and then every price cell
                    ' falls through to the IPO comparison or the no-change colour.
                    Dim refPrice As Double = 0
                    ' SymbolType picks which stored price acts as the baseline for the directional
                    ' colours of the trade and depth prices. For example, a TFEX row with
                    ' PriorSettle 850 and Last 860 is coloured by GetCompareColor(850, 860),
                    ' whatever Prev holds.
                    If SymbolType = enumSymbolType.SetMai Then
                        ' Prev is the SET/mai baseline. Prev is also read on its own for the Prev
                        ' text cell and for both 52-week colours, whatever refPrice is.
                        refPrice = Prev
                    ElseIf SymbolType = enumSymbolType.Tfex Then
                        ' PriorSettle is the TFEX baseline. The change text step later tests
                        ' PriorSettle directly, and the Settle colour compares Settle against this
                        ' refPrice.
                        refPrice = PriorSettle
                    End If

                    ' ---------------------------------------------- Display Last Price ----------------------------------
                    If ChkVal(Last) = 0 OrElse
                      (SymbolType = enumSymbolType.SetMai AndAlso ChkVal(refPrice) = 0 AndAlso IPO = 0) Then
                        ' A zero last price, or a SET/mai symbol with neither a reference price
                        ' nor an IPO price, shows the no-change colour on both the symbol and the
                        ' price cell.
                        .oGridList.ForeColorMatrix(Row, c_Symbol) = .NoChgColor
                        ' Each branch of this chain sets the symbol cell and the price cell
                        ' together, so the symbol name always carries the same colour as the last
                        ' price.
                        .oGridList.ForeColorMatrix(Row, c_Price) = .NoChgColor
                    ElseIf ChkVal(Last) = CDbl(ChkVal(Ceiling)) Then
                        ' Ceiling and floor are tested before the reference comparison, so a price
                        ' sitting at a limit always shows the limit colour, even though it is also
                        ' above or below the reference. The same order is used for Open, High,
                        ' Low, the bid and offer levels, Avg, P.O and the 52-week cells.
                        .oGridList.ForeColorMatrix(Row, c_Symbol) = .CeilingColor
                        ' Example: Prev 10, Ceiling 13 and Last 13 take this branch and never
                        ' reach GetCompareColor. The cell shows CeilingColor rather than the
                        ' result of comparing 13 with 10.
                        .oGridList.ForeColorMatrix(Row, c_Price) = .CeilingColor
                    ElseIf ChkVal(Last) = CDbl(ChkVal(Floor)) Then
                        ' The floor test comes after the ceiling test. If Ceiling and Floor held
                        ' the same value, a price at that value would get CeilingColor.
                        .oGridList.ForeColorMatrix(Row, c_Symbol) = .FloorColor
                        .oGridList.ForeColorMatrix(Row, c_Price) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        ' GetCompareColor takes the reference first and the value second. Swapping
                        ' the arguments would invert up and down colouring.
                        .oGridList.ForeColorMatrix(Row, c_Symbol) = .GetCompareColor(refPrice, Last)
                        ' This branch runs only when Last is non-zero, not at either limit, and
                        ' refPrice is non-zero. Both cells receive the result of the same
                        ' comparison.
                        .oGridList.ForeColorMatrix(Row, c_Price) = .GetCompareColor(refPrice, Last)
                    ElseIf IPO <> 0 Then
                        ' The IPO price is the fallback reference only when refPrice is zero. For
                        ' TFEX and other types this branch is reached whenever refPrice is zero,
                        ' since the no-reference test above applies to SET/mai only.
                        .oGridList.ForeColorMatrix(Row, c_Symbol) = .GetCompareColor(IPO, Last)
                        ' Example: a TFEX row with PriorSettle 0, IPO 5 and Last 6 passes the zero
                        ' and limit tests, skips the refPrice branch and is compared with 5.
                        .oGridList.ForeColorMatrix(Row, c_Price) = .GetCompareColor(IPO, Last)
                    Else
                        ' Only a row with a non-zero Last, no limit match, zero refPrice and zero
                        ' IPO gets here. For SET/mai rows that combination is already caught by
                        ' the first test, so this branch serves the other symbol types.
                        .oGridList.ForeColorMatrix(Row, c_Symbol) = .NoChgColor
                        .oGridList.ForeColorMatrix(Row, c_Price) = .NoChgColor
                    End If

                    ' ---------------------------------------------- Display Change + %Change ------------------------------------
                    If ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai Then
                        ' The change cells follow the same no-reference rule as the price: a
                        ' SET/mai symbol with neither reference nor IPO price gets the no-change
                        ' colour.
                        .oGridList.ForeColorMatrix(Row, c_pchg) = .NoChgColor
                        ' The IPO price only decides here whether a baseline exists. Chg and
                        ' PerChg are never compared with it.
                        .oGridList.ForeColorMatrix(Row, c_Perchg) = .NoChgColor
                    Else
                        ' IsNumeric is applied to Chg itself, not through ChkVal. A non-numeric
                        ' Chg leaves both change cells in the no-change colour, whatever PerChg
                        ' holds.
                        If IsNumeric(Chg) Then
                            ' Change and percent change are coloured by sign against zero. Only
                            ' Chg is tested for being numeric; PerChg is coloured whenever Chg
                            ' passes.
                            .oGridList.ForeColorMatrix(Row, c_pchg) = .GetCompareColor(0, Chg)
                            ' Example: Chg -0.25 is passed as GetCompareColor(0, -0.25). The fixed
                            ' reference 0 means the sign alone decides the colour, independent of
                            ' refPrice and IPO.
                            .oGridList.ForeColorMatrix(Row, c_Perchg) = .GetCompareColor(0, PerChg)
                        Else
                            ' A non-numeric Chg, such as an "N/A" text, keeps both change cells
                            ' neutral rather than passing text to GetCompareColor.
                            .oGridList.ForeColorMatrix(Row, c_pchg) = .NoChgColor
                            .oGridList.ForeColorMatrix(Row, c_Perchg) = .NoChgColor
                        End If
                    End If

                    ' These cells take fixed colours that do not depend on the price.
                    .oGridList.ForeColorMatrix(Row, c_Count) = .NormalColor
                    ' ---------------------------------------------- Display Prev ----------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Prev) = .PrevColor

                    ' ---------------------------------------------- Display Open ----------------------------------
                    If ChkVal(Open) = 0 OrElse
                      (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        ' Open, High, Low and Avg use the same order of tests as the last price:
                        ' zero or no reference, ceiling, floor, reference, IPO, no change.
                        .oGridList.ForeColorMatrix(Row, c_Open) = .NoChgColor
                    ElseIf ChkVal(Open) = CDbl(ChkVal(Ceiling)) Then
                        ' Example: Ceiling 13 and Open 13 give CeilingColor even when refPrice is
                        ' 10 and Open sits well above it.
                        .oGridList.ForeColorMatrix(Row, c_Open) = .CeilingColor
                    ElseIf ChkVal(Open) = CDbl(ChkVal(Floor)) Then
                        .oGridList.ForeColorMatrix(Row, c_Open) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        ' Open is compared with the same refPrice as Last, so the opening price is
                        ' judged against the prior baseline, not against the last trade.
                        .oGridList.ForeColorMatrix(Row, c_Open) = .GetCompareColor(refPrice, Open)
                    ElseIf IPO <> 0 Then
                        ' This branch runs when refPrice is zero: an open with no prior baseline
                        ' but an IPO price is coloured against the IPO price.
                        .oGridList.ForeColorMatrix(Row, c_Open) = .GetCompareColor(IPO, Open)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Open) = .NoChgColor
                    End If

                    ' ---------------------------------------------- Display High ----------------------------------
                    If ChkVal(High) = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        ' A High of zero is neutral and skips the limit tests. A Ceiling or Floor
                        ' of zero can therefore never match a non-zero High in the tests below.
                        .oGridList.ForeColorMatrix(Row, c_High) = .NoChgColor
                    ElseIf ChkVal(High) = CDbl(ChkVal(Ceiling)) Then
                        .oGridList.ForeColorMatrix(Row, c_High) = .CeilingColor
                    ElseIf ChkVal(High) = CDbl(ChkVal(Floor)) Then
                        .oGridList.ForeColorMatrix(Row, c_High) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        ' Example: refPrice 10 and High 11 give GetCompareColor(10, 11). High is
                        ' not compared with Open or Last.
                        .oGridList.ForeColorMatrix(Row, c_High) = .GetCompareColor(refPrice, High)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_High) = .GetCompareColor(IPO, High)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_High) = .NoChgColor
                    End If

                    ' ---------------------------------------------- Display Low ----------------------------------
                    If ChkVal(Low) = 0 OrElse
                      (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        ' Low follows the same chain as High. A Low of zero stays neutral even
                        ' when the other prices are coloured.
                        .oGridList.ForeColorMatrix(Row, c_Low) = .NoChgColor
                    ElseIf ChkVal(Low) = CDbl(ChkVal(Ceiling)) Then
                        .oGridList.ForeColorMatrix(Row, c_Low) = .CeilingColor
                    ElseIf ChkVal(Low) = CDbl(ChkVal(Floor)) Then
                        .oGridList.ForeColorMatrix(Row, c_Low) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        ' Example: refPrice 10 and Low 9.5 give GetCompareColor(10, 9.5), the same
                        ' call shape used for Last, Open and High.
                        .oGridList.ForeColorMatrix(Row, c_Low) = .GetCompareColor(refPrice, Low)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Low) = .GetCompareColor(IPO, Low)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Low) = .NoChgColor
                    End If

                    ' ---------------------------------------------- Display Volume --------------------------------------
                    .oGridList.ForeColorMatrix(Row, c_povolume) = .VolumeColor
                    ' The c_povolume and c_Volume cells take VolumeColor whatever their values.
                    ' Their text is written later, and both are scaled by vol.
                    .oGridList.ForeColorMatrix(Row, c_Volume) = .VolumeColor


                    ' ---------------------------------------------- Display Value ---------------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Value) = .ValueColor
                    ' ---------------------------------------------- Display Time ----------------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Time) = .DateTimeColor

                    '------------------ Market Value + Impact Cost + Buy/Sell Volume ----------------
                    .oGridList.ForeColorMatrix(Row, c_PerMarketValue) = .ValueColor
                    ' Impact cost shares ValueColor with the market-value percentage. Both texts
                    ' are written later with four decimals.
                    .oGridList.ForeColorMatrix(Row, c_ImpactCost) = .ValueColor
                    ' The buy and sell volumes and their percentages are coloured by side,
                    ' BuyColor or SellColor, never by price direction.
                    .oGridList.ForeColorMatrix(Row, c_Buy_Volume) = .BuyColor
                    .oGridList.ForeColorMatrix(Row, c_Sell_Volume) = .SellColor
                    .oGridList.ForeColorMatrix(Row, c_perBuy_Volume) = .BuyColor
                    .oGridList.ForeColorMatrix(Row, c_perSell_Volume) = .SellColor

                    'Bid Price - Volume
                    If ChkVal(Bid1) = 0 OrElse ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai Then
                        ' Without parentheses this still reads as Bid1 = 0 OrElse (the
                        ' no-reference test), because AndAlso binds tighter than OrElse in Visual
                        ' Basic. It therefore behaves the same as the bracketed form used for the
                        ' other levels.
                        .oGridList.ForeColorMatrix(Row, c_Bid) = .NoChgColor
                    ElseIf ChkVal(Bid1) = CDbl(ChkVal(Ceiling)) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid) = .CeilingColor
                    ElseIf ChkVal(Bid1) = CDbl(ChkVal(Floor)) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        ' The first bid is compared with the same refPrice as Last, so the bid and
                        ' the last price are judged against one baseline.
                        .oGridList.ForeColorMatrix(Row, c_Bid) = .GetCompareColor(refPrice, Bid1)
                    ElseIf IPO <> 0 Then
                        ' This branch runs when refPrice is zero and IPO is non-zero. For SET/mai
                        ' rows that needs an IPO price. For other types it is the only directional
                        ' test left.
                        .oGridList.ForeColorMatrix(Row, c_Bid) = .GetCompareColor(IPO, Bid1)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Bid) = .NoChgColor
                    End If

                    ' Levels 2 to 10 compare the field itself, without ChkVal, against ChkVal of
                    ' the limits. Unparenthesised, the condition groups as Bid2 = 0 OrElse (the
                    ' no-reference test).
                    If Bid2 = 0 OrElse ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai Then
                        ' A level whose price is 0 is neutral and never reaches the limit or
                        ' reference tests.
                        .oGridList.ForeColorMatrix(Row, c_bid2) = .NoChgColor
                    ElseIf Bid2 = ChkVal(Ceiling) Then
                        ' Example: Ceiling 13 and Bid2 13 give CeilingColor. Bid2 has no CDbl, so
                        ' Visual Basic converts the operands for this comparison itself.
                        .oGridList.ForeColorMatrix(Row, c_bid2) = .CeilingColor
                    ElseIf Bid2 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_bid2) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        ' Depth levels use the same refPrice as the last price, so level 2 and
                        ' level 10 are judged against one baseline, not against each other.
                        .oGridList.ForeColorMatrix(Row, c_bid2) = .GetCompareColor(refPrice, Bid2)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_bid2) = .GetCompareColor(IPO, Bid2)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_bid2) = .NoChgColor
                    End If

                    ' Levels 3 to 10 repeat the level-2 rule on their own field and column.
                    ' Changing the rule for one level means editing each block separately.
                    If Bid3 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_bid3) = .NoChgColor
                    ElseIf Bid3 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_bid3) = .CeilingColor
                    ElseIf Bid3 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_bid3) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_bid3) = .GetCompareColor(refPrice, Bid3)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_bid3) = .GetCompareColor(IPO, Bid3)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_bid3) = .NoChgColor
                    End If

                    '---- Bid Price - Volume 4-7-----------------
                    If Bid4 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        ' From level 4 on, the bid colours are set for every symbol type, even
                        ' though levels 6 to 10 later show "N/A" text on non-SET/mai rows.
                        .oGridList.ForeColorMatrix(Row, c_Bid4) = .NoChgColor
                    ElseIf Bid4 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid4) = .CeilingColor
                    ElseIf Bid4 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid4) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid4) = .GetCompareColor(refPrice, Bid4)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid4) = .GetCompareColor(IPO, Bid4)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Bid4) = .NoChgColor
                    End If

                    If Bid5 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid5) = .NoChgColor
                    ElseIf Bid5 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid5) = .CeilingColor
                    ElseIf Bid5 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid5) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid5) = .GetCompareColor(refPrice, Bid5)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid5) = .GetCompareColor(IPO, Bid5)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Bid5) = .NoChgColor
                    End If

                    ' Example: a TFEX row with PriorSettle 850 and Bid6 845 still gets
                    ' GetCompareColor(850, 845) here, applied to a cell whose text becomes "N/A".
                    If Bid6 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid6) = .NoChgColor
                    ElseIf Bid6 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid6) = .CeilingColor
                    ElseIf Bid6 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid6) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid6) = .GetCompareColor(refPrice, Bid6)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid6) = .GetCompareColor(IPO, Bid6)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Bid6) = .NoChgColor
                    End If

                    If Bid7 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid7) = .NoChgColor
                    ElseIf Bid7 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid7) = .CeilingColor
                    ElseIf Bid7 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid7) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid7) = .GetCompareColor(refPrice, Bid7)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid7) = .GetCompareColor(IPO, Bid7)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Bid7) = .NoChgColor
                    End If

                    If Bid8 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid8) = .NoChgColor
                    ElseIf Bid8 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid8) = .CeilingColor
                    ElseIf Bid8 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid8) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid8) = .GetCompareColor(refPrice, Bid8)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid8) = .GetCompareColor(IPO, Bid8)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Bid8) = .NoChgColor
                    End If

                    If Bid9 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid9) = .NoChgColor
                    ElseIf Bid9 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid9) = .CeilingColor
                    ElseIf Bid9 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid9) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid9) = .GetCompareColor(refPrice, Bid9)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid9) = .GetCompareColor(IPO, Bid9)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Bid9) = .NoChgColor
                    End If

                    ' Level 10 is the last bid level with a colour rule. The bid volume cells
                    ' below take no direction-based colour.
                    If Bid10 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid10) = .NoChgColor
                    ElseIf Bid10 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid10) = .CeilingColor
                    ElseIf Bid10 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_Bid10) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid10) = .GetCompareColor(refPrice, Bid10)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Bid10) = .GetCompareColor(IPO, Bid10)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Bid10) = .NoChgColor
                    End If

                    ' Depth volumes take one fixed colour; only the prices are coloured by
                    ' direction.
                    .oGridList.ForeColorMatrix(Row, c_Bid1_Volume) = .VolumeColor
                    ' Volumes 2 to 10 get the same VolumeColor as level 1. Their text is scaled by
                    ' vol later, and levels 6 to 10 show "N/A" for non-SET/mai types.
                    .oGridList.ForeColorMatrix(Row, c_Bid2_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_Bid3_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_bid4_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_bid5_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_bid6_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_bid7_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_bid8_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_bid9_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_bid10_Volume) = .VolumeColor
                    ' ---------------------------------------------- Display Offer Price - Volume -------------------------------
                    If ChkVal(Off1) = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        ' The first offer starts from the converted Off1. A zero result, as judged
                        ' by ChkVal, or a SET/mai row with no baseline leaves it neutral.
                        .oGridList.ForeColorMatrix(Row, c_Off) = .NoChgColor
                    ElseIf ChkVal(Off1) = CDbl(ChkVal(Ceiling)) Then
                        .oGridList.ForeColorMatrix(Row, c_Off) = .CeilingColor
                    ElseIf ChkVal(Off1) = CDbl(ChkVal(Floor)) Then
                        .oGridList.ForeColorMatrix(Row, c_Off) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        ' Example: refPrice 10 and Off1 10.1 give GetCompareColor(10, 10.1), the
                        ' same reference order as the bid side.
                        .oGridList.ForeColorMatrix(Row, c_Off) = .GetCompareColor(refPrice, Off1)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Off) = .GetCompareColor(IPO, Off1)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Off) = .NoChgColor
                    End If

                    ' Offer levels 2 to 10 mirror bid levels 2 to 10: the field is compared
                    ' directly, zero is neutral, and the limits are tested before refPrice and
                    ' IPO.
                    If Off2 = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_off2) = .NoChgColor
                    ElseIf Off2 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off2) = .CeilingColor
                    ElseIf Off2 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off2) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off2) = .GetCompareColor(refPrice, Off2)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off2) = .GetCompareColor(IPO, Off2)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off2) = .NoChgColor
                    End If

                    If Off3 = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_off3) = .NoChgColor
                    ElseIf Off3 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off3) = .CeilingColor
                    ElseIf Off3 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off3) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off3) = .GetCompareColor(refPrice, Off3)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off3) = .GetCompareColor(IPO, Off3)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off3) = .NoChgColor
                    End If

                    ' Same grouping as the other unparenthesised tests: Off4 = 0 OrElse (the
                    ' no-reference test).
                    If Off4 = 0 OrElse
                                      ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai Then
                        ' The colour is set for the fourth offer level on every symbol type. Its
                        ' text is written as a number for every type as well.
                        .oGridList.ForeColorMatrix(Row, c_off4) = .NoChgColor
                    ElseIf Off4 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off4) = .CeilingColor
                    ElseIf Off4 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off4) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off4) = .GetCompareColor(refPrice, Off4)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off4) = .GetCompareColor(IPO, Off4)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off4) = .NoChgColor
                    End If


                    If Off5 = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_off5) = .NoChgColor
                    ElseIf Off5 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off5) = .CeilingColor
                    ElseIf Off5 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off5) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off5) = .GetCompareColor(refPrice, Off5)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off5) = .GetCompareColor(IPO, Off5)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off5) = .NoChgColor
                    End If

                    ' Offer levels 6 to 10 are coloured for every type, but only SET/mai rows
                    ' later show numbers in them.
                    If Off6 = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_off6) = .NoChgColor
                    ElseIf Off6 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off6) = .CeilingColor
                    ElseIf Off6 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off6) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off6) = .GetCompareColor(refPrice, Off6)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off6) = .GetCompareColor(IPO, Off6)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off6) = .NoChgColor
                    End If

                    If Off7 = 0 OrElse
                     (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_off7) = .NoChgColor
                    ElseIf Off7 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off7) = .CeilingColor
                    ElseIf Off7 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off7) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off7) = .GetCompareColor(refPrice, Off7)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off7) = .GetCompareColor(IPO, Off7)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off7) = .NoChgColor
                    End If

                    If Off8 = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_off8) = .NoChgColor
                    ElseIf Off8 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off8) = .CeilingColor
                    ElseIf Off8 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off8) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off8) = .GetCompareColor(refPrice, Off8)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off8) = .GetCompareColor(IPO, Off8)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off8) = .NoChgColor
                    End If
                    If Off9 = 0 OrElse (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_off9) = .NoChgColor
                    ElseIf Off9 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off9) = .CeilingColor
                    ElseIf Off9 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off9) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off9) = .GetCompareColor(refPrice, Off9)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off9) = .GetCompareColor(IPO, Off9)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off9) = .NoChgColor
                    End If
                    ' Offer level 10 closes the per-level colour rules. Its underline is decided
                    ' at the end, from the text written later.
                    If Off10 = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        .oGridList.ForeColorMatrix(Row, c_off10) = .NoChgColor
                    ElseIf Off10 = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_off10) = .CeilingColor
                    ElseIf Off10 = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_off10) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off10) = .GetCompareColor(refPrice, Off10)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_off10) = .GetCompareColor(IPO, Off10)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_off10) = .NoChgColor
                    End If

                    ' ---------------------------------------------- Display Offer Volume -------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Off1_Volume) = .VolumeColor
                    ' Offer volume colours match the bid side, so both depth sides read alike
                    ' whatever the prices do.
                    .oGridList.ForeColorMatrix(Row, c_Off2_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_Off3_Volume) = .VolumeColor

                    .oGridList.ForeColorMatrix(Row, c_off4_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_off5_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_off6_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_off7_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_off8_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_off9_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_off10_Volume) = .VolumeColor
                    ' ---------------------------------------------- Display AVG ------------------------------------
                    If ChkVal(Avg) = 0 OrElse
                          (ChkVal(refPrice) = 0 AndAlso IPO = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        ' The average price is coloured like a trade price. An average sitting at
                        ' the ceiling therefore shows CeilingColor, not a comparison colour.
                        .oGridList.ForeColorMatrix(Row, c_Avg) = .NoChgColor
                    ElseIf ChkVal(Avg) = CDbl(ChkVal(Ceiling)) Then
                        .oGridList.ForeColorMatrix(Row, c_Avg) = .CeilingColor
                    ElseIf ChkVal(Avg) = CDbl(ChkVal(Floor)) Then
                        .oGridList.ForeColorMatrix(Row, c_Avg) = .FloorColor
                    ElseIf ChkVal(refPrice) <> 0 Then
                        ' Example: refPrice 10 and Avg 10.2 give GetCompareColor(10, 10.2).
                        .oGridList.ForeColorMatrix(Row, c_Avg) = .GetCompareColor(refPrice, Avg)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_Avg) = .GetCompareColor(IPO, Avg)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Avg) = .NoChgColor
                    End If

                    ' ---------------------------------------------- Display P.O ------------------------------------
                    If IsNumeric(PO) = False OrElse ChkVal(PO) = 0 OrElse (BasePrice = 0 AndAlso SymbolType = enumSymbolType.SetMai) Then
                        ' P.O is blank-coloured when it is not numeric, is zero, or belongs to a
                        ' SET/mai symbol with BasePrice zero. It is compared with BasePrice, not
                        ' refPrice. The comparison branch is gated on Last being non-zero, so
                        ' before any trade the P.O cell stays no-change.
                        .oGridList.ForeColorMatrix(Row, c_po) = .NoChgColor
                    ElseIf ChkVal(PO) = CDbl(ChkVal(Ceiling)) Then
                        ' The P.O limit tests use ChkVal on both sides and CDbl on the limit, the
                        ' same way as the last price.
                        .oGridList.ForeColorMatrix(Row, c_po) = .CeilingColor
                    ElseIf ChkVal(PO) = CDbl(ChkVal(Floor)) Then
                        .oGridList.ForeColorMatrix(Row, c_po) = .FloorColor
                    ElseIf ChkVal(Last) <> 0 Then
                        ' Example: BasePrice 20, PO 21 and Last 20.5 give GetCompareColor(20, 21).
                        ' With Last 0, the same PO falls to the no-change branch below.
                        .oGridList.ForeColorMatrix(Row, c_po) = .GetCompareColor(BasePrice, PO)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_po) = .NoChgColor
                    End If
                    ' ---------------------------------------------- Display Premium + BoardLot ---------------------
                    .oGridList.ForeColorMatrix(Row, c_po_Volume) = .PremiumColor
                    ' The board-lot cell takes VolumeColor. Its text is the board lot with two
                    ' decimals and does not depend on DisplayVolume.
                    .oGridList.ForeColorMatrix(Row, c_BoardLot) = .VolumeColor
                    ' ---------------------------------------------- Display Ceiling --------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Ceiling) = .CeilingColor
                    ' ---------------------------------------------- Display Floor ----------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Floor) = .FloorColor
                    ' ---------------------------------------------- Display Flag -----------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Flag) = .NormalColor
                    ' ---------------------------------------------- Display 52wk High ------------------------------
                    If High52wk = 0 OrElse ChkVal(Prev) = 0 AndAlso IPO = 0 Then
                        ' The 52-week cells always use Prev as the reference, whatever the
                        ' SymbolType. The no-reference test here carries no SymbolType condition,
                        ' so it applies to TFEX rows as well. Unparenthesised, it reads as
                        ' High52wk = 0 OrElse (Prev zero AndAlso IPO zero).
                        .oGridList.ForeColorMatrix(Row, c_52High) = .NoChgColor
                    ElseIf High52wk = ChkVal(Ceiling) Then
                        ' The 52-week high is tested against today's limits, so a 52-week high
                        ' equal to today's ceiling shows CeilingColor.
                        .oGridList.ForeColorMatrix(Row, c_52High) = .CeilingColor
                    ElseIf High52wk = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_52High) = .FloorColor
                    ElseIf ChkVal(Prev) <> 0 Then
                        ' Example: Prev 10 and High52wk 15 give GetCompareColor(10, 15). This
                        ' holds for TFEX rows as well, since refPrice is not used here.
                        .oGridList.ForeColorMatrix(Row, c_52High) = .GetCompareColor(Prev, High52wk)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_52High) = .GetCompareColor(IPO, High52wk)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_52High) = .NoChgColor
                    End If
                    ' ---------------------------------------------- Display 52wk Low -------------------------------
                    If Low52wk = 0 OrElse ChkVal(Prev) = 0 AndAlso IPO = 0 Then
                        ' A 52-week low of zero stays neutral. Any other value goes on to the same
                        ' limit, Prev and IPO tests as the 52-week high.
                        .oGridList.ForeColorMatrix(Row, c_52Low) = .NoChgColor
                    ElseIf Low52wk = ChkVal(Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, c_52Low) = .CeilingColor
                    ElseIf Low52wk = ChkVal(Floor) Then
                        .oGridList.ForeColorMatrix(Row, c_52Low) = .FloorColor
                    ElseIf ChkVal(Prev) <> 0 Then
                        ' Example: Prev 10 and Low52wk 7 give GetCompareColor(10, 7).
                        .oGridList.ForeColorMatrix(Row, c_52Low) = .GetCompareColor(Prev, Low52wk)
                    ElseIf IPO <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_52Low) = .GetCompareColor(IPO, Low52wk)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_52Low) = .NoChgColor
                    End If

                    ' ---------------------------------------------- Display ATO + Big Lot --------------------------
                    .oGridList.ForeColorMatrix(Row, c_Ato_Volume) = .VolumeColor
                    ' These cells take fixed colours. Their text is written later, with the ATO
                    ' and big-lot volumes scaled by vol.
                    .oGridList.ForeColorMatrix(Row, c_perAto_Volume) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_BigLot) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_PerYield) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, c_MarketCap) = .VolumeColor
                    ' ---------------------------------------------- Display Industry -------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Industry) = .NormalColor
                    ' ---------------------------------------------- Display Sector ---------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Sector) = .NormalColor
                    ' ---------------------------------------------- Display Swing ----------------------------------
                    .oGridList.ForeColorMatrix(Row, c_Swing) = .GetCompareColor(0, Swing)
                    ' Swing and PerSwing are each compared with 0 on their own, so the two cells
                    ' can differ in colour when their signs differ.
                    .oGridList.ForeColorMatrix(Row, c_PerSwing) = .GetCompareColor(0, PerSwing)
                    ' ---------------------------------------------- Display PerCompare -----------------------------
                    .oGridList.ForeColorMatrix(Row, c_PerCompare) = .ValueColor
                    ' The ratio cells take one fixed ValueColor. Their text shows "N/A" on
                    ' non-SET/mai rows and for zero values.
                    .oGridList.ForeColorMatrix(Row, c_PE) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, c_PBV) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, c_EPS) = .ValueColor
                    ' ---------------------------------------------- Display Div
                    .oGridList.ForeColorMatrix(Row, c_Div) = .ValueColor
                    ' ---------------------------------------------- Display Fluct
                    .oGridList.ForeColorMatrix(Row, c_Fluct) = .AvgColor
                    ' ---------------------------------------------- Display Listed Share
                    .oGridList.ForeColorMatrix(Row, c_ListedShare) = .NormalColor

                    'Warrant
                    If ChkVal(LastStkPrice_W) = 0 OrElse ChkVal(LastStkPrice_W) = 0 AndAlso IPOStk_W = 0 Then
                        ' The underlying-stock price of a warrant uses its own limits,
                        ' CeilingStk_W and FloorStk_W, and is compared with PrevLastStkPrice_W,
                        ' not with the row's reference price.
                        .oGridList.ForeColorMatrix(Row, c_LastStkPrice_W) = .NoChgColor
                    ElseIf ChkVal(LastStkPrice_W) = CDbl(ChkVal(CeilingStk_W)) Then
                        ' The warrant's underlying price uses CeilingStk_W and FloorStk_W, not the
                        ' row's Ceiling and Floor, so this cell is independent of the warrant's
                        ' own limits.
                        .oGridList.ForeColorMatrix(Row, c_LastStkPrice_W) = .CeilingColor
                    ElseIf ChkVal(LastStkPrice_W) = CDbl(ChkVal(FloorStk_W)) Then
                        .oGridList.ForeColorMatrix(Row, c_LastStkPrice_W) = .FloorColor
                    ElseIf ChkVal(LastStkPrice_W) <> 0 Then
                        ' Every non-zero underlying price that is not at one of its limits lands
                        ' here. Example: PrevLastStkPrice_W 5.00 and LastStkPrice_W 5.10 give
                        ' GetCompareColor(5.00, 5.10).
                        .oGridList.ForeColorMatrix(Row, c_LastStkPrice_W) = .GetCompareColor(PrevLastStkPrice_W, LastStkPrice_W)
                    ElseIf IPOStk_W <> 0 Then
                        .oGridList.ForeColorMatrix(Row, c_LastStkPrice_W) = .GetCompareColor(IPOStk_W, LastStkPrice_W)
                    Else
                        .oGridList.ForeColorMatrix(Row, c_LastStkPrice_W) = .NoChgColor
                    End If

                    ' The warrant attribute cells take fixed colours on every row. Non-warrant
                    ' rows later show "N/A" text in these colours.
                    .oGridList.ForeColorMatrix(Row, c_ExpirDate_W) = .DateTimeColor
                    .oGridList.ForeColorMatrix(Row, c_ConverRatio_W) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, c_ExcercisePrice_W) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, c_Turnover_W) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_NoWarrant_W) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, c_Period_W) = .DateTimeColor
                    .oGridList.ForeColorMatrix(Row, c_Volatility_W) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, c_BlackScholes_W) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, c_AllInPremium_W) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, c_PremiumOnBS_W) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, c_GearingRatio_W) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, c_Delta_W) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, c_DeltaElaticity_W) = .NormalColor
                    ' In/out-of-money and discount premium are coloured by sign against zero, for
                    ' every row, warrant or not.
                    .oGridList.ForeColorMatrix(Row, c_InOutMoney_W) = .GetCompareColor(0, InOutMoney_W)

                    ' Discount premium and its percentage are compared with 0 on their own, so the
                    ' two cells can take different colours when their signs differ.
                    .oGridList.ForeColorMatrix(Row, c_DiscountPremium) = .GetCompareColor(0, DiscountPremium)
                    .oGridList.ForeColorMatrix(Row, c_PerDiscountPremium) = .GetCompareColor(0, PerDiscountPremium)

                    ' When DisplayBuySell is off, these six cells show "N/A". Their colours were
                    ' still set above.
                    If .DisplayBuySell Then
                        ' FormatNumber with 0 decimals drops any fraction. The True argument asks
                        ' for a leading digit. Example: BuyVol 3 with vol 1 shows "3".
                        .oGridList.TextMatrix(Row, c_Buy_Volume) = FormatNumber(ChkVal(BuyVol) * vol, 0, True)
                        .oGridList.TextMatrix(Row, c_Sell_Volume) = FormatNumber(ChkVal(SellVol) * vol, 0, True)
                        ' The percentage cells use two decimals and are not scaled by vol.
                        .oGridList.TextMatrix(Row, c_perBuy_Volume) = FormatNumber(CDbl(ChkVal(PerBuyVol)), 2, True)
                        ' Example: PerBuyVol 45.678 shows "45.68". The two-decimal output is fixed
                        ' and does not follow StringFormat.
                        .oGridList.TextMatrix(Row, c_perSell_Volume) = FormatNumber(CDbl(ChkVal(PerSellVol)), 2, True)
                        ' The ATO volume is scaled by vol like the buy and sell volumes. Its
                        ' percentage, on the next line, is not.
                        .oGridList.TextMatrix(Row, c_Ato_Volume) = FormatNumber(ChkVal(AtoCVol) * vol, 0, True)
                        .oGridList.TextMatrix(Row, c_perAto_Volume) = FormatNumber(CDbl(ChkVal(PerAtoCVol)), 2, True)
                    Else
                        ' All six buy, sell and ATO cells switch to "N/A" together, so the grid
                        ' never mixes numbers and "N/A" within this group.
                        .oGridList.TextMatrix(Row, c_Buy_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_Sell_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_perBuy_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_perSell_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_Ato_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_perAto_Volume) = "N/A"
                    End If
                    ' Any exception in this block is discarded. Cells formatted before the failing
                    ' line keep their new text and the rest keep what they had. The seven colour
                    ' lines run only if every Format call above them succeeds.
                    Try
                        ' Format with "#,##0.000" gives grouped thousands and three decimals.
                        ' Example: DE 1.5 shows "1.500" and Asset 12345.6 shows "12,345.600".
                        .oGridList.TextMatrix(Row, c_DE) = Format(DE, "#,##0.000")
                        .oGridList.TextMatrix(Row, c_InvestmentCashFlow) = Format(InvestmentCashFlow, "#,##0.000")
                        .oGridList.TextMatrix(Row, c_OperatingCashFlow) = Format(OperatingCashFlow, "#,##0.000")
                        .oGridList.TextMatrix(Row, c_InvertoryTurnover) = Format(InventoryTurnover, "#,##0.000")
                        .oGridList.TextMatrix(Row, c_FixedAssetTurnover) = Format(FixedAssetTurnover, "#,##0.000")
                        .oGridList.TextMatrix(Row, c_Asset) = Format(Asset, "#,##0.000")
                        .oGridList.TextMatrix(Row, c_TotalAssetTurnover) = Format(TotalAssetTurnover, "#,##0.000")
                        ' The colours for these seven cells are set only after all seven texts. A
                        ' failure in any Format call leaves all seven colours as they were before
                        ' this refresh.
                        .oGridList.ForeColorMatrix(Row, c_DE) = .ValueColor
                        .oGridList.ForeColorMatrix(Row, c_InvestmentCashFlow) = .ValueColor
                        .oGridList.ForeColorMatrix(Row, c_OperatingCashFlow) = .ValueColor
                        .oGridList.ForeColorMatrix(Row, c_InvertoryTurnover) = .ValueColor
                        .oGridList.ForeColorMatrix(Row, c_FixedAssetTurnover) = .ValueColor
                        .oGridList.ForeColorMatrix(Row, c_Asset) = .ValueColor
                        .oGridList.ForeColorMatrix(Row, c_TotalAssetTurnover) = .ValueColor
                    Catch ex As Exception

                    End Try

                    ' ---------------------------------------------- Display Symbol --------------------------------
                    .oGridList.TextMatrix(Row, c_Symbol) = Symbol
                    ' ---------------------------------------------- Display Sec No. --------------------------------
                    .oGridList.TextMatrix(Row, c_Count) = FormatNumber(Secnum, 0, True)
                    ' ---------------------------------------------- Display Price ---------------------------------
                    .oGridList.TextUnderlineMatrix(Row, c_Price) = True
                    ' The c_Price text written here is what the bid and offer underline checks
                    ' near the end read back. It must be written before those checks run.
                    .oGridList.TextMatrix(Row, c_Price) = FormatNumber(CDbl(ChkVal(Last)), StringFormat, True)
                    ' ---------------------------------------------- Display Change + %Change ------------------------------------
                    .oGridList.TextUnderlineMatrix(Row, c_pchg) = True
                    ' SET/mai rows with neither a reference nor an IPO price show "N/A" for both
                    ' change cells, matching the no-change colour set earlier.
                    If SymbolType = enumSymbolType.SetMai AndAlso ChkVal(refPrice) = 0 AndAlso IPO = 0 Then
                        .oGridList.TextMatrix(Row, c_pchg) = "N/A"
                        .oGridList.TextMatrix(Row, c_Perchg) = "N/A"
                    ElseIf SymbolType = enumSymbolType.SetMai Then
                        ' For SET/mai rows, Chg and PerChg are checked separately, so one cell can
                        ' show a number while the other shows "N/A".
                        If IsNumeric(Chg) Then
                            ' Example: Chg 0.5 with StringFormat 2 shows "0.50". PerChg is checked
                            ' on its own just below.
                            .oGridList.TextMatrix(Row, c_pchg) = FormatNumber(CDbl(Chg), StringFormat, True)
                        Else
                            .oGridList.TextMatrix(Row, c_pchg) = "N/A"
                        End If
                        If IsNumeric(PerChg) Then
                            .oGridList.TextMatrix(Row, c_Perchg) = FormatNumber(CDbl(PerChg), StringFormat, True)
                        Else
                            .oGridList.TextMatrix(Row, c_Perchg) = "N/A"
                        End If

                    ElseIf ((Not IsNumeric(Chg)) AndAlso (Not IsNumeric(PriorSettle))) OrElse PriorSettle <= 0 Then
                        ' TFEX and other rows show "N/A" when PriorSettle is zero or negative, or
                        ' when neither Chg nor PriorSettle is numeric.
                        .oGridList.TextMatrix(Row, c_pchg) = "N/A"
                        ' Example: a TFEX row with PriorSettle 0 shows "N/A" in both change cells,
                        ' even when Chg and PerChg hold numbers.
                        .oGridList.TextMatrix(Row, c_Perchg) = "N/A"
                    Else
                        ' Example: a TFEX row with PriorSettle 850, Chg 5 and PerChg 0.59 shows
                        ' "5.00" and "0.59" with StringFormat 2.
                        .oGridList.TextMatrix(Row, c_pchg) = FormatNumber(CDbl(Chg), StringFormat, True)
                        .oGridList.TextMatrix(Row, c_Perchg) = FormatNumber(CDbl(PerChg), StringFormat, True)
                    End If

                    ' ---------------------------------------------- Display Prev ----------------------------------
                    If ChkVal(Prev) = 0 AndAlso IPO <> 0 Then
                        ' When Prev is zero and an IPO price exists, the Prev cell shows the IPO
                        ' price. This mirrors the IPO fallback the colour rules use.
                        .oGridList.TextMatrix(Row, c_Prev) = FormatNumber(CDbl(IPO), StringFormat, True)
                    Else
                        ' Otherwise Prev is shown even when it is zero and there is no IPO price,
                        ' for example "0.00" with StringFormat 2.
                        .oGridList.TextMatrix(Row, c_Prev) = FormatNumber(CDbl(ChkVal(Prev)), StringFormat, True)
                    End If

                    ' ---------------------------------------------- Display Open ----------------------------------
                    .oGridList.TextMatrix(Row, c_Open) = FormatNumber(CDbl(ChkVal(Open)), StringFormat, True)
                    ' ---------------------------------------------- Display High ----------------------------------
                    .oGridList.TextMatrix(Row, c_High) = FormatNumber(CDbl(ChkVal(High)), StringFormat, True)
                    ' ---------------------------------------------- Display Low -----------------------------------
                    .oGridList.TextMatrix(Row, c_Low) = FormatNumber(CDbl(ChkVal(Low)), StringFormat, True)
                    ' ---------------------------------------------- Display Volume --------------------------------
                    .oGridList.TextMatrix(Row, c_Volume) = FormatNumber(ChkVal(AccVol) * vol, 0, True)
                    ' ---------------------------------------------- Display Value ---------------------------------
                    If SymbolType = enumSymbolType.SetMai Then
                        ' SET/mai values show no decimals; other types show two.
                        .oGridList.TextMatrix(Row, c_Value) = FormatNumber(CDbl(ChkVal(AccVal)), 0, True)
                    Else
                        ' Example: a TFEX row with AccVal 1234.5 shows "1,234.50". A SET/mai row
                        ' with the same value would show "1,235".
                        .oGridList.TextMatrix(Row, c_Value) = FormatNumber(CDbl(ChkVal(AccVal)), 2, True)
                    End If
                    ' ---------------------------------------------- Display Time ----------------------------------
                    If Time <> "" Then
                        ' c_time and c_Time name the same column, since Visual Basic identifiers
                        ' ignore case.
                        .oGridList.TextMatrix(Row, c_time) = Time
                    Else
                        ' An empty Time shows the fixed text "08:00:00" rather than "N/A".
                        .oGridList.TextMatrix(Row, c_time) = "08:00:00"
                    End If

                    ' ---------------------------------------------- Display Impact Cost -----------------------------------

                    .oGridList.TextMatrix(Row, c_PerMarketValue) = Format(CDbl(ChkVal(PerMarket)), "#,##0.0000")
                    ' The market-value percentage above and impact cost both use four decimals,
                    ' and neither is scaled by vol. Example: Impact 0.12346 shows "0.1235".
                    .oGridList.TextMatrix(Row, c_ImpactCost) = Format(CDbl(ChkVal(Impact)), "#,##0.0000")


                    'Bid Price - Volume
                    If Bid1 = "" Then
                        ' An empty Bid1 shows "N/A", while an empty Off1 below shows an empty
                        ' cell.
                        .oGridList.TextMatrix(Row, c_Bid) = "N/A"
                    Else
                        ' Bid1 already holds the converted wording, so it is written as is,
                        ' without FormatNumber.
                        .oGridList.TextMatrix(Row, c_Bid) = Bid1
                    End If

                    'Bid Price - Volume 2-3
                    .oGridList.TextMatrix(Row, c_bid2) = FormatNumber(Bid2, StringFormat, True)
                    ' Bid levels 2 to 5 are written as numbers for every symbol type, with
                    ' StringFormat decimals. Unlike Bid1, they never pass through
                    ' CompareDisplayWording.
                    .oGridList.TextMatrix(Row, c_bid3) = FormatNumber(Bid3, StringFormat, True)


                    'bid4-bid5
                    .oGridList.TextMatrix(Row, c_Bid4) = FormatNumber(Bid4, StringFormat, True)
                    .oGridList.TextMatrix(Row, c_Bid5) = FormatNumber(Bid5, StringFormat, True)

                    ' Depth levels 6 to 10 carry text only for SET/mai rows; other types show
                    ' "N/A". Their colours are still set above for every type, so the "N/A" text
                    ' takes whichever colour the level's rule gave.
                    If SymbolType = enumSymbolType.SetMai Then
                        ' Example: a SET/mai row with Bid6 9.95 and StringFormat 2 shows "9.95". A
                        ' TFEX row shows "N/A" here whatever Bid6 holds.
                        .oGridList.TextMatrix(Row, c_bid6) = FormatNumber(Bid6, StringFormat, True)
                        .oGridList.TextMatrix(Row, c_bid7) = FormatNumber(Bid7, StringFormat, True)
                        .oGridList.TextMatrix(Row, c_bid8) = FormatNumber(Bid8, StringFormat, True)
                        .oGridList.TextMatrix(Row, c_bid9) = FormatNumber(Bid9, StringFormat, True)
                        .oGridList.TextMatrix(Row, c_bid10) = FormatNumber(Bid10, StringFormat, True)
                    Else
                        ' This "N/A" is plain text, so the underline pass later finds it
                        ' non-numeric and clears the underline of each of these levels.
                        .oGridList.TextMatrix(Row, c_bid6) = "N/A"
                        .oGridList.TextMatrix(Row, c_bid7) = "N/A"
                        .oGridList.TextMatrix(Row, c_bid8) = "N/A"
                        .oGridList.TextMatrix(Row, c_bid9) = "N/A"
                        .oGridList.TextMatrix(Row, c_bid10) = "N/A"
                    End If

                    ' ---------------------------------------------- Display Bid Vol -------------------------------
                    .oGridList.TextMatrix(Row, c_Bid1_Volume) = Format(BidVol1 * vol, "#,##0")
                    ' Example: BidVol2 250 with vol 100 shows "25,000". With DisplayVolume on, the
                    ' same volume shows "250".
                    .oGridList.TextMatrix(Row, c_Bid2_Volume) = Format(BidVol2 * vol, "#,##0")
                    .oGridList.TextMatrix(Row, c_Bid3_Volume) = Format(BidVol3 * vol, "#,##0")
                    .oGridList.TextMatrix(Row, c_bid4_Volume) = Format(BidVol4 * vol, "#,##0")
                    .oGridList.TextMatrix(Row, c_bid5_Volume) = Format(BidVol5 * vol, "#,##0")
                    ' Bid volumes 6 to 10 follow the same type gate as their prices, so a level's
                    ' price and volume are either both shown or both "N/A".
                    If SymbolType = enumSymbolType.SetMai Then
                        .oGridList.TextMatrix(Row, c_bid6_Volume) = Format(BidVol6 * vol, "#,##0")
                        .oGridList.TextMatrix(Row, c_bid7_Volume) = Format(BidVol7 * vol, "#,##0")
                        .oGridList.TextMatrix(Row, c_bid8_Volume) = Format(BidVol8 * vol, "#,##0")
                        .oGridList.TextMatrix(Row, c_bid9_Volume) = Format(BidVol9 * vol, "#,##0")
                        .oGridList.TextMatrix(Row, c_bid10_Volume) = Format(BidVol10 * vol, "#,##0")
                    Else
                        .oGridList.TextMatrix(Row, c_bid6_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_bid7_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_bid8_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_bid9_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_bid10_Volume) = "N/A"
                    End If
                    ' Offer Price
                    If Off1 = "" Then
                        ' Unlike the bid side, an empty Off1 leaves the cell empty.
                        .oGridList.TextMatrix(Row, c_Off) = ""
                    Else
                        ' Off1 already holds the converted wording and is written without
                        ' FormatNumber, the same way as Bid1.
                        .oGridList.TextMatrix(Row, c_Off) = Off1
                    End If
                    ' Offer levels 2 to 5 use the same number formatting as bid levels 2 to 5, for
                    ' every symbol type.
                    .oGridList.TextMatrix(Row, c_off2) = FormatNumber(Off2, StringFormat, True)
                    .oGridList.TextMatrix(Row, c_off3) = FormatNumber(Off3, StringFormat, True)

                    .oGridList.TextMatrix(Row, c_off4) = FormatNumber(Off4, StringFormat, True)
                    .oGridList.TextMatrix(Row, c_off5) = FormatNumber(Off5, StringFormat, True)

                    ' As on the bid side, offer levels 6 to 10 show numbers only for SET/mai rows.
                    If SymbolType = enumSymbolType.SetMai Then
                        .oGridList.TextMatrix(Row, c_off6) = FormatNumber(Off6, StringFormat, True)
                        .oGridList.TextMatrix(Row, c_off7) = FormatNumber(Off7, StringFormat, True)
                        .oGridList.TextMatrix(Row, c_off8) = FormatNumber(Off8, StringFormat, True)
                        .oGridList.TextMatrix(Row, c_off9) = FormatNumber(Off9, StringFormat, True)
                        .oGridList.TextMatrix(Row, c_off10) = FormatNumber(Off10, StringFormat, True)
                    Else
                        .oGridList.TextMatrix(Row, c_off6) = "N/A"
                        .oGridList.TextMatrix(Row, c_off7) = "N/A"
                        .oGridList.TextMatrix(Row, c_off8) = "N/A"
                        .oGridList.TextMatrix(Row, c_off9) = "N/A"
                        .oGridList.TextMatrix(Row, c_off10) = "N/A"
                    End If
                    ' ---------------------------------------------- Display Off Vol -------------------------------
                    .oGridList.TextMatrix(Row, c_Off1_Volume) = Format(OffVol1 * vol, "#,##0")
                    ' Offer volumes are scaled by vol exactly like bid volumes. Example: OffVol2
                    ' 30 with vol 100 shows "3,000".
                    .oGridList.TextMatrix(Row, c_Off2_Volume) = Format(OffVol2 * vol, "#,##0")
                    .oGridList.TextMatrix(Row, c_Off3_Volume) = Format(OffVol3 * vol, "#,##0")
                    .oGridList.TextMatrix(Row, c_off4_Volume) = Format(OffVol4 * vol, "#,##0")
                    .oGridList.TextMatrix(Row, c_off5_Volume) = Format(OffVol5 * vol, "#,##0")
                    ' Offer volumes 6 to 10 are gated by the same SET/mai test as their prices.
                    If SymbolType = enumSymbolType.SetMai Then
                        .oGridList.TextMatrix(Row, c_off6_Volume) = Format(OffVol6 * vol, "#,##0")
                        .oGridList.TextMatrix(Row, c_off7_Volume) = Format(OffVol7 * vol, "#,##0")
                        .oGridList.TextMatrix(Row, c_off8_Volume) = Format(OffVol8 * vol, "#,##0")
                        .oGridList.TextMatrix(Row, c_off9_Volume) = Format(OffVol9 * vol, "#,##0")
                        .oGridList.TextMatrix(Row, c_off10_Volume) = Format(OffVol10 * vol, "#,##0")
                    Else
                        .oGridList.TextMatrix(Row, c_off6_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_off7_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_off8_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_off9_Volume) = "N/A"
                        .oGridList.TextMatrix(Row, c_off10_Volume) = "N/A"
                    End If
                    ' ---------------------------------------------- Display AVG ------------------------------------
                    If IsNumeric(Avg) AndAlso ChkVal(Avg) <> 0 Then
                        ' The average shows "N/A" when it is non-numeric or zero, matching the
                        ' zero test of its colour rule.
                        .oGridList.TextMatrix(Row, c_Avg) = FormatNumber(CDbl(ChkVal(Avg)), StringFormat, True)
                    Else
                        .oGridList.TextMatrix(Row, c_Avg) = "N/A"
                    End If
                    ' ---------------------------------------------- Display P.O ------------------------------------
                    If IsNumeric(PO) AndAlso PO > 0 Then
                        ' PO needs to be numeric and above 0 to show a number. A negative numeric
                        ' PO shows "N/A" here, while its colour rule, which tests only for zero,
                        ' can still compare it with BasePrice.
                        .oGridList.TextMatrix(Row, c_po) = FormatNumber(CDbl(ChkVal(PO)), StringFormat, True)
                    Else
                        .oGridList.TextMatrix(Row, c_po) = "N/A"
                    End If
                    ' ---------------------------------------------- Display P.O Volume -----------------------------
                    If IsNumeric(POVolume) Then
                        ' Example: POVolume 40 with vol 100 shows "4,000". A non-numeric POVolume
                        ' shows "N/A".
                        .oGridList.TextMatrix(Row, c_povolume) = Format(ChkVal(POVolume) * vol, "#,##0")
                    Else
                        .oGridList.TextMatrix(Row, c_povolume) = "N/A"
                    End If

                    ' ---------------------------------------------- Display Premium --------------------------------
                    If (.listIsWarrant IsNot Nothing AndAlso .listIsWarrant.Contains(ShareType)) _
                    OrElse InStr(Symbol, "-") <= 0 Then
                        ' The premium cell is considered for warrant share types, or for symbols
                        ' whose name holds no "-". A non-warrant symbol needs a numeric
                        ' PerPremium, a non-zero Last and a non-zero ExcForeign. A warrant needs
                        ' only a numeric PerPremium. Anything else shows "N/A".
                        If IsNumeric(PerPremium) AndAlso
                            (InStr(Symbol, "-") <= 0 AndAlso
                             ChkVal(Last) <> 0 AndAlso
                             ExcForeign <> 0) Then
                            ' Example: a symbol without "-", with PerPremium 1.2346, Last 10 and
                            ' ExcForeign 5, shows "1.235".
                            .oGridList.TextMatrix(Row, c_po_Volume) = Format(CDbl(PerPremium), "#,##0.000")
                        ElseIf IsNumeric(PerPremium) AndAlso
                             .listIsWarrant.Contains(ShareType) Then
                            ' This branch is reached by a warrant share type whose first test
                            ' failed, for instance a warrant symbol containing "-". It shows
                            ' PerPremium with three decimals without checking Last or ExcForeign.
                            .oGridList.TextMatrix(Row, c_po_Volume) = Format(CDbl(PerPremium), "#,##0.000")
                        Else
                            .oGridList.TextMatrix(Row, c_po_Volume) = "N/A"
                        End If
                    Else
                        ' A non-warrant symbol whose name contains "-" always shows "N/A" here,
                        ' whatever PerPremium holds.
                        .oGridList.TextMatrix(Row, c_po_Volume) = "N/A"
                    End If
                    ' ---------------------------------------------- Display BoardLot ------------------------------
                    .oGridList.TextMatrix(Row, c_BoardLot) = Format(CDbl(ChkVal(BoardLot)), "#,##0.00")
                    ' ---------------------------------------------- Display Ceiling ------------------------------
                    .oGridList.TextMatrix(Row, c_Ceiling) = FormatNumber(CDbl(ChkVal(Ceiling)), StringFormat, True)
                    ' ---------------------------------------------- Display Floor ------------------------------
                    .oGridList.TextMatrix(Row, c_Floor) = FormatNumber(CDbl(ChkVal(Floor)), StringFormat, True)
                    ' ---------------------------------------------- Display Flag -----------------------------------
                    If Flag <> "" Then
                        ' The flag cell is underlined only when a flag is present.
                        .oGridList.TextUnderlineMatrix(Row, c_Flag) = True
                        ' The flag text is written exactly as stored. Only its underline depends
                        ' on whether it is empty.
                        .oGridList.TextMatrix(Row, c_Flag) = Flag
                    Else
                        ' The underline is cleared explicitly, so a row that showed a flag on an
                        ' earlier refresh does not keep its underline once the flag is gone.
                        .oGridList.TextUnderlineMatrix(Row, c_Flag) = False
                        .oGridList.TextMatrix(Row, c_Flag) = "N/A"
                    End If


                    ' ---------------------------------------------- Display 52wk High ------------------------------
                    If High52wk > 0 Then
                        ' The 52-week cells show "N/A" for zero or negative values, although their
                        ' colour rule tests only for zero.
                        .oGridList.TextMatrix(Row, c_52High) = FormatNumber(High52wk, StringFormat, True)
                    Else
                        ' A non-positive 52-week high shows "N/A" but may still carry a comparison
                        ' colour from the rule above, for example when it is negative.
                        .oGridList.TextMatrix(Row, c_52High) = "N/A"
                    End If
                    ' ---------------------------------------------- Display 52wk Low -------------------------------
                    If Low52wk > 0 Then
                        ' Example: Low52wk 7.5 with StringFormat 2 shows "7.50".
                        .oGridList.TextMatrix(Row, c_52Low) = FormatNumber(Low52wk, StringFormat, True)
                    Else
                        .oGridList.TextMatrix(Row, c_52Low) = "N/A"
                    End If
                    ' ---------------------------------------------- Display Big Lot --------------------------------
                    If IsNumeric(BigLot) AndAlso ChkVal(BigLot) > 0 Then
                        ' Big lot is underlined only when a positive value is shown. The value is
                        ' scaled by vol, like the other volumes.
                        .oGridList.TextUnderlineMatrix(Row, c_BigLot) = True
                        ' Example: BigLot 2 with vol 100 shows "200".
                        .oGridList.TextMatrix(Row, c_BigLot) = Format(CDbl(ChkVal(BigLot) * vol), "#,##0")
                    Else
                        ' The underline is cleared explicitly, so a big lot shown on an earlier
                        ' refresh does not leave its underline behind once the value is gone.
                        .oGridList.TextUnderlineMatrix(Row, c_BigLot) = False
                        .oGridList.TextMatrix(Row, c_BigLot) = "N/A"
                    End If

                    ' ---------------------------------------------- Display Yield ----------------------------------
                    If PerYield <> 0 Then
                        ' Example: PerYield 3.456 shows "3.46". Only zero shows "N/A"; a negative
                        ' yield is still written as a number.
                        .oGridList.TextMatrix(Row, c_PerYield) = Format(PerYield, "#,##0.00")
                    Else
                        .oGridList.TextMatrix(Row, c_PerYield) = "N/A"
                    End If

                    ' ---------------------------------------------- Display Market Cap -----------------------------
                    If MarketCap <> 0 Then
                        ' Example: MarketCap 1234567.8 shows "1,234,568", with no decimals.
                        .oGridList.TextMatrix(Row, c_MarketCap) = Format(MarketCap, "#,##0")
                    Else
                        .oGridList.TextMatrix(Row, c_MarketCap) = "N/A"
                    End If

                    ' ---------------------------------------------- Display Industry -------------------------------
                    If Industry = "N/A" OrElse Industry = "" Then
                        ' Industry is underlined unless it is empty or the literal "N/A". The text
                        ' is written unchanged either way.
                        .oGridList.TextUnderlineMatrix(Row, c_Industry) = False
                    Else
                        ' The underline follows the text: any Industry other than empty or "N/A"
                        ' is underlined.
                        .oGridList.TextUnderlineMatrix(Row, c_Industry) = True
                    End If
                    .oGridList.TextMatrix(Row, c_Industry) = Industry
                    ' ---------------------------------------------- Display Sector ---------------------------------
                    If Sector = "N/A" OrElse Sector = "" Then
                        .oGridList.TextUnderlineMatrix(Row, c_Sector) = False
                    Else
                        ' Sector follows the same underline rule as Industry.
                        .oGridList.TextUnderlineMatrix(Row, c_Sector) = True
                    End If
                    .oGridList.TextMatrix(Row, c_Sector) = Sector
                    ' ---------------------------------------------- Display Swing ----------------------------------
                    .oGridList.TextMatrix(Row, c_Swing) = FormatNumber(CDbl(ChkVal(Swing)), StringFormat, True)
                    ' PerSwing uses a fixed three decimals, while Swing on the line above follows
                    ' StringFormat.
                    .oGridList.TextMatrix(Row, c_PerSwing) = Format(CDbl(ChkVal(PerSwing)), "#,##0.000")
                    ' ---------------------------------------------- Display PerCompare -----------------------------
                    If SymbolType = enumSymbolType.SetMai Then
                        ' PerCompare, P/E, P/BV, EPS and Fluct are shown only for SET/mai rows.
                        ' For P/E, P/BV, EPS and Fluct a zero value also shows "N/A".
                        .oGridList.TextMatrix(Row, c_PerCompare) = Format(CDbl(ChkVal(PerCompare)), "#,##0.00")
                    Else
                        ' Non-SET/mai rows always show "N/A" here, even though the cell keeps the
                        ' ValueColor set earlier.
                        .oGridList.TextMatrix(Row, c_PerCompare) = "N/A"
                    End If
                    ' ---------------------------------------------- Display P.e ------------------------------------
                    If PE <> 0 AndAlso SymbolType = enumSymbolType.SetMai Then
                        ' Example: a SET/mai row with PE 12.345 shows "12.35". Zero, or any other
                        ' symbol type, shows "N/A".
                        .oGridList.TextMatrix(Row, c_PE) = Format(PE, "#,##0.00")
                    Else
                        .oGridList.TextMatrix(Row, c_PE) = "N/A"
                    End If
                    ' ---------------------------------------------- Display P.B.V ----------------------------------
                    If PBV <> 0 AndAlso SymbolType = enumSymbolType.SetMai Then
                        ' P/BV follows the same rule as P/E: SET/mai and non-zero, with two
                        ' decimals.
                        .oGridList.TextMatrix(Row, c_PBV) = Format(PBV, "#,##0.00")
                    Else
                        .oGridList.TextMatrix(Row, c_PBV) = "N/A"
                    End If
                    ' ---------------------------------------------- Display EPS ------------------------------------
                    If EPS <> 0 AndAlso SymbolType = enumSymbolType.SetMai Then
                        ' EPS is also limited to SET/mai rows. Unlike Div, a zero EPS shows "N/A".
                        .oGridList.TextMatrix(Row, c_EPS) = Format(EPS, "#,##0.00")
                    Else
                        .oGridList.TextMatrix(Row, c_EPS) = "N/A"
                    End If
                    ' ---------------------------------------------- Display Div ------------------------------------
                    .oGridList.TextMatrix(Row, c_Div) = Format(DividendYield, "#,##0.00")
                    ' ---------------------------------------------- Display Fluct ----------------------------------
                    If PerFluct <> 0 AndAlso SymbolType = enumSymbolType.SetMai Then
                        ' Example: a SET/mai row with PerFluct 1.5 shows "1.50".
                        .oGridList.TextMatrix(Row, c_Fluct) = Format(CDbl(ChkVal(PerFluct)), "#,##0.00")
                    Else
                        .oGridList.TextMatrix(Row, c_Fluct) = "N/A"
                    End If
                    ' ---------------------------------------------- Display Listed Share
                    .oGridList.TextMatrix(Row, c_ListedShare) = Format(ListedShare, "#,##0.00")
                    ' ---------------------------------------------- Display Exc Foreign
                    .oGridList.TextMatrix(Row, c_ExcForeign) = Format(ExcForeign, "#,##0.00")

                    'WARRANT item-------------------------------------------------------------------
                    If (.listIsWarrant IsNot Nothing AndAlso .listIsWarrant.Contains(ShareType)) Then
                        'Warrant
                        If IsDate(ExpirDate_W) Then
                            .oGridList.TextMatrix(Row, c_ExpirDate_W) = ExpirDate_W
                        Else
                            .oGridList.TextMatrix(Row, c_ExpirDate_W) = ExpirDate_W
                        End If

                        ' Warrant columns are filled only when listIsWarrant exists and contains
                        ' ShareType. Decimal places differ per column: ratios, Black-Scholes and
                        ' delta use four, the rest use two.
                        .oGridList.TextMatrix(Row, c_LastStkPrice_W) = Format(CDbl(ChkVal(LastStkPrice_W)), "#,##0.00")
                        ' Example: ConverRatio_W 2 shows "2.0000" and ExcercisePrice_W 5 shows
                        ' "5.00".
                        .oGridList.TextMatrix(Row, c_ConverRatio_W) = Format(CDbl(ChkVal(ConverRatio_W)), "#,##0.0000")
                        .oGridList.TextMatrix(Row, c_ExcercisePrice_W) = Format(CDbl(ChkVal(ExcercisePrice_W)), "#,##0.00")


                        ' Turnover is scaled by vol; the number of warrants is not.
                        .oGridList.TextMatrix(Row, c_Turnover_W) = Format(ChkVal(Turnover_W) * vol, "#,##0")
                        ' Example: NoWarrant_W 1000000 shows "1,000,000" whatever vol is.
                        .oGridList.TextMatrix(Row, c_NoWarrant_W) = Format(CDbl(ChkVal(NoWarrant_W)), "#,##0")

                        ' The period is shown with two decimals, independent of StringFormat.
                        .oGridList.TextMatrix(Row, c_Period_W) = Format(CDbl(ChkVal(Period_W)), "#,##0.00")
                        ' Only volatility carries a " %" suffix.
                        .oGridList.TextMatrix(Row, c_Volatility_W) = Format(CDbl(ChkVal(Volatility_W)), "#,##0.00") & " %"
                        ' Example: BlackScholes_W 0.12346 shows "0.1235".
                        .oGridList.TextMatrix(Row, c_BlackScholes_W) = Format(CDbl(ChkVal(BlackScholes_W)), "#,##0.0000")

                        .oGridList.TextMatrix(Row, c_AllInPremium_W) = Format(CDbl(ChkVal(AllInPremium_W)), "#,##0.00")
                        .oGridList.TextMatrix(Row, c_PremiumOnBS_W) = Format(CDbl(ChkVal(PremiumOnBS_W)), "#,##0.00")
                        .oGridList.TextMatrix(Row, c_GearingRatio_W) = Format(CDbl(ChkVal(GearingRatio_W)), "#,##0.00")
                        .oGridList.TextMatrix(Row, c_Delta_W) = Format(CDbl(ChkVal(Delta_W)), "#,##0.0000")
                        .oGridList.TextMatrix(Row, c_DeltaElaticity_W) = Format(CDbl(ChkVal(DeltaElaticity_W)), "#,##0.0000")

                        ' In/out-of-money is shown with two decimals, while its colour, set
                        ' earlier, comes from its sign.
                        .oGridList.TextMatrix(Row, c_InOutMoney_W) = Format(CDbl(ChkVal(InOutMoney_W)), "#,##0.00")

                        .oGridList.TextMatrix(Row, c_DividentYield_W) = Format(CDbl(ChkVal(DividentYield_W)), "#,##0.00")
                        If DiscountPremium > 0 Then
                            .oGridList.TextMatrix(Row, c_DiscountPremium) = FormatNumber(DiscountPremium, 2, True)
                        Else
                            .oGridList.TextMatrix(Row, c_DiscountPremium) = FormatNumber(DiscountPremium, 2, True)
                        End If
                        ' Discount premium and its percentage are shown with two decimals; their
                        ' sign is conveyed by the colours set earlier.
                        .oGridList.TextMatrix(Row, c_PerDiscountPremium) = FormatNumber(PerDiscountPremium, 2, True)
                    Else
                        'Warrant
                        .oGridList.TextMatrix(Row, c_LastStkPrice_W) = "N/A"
                        ' Non-warrant rows, and every row when listIsWarrant is Nothing, show
                        ' "N/A" in all warrant columns, including both discount premium cells.
                        .oGridList.TextMatrix(Row, c_ConverRatio_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_ExcercisePrice_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_ExpirDate_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_Turnover_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_NoWarrant_W) = "N/A"

                        .oGridList.TextMatrix(Row, c_Period_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_Volatility_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_BlackScholes_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_AllInPremium_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_PremiumOnBS_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_GearingRatio_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_Delta_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_DeltaElaticity_W) = "N/A"

                        .oGridList.TextMatrix(Row, c_InOutMoney_W) = "N/A"

                        .oGridList.TextMatrix(Row, c_DividentYield_W) = "N/A"
                        .oGridList.TextMatrix(Row, c_DiscountPremium) = "N/A"
                        .oGridList.TextMatrix(Row, c_PerDiscountPremium) = "N/A"
                    End If


                    ' Underline a bid level when its shown text equals the shown last price. The
                    ' comparison reads back the grid text, not the fields, so both sides are
                    ' already rounded by StringFormat. For example, with StringFormat 2, Last
                    ' 10.25 and Bid1 10.249 both show "10.25", so the bid is underlined. IsNumeric
                    ' on both cells guards the CDec calls, so an "N/A" cell never matches.
                    If IsNumeric(Bid1) AndAlso Bid1 > 0 Then
                        ' IsNumeric(Bid1) is checked before Bid1 > 0, and AndAlso short-circuits,
                        ' so the comparison with 0 runs only on numeric text. CDec then parses
                        ' both grid texts back to numbers, so equality is exact on the rounded
                        ' strings rather than on Double fields.
                        If IsNumeric(.oGridList.TextMatrix(Row, c_Bid)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_Bid)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_Bid) = True
                        Else
                            ' The underline is cleared explicitly on every path that does not
                            ' match, so a level that matched the last price on an earlier refresh
                            ' loses its underline.
                            .oGridList.TextUnderlineMatrix(Row, c_Bid) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_Bid) = False
                    End If


                    If IsNumeric(Bid2) AndAlso Bid2 > 0 Then
                        ' Example: with StringFormat 2, Last 10.5 and Bid2 10.5 both show "10.50",
                        ' so c_bid2 is underlined.
                        If IsNumeric(.oGridList.TextMatrix(Row, c_bid2)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_bid2)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_bid2) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_bid2) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_bid2) = False
                    End If


                    ' Levels 3 to 10 repeat the level-2 test on their own columns, each compared
                    ' with the same c_Price text.
                    If IsNumeric(Bid3) AndAlso Bid3 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_bid3)) AndAlso
                          IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                          CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_bid3)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_bid3) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_bid3) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_bid3) = False
                    End If

                    'Bid4-Bid5
                    If IsNumeric(Bid4) AndAlso Bid4 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_Bid4)) AndAlso
                         IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                         CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_Bid4)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_Bid4) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_Bid4) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_Bid4) = False
                    End If
                    If IsNumeric(Bid5) AndAlso Bid5 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_Bid5)) AndAlso
                      IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                      CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_Bid5)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_Bid5) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_Bid5) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_Bid5) = False
                    End If

                    If IsNumeric(Bid6) AndAlso Bid6 > 0 Then
                        ' For non-SET/mai rows, c_bid6 holds "N/A", so the IsNumeric test on the
                        ' cell fails and the underline is cleared even when Bid6 equals Last.
                        If IsNumeric(.oGridList.TextMatrix(Row, c_bid6)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_bid6)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_bid6) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_bid6) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_bid6) = False
                    End If
                    If IsNumeric(Bid7) AndAlso Bid7 > 0 Then
                        ' Levels 7 to 10 behave like level 6: their cell text decides, so a
                        ' non-SET/mai row never underlines them.
                        If IsNumeric(.oGridList.TextMatrix(Row, c_bid7)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_bid7)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_bid7) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_bid7) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_bid7) = False
                    End If

                    If IsNumeric(Bid8) AndAlso Bid8 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_bid8)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_bid8)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_bid8) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_bid8) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_bid8) = False
                    End If

                    If IsNumeric(Bid9) AndAlso Bid9 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_bid9)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_bid9)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_bid9) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_bid9) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_bid9) = False
                    End If

                    If IsNumeric(Bid10) AndAlso Bid10 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_bid10)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_bid10)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_bid10) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_bid10) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_bid10) = False
                    End If
                    ' Underline Off
                    If IsNumeric(Off1) AndAlso Off1 > 0 Then
                        ' The offer levels use the same underline rule as the bids: a match is
                        ' judged on the shown text of the offer and last price cells.
                        If IsNumeric(.oGridList.TextMatrix(Row, c_Off)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_Off)) Then
                            ' Example: with StringFormat 2, Last 10.3 and a numeric Off1 of 10.3
                            ' both show "10.30", so the offer is underlined.
                            .oGridList.TextUnderlineMatrix(Row, c_Off) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_Off) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_Off) = False
                    End If

                    If IsNumeric(Off2) AndAlso Off2 > 0 Then
                        ' Offer levels 2 to 10 repeat the level-1 test, each against the same
                        ' c_Price text.
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off2)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off2)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off2) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off2) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off2) = False
                    End If


                    If IsNumeric(Off3) AndAlso Off3 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off3)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off3)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off3) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off3) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off3) = False
                    End If

                    If IsNumeric(Off4) AndAlso Off4 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off4)) AndAlso
                              IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                              CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off4)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off4) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off4) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off4) = False
                    End If
                    If IsNumeric(Off5) AndAlso Off5 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off5)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off5)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off5) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off5) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off5) = False
                    End If

                    If IsNumeric(Off6) AndAlso Off6 > 0 Then
                        ' On non-SET/mai rows, offer levels 6 to 10 hold "N/A" and always lose
                        ' their underline, like the bid side.
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off6)) AndAlso
                           IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                           CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off6)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off6) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off6) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off6) = False
                    End If
                    If IsNumeric(Off7) AndAlso Off7 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off7)) AndAlso
                              IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                              CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off7)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off7) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off7) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off7) = False
                    End If

                    If IsNumeric(Off8) AndAlso Off8 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off8)) AndAlso
                              IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                              CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off8)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off8) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off8) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off8) = False
                    End If
                    If IsNumeric(Off9) AndAlso Off9 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off9)) AndAlso
                              IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                              CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off9)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off9) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off9) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off9) = False
                    End If

                    If IsNumeric(Off10) AndAlso Off10 > 0 Then
                        If IsNumeric(.oGridList.TextMatrix(Row, c_off10)) AndAlso
                              IsNumeric(.oGridList.TextMatrix(Row, c_Price)) AndAlso
                              CDec(.oGridList.TextMatrix(Row, c_Price)) = CDec(.oGridList.TextMatrix(Row, c_off10)) Then
                            .oGridList.TextUnderlineMatrix(Row, c_off10) = True
                        Else
                            .oGridList.TextUnderlineMatrix(Row, c_off10) = False
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, c_off10) = False
                    End If

                    ' Prior close and prior settle are shown for every SymbolType. A non-numeric
                    ' value shows "N/A".
                    .oGridList.ForeColorMatrix(Row, c_PriorClose_N) = .PrevColor
                    ' Example: PriorClose 10 with StringFormat 2 shows "10.00". A non-numeric
                    ' value shows "N/A".
                    If IsNumeric(PriorClose) Then
                        .oGridList.TextMatrix(Row, c_PriorClose_N) = FormatNumber(PriorClose, StringFormat, True)
                    Else
                        .oGridList.TextMatrix(Row, c_PriorClose_N) = "N/A"
                    End If

                    .oGridList.ForeColorMatrix(Row, c_PriorSettle_N) = .PrevColor
                    ' Prior settle is formatted the same way as prior close and takes the same
                    ' PrevColor.
                    If IsNumeric(PriorSettle) Then
                        .oGridList.TextMatrix(Row, c_PriorSettle_N) = FormatNumber(PriorSettle, StringFormat, True)
                    Else
                        .oGridList.TextMatrix(Row, c_PriorSettle_N) = "N/A"
                    End If

                    ' Settle is coloured only when it is numeric and positive. The limit colours
                    ' need Ceiling or Floor to be numeric as well. Otherwise Settle is compared
                    ' with refPrice, which is 0 for types other than SET/mai and TFEX.
                    If IsNumeric(Settle) AndAlso Settle > 0 Then
                        ' IsNumeric(Ceiling) short-circuits the CDbl, so a non-numeric ceiling
                        ' skips the limit colour instead of raising. Example: Settle 850 and
                        ' Ceiling 850 give CeilingColor.
                        If IsNumeric(Ceiling) AndAlso Settle = CDbl(Ceiling) Then
                            .oGridList.ForeColorMatrix(Row, c_Settle) = .CeilingColor
                        ElseIf IsNumeric(Floor) AndAlso Settle = CDbl(Floor) Then
                            .oGridList.ForeColorMatrix(Row, c_Settle) = .FloorColor
                        Else
                            ' Example: a TFEX row with PriorSettle 840 and Settle 850 is coloured
                            ' by GetCompareColor(840, 850).
                            .oGridList.ForeColorMatrix(Row, c_Settle) = .GetCompareColor(refPrice, Settle)
                        End If
                    Else
                        .oGridList.ForeColorMatrix(Row, c_Settle) = .NoChgColor
                    End If
                    ' The text is shown whenever Settle is numeric, so a zero settle prints as a
                    ' number while its colour stays no-change.
                    If IsNumeric(Settle) Then
                        ' Example: Settle 0 with StringFormat 2 shows "0.00" while its colour
                        ' stays no-change. A negative numeric settle is shown as well.
                        .oGridList.TextMatrix(Row, c_Settle) = FormatNumber(Settle, StringFormat, True)
                    Else
                        .oGridList.TextMatrix(Row, c_Settle) = "N/A"
                    End If


                    .oGridList.ForeColorMatrix(Row, c_OpenInt) = .VolumeColor
                    ' Open interest is shown only for TFEX rows, and a non-numeric value there
                    ' shows "0" rather than "N/A".
                    If SymbolType = enumSymbolType.Tfex Then
                        If IsNumeric(OpenInt) Then
                            ' Example: OpenInt 12345 shows "12,345", with no decimals.
                            .oGridList.TextMatrix(Row, c_OpenInt) = FormatNumber(OpenInt, 0, True)
                        Else
                            .oGridList.TextMatrix(Row, c_OpenInt) = "0"
                        End If
                    Else
                        ' Non-TFEX rows always show "N/A" for open interest, whatever OpenInt
                        ' holds.
                        .oGridList.TextMatrix(Row, c_OpenInt) = "N/A"
                    End If

                    .oGridList.ForeColorMatrix(Row, c_Multiplier) = .NormalColor
                    ' Multiplier is shown with no decimals for any type when numeric.
                    If IsNumeric(Multiplier) Then
                        ' Example: Multiplier 50 shows "50". A fractional multiplier is rounded to
                        ' a whole number.
                        .oGridList.TextMatrix(Row, c_Multiplier) = FormatNumber(Multiplier, 0, True)
                    Else
                        .oGridList.TextMatrix(Row, c_Multiplier) = "N/A"
                    End If

                    .oGridList.ForeColorMatrix(Row, c_BlockTrade) = .VolumeColor
                    ' Block trade and deals show "N/A" for zero or negative values as well as for
                    ' non-numeric ones.
                    If IsNumeric(BlockTrade) AndAlso BlockTrade > 0 Then
                        ' Example: BlockTrade 3 shows "3", while 0 shows "N/A".
                        .oGridList.TextMatrix(Row, c_BlockTrade) = FormatNumber(BlockTrade, 0, True)
                    Else
                        .oGridList.TextMatrix(Row, c_BlockTrade) = "N/A"
                    End If

                    .oGridList.ForeColorMatrix(Row, c_Deals) = .VolumeColor
                    If IsNumeric(Deals) AndAlso Deals > 0 Then
                        ' Deals use the same rule as block trades: numeric and positive, with no
                        ' decimals, otherwise "N/A".
                        .oGridList.TextMatrix(Row, c_Deals) = FormatNumber(Deals, 0, True)
                    Else
                        .oGridList.TextMatrix(Row, c_Deals) = "N/A"
                    End If
                    ' -------------------------------------------------------------------
                End With
                ' Leaving here means the blanking loop below runs only when Symbol is empty or the
                ' permission test failed.
                Exit Sub
            End If
        End If
        ' Clears the text of every column item in this row; colours and underlines set on earlier
        ' refreshes are left as they were. Items is addressed with Row - 1, while the matrix calls
        ' above take Row.
        For i As Integer = 0 To wcPriceSet.oGridList.Columns.Count - 1
            ' Row - 1 turns the row number used by the matrix calls into the item index of each
            ' column. Every column, including the symbol column, is emptied. A grid with no
            ' columns leaves the row untouched.
            wcPriceSet.oGridList.Columns(i).Items(Row - 1).Text = ""
        Next
    End Sub


End Class
