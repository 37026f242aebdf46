' Applies single field updates from a quote stream to the symbol that is currently active in the
' page collection, converting the raw text value as each field requires. Each call selects the
' field by its update key, and a few keys also maintain the active page's lookup dictionaries,
' which map symbol, security number and underlying symbol to grid rows. Two control-level values,
' MaxPOTimeSET and MaxPOTimeTFEX, are set here rather than on the symbol. After the field is
' applied, the key and symbol are passed to the page's SetDictColumnGetWs, and any exception is
' reported through the SendErrorMsg event instead of being thrown.
Imports TorneRel.Libraries.Warrant
Imports TorneRel.Libraries.Compression
Imports System.Math
Imports System.Web
Imports System.Data.SqlClient
Imports LSWebClient
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl


#Region "Sub SetValueToList(ByVal strKey As String, ByVal strValue As String)"
    ''' <summary>
    ''' Called once per incoming field, so a full symbol arrives as a series of calls that all write
    ''' into whatever oPages.ActiveSymbol returns at that moment. Some fields depend on earlier
    ''' ones, such as MarketCap using Last, so the order in which keys arrive affects derived
    ''' values.
    ''' </summary>
    Private Sub SetValueToList(ByVal strKey As String, ByVal strValue As String)
        Try
            ' Every assignment below goes to the object returned here; the variable is cleared
            ' again before the method ends.
            Dim oSymbol As clsSymbol = oPages.ActiveSymbol
            ' strKey is a string compared against enumUMStockUpdated members, so the match is made
            ' on the member's numeric value written as text. A key that matches no case changes no
            ' field but still reaches the SetDictColumnGetWs call after the Select.
            Select Case strKey
                Case enumUMStockUpdated.BasePrice
                    oSymbol.BasePrice = strValue
                Case enumUMStockUpdated.DE
                    oSymbol.DE = strValue
                Case enumUMStockUpdated.InvestmentCashFlow
                    oSymbol.InvestmentCashFlow = strValue
                Case enumUMStockUpdated.OperatingCashFlow
                    oSymbol.OperatingCashFlow = strValue
                Case enumUMStockUpdated.InventoryTurnover
                    oSymbol.InventoryTurnover = strValue
                Case enumUMStockUpdated.FixedAssetTurnover
                    oSymbol.FixedAssetTurnover = strValue
                Case enumUMStockUpdated.Asset
                    oSymbol.Asset = strValue
                Case enumUMStockUpdated.TotalAssetTurnover
                    oSymbol.TotalAssetTurnover = strValue
                Case enumUMStockUpdated.BlockTrade
                    oSymbol.BlockTrade = strValue
                Case enumUMStockUpdated.Deals
                    oSymbol.Deals = strValue
                Case enumUMStockUpdated.Multiplier
                    oSymbol.Multiplier = strValue
                Case enumUMStockUpdated.OpenInt
                    oSymbol.OpenInt = strValue
                Case enumUMStockUpdated.PriorClose
                    oSymbol.PriorClose = strValue
                Case enumUMStockUpdated.PriorSettle
                    oSymbol.PriorSettle = strValue
                Case enumUMStockUpdated.Settle
                    oSymbol.Settle = strValue
                Case enumUMStockUpdated.InstrumentClassId
                    oSymbol.InstrumentClassId = strValue
                Case enumUMStockUpdated.MarketCodeId
                    oSymbol.MarketCodeId = strValue
                Case enumUMStockUpdated.Symbol
                    ' The symbol text is decoded before it is stored, so KeySymbol is keyed on the
                    ' decoded form and lookups must use that form too.
                    strValue = oEncryptDecrypt.Decode(strValue)
                    oSymbol.Symbol = strValue
                    ' The ContainsKey guard keeps the first row registered for a symbol; a later
                    ' row with the same symbol does not replace it.
                    If Not oPages.ActivePage.KeySymbol.ContainsKey(oSymbol.Symbol) Then
                        oPages.ActivePage.KeySymbol.Add(oSymbol.Symbol, oSymbol.Row)
                    End If
                Case enumUMStockUpdated.Secnum
                    ' CDbl throws on non-numeric text, which jumps to the outer Catch and skips
                    ' the SetDictColumnGetWs call for this key.
                    oSymbol.Secnum = CDbl(strValue)
                    ' The symbol-to-row entry is also added here, so whichever of Symbol or Secnum
                    ' arrives later still finds the symbol key present once the symbol is known.
                    If Not oPages.ActivePage.KeySymbol.ContainsKey(oSymbol.Symbol) Then
                        oPages.ActivePage.KeySymbol.Add(oSymbol.Symbol, oSymbol.Row)
                    End If
                    If Not oPages.ActivePage.KeySecnum.ContainsKey(oSymbol.Secnum) Then
                        oPages.ActivePage.KeySecnum.Add(oSymbol.Secnum, oSymbol.Row)
                    End If
                Case enumUMStockUpdated.Last
                    oSymbol.Last = ChkVal(strValue)
                    ' StrW_W is derived from the Last value that has just been stored, run through
                    ' ChkVal a second time.
                    oSymbol.StrW_W = ChkVal(oSymbol.Last)
                Case enumUMStockUpdated.Chg
                    oSymbol.Chg = strValue
                Case enumUMStockUpdated.PerChg
                    oSymbol.PerChg = strValue
                Case enumUMStockUpdated.Prev
                    oSymbol.Prev = ChkVal(strValue)
                    ' A zero previous close triggers an IPO price lookup for the symbol, giving a
                    ' reference price when there is no prior close.
                    If oSymbol.Prev = 0 Then
                        oSymbol.IPO = GetIPOPrice(oSymbol.Symbol)
                    End If
                Case enumUMStockUpdated.Open
                    oSymbol.Open = ChkVal(strValue)
                Case enumUMStockUpdated.High
                    oSymbol.High = ChkVal(strValue)
                Case enumUMStockUpdated.Low
                    oSymbol.Low = ChkVal(strValue)
                Case enumUMStockUpdated.AccVol
                    oSymbol.AccVol = ChkVal(strValue)
                Case enumUMStockUpdated.AccVal
                    oSymbol.AccVal = ChkVal(strValue)
                Case enumUMStockUpdated.Time
                    oSymbol.Time = strValue
                Case enumUMStockUpdated.PerMarket
                    oSymbol.PerMarket = ChkVal(strValue)
                Case enumUMStockUpdated.Impact
                    oSymbol.Impact = ChkVal(strValue)
                Case enumUMStockUpdated.BuyVol
                    oSymbol.BuyVol = ChkVal(strValue)
                Case enumUMStockUpdated.SellVol
                    oSymbol.SellVol = ChkVal(strValue)
                Case enumUMStockUpdated.PerBuyVol
                    oSymbol.PerBuyVol = ChkVal(strValue)
                Case enumUMStockUpdated.PerSellVol
                    oSymbol.PerSellVol = ChkVal(strValue)
                Case enumUMStockUpdated.Bid1
                    oSymbol.Bid1 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid2
                    oSymbol.Bid2 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid3
                    oSymbol.Bid3 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol1
                    oSymbol.BidVol1 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol2
                    oSymbol.BidVol2 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol3
                    oSymbol.BidVol3 = ChkVal(strValue)
                Case enumUMStockUpdated.Off1
                    oSymbol.Off1 = ChkVal(strValue)
                Case enumUMStockUpdated.Off2
                    oSymbol.Off2 = ChkVal(strValue)
                Case enumUMStockUpdated.Off3
                    oSymbol.Off3 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol1
                    oSymbol.OffVol1 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol2
                    oSymbol.OffVol2 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol3
                    oSymbol.OffVol3 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid4
                    oSymbol.Bid4 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid5
                    oSymbol.Bid5 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid6
                    oSymbol.Bid6 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid7
                    oSymbol.Bid7 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid8
                    oSymbol.Bid8 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid9
                    oSymbol.Bid9 = ChkVal(strValue)
                Case enumUMStockUpdated.Bid10
                    oSymbol.Bid10 = ChkVal(strValue)
                Case enumUMStockUpdated.Off4
                    oSymbol.Off4 = ChkVal(strValue)
                Case enumUMStockUpdated.Off5
                    oSymbol.Off5 = ChkVal(strValue)
                Case enumUMStockUpdated.Off6
                    oSymbol.Off6 = ChkVal(strValue)
                Case enumUMStockUpdated.Off7
                    oSymbol.Off7 = ChkVal(strValue)
                Case enumUMStockUpdated.Off8
                    oSymbol.Off8 = ChkVal(strValue)
                Case enumUMStockUpdated.Off9
                    oSymbol.Off9 = ChkVal(strValue)
                Case enumUMStockUpdated.Off10
                    oSymbol.Off10 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol4
                    oSymbol.BidVol4 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol5
                    oSymbol.BidVol5 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol6
                    oSymbol.BidVol6 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol7
                    oSymbol.BidVol7 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol8
                    oSymbol.BidVol8 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol9
                    oSymbol.BidVol9 = ChkVal(strValue)
                Case enumUMStockUpdated.BidVol10
                    oSymbol.BidVol10 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol4
                    oSymbol.OffVol4 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol5
                    oSymbol.OffVol5 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol6
                    oSymbol.OffVol6 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol7
                    oSymbol.OffVol7 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol8
                    oSymbol.OffVol8 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol9
                    oSymbol.OffVol9 = ChkVal(strValue)
                Case enumUMStockUpdated.OffVol10
                    oSymbol.OffVol10 = ChkVal(strValue)
                Case enumUMStockUpdated.Avg
                    oSymbol.Avg = strValue
                Case enumUMStockUpdated.PO
                    ' IsNumeric is checked first so CDbl never sees non-numeric text, because
                    ' AndAlso short-circuits. For example "12.5" is stored as is, while "0", "-1"
                    ' or "abc" become "N/A".
                    If IsNumeric(strValue) AndAlso CDbl(strValue) > 0 Then
                        oSymbol.PO = strValue
                    Else
                        oSymbol.PO = "N/A"
                    End If
                Case enumUMStockUpdated.PremiumSeq
                    ' PerPremium is only filled while its current value is not numeric, so once a
                    ' numeric premium is stored, later PremiumSeq values are ignored.
                    If Not IsNumeric(oSymbol.PerPremium) Then
                        oSymbol.PerPremium = strValue
                    End If
                Case enumUMStockUpdated.BoardLot
                    oSymbol.BoardLot = ChkVal(strValue)
                Case enumUMStockUpdated.Ceiling
                    oSymbol.Ceiling = strValue
                Case enumUMStockUpdated.Floor
                    oSymbol.Floor = strValue
                Case enumUMStockUpdated.Flag
                    oSymbol.Flag = strValue
                Case enumUMStockUpdated.High52wk
                    oSymbol.High52wk = ChkVal(strValue)
                Case enumUMStockUpdated.Low52wk
                    oSymbol.Low52wk = ChkVal(strValue)
                Case enumUMStockUpdated.AtoCVol
                    oSymbol.AtoCVol = ChkVal(strValue)
                Case enumUMStockUpdated.PerAtoCVol
                    oSymbol.PerAtoCVol = ChkVal(strValue)
                Case enumUMStockUpdated.BigLot
                    oSymbol.BigLot = ChkVal(strValue)
                Case enumUMStockUpdated.PerYield
                    oSymbol.PerYield = ChkVal(strValue)
                Case enumUMStockUpdated.MarketCap
                    oSymbol.MarketCap = ChkVal(strValue)
                Case enumUMStockUpdated.Industry
                    oSymbol.Industry = strValue
                Case enumUMStockUpdated.Sector
                    oSymbol.Sector = strValue
                Case enumUMStockUpdated.Swing
                    oSymbol.Swing = ChkVal(strValue)
                Case enumUMStockUpdated.PerSwing
                    oSymbol.PerSwing = ChkVal(strValue)
                Case enumUMStockUpdated.PerCompare
                    oSymbol.PerCompare = ChkVal(strValue)
                Case enumUMStockUpdated.PE
                    oSymbol.PE = ChkVal(strValue)
                Case enumUMStockUpdated.PBV
                    oSymbol.PBV = ChkVal(strValue)
                Case enumUMStockUpdated.EPS
                    oSymbol.EPS = ChkVal(strValue)
                Case enumUMStockUpdated.DividentYield
                    oSymbol.DividendYield = ChkVal(strValue)
                Case enumUMStockUpdated.PerFluct
                    oSymbol.PerFluct = ChkVal(strValue)
                Case enumUMStockUpdated.ListedShare
                    oSymbol.ListedShare = ChkVal(strValue)
                    ' Market cap in millions is recomputed from the listed shares and the Last
                    ' value currently held. For example 2,000,000 shares at a Last of 5.5 gives
                    ' 11. If Last has not arrived yet, the existing Last is used, and a later
                    ' MarketCap key overwrites this value.
                    oSymbol.MarketCap = (oSymbol.ListedShare * oSymbol.Last) / 1000000
                Case enumUMStockUpdated.ExcForeign
                    oSymbol.ExcForeign = ChkVal(strValue)
                Case enumUMStockUpdated.LastStkPrice_W
                    oSymbol.LastStkPrice_W = ChkVal(strValue)
                    ' The stock price is also kept as text with two decimals and a leading zero,
                    ' so 0.5 becomes "0.50".
                    oSymbol.StrS_W = FormatNumber(oSymbol.LastStkPrice_W, 2, TriState.True)
                Case enumUMStockUpdated.ConverRatio_W
                    oSymbol.ConverRatio_W = ChkVal(strValue)
                Case enumUMStockUpdated.ExcercisePrice_W
                    oSymbol.ExcercisePrice_W = ChkVal(strValue)
                Case enumUMStockUpdated.BookNetVal
                    oSymbol.BookNetVal = ChkVal(strValue)
                Case enumUMStockUpdated.ComID
                    oSymbol.ComID = ChkVal(strValue)
                Case enumUMStockUpdated.ItemPeriod_W 'ExpirDate_W
                    ' Empty or "N/A" values leave both ItemPeriod_W and ExpirDate_W unchanged.
                    If strValue = "" OrElse strValue = "N/A" Then Exit Select
                    Dim strValue1() As String = Nothing
                    Try
                        ' The slash-separated parts are reversed, so a value "A/B/C" becomes
                        ' "C/B/A". Fewer than three parts raises an index error that the inner
                        ' Catch handles.
                        strValue1 = strValue.Split("/"c)
                        oSymbol.ItemPeriod_W = strValue1(2) & "/" & strValue1(1) & "/" & strValue1(0)
                        ' If CDate fails here, ItemPeriod_W has already been set, but the Catch
                        ' clears it while ExpirDate_W keeps its earlier value.
                        oSymbol.ExpirDate_W = CDate(strValue).ToString("yyyy-MM-dd")
                    Catch ex As Exception
                        oSymbol.ItemPeriod_W = ""
                    End Try
                Case enumUMStockUpdated.StrK_W
                    oSymbol.StrK_W = ChkVal(strValue)
                    oSymbol.StrX_W = ChkVal(strValue)
                    ' The exercise price is overwritten by the StrK value, so between the
                    ' ExcercisePrice_W and StrK_W keys, whichever arrives later determines
                    ' ExcercisePrice_W.
                    oSymbol.ExcercisePrice_W = oSymbol.StrX_W
                Case enumUMStockUpdated.Turnover_W
                    oSymbol.Turnover_W = ChkVal(strValue)
                Case enumUMStockUpdated.NoWarrant_W
                    oSymbol.NoWarrant_W = ChkVal(strValue)
                Case enumUMStockUpdated.Volatility_W
                    oSymbol.Volatility_W = ChkVal(strValue)
                Case enumUMStockUpdated.Nu_W
                    oSymbol.Nu_W = ChkVal(strValue)
                Case enumUMStockUpdated.PrevLastStkPrice_W
                    oSymbol.PrevLastStkPrice_W = ChkVal(strValue)
                    ' Same rule as the Prev case: a zero previous stock price fills IPOStk_W from
                    ' the IPO lookup for this symbol.
                    If oSymbol.PrevLastStkPrice_W = 0 Then
                        oSymbol.IPOStk_W = GetIPOPrice(oSymbol.Symbol)
                    End If
                Case enumUMStockUpdated.CeilingStk_W
                    oSymbol.CeilingStk_W = ChkVal(strValue)
                Case enumUMStockUpdated.FloorStk_W
                    oSymbol.FloorStk_W = ChkVal(strValue)
                Case enumUMStockUpdated.DividentYield_W
                    oSymbol.DividentYield_W = ChkVal(strValue)
                Case enumUMStockUpdated.ExpirDate_W 'synonym MaxPOTime
                    ' This key updates control-level fields rather than the symbol: SetMai symbols
                    ' set MaxPOTimeSET, and every other symbol type sets MaxPOTimeTFEX. An empty
                    ' value changes neither field.
                    If strValue <> "" Then
                        ' Text that parses as a date is normalised to "yyyy-MM-dd HH:mm:ss", and
                        ' anything else is stored exactly as received.
                        If IsDate(strValue) Then
                            If oSymbol.SymbolType = enumSymbolType.SetMai Then
                                MaxPOTimeSET = Format(CDate(strValue), "yyyy-MM-dd HH:mm:ss")
                            Else
                                MaxPOTimeTFEX = Format(CDate(strValue), "yyyy-MM-dd HH:mm:ss")
                            End If
                        Else
                            If oSymbol.SymbolType = enumSymbolType.SetMai Then
                                MaxPOTimeSET = strValue
                            Else
                                MaxPOTimeTFEX = strValue
                            End If
                        End If
                    End If
                Case enumUMStockUpdated.POTime
                    ' Unlike the ExpirDate_W case, empty text is not skipped: IsDate is false for
                    ' it, so POTime is set to the empty string.
                    If IsDate(strValue) Then
                        oSymbol.POTime = Format(CDate(strValue), "yyyy-MM-dd HH:mm:ss")
                    Else
                        oSymbol.POTime = strValue
                    End If
                Case enumUMStockUpdated.ShareType
                    oSymbol.ShareType = strValue
                Case enumUMStockUpdated.UnderSymbol
                    ' The underlying symbol is decoded like Symbol, and dictUnderSymbol maps each
                    ' underlying symbol to the list of grid rows that reference it.
                    oSymbol.UnderSymbol = oEncryptDecrypt.Decode(strValue)
                    If Not oPages.ActivePage.dictUnderSymbol.ContainsKey(oSymbol.UnderSymbol) Then
                        Dim lst As New Generic.List(Of Integer)
                        lst.Add(oSymbol.Row)
                        oPages.ActivePage.dictUnderSymbol.Add(oSymbol.UnderSymbol, lst)
                    Else
                        ' For an underlying symbol already present, this row is appended to its
                        ' existing list, so one underlying symbol can point to several rows.
                        oPages.ActivePage.dictUnderSymbol(oSymbol.UnderSymbol).Add(oSymbol.Row)
                    End If
                Case enumUMStockUpdated.POVolume
                    ' Non-numeric volumes, including empty text, are stored as "0" so that
                    ' POVolume always holds numeric text.
                    If IsNumeric(strValue) Then
                        oSymbol.POVolume = strValue
                    Else
                        oSymbol.POVolume = "0"
                    End If
                Case enumUMStockUpdated.OptionType_W
                    oSymbol.OptionType_W = strValue
                Case enumUMStockUpdated.CODE_CF_Old
                    ' Each of the two old code keys registers the other key here, and the call
                    ' after the Select registers the received key itself, so receiving either one
                    ' registers both for the symbol.
                    oPages.ActivePage.SetDictColumnGetWs(enumUMStockUpdated.CODE_WS_Old, oSymbol.Symbol)
                Case enumUMStockUpdated.CODE_WS_Old
                    oPages.ActivePage.SetDictColumnGetWs(enumUMStockUpdated.CODE_CF_Old, oSymbol.Symbol)

            End Select

            ' This runs for every key that reaches the end without an exception, including keys
            ' that matched no case, and records the key against the symbol's current Symbol value.
            oPages.ActivePage.SetDictColumnGetWs(strKey, oSymbol.Symbol)
            ' Setting the variable to Nothing only drops this local reference; the active symbol
            ' itself is not affected.
            oSymbol = Nothing
        Catch ex As Exception
            ' Any failure is reported with the method name and exception message and is not
            ' rethrown, so the caller keeps processing later fields. Assignments made before the
            ' failure remain in place.
            RaiseEvent SendErrorMsg("Sub SetValueToList ", ex.Message)
        End Try
    End Sub
#End Region
End Class
