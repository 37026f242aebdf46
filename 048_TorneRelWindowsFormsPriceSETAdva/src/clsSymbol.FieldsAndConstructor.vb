' Holds the market-data state for one symbol in private fields: quote and price-limit values,
' volumes, bid and offer depth up to ten levels, fundamentals, and warrant and derivative figures.
' Many values are kept as text that starts as an empty string, while numeric fields start at zero
' unless given another default. Creating an instance runs every field initializer first and then
' the constructor body, which creates a new libWarrant object. Other parts of this partial class
' read and write these fields.
Imports TorneRel.Libraries.Warrant

Partial Public Class clsSymbol

    Private strSymbol As String = ""
    Private dblSecnum As Double = 0


    ''' <summary>
    ''' The text fields from here on start as "" rather than Nothing, so calls such as Length or
    ''' Trim on a field that was never set get an empty string instead of a null reference.
    ''' </summary>
    Private strLast As String = ""
    Private strPrev As String = ""

    Private strCeiling As String = ""
    Private strFloor As String = ""
    Private strAccVol As String = ""
    Private strChg As String = ""
    Private strPerChg As String = ""
    Private strHigh As String = ""
    Private strLow As String = ""
    Private strOpen As String = ""
    Private strAccVal As String = ""
    Private strImpact As String = ""
    Private strFlag As String = ""
    Private strAvg As String = ""

    Private strPO As String = ""
    Private strBigLot As String = ""
    Private strBoardLot As String = ""
    Private strBuyVol As String = ""
    Private strSellVol As String = ""
    Private strPerBuyVol As String = ""
    Private strPerSellVol As String = ""
    Private strPerMarket As String = ""
    Private strPerCompare As String = ""

    ''' <summary>
    ''' The time starts as "08:00:00" rather than empty, so an instance that has received no update
    ''' still holds a value in hh:mm:ss form.
    ''' </summary>
    Private strTime As String = "08:00:00"

    ''' <summary>
    ''' Depth levels one to three mix types. The level-one price is a String, the level-two and
    ''' level-three prices are Doubles despite their str prefix, and all three volumes are Doubles.
    ''' Moving a price between levels therefore needs an explicit parse or conversion.
    ''' </summary>
    Private strBid1 As String = ""
    Private strBid2 As Double = 0
    Private strBid3 As Double = 0

    Private dblBidVol1 As Double = 0
    Private dblBidVol2 As Double = 0
    Private dblBidVol3 As Double = 0

    Private strOff1 As String = ""
    Private strOff2 As Double = 0
    Private strOff3 As Double = 0

    Private dblOffVol1 As Double = 0
    Private dblOffVol2 As Double = 0
    Private dblOffVol3 As Double = 0

    Private strAtoCVol As String = ""
    Private strPerAtoCVol As String = ""
    Private strSwing As String = ""
    Private strPerSwing As String = ""
    Private strPerFluct As String = ""


    ''' <summary>
    ''' Levels four to ten hold both price and volume as Decimal. Combining them with the Double
    ''' values of levels two and three needs a conversion, and every one of these fields starts at
    ''' zero.
    ''' </summary>
    Private decOffVol4 As Decimal = 0
    Private decOffVol5 As Decimal = 0
    Private decOffVol6 As Decimal = 0
    Private decOffVol7 As Decimal = 0
    Private decOffVol8 As Decimal = 0
    Private decOffVol9 As Decimal = 0
    Private decOffVol10 As Decimal = 0

    Private decBidVol4 As Decimal = 0
    Private decBidVol5 As Decimal = 0
    Private decBidVol6 As Decimal = 0
    Private decBidVol7 As Decimal = 0
    Private decBidVol8 As Decimal = 0
    Private decBidVol9 As Decimal = 0
    Private decBidVol10 As Decimal = 0

    Private decOff4 As Decimal = 0
    Private decOff5 As Decimal = 0
    Private decOff6 As Decimal = 0
    Private decOff7 As Decimal = 0
    Private decOff8 As Decimal = 0
    Private decOff9 As Decimal = 0
    Private decOff10 As Decimal = 0

    Private decBid4 As Decimal = 0
    Private decBid5 As Decimal = 0
    Private decBid6 As Decimal = 0
    Private decBid7 As Decimal = 0
    Private decBid8 As Decimal = 0
    Private decBid9 As Decimal = 0
    Private decBid10 As Decimal = 0


    Private sngRow As Single = 0

    Private dblIPO As Double = 0

    Private strPerPremium As String = ""


    Private dblHigh52wk As Double = 0
    Private dblLow52wk As Double = 0
    Private dblPerYield As Double = 0
    Private dblMarketCap As Double = 0
    ''' <summary>
    ''' Industry and sector start as "N/A" instead of "". A symbol whose fundamentals were never
    ''' filled in therefore reads as "N/A" rather than blank.
    ''' </summary>
    Private strIndustry As String = "N/A"
    Private strSector As String = "N/A"

    Private dblPE As Double = 0
    Private dblPBV As Double = 0
    Private dblEPS As Double = 0
    Private dblDividendYield As Double = 0

    Private dblListedShare As Double = 0
    Private intColumn As Integer = 0
    Private dblExcForeign As Double = 0
    Private strLastStkPrice_W As String = ""
    Private strComID As String = ""
    Private dblBookNetVal As Double = 0

    '----------------------
    ' Warrant Data
    '----------------------

    Private strExpirDate_W As String = ""

    Private strItemPeriod_W As String = ""


    Private strConverRatio_W As String = ""


    Private strExcercisePrice_W As String = ""
    Private dblStrK_W As Double = 0

    Private strStrX_W As String = ""

    Private strStrW_W As String = ""


    Private strTurnover_W As String = ""


    Private strNoWarrant_W As String = ""

    ''' <summary>
    ''' These two start at 253 and 2.5 rather than zero. Any figure computed from them before they
    ''' are assigned uses those defaults.
    ''' </summary>
    Private dblTrading_W As Double = 253
    Private dblRiskFreeRate_W As Double = 2.5
    Private strPeriod_W As String = ""
    Private strVolatility_W As String = ""
    Private strBlackScholes_W As String = ""
    Private strAllInPremium_W As String = ""
    Private strPremiumOnBS_W As String = ""
    ''' <summary>
    ''' The gearing ratio starts as "0" instead of "". Parsing it as a number before the first
    ''' update therefore succeeds and yields zero.
    ''' </summary>
    Private strGearingRatio_W As String = "0"

    Private strDelta_W As String = ""
    Private strDeltaElaticity_W As String = ""
    Private strInOutMoney_W As String = ""

    Private strDividentYield_W As String = ""
    Private dblSsq_W As Double = 0
    Private strStrS_W As String = ""
    Private strDateNow_W As String = ""
    Private strNu_W As String = ""

    Private strPrevLastStkPrice_W As String = ""

    Private strCeilingStk_W As String = ""
    Private strFloorStk_W As String = ""
    Private dblIPOStk_W As Double = 0


    Private strPOTime As String = ""


    Private strShareType As String = ""
    Private strUnderSymbol As String = ""
    Private strPOVolume As String = ""

    Private decDiscountPremium As Decimal = 0
    Private decPerDiscountPremium As Decimal = 0

    Private strOptionType_W As String = ""

    Private strPriorSettle As String = ""
    Private strPriorClose As String = ""
    Private strSettle As String = ""
    Private strOpenInt As String = ""
    Private strMultiplier As String = ""

    Private strBlockTrade As String = ""
    Private intDeals As Integer = 0

    '----------------------
    ' Warrant Above
    '----------------------

    Private strInstrumentClassId As String = ""
    Private strMarketCodeId As String = ""
    Private strMarketStatus As String = ""
    Private decDE As Decimal = 0
    Private decInvestmentCashFlow As Decimal = 0
    Private decOperatingCashFlow As Decimal = 0
    Private decInventoryTurnover As Decimal = 0
    Private decFixedAssetTurnover As Decimal = 0
    Private decAsset As Decimal = 0
    Private decTotalAssetTurnover As Decimal = 0
    Private dblBasePrice As Double = 0


    ''' <summary>
    ''' VB runs all the field initializers above before this body, so every default is already in
    ''' place when the libWarrant object is created and assigned. That object is the only thing the
    ''' constructor builds.
    ''' </summary>
    Public Sub New()
        libWarrant = New libWarrant()
    End Sub

End Class
