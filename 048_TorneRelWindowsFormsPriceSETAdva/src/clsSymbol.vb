' Stores one symbol's quote, order-book depth, warrant and fundamental figures as properties over
' backing fields, and almost every accessor just returns or writes its field. Most setters write
' only when the new value differs under VB's <> operator, while a smaller group assigns
' unconditionally. The two styles differ visibly only in edge cases such as Nothing versus "",
' Decimal scale and signed zero. Bid2, Bid3, Off2 and Off3 are the only getters here that round on
' read, each asking StringFormat for the digit count. SymbolType and StringFormat are computed on
' each read rather than stored. No member here raises events or validates input, so range, sign
' and format rules are left to callers.
Imports TorneRel.Libraries.Warrant

Partial Public Class clsSymbol

    Private libWarrant As libWarrant

    ''' <summary>
    ''' BasePrice through InstrumentClassId assign without the change check used by the other
    ''' setters. Here an assigned "" replaces Nothing, whereas in the checked String setters it does
    ''' not.
    ''' </summary>
    Public Property BasePrice As Double
        Get
            Return dblBasePrice
        End Get
        Set(value As Double)
            ' Any Double is accepted, including NaN, infinities and negatives, and is returned
            ' unchanged by the getter.
            dblBasePrice = value
        End Set
    End Property

    ''' <summary>
    ''' Because the Decimal is stored as given, its scale is kept too: assigning 1.50D and reading
    ''' it back gives a value whose ToString is "1.50", not "1.5".
    ''' </summary>
    Public Property DE As Decimal
        Get
            Return decDE
        End Get
        Set(value As Decimal)
            decDE = value
        End Set
    End Property
    ''' <summary>
    ''' No sign or range rule is applied, so negative and zero cash flows are stored exactly as
    ''' assigned.
    ''' </summary>
    Public Property InvestmentCashFlow As Decimal
        Get
            Return decInvestmentCashFlow
        End Get
        Set(value As Decimal)
            decInvestmentCashFlow = value
        End Set
    End Property
    ''' <summary>
    ''' Stored independently of InvestmentCashFlow; nothing here combines or cross-checks the two
    ''' cash-flow figures.
    ''' </summary>
    Public Property OperatingCashFlow As Decimal
        Get
            Return decOperatingCashFlow
        End Get
        Set(value As Decimal)
            decOperatingCashFlow = value
        End Set
    End Property


    ''' <summary>
    ''' Zero and negative turnovers are stored as given; nothing in these accessors divides by them,
    ''' so no division error can arise here.
    ''' </summary>
    Public Property InventoryTurnover As Decimal
        Get
            Return decInventoryTurnover
        End Get
        Set(value As Decimal)
            decInventoryTurnover = value
        End Set
    End Property


    Public Property FixedAssetTurnover As Decimal
        Get
            Return decFixedAssetTurnover
        End Get
        Set(value As Decimal)
            decFixedAssetTurnover = value
        End Set
    End Property


    ''' <summary>
    ''' Asset is stored on its own; TotalAssetTurnover and FixedAssetTurnover are not derived from
    ''' it, so updating one leaves the others as they were.
    ''' </summary>
    Public Property Asset As Decimal
        Get
            Return decAsset
        End Get
        Set(value As Decimal)
            decAsset = value
        End Set
    End Property

    Public Property TotalAssetTurnover As Decimal
        Get
            Return decTotalAssetTurnover
        End Get
        Set(value As Decimal)
            decTotalAssetTurnover = value
        End Set
    End Property

    ''' <summary>
    ''' The unconditional write also works in the other direction: assigning Nothing over a stored
    ''' "" replaces it, so code that tests this field with Is Nothing must expect either form.
    ''' </summary>
    Public Property MarketStatus As String
        Get
            Return strMarketStatus
        End Get
        Set(value As String)
            strMarketStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Text is kept exactly as given, with case and any surrounding spaces intact; nothing here
    ''' trims or normalises it.
    ''' </summary>
    Public Property MarketCodeId As String
        Get
            Return strMarketCodeId
        End Get
        Set(value As String)
            strMarketCodeId = value
        End Set
    End Property

    Public Property InstrumentClassId As String
        Get
            Return strInstrumentClassId
        End Get
        Set(value As String)
            strInstrumentClassId = value
        End Set
    End Property

    ''' <summary>
    ''' This is not cached: every read calls CalNumberDigit again. The Bid2, Bid3, Off2 and Off3
    ''' getters read it on each access and pass it to FormatNumber as the number of digits after the
    ''' decimal point.
    ''' </summary>
    Public ReadOnly Property StringFormat As Integer
        Get
            Return CalNumberDigit()
        End Get
    End Property
    ''' <summary>
    ''' For Integer the check is plain equality, so the stored value afterwards always equals the
    ''' one assigned.
    ''' </summary>
    Public Property Deals As Integer
        Get
            Return intDeals
        End Get
        Set(value As Integer)
            If intDeals <> value Then
                intDeals = value
            End If
        End Set
    End Property

    Public Property BlockTrade() As String
        Get
            Return strBlockTrade
        End Get
        Set(ByVal Value As String)
            ' The <> test follows the project's Option Compare setting: under Binary, "abc" and
            ' "ABC" differ and the new casing is stored, while under Text they compare equal and
            ' the old casing stays. Assigning Nothing over a stored "" is also skipped, so the
            ' field keeps the empty string.
            If strBlockTrade <> Value Then
                strBlockTrade = Value
            End If
        End Set
    End Property
    Public Property Multiplier() As String
        Get
            Return strMultiplier
        End Get
        Set(ByVal Value As String)
            ' Kept as text, so a caller that multiplies by it must convert it first, and that
            ' conversion reads separators according to the current culture.
            If strMultiplier <> Value Then
                strMultiplier = Value
            End If
        End Set
    End Property
    Public Property OpenInt() As String
        Get
            Return strOpenInt
        End Get
        Set(ByVal Value As String)
            ' Stored as text with the same change check as BlockTrade; no numeric parsing or
            ' validation happens on write.
            If strOpenInt <> Value Then
                strOpenInt = Value
            End If
        End Set
    End Property
    Public Property Settle() As String
        Get
            Return strSettle
        End Get
        Set(ByVal Value As String)
            If strSettle <> Value Then
                strSettle = Value
            End If
        End Set
    End Property
    Public Property PriorClose() As String
        Get
            Return strPriorClose
        End Get
        Set(ByVal Value As String)
            ' No member here derives Chg or PerChg from PriorClose, PriorSettle and Last; each is
            ' stored only as assigned, so a caller that updates one must update the others itself.
            If strPriorClose <> Value Then
                strPriorClose = Value
            End If
        End Set
    End Property
    Public Property PriorSettle() As String
        Get
            Return strPriorSettle
        End Get
        Set(ByVal Value As String)
            If strPriorSettle <> Value Then
                strPriorSettle = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Computed on every read by GetSymbolType and never stored, so there is no setter and no field
    ''' behind it.
    ''' </summary>
    Public ReadOnly Property SymbolType() As enumSymbolType
        Get
            Return GetSymbolType()
        End Get
    End Property
    Public Property OptionType_W() As String
        Get
            Return strOptionType_W
        End Get
        Set(ByVal Value As String)
            ' Stored as free text; nothing here restricts it to a fixed set of values.
            If strOptionType_W <> Value Then
                strOptionType_W = Value
            End If
        End Set
    End Property
    Public Property PerDiscountPremium() As Decimal
        Get
            Return decPerDiscountPremium
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal <> ignores scale, so 2.50D assigned over a stored 2.5D is skipped and the
            ' field keeps 2.5, whose ToString gives "2.5". Only a numeric change, such as 2.5 to
            ' 2.51, is written.
            If decPerDiscountPremium <> Value Then
                decPerDiscountPremium = Value
            End If
        End Set
    End Property
    Public Property DiscountPremium() As Decimal
        Get
            Return decDiscountPremium
        End Get
        Set(ByVal Value As Decimal)
            ' The same scale rule as PerDiscountPremium applies, so the displayed number of
            ' trailing zeros depends on which equal value was stored first.
            If decDiscountPremium <> Value Then
                decDiscountPremium = Value
            End If
        End Set
    End Property
    Public Property POVolume() As String
        Get
            Return strPOVolume
        End Get
        Set(ByVal Value As String)
            ' Volume is kept as text, so nothing here sums it or compares it numerically with
            ' other volumes.
            If strPOVolume <> Value Then
                strPOVolume = Value
            End If
        End Set
    End Property
    Public Property UnderSymbol() As String
        Get
            Return strUnderSymbol
        End Get
        Set(ByVal Value As String)
            ' Stored only as text; nothing here looks up or links to another symbol from it.
            If strUnderSymbol <> Value Then
                strUnderSymbol = Value
            End If
        End Set
    End Property
    Public Property ShareType() As String
        Get
            Return strShareType
        End Get
        Set(ByVal Value As String)
            ' Stored with the usual String change check; no list of allowed values is enforced.
            If strShareType <> Value Then
                strShareType = Value
            End If
        End Set
    End Property

    Public Property POTime() As String
        Get
            Return strPOTime
        End Get
        Set(ByVal Value As String)
            ' Kept as text, so no time parsing or time-zone handling happens here; caller
            ' comparisons on it are string comparisons unless they convert first.
            If strPOTime <> Value Then
                strPOTime = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The _W members hold warrant figures. Their accessors only store and return them; none are
    ''' computed, parsed or validated here. Most are kept as text exactly as assigned, while
    ''' IPOStk_W, Trading_W, RiskFreeRate_W, StrK_W and Ssq_W are Double.
    ''' </summary>
    Public Property IPOStk_W() As Double
        Get
            Return dblIPOStk_W
        End Get
        Set(ByVal Value As Double)
            ' Double <> treats 0.0 and -0.0 as equal, so assigning -0.0 over a stored 0.0 is
            ' skipped and the old zero's sign is kept.
            If dblIPOStk_W <> Value Then
                dblIPOStk_W = Value
            End If
        End Set
    End Property

    Public Property FloorStk_W() As String
        Get
            Return strFloorStk_W
        End Get

        Set(ByVal Value As String)
            ' FloorStk_W and CeilingStk_W are independent text fields; nothing here compares them
            ' or keeps one below the other.
            If strFloorStk_W <> Value Then
                strFloorStk_W = Value
            End If
        End Set
    End Property

    Public Property CeilingStk_W() As String
        Get
            Return strCeilingStk_W
        End Get
        Set(ByVal Value As String)
            If strCeilingStk_W <> Value Then
                strCeilingStk_W = Value
            End If
        End Set
    End Property
    Public Property PrevLastStkPrice_W() As String
        Get
            Return strPrevLastStkPrice_W
        End Get
        Set(ByVal Value As String)
            ' Held apart from LastStkPrice_W; nothing here moves the last price into this field
            ' when a new one arrives.
            If strPrevLastStkPrice_W <> Value Then
                strPrevLastStkPrice_W = Value
            End If
        End Set
    End Property
    Public Property Nu_W() As String
        Get
            Return strNu_W
        End Get
        Set(ByVal Value As String)
            If strNu_W <> Value Then
                strNu_W = Value
            End If
        End Set
    End Property
    Public Property DateNow_W() As String
        Get
            Return strDateNow_W
        End Get
        Set(ByVal Value As String)
            ' Kept as text rather than a Date, so no parsing or calendar check happens on
            ' assignment.
            If strDateNow_W <> Value Then
                strDateNow_W = Value
            End If
        End Set
    End Property
    Public Property StrS_W() As String
        Get
            Return strStrS_W
        End Get
        Set(ByVal Value As String)
            If strStrS_W <> Value Then
                strStrS_W = Value
            End If
        End Set
    End Property
    Public Property Ssq_W() As Double
        Get
            Return dblSsq_W
        End Get
        Set(ByVal Value As Double)
            ' NaN never compares equal to anything, so NaN <> NaN is True and assigning NaN always
            ' writes, even over a stored NaN.
            If dblSsq_W <> Value Then
                dblSsq_W = Value
            End If
        End Set
    End Property
    Public Property DividentYield_W() As String
        Get
            Return strDividentYield_W
        End Get
        Set(ByVal Value As String)
            If strDividentYield_W <> Value Then
                strDividentYield_W = Value
            End If
        End Set
    End Property
    Public Property InOutMoney_W() As String
        Get
            Return strInOutMoney_W
        End Get
        Set(ByVal Value As String)
            If strInOutMoney_W <> Value Then
                strInOutMoney_W = Value
            End If
        End Set
    End Property
    Public Property DeltaElaticity_W() As String
        Get
            Return strDeltaElaticity_W
        End Get
        Set(ByVal Value As String)
            ' Like the other _W text fields, the value is stored exactly as formatted by whoever
            ' assigns it.
            If strDeltaElaticity_W <> Value Then
                strDeltaElaticity_W = Value
            End If
        End Set
    End Property
    Public Property Delta_W() As String
        Get
            Return strDelta_W
        End Get
        Set(ByVal Value As String)
            If strDelta_W <> Value Then
                strDelta_W = Value
            End If
        End Set
    End Property
    Public Property GearingRatio_W() As String
        Get
            Return strGearingRatio_W
        End Get
        Set(ByVal Value As String)
            If strGearingRatio_W <> Value Then
                strGearingRatio_W = Value
            End If
        End Set
    End Property
    Public Property PremiumOnBS_W() As String
        Get
            Return strPremiumOnBS_W
        End Get
        Set(ByVal Value As String)
            If strPremiumOnBS_W <> Value Then
                strPremiumOnBS_W = Value
            End If
        End Set
    End Property
    Public Property AllInPremium_W() As String
        Get
            Return strAllInPremium_W
        End Get
        Set(ByVal Value As String)
            If strAllInPremium_W <> Value Then
                strAllInPremium_W = Value
            End If
        End Set
    End Property
    Public Property BlackScholes_W() As String
        Get
            Return strBlackScholes_W
        End Get
        Set(ByVal Value As String)
            If strBlackScholes_W <> Value Then
                strBlackScholes_W = Value
            End If
        End Set
    End Property
    Public Property Volatility_W() As String
        Get
            Return strVolatility_W
        End Get
        Set(ByVal Value As String)
            If strVolatility_W <> Value Then
                strVolatility_W = Value
            End If
        End Set
    End Property
    Public Property Period_W() As String
        Get
            Return strPeriod_W
        End Get
        Set(ByVal Value As String)
            If strPeriod_W <> Value Then
                strPeriod_W = Value
            End If
        End Set
    End Property
    Public Property RiskFreeRate_W() As Double
        Get
            Return dblRiskFreeRate_W
        End Get
        Set(ByVal Value As Double)
            ' Stored as a raw Double; whether it holds a fraction such as 0.02 or a percentage
            ' such as 2 is not checked here, so every caller must use the same form.
            If dblRiskFreeRate_W <> Value Then
                dblRiskFreeRate_W = Value
            End If
        End Set
    End Property
    Public Property Trading_W() As Double
        Get
            Return dblTrading_W
        End Get
        Set(ByVal Value As Double)
            ' Subject to the same Double comparison rules as IPOStk_W: signed zeros compare equal
            ' and NaN always counts as a change.
            If dblTrading_W <> Value Then
                dblTrading_W = Value
            End If
        End Set
    End Property
    Public Property NoWarrant_W() As String
        Get
            Return strNoWarrant_W
        End Get
        Set(ByVal Value As String)
            If strNoWarrant_W <> Value Then
                strNoWarrant_W = Value
            End If
        End Set
    End Property
    Public Property Turnover_W() As String
        Get
            Return strTurnover_W
        End Get
        Set(ByVal Value As String)
            If strTurnover_W <> Value Then
                strTurnover_W = Value
            End If
        End Set
    End Property
    Public Property StrW_W() As String
        Get
            Return strStrW_W
        End Get
        Set(ByVal Value As String)
            If strStrW_W <> Value Then
                strStrW_W = Value
            End If
        End Set
    End Property
    Public Property ExcercisePrice_W() As String
        Get
            Return strExcercisePrice_W
        End Get
        Set(ByVal Value As String)
            If strExcercisePrice_W <> Value Then
                strExcercisePrice_W = Value
            End If
        End Set
    End Property
    Public Property StrX_W() As String
        Get
            Return strStrX_W
        End Get
        Set(ByVal Value As String)
            If strStrX_W <> Value Then
                strStrX_W = Value
            End If
        End Set
    End Property
    Public Property StrK_W() As Double
        Get
            Return dblStrK_W
        End Get
        Set(ByVal Value As Double)
            ' Held as a Double while StrX_W and ExcercisePrice_W are text; nothing here keeps
            ' these three in step.
            If dblStrK_W <> Value Then
                dblStrK_W = Value
            End If
        End Set
    End Property
    Public Property ConverRatio_W() As String
        Get
            Return strConverRatio_W
        End Get
        Set(ByVal Value As String)
            If strConverRatio_W <> Value Then
                strConverRatio_W = Value
            End If
        End Set
    End Property
    Public Property ItemPeriod_W() As String
        Get
            Return strItemPeriod_W
        End Get
        Set(ByVal Value As String)
            ' Text only; no period arithmetic is done against DateNow_W or ExpirDate_W in these
            ' accessors.
            If strItemPeriod_W <> Value Then
                strItemPeriod_W = Value
            End If
        End Set
    End Property
    Public Property ExpirDate_W() As String
        Get
            Return strExpirDate_W
        End Get
        Set(ByVal Value As String)
            If strExpirDate_W <> Value Then
                strExpirDate_W = Value
            End If
        End Set
    End Property

    Public Property BookNetVal() As Double
        Get
            Return dblBookNetVal
        End Get
        Set(ByVal Value As Double)
            If dblBookNetVal <> Value Then
                ' Stored as given; PBV is not derived from it, so the two can disagree if only one
                ' is updated.
                dblBookNetVal = Value
            End If
        End Set
    End Property

    Public Property ComID() As String
        Get
            Return strComID
        End Get
        Set(ByVal Value As String)
            ' Compared and stored with the same Option Compare rule as the other checked String
            ' setters.
            If strComID <> Value Then
                strComID = Value
            End If
        End Set
    End Property

    Public Property LastStkPrice_W As String
        Get
            Return strLastStkPrice_W
        End Get
        Set(value As String)
            ' Stored as text even though PrevLastStkPrice_W and the Double _W fields are numeric
            ' in use; callers must convert before calculating with it.
            If strLastStkPrice_W <> value Then
                strLastStkPrice_W = value
            End If
        End Set
    End Property
    Public Property ExcForeign() As Double
        Get
            Return dblExcForeign
        End Get
        Set(ByVal Value As Double)
            If dblExcForeign <> Value Then
                ' Accepts any Double, including zero, so a caller that divides by this rate must
                ' check for zero itself.
                dblExcForeign = Value
            End If
        End Set
    End Property
    Public Property Column() As Integer
        Get
            Return intColumn
        End Get
        Set(ByVal Value As Integer)
            If intColumn <> Value Then
                ' Any Integer, including zero and negatives, is accepted; no bound against a grid
                ' or column count is applied here.
                intColumn = Value
            End If
        End Set
    End Property
    Public Property PerPremium() As String
        Get
            Return strPerPremium
        End Get
        Set(ByVal Value As String)
            If strPerPremium <> Value Then
                strPerPremium = Value
            End If
        End Set
    End Property
    Public Property Flag() As String
        Get
            Return strFlag
        End Get
        Set(ByVal Value As String)
            If strFlag <> Value Then
                ' Stored as free text; nothing here interprets particular flag values.
                strFlag = Value
            End If
        End Set
    End Property
    Public Property High52wk() As Double
        Get
            Return dblHigh52wk
        End Get
        Set(ByVal Value As Double)
            If dblHigh52wk <> Value Then
                ' High52wk and Low52wk are set independently; no rule here keeps the high at or
                ' above the low.
                dblHigh52wk = Value

            End If
        End Set
    End Property
    Public Property Low52wk() As Double
        Get
            Return dblLow52wk
        End Get
        Set(ByVal Value As Double)
            If dblLow52wk <> Value Then
                dblLow52wk = Value
            End If
        End Set
    End Property
    Public Property AtoCVol() As String
        Get
            Return strAtoCVol
        End Get
        Set(ByVal Value As String)
            If strAtoCVol <> Value Then
                ' Text volume; PerAtoCVol is not computed from it and must be assigned separately.
                strAtoCVol = Value

            End If
        End Set
    End Property
    Public Property PerAtoCVol() As String
        Get
            Return strPerAtoCVol
        End Get
        Set(ByVal Value As String)
            If strPerAtoCVol <> Value Then
                strPerAtoCVol = Value

            End If
        End Set
    End Property
    Public Property BigLot() As String
        Get
            Return strBigLot
        End Get
        Set(ByVal Value As String)
            If strBigLot <> Value Then
                ' Stored as text with the usual change check; no numeric validation is done.
                strBigLot = Value
            End If
        End Set
    End Property
    Public Property PerYield() As Double
        Get
            Return dblPerYield
        End Get
        Set(ByVal Value As Double)
            If dblPerYield <> Value Then
                ' Stored as given; it is not derived from DividendYield or DividentYield_W, which
                ' are separate fields.
                dblPerYield = Value
            End If
        End Set
    End Property
    Public Property MarketCap() As Double
        Get
            Return dblMarketCap
        End Get
        Set(ByVal Value As Double)
            If dblMarketCap <> Value Then
                ' MarketCap is stored, not computed from ListedShare and a price, so the figures
                ' can disagree if only some of them are updated.
                dblMarketCap = Value
            End If
        End Set
    End Property
    Public Property Industry() As String
        Get
            Return strIndustry
        End Get
        Set(ByVal Value As String)
            If strIndustry <> Value Then
                strIndustry = Value
            End If
        End Set
    End Property
    Public Property Sector() As String
        Get
            Return strSector
        End Get
        Set(ByVal Value As String)
            If strSector <> Value Then
                ' Industry and Sector are independent text fields; nothing here checks that a
                ' sector belongs to an industry.
                strSector = Value
            End If
        End Set
    End Property
    Public Property Swing() As String
        Get
            Return strSwing
        End Get
        Set(ByVal Value As String)
            If strSwing <> Value Then
                strSwing = Value

            End If
        End Set
    End Property
    Public Property PerSwing() As String
        Get
            Return strPerSwing
        End Get
        Set(ByVal Value As String)
            If strPerSwing <> Value Then
                ' PerSwing is not computed from Swing; both are text assigned by the caller.
                strPerSwing = Value

            End If
        End Set
    End Property
    Public Property PerCompare() As String
        Get
            Return strPerCompare
        End Get
        Set(ByVal Value As String)
            If strPerCompare <> Value Then
                strPerCompare = Value
            End If
        End Set
    End Property
    Public Property PE() As Double
        Get
            Return dblPE
        End Get
        Set(ByVal Value As Double)
            If dblPE <> Value Then
                ' NaN and infinities are accepted and returned unchanged; nothing here checks for
                ' them before they reach the caller.
                dblPE = Value
            End If
        End Set
    End Property
    Public Property PBV() As Double
        Get
            Return dblPBV
        End Get
        Set(ByVal Value As Double)
            If dblPBV <> Value Then
                ' Same Double rules as PE: signed zeros compare equal and NaN always counts as a
                ' change.
                dblPBV = Value
            End If
        End Set
    End Property
    Public Property EPS() As Double
        Get
            Return dblEPS
        End Get
        Set(ByVal Value As Double)
            If dblEPS <> Value Then
                dblEPS = Value
            End If
        End Set
    End Property
    Public Property DividendYield() As Double
        Get
            Return dblDividendYield
        End Get
        Set(ByVal Value As Double)
            If dblDividendYield <> Value Then
                ' A separate Double from DividentYield_W, which is text; nothing here keeps the
                ' two in step.
                dblDividendYield = Value
            End If
        End Set
    End Property
    Public Property PerFluct() As String
        Get
            Return strPerFluct
        End Get
        Set(ByVal Value As String)
            If strPerFluct <> Value Then
                ' Text percentage with the usual String change check; no numeric parsing is done
                ' here.
                strPerFluct = Value

            End If

        End Set
    End Property
    Public Property ListedShare() As Double
        Get
            Return dblListedShare
        End Get
        Set(ByVal Value As Double)
            If dblListedShare <> Value Then
                ' Stored as a Double, so share counts above 2^53 lose whole-number precision.
                dblListedShare = Value
            End If
        End Set
    End Property

    Public Property BidVol3() As Double
        Get
            Return dblBidVol3
        End Get
        Set(ByVal Value As Double)
            If dblBidVol3 <> Value Then
                ' The level-3 bid volume is a plain Double, while Bid3 is rounded on read; the
                ' volume is returned exactly as stored.
                dblBidVol3 = Value

            End If
        End Set
    End Property
    ''' <summary>
    ''' FormatNumber returns text rounded to StringFormat decimal places, and that text is converted
    ''' back to Double on return. The caller therefore gets the rounded number while the field keeps
    ''' full precision. For example, a stored 12.3456 with StringFormat 2 reads back as 12.35. This
    ''' implicit String to Double conversion, like the Decimal to Double ones further down, compiles
    ''' only with Option Strict Off.
    ''' </summary>
    Public Property Bid3() As Double
        Get
            ' IsNumeric guards FormatNumber, which needs a value it can read as a number; anything
            ' else takes the Else branch and is returned without rounding.
            If IsNumeric(strBid3) Then
                ' The third argument asks FormatNumber for a leading zero, so 0.456 with
                ' StringFormat 2 becomes "0.46" rather than ".46" and converts back to 0.46. With
                ' StringFormat 0 the same path turns 12.6 into "13" and returns 13. Digit grouping
                ' follows regional settings, so 1234.567 may become "1,234.57"; the conversion
                ' back uses the same culture and yields 1234.57.
                Return FormatNumber(strBid3, StringFormat, True)
            Else
                Return strBid3
            End If
        End Get
        Set(ByVal Value As Double)
            ' The comparison uses the unrounded stored value. Writing back the rounded number read
            ' from the getter (12.35 over 12.3456) therefore counts as a change and replaces the
            ' extra precision.
            If strBid3 <> Value Then
                strBid3 = Value

            End If
        End Set
    End Property
    ''' <summary>
    ''' Rounded on read to StringFormat decimal places in the same way as Bid3; the field itself is
    ''' not rounded.
    ''' </summary>
    Public Property Off3() As Double
        Get
            If IsNumeric(strOff3) Then
                ' StringFormat is read afresh here, so two reads can round differently if the
                ' count returned by CalNumberDigit changes between them.
                Return FormatNumber(strOff3, StringFormat, True)
            Else
                Return strOff3
            End If
        End Get
        Set(ByVal Value As Double)
            ' The comparison uses the unrounded stored value, as in Bid3.
            If strOff3 <> Value Then
                strOff3 = Value
            End If
        End Set
    End Property
    Public Property OffVol3() As Double
        Get
            Return dblOffVol3
        End Get
        Set(ByVal Value As Double)
            ' The level-3 offer volume is returned as stored, without the rounding applied to
            ' Off3.
            If dblOffVol3 <> Value Then
                dblOffVol3 = Value

            End If
        End Set
    End Property
    Public Property BidVol2() As Double
        Get
            Return dblBidVol2
        End Get
        Set(ByVal Value As Double)
            ' Plain Double with the usual change check; nothing here ties it to Bid2.
            If dblBidVol2 <> Value Then
                dblBidVol2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rounded on read to StringFormat decimal places in the same way as Bid3; the stored Double
    ''' keeps full precision.
    ''' </summary>
    Public Property Bid2() As Double
        Get
            If IsNumeric(strBid2) Then
                ' A StringFormat of -1 tells FormatNumber to use the regional default number of
                ' decimals instead of a fixed count.
                Return FormatNumber(strBid2, StringFormat, True)
            Else
                Return strBid2
            End If
        End Get
        Set(ByVal Value As Double)
            ' The comparison uses the unrounded stored value, so a write that differs only beyond
            ' the displayed decimals still replaces it.
            If strBid2 <> Value Then
                strBid2 = Value

            End If
        End Set
    End Property
    ''' <summary>
    ''' Rounded on read to StringFormat decimal places in the same way as Bid3; the field itself is
    ''' not rounded.
    ''' </summary>
    Public Property Off2() As Double
        Get
            If IsNumeric(strOff2) Then
                ' Rounds the same way as Bid2, so Bid2 and Off2 always use the same digit count
                ' when read at the same moment.
                Return FormatNumber(strOff2, StringFormat, True)
            Else
                Return strOff2
            End If
        End Get
        Set(ByVal Value As Double)
            ' The comparison uses the unrounded stored value, as in Bid3.
            If strOff2 <> Value Then
                strOff2 = Value
            End If
        End Set
    End Property
    Public Property OffVol2() As Double
        Get
            Return dblOffVol2
        End Get
        Set(ByVal Value As Double)
            ' Returned unrounded; only the level 2 and 3 prices go through FormatNumber.
            If dblOffVol2 <> Value Then
                dblOffVol2 = Value
            End If
        End Set
    End Property
    Public Property PerSellVol() As String
        Get
            Return strPerSellVol
        End Get
        Set(ByVal Value As String)
            ' PerSellVol and PerBuyVol are not computed from SellVol and BuyVol; all four are text
            ' assigned by the caller.
            If strPerSellVol <> Value Then
                strPerSellVol = Value
            End If
        End Set
    End Property
    Public Property PerBuyVol() As String
        Get
            Return strPerBuyVol
        End Get
        Set(ByVal Value As String)
            If strPerBuyVol <> Value Then
                strPerBuyVol = Value
            End If
        End Set
    End Property

    Public Property SellVol() As String
        Get
            Return strSellVol
        End Get
        Set(ByVal Value As String)
            ' Volume kept as text, so summing buy and sell volumes requires conversion by the
            ' caller.
            If strSellVol <> Value Then
                strSellVol = Value
            End If
        End Set
    End Property

    Public Property BuyVol() As String
        Get
            Return strBuyVol
        End Get
        Set(ByVal Value As String)
            If strBuyVol <> Value Then
                strBuyVol = Value
            End If
        End Set
    End Property
    Public Property Impact() As String
        Get
            Return strImpact
        End Get
        Set(ByVal Value As String)
            ' Stored as free text with the usual change check.
            If strImpact <> Value Then
                strImpact = Value
            End If
        End Set
    End Property

    Public Property PerMarket() As String
        Get
            Return strPerMarket
        End Get
        Set(ByVal Value As String)
            ' Text percentage; nothing here computes it from market totals.
            If strPerMarket <> Value Then
                strPerMarket = Value
            End If
        End Set
    End Property

    Public Property Low() As String
        Get
            Return strLow
        End Get
        Set(ByVal Value As String)
            ' Open, High and Low are text, unlike High52wk and Low52wk, which are Double; a
            ' numeric comparison between them requires a conversion by the caller.
            If strLow <> Value Then
                strLow = Value
            End If
        End Set
    End Property
    Public Property High() As String
        Get
            Return strHigh
        End Get
        Set(ByVal Value As String)
            If strHigh <> Value Then
                strHigh = Value
            End If
        End Set
    End Property
    Public Property Open() As String
        Get
            Return strOpen
        End Get
        Set(ByVal Value As String)
            ' Stored only as assigned; nothing here checks it against High or Low.
            If strOpen <> Value Then
                strOpen = Value
            End If
        End Set
    End Property
    Public Property IPO() As Double
        Get
            Return dblIPO
        End Get
        Set(ByVal Value As Double)
            ' A Double kept separately from IPOStk_W; assigning one does not change the other.
            If dblIPO <> Value Then
                dblIPO = Value
            End If
        End Set
    End Property
    Public Property Symbol() As String
        Get
            Return strSymbol
        End Get
        Set(ByVal Value As String)
            ' Symbol is not trimmed or upper-cased, so " AAA" and "AAA" are different stored
            ' values and both count as a change from each other.
            If strSymbol <> Value Then
                strSymbol = Value
            End If
        End Set
    End Property
    Public Property Last() As String
        Get
            Return strLast
        End Get
        Set(ByVal Value As String)
            If strLast <> Value Then
                ' Text price; nothing here converts it or updates Chg, PerChg or Avg when it
                ' changes.
                strLast = Value

            End If
        End Set
    End Property
    Public Property Chg() As String
        Get
            Return strChg
        End Get
        Set(ByVal Value As String)
            If strChg <> Value Then
                ' Stored as given, including any sign or formatting the caller supplies.
                strChg = Value

            End If
        End Set
    End Property
    Public Property PerChg() As String
        Get
            Return strPerChg
        End Get
        Set(ByVal Value As String)
            If strPerChg <> Value Then
                strPerChg = Value

            End If
        End Set
    End Property

    Public Property Avg() As String
        Get
            Return strAvg
        End Get
        Set(ByVal Value As String)
            If strAvg <> Value Then
                ' Not computed from trades here; it holds whatever text was last assigned.
                strAvg = Value

            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike Bid2 and Bid3, prices for levels 4 to 10 are returned unrounded, so any formatting to
    ''' StringFormat decimals is left to the caller. They are also assigned without a change check.
    ''' </summary>
    Public Property Bid4() As Decimal
        Get
            Return decBid4
        End Get
        Set(ByVal Value As Decimal)
            ' With no check, assigning 10.50D over 10.5D replaces the field and its scale, unlike
            ' PerDiscountPremium, which keeps the old scale.
            decBid4 = Value

        End Set
    End Property
    Public Property Bid5() As Decimal
        Get
            Return decBid5
        End Get
        Set(ByVal Value As Decimal)
            decBid5 = Value

        End Set
    End Property
    Public Property Bid6() As Decimal
        Get
            Return decBid6
        End Get
        Set(ByVal Value As Decimal)
            decBid6 = Value

        End Set
    End Property
    Public Property Bid7() As Decimal
        Get
            Return decBid7
        End Get
        Set(ByVal Value As Decimal)
            decBid7 = Value

        End Set
    End Property
    Public Property Bid8() As Decimal
        Get
            Return decBid8
        End Get
        Set(ByVal Value As Decimal)
            decBid8 = Value

        End Set
    End Property
    Public Property Bid9() As Decimal
        Get
            Return decBid9
        End Get
        Set(ByVal Value As Decimal)
            decBid9 = Value

        End Set
    End Property
    Public Property Bid10() As Decimal
        Get
            Return decBid10
        End Get
        Set(ByVal Value As Decimal)
            decBid10 = Value

        End Set
    End Property

    ''' <summary>
    ''' Offer prices for levels 4 to 10 behave like Bid4 to Bid10: returned unrounded and assigned
    ''' unconditionally.
    ''' </summary>
    Public Property Off4() As Decimal
        Get
            Return decOff4
        End Get
        Set(ByVal Value As Decimal)
            ' Unconditional write, so each assignment replaces the value and its Decimal scale
            ' even when the number is unchanged.
            decOff4 = Value

        End Set
    End Property
    Public Property Off5() As Decimal
        Get
            Return decOff5
        End Get
        Set(ByVal Value As Decimal)
            decOff5 = Value

        End Set
    End Property
    Public Property Off6() As Decimal
        Get
            Return decOff6
        End Get
        Set(ByVal Value As Decimal)
            decOff6 = Value

        End Set
    End Property
    Public Property Off7() As Decimal
        Get
            Return decOff7
        End Get
        Set(ByVal Value As Decimal)
            decOff7 = Value

        End Set
    End Property
    Public Property Off8() As Decimal
        Get
            Return decOff8
        End Get
        Set(ByVal Value As Decimal)
            decOff8 = Value

        End Set
    End Property
    Public Property Off9() As Decimal
        Get
            Return decOff9
        End Get
        Set(ByVal Value As Decimal)
            decOff9 = Value

        End Set
    End Property
    Public Property Off10() As Decimal
        Get
            Return decOff10
        End Get
        Set(ByVal Value As Decimal)
            decOff10 = Value

        End Set
    End Property

    ''' <summary>
    ''' Levels 1 to 3 volumes are plain Double fields, so they need no conversion, unlike BidVol4 to
    ''' BidVol10.
    ''' </summary>
    Public Property BidVol1() As Double
        Get
            Return dblBidVol1
        End Get
        Set(ByVal Value As Double)
            ' Exact Double comparison with the usual signed-zero and NaN behaviour.
            If dblBidVol1 <> Value Then
                dblBidVol1 = Value

            End If
        End Set
    End Property

    ''' <summary>
    ''' The field is Decimal but the property is Double. The comparison is done in Double, and
    ''' storing converts to Decimal, which throws OverflowException for NaN or values beyond
    ''' Decimal's range. Reading back may also lose digits beyond the precision Double can hold.
    ''' </summary>
    Public Property BidVol4() As Double
        Get
            Return decBidVol4
        End Get
        Set(ByVal Value As Double)
            If decBidVol4 <> Value Then
                ' Converting a Double to Decimal keeps at most 15 significant digits, so
                ' 123456789.0123456 is stored as 123456789.012346. The next assignment of the same
                ' Double then compares unequal and writes again.
                decBidVol4 = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same Double-to-Decimal conversion, 15-digit rounding and overflow rule as BidVol4.
    ''' </summary>
    Public Property BidVol5() As Double
        Get
            Return decBidVol5
        End Get
        Set(ByVal Value As Double)
            If decBidVol5 <> Value Then
                decBidVol5 = Value
            End If
        End Set
    End Property
    Public Property BidVol6() As Double
        Get
            Return decBidVol6
        End Get
        Set(ByVal Value As Double)
            If decBidVol6 <> Value Then
                decBidVol6 = Value
            End If
        End Set
    End Property
    Public Property BidVol7() As Double
        Get
            Return decBidVol7
        End Get
        Set(ByVal Value As Double)
            If decBidVol7 <> Value Then
                decBidVol7 = Value
            End If
        End Set
    End Property
    Public Property BidVol8() As Double
        Get
            Return decBidVol8
        End Get
        Set(ByVal Value As Double)
            If decBidVol8 <> Value Then
                decBidVol8 = Value
            End If
        End Set
    End Property
    Public Property BidVol9() As Double
        Get
            Return decBidVol9
        End Get
        Set(ByVal Value As Double)
            If decBidVol9 <> Value Then
                decBidVol9 = Value
            End If
        End Set
    End Property
    Public Property BidVol10() As Double
        Get
            Return decBidVol10
        End Get
        Set(ByVal Value As Double)
            ' The deepest bid volume follows the same conversion rules as levels 4 to 9.
            If decBidVol10 <> Value Then
                decBidVol10 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Offer volumes from level 4 keep Decimal on both sides, so no conversion happens here, and
    ''' they are assigned without a change check.
    ''' </summary>
    Public Property OffVol4() As Decimal
        Get
            Return decOffVol4
        End Get
        Set(ByVal Value As Decimal)
            ' Unlike BidVol4 at the same level, there is no Double round trip, so a Decimal such
            ' as 0.1D is stored and read back exactly.
            decOffVol4 = Value

        End Set
    End Property
    Public Property OffVol5() As Decimal
        Get
            Return decOffVol5
        End Get
        Set(ByVal Value As Decimal)
            ' Assigned unconditionally, so the Decimal's scale is replaced on every write.
            decOffVol5 = Value

        End Set
    End Property
    Public Property OffVol6() As Decimal
        Get
            Return decOffVol6
        End Get
        Set(ByVal Value As Decimal)
            ' Same exact Decimal storage as OffVol4 and OffVol5.
            decOffVol6 = Value

        End Set
    End Property
End Class
