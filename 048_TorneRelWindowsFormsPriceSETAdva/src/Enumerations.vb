''' <summary>
''' Zero-based from Symbol. idx lists the same members in the same order behind a leading Blank,
''' so each shared member is one higher there: Last is 2 here and 3 in idx. A new member must go
''' into both enums at the same position to keep that offset.
''' </summary>
Public Enum ParamPriceSETAdvance
    Symbol
    Secnum
    Last
    Chg
    PerChg
    Prev
    Open
    High
    Low
    AccVol
    AccVal
    Time
    PerMarket
    Impact
    BuyVol
    SellVol
    PerBuyVol
    PerSellVol
    Bid1
    Bid2
    Bid3
    BidVol1
    BidVol2
    BidVol3
    Off1
    Off2
    Off3
    OffVol1
    OffVol2
    OffVol3
    Avg
    PO
    PerPermium
    BoardLot
    Ceiling
    Floor
    Flag
    High52wk
    Low52wk
    AtoCVol
    PerAtoCVol
    BigLot
    PerYield
    MarketCap
    Industry
    Sector
    Swing
    PerSwing
    PerCompare
    PE
    PBV
    EPS
    DividendYield
    PerFluct
    ListedShare
    ExcForeign
    LastStkPrice_W
    ConverRatio_W
    ExcercisePrice_W
    ComID
    BookNetValue
    ExpirDate_W
    StrX_W
    Turnover_W
    NoWarrant_W
    StrS_W
    strW_W
    PrevLastStkPrice_W
    Period_W
    Volatility_W
    BlackScholes_W
    AllInPremium_W
    PremiumOnBS_W
    GearingRatio_W
    Delta_W
    DeltaElaticity_W
    InOutMoney_W
    Nu_W
    DividentYield_W
    CeilingStk_W
    FloorStk_W
    POTime
    MaxPOTime
    ShareType
    UnderSymbol
    POVolume
    DiscountPremium
    PerDiscountPremium
    OptionsType_W
    PriorSettle
    PriorClose
    Settle
    OpenInt
    Multiplier
    BlockTrade
    Deals
    InstrumentClassId
    MarketCodeId
    DE
    InvestmentCashFlow
    OperatingCashFlow
    InventoryTurnOver
    FixedAssetTurnOver
    Asset
    TotalAssetTurnOver
    ''' <summary>
    ''' BasePrice is spelled base_price in idx, and the TurnOver members differ in case there.
    ''' Matching the two enums by name needs care, because Enum.Parse is case-sensitive unless
    ''' told otherwise.
    ''' </summary>
    BasePrice
    ''' <summary>
    ''' Levels 4 to 10 come after BasePrice and are grouped as Bid, Off, BidVol, OffVol. Levels
    ''' 1 to 3 are grouped as Bid, BidVol, Off, OffVol, so no member's position can be worked
    ''' out from its level.
    ''' </summary>
    Bid4
    Bid5
    Bid6
    Bid7
    Bid8
    Bid9
    Bid10
    Off4
    Off5
    Off6
    Off7
    Off8
    Off9
    Off10
    BidVol4
    BidVol5
    BidVol6
    BidVol7
    BidVol8
    BidVol9
    BidVol10
    OffVol4
    OffVol5
    OffVol6
    OffVol7
    OffVol8
    OffVol9
    OffVol10
End Enum

''' <summary>
''' BID is 0 and OFF is 1.
''' </summary>
Public Enum TradeType
    BID
    OFF
End Enum

''' <summary>
''' Values match enumColDefaultDisplayTfex only up to AccVal (11). After that they differ, for
''' example Time is 16 here and 15 there, so a value from one enum must not be read as the
''' other.
''' </summary>
Public Enum enumColDefaultDisplay
    Symbol
    Last
    Chg
    PerChg
    PO
    Avg
    BidVol1
    Bid1
    Off1
    OffVol1
    AccVol
    AccVal
    PerFluct
    PE
    PBV
    EPS
    Time
End Enum

Public Enum enumColDefaultDisplayTfex
    Symbol
    Last
    Chg
    PerChg
    PO
    Avg
    BidVol1
    Bid1
    Off1
    OffVol1
    AccVol
    AccVal
    Settle
    PriorSettle
    OpenInt
    Time
End Enum

''' <summary>
''' ConverRatio, ConverExPrice, Trading_W and RiskFreeRate_W have no same-named member in
''' ParamPriceSETAdvance or idx, so a lookup by name fails for them.
''' </summary>
Public Enum enumColNoDisplay
    Secnum
    ListedShare
    ExcForeign
    ConverRatio
    ConverExPrice
    ComID
    BookNetValue
    StrX_W
    StrS_W
    strW_W
    PrevLastStkPrice_W
    Nu_W
    CeilingStk_W
    FloorStk_W
    Trading_W
    RiskFreeRate_W
    DividentYield_W
    POTime
    MaxPOTime
    ShareType
    UnderSymbol
    OptionsType_W
    InstrumentClassId
    MarketCodeId
    BasePrice
End Enum

Public Enum enumControlType
    PriceAdvance
    SmartRanking
End Enum

Public Enum enumCustomize
    All
    Valuation
    Fundamental
    Warrant
    TFEX
End Enum

''' <summary>
''' None is 0, which is the default value of an unset field of this type.
''' </summary>
Public Enum enumSymbolType
    None
    SetMai
    Tfex
End Enum

Public Enum idx
    Blank
    Symbol
    Secnum
    Last
    Chg
    PerChg
    Prev
    Open
    High
    Low
    AccVol
    AccVal
    Time
    PerMarket
    Impact
    BuyVol
    SellVol
    PerBuyVol
    PerSellVol
    Bid1
    Bid2
    Bid3
    BidVol1
    BidVol2
    BidVol3
    Off1
    Off2
    Off3
    OffVol1
    OffVol2
    OffVol3
    Avg
    PO
    PerPermium
    BoardLot
    Ceiling
    Floor
    Flag
    High52wk
    Low52wk
    AtoCVol
    PerAtoCVol
    BigLot
    PerYield
    MarketCap
    Industry
    Sector
    Swing
    PerSwing
    PerCompare
    PE
    PBV
    EPS
    DividendYield
    PerFluct
    ListedShare
    ExcForeign
    LastStkPrice_W
    ConverRatio_W
    ExcercisePrice_W
    ComID
    BookNetValue
    ExpirDate_W
    StrX_W
    Turnover_W
    NoWarrant_W
    StrS_W
    strW_W
    PrevLastStkPrice_W
    Period_W
    Volatility_W
    BlackScholes_W
    AllInPremium_W
    PremiumOnBS_W
    GearingRatio_W
    Delta_W
    DeltaElaticity_W
    InOutMoney_W
    Nu_W
    DividentYield_W
    CeilingStk_W
    FloorStk_W
    POTime
    MaxPOTime
    ShareType
    UnderSymbol
    POVolume
    DiscountPremium
    PerDiscountPremium
    OptionsType_W
    PriorSettle
    PriorClose
    Settle
    OpenInt
    Multiplier
    BlockTrade
    Deals
    InstrumentClassId
    MarketCodeId
    DE
    InvestmentCashFlow
    OperatingCashFlow
    InventoryTurnover
    FixedAssetTurnover
    Asset
    TotalAssetTurnover
    base_price
    Bid4
    Bid5
    Bid6
    Bid7
    Bid8
    Bid9
    Bid10
    Off4
    Off5
    Off6
    Off7
    Off8
    Off9
    Off10
    BidVol4
    BidVol5
    BidVol6
    BidVol7
    BidVol8
    BidVol9
    BidVol10
    OffVol4
    OffVol5
    OffVol6
    OffVol7
    OffVol8
    OffVol9
    OffVol10
End Enum
