''' <summary>
''' Defines the column numbering of the price board and the enums that reuse it.
''' ParamPriceSETAdvance numbers every column from Symbol at 0. enumUMStockUpdated, ColumnType and
''' ColumnName copy their values from it, so a reply key or a mark converts straight to a column
''' number. Their extra names sit at 1000 and up, above its highest value, 209 (VolumeP_L). idx
''' repeats the same board columns shifted up by one behind a Blank at 0, and eColumnHeader takes
''' its values from idx. The display lists (enumColDefaultDisplay, enumColDefaultDisplayTfex,
''' enumColNoDisplay) are numbered by their own order, not by column.
''' </summary>
Public Enum ParamPriceSETAdvance
    ''' <summary>
    ''' Symbol is 0 and each later member is one more than the one before it, so inserting or
    ''' reordering a name shifts every column number after it, along with every enum below that
    ''' copies these values.
    ''' </summary>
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
    BasePrice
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
    ''' <summary>
    ''' OffVol10 is 133, the last board column that idx also lists; the names after the comment run
    ''' from 134 (AllInPremium) to 209 (VolumeP_L).
    ''' </summary>
    OffVol10
    ' Names that the colour setters and the warrant request of another version of the board use
    ' (wcPriceSETAdvance.ValueColorsAndColumnChecks.vb); their columns come after the board's own and stay out of the
    ' column dialog (enumColNoDisplay).
    AllInPremium
    Ask
    AverageSETVolume_L
    Bid
    Bidvol1_L
    Bidvol2_L
    Bidvol3_L
    BlackScholes
    BuyVolume
    BuyVolume_L
    BuyVolumeP_L
    CallDays
    CeilingStk
    CurrentDividend
    Delta
    DeltaElaticity
    DividentYield
    DvdYield
    FloorStk
    ForeignVol_L
    GearingRatio
    InOutMoney
    LastDvd
    LastTradeTime
    LastTrantime
    Lastuptime
    Lastvalue
    Nu
    Offervol1_L
    Offervol2_L
    Offervol3_L
    OTCVol_L
    Period
    POVolume_L
    PremiumOnBS
    PriceInBillion
    PutDays
    SellVolume
    SellVolume_L
    SellVolumeP_L
    SETBuyVol_L
    SETSellVol_L
    SETTurnover
    SETVolume_L
    strW
    StrX
    SumBid
    SumBid1Value_L
    SumBid1Vol_L
    SumBid2Value_L
    SumBid2Vol_L
    SumBid3Value_L
    SumBid3Vol_L
    SumBidVol_L
    SumBidVolume
    SumCashDvd
    SumOffer
    SumOffer1Value_L
    SumOffer1Vol_L
    SumOffer2Value_L
    SumOffer2Vol_L
    SumOffer3Value_L
    SumOffer3Vol_L
    SumOfferVol_L
    SumOfferVolume
    TFEXBuyVol_L
    TFEXSellVol_L
    TFEXTurnover
    TFEXVol_L
    TotalValue
    TradeDays
    Trandatetime
    Value
    Volatility
    Volume_L
    VolumeP_L
End Enum

Public Enum TradeType
    BID
    OFF
End Enum

''' <summary>
''' Values are positions in this list, Symbol 0 through Time 16, not column numbers: PO is 4 here
''' but 31 in ParamPriceSETAdvance.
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

''' <summary>
''' The first twelve entries match enumColDefaultDisplay; after them, Settle, PriorSettle and
''' OpenInt take the place of PerFluct, PE, PBV and EPS, so Time is 15 here against 16 there.
''' </summary>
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
''' Also numbered by its own order: BasePrice is 24 here and 105 in ParamPriceSETAdvance.
''' ConverRatio, ConverExPrice, Trading_W and RiskFreeRate_W have no ParamPriceSETAdvance member of
''' the same name.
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
    ' The names added at the end of ParamPriceSETAdvance
    AllInPremium
    Ask
    AverageSETVolume_L
    Bid
    Bidvol1_L
    Bidvol2_L
    Bidvol3_L
    BlackScholes
    BuyVolume
    BuyVolume_L
    BuyVolumeP_L
    CallDays
    CeilingStk
    CurrentDividend
    Delta
    DeltaElaticity
    DividentYield
    DvdYield
    FloorStk
    ForeignVol_L
    GearingRatio
    InOutMoney
    LastDvd
    LastTradeTime
    LastTrantime
    Lastuptime
    Lastvalue
    Nu
    Offervol1_L
    Offervol2_L
    Offervol3_L
    OTCVol_L
    Period
    POVolume_L
    PremiumOnBS
    PriceInBillion
    PutDays
    SellVolume
    SellVolume_L
    SellVolumeP_L
    SETBuyVol_L
    SETSellVol_L
    SETTurnover
    SETVolume_L
    strW
    StrX
    SumBid
    SumBid1Value_L
    SumBid1Vol_L
    SumBid2Value_L
    SumBid2Vol_L
    SumBid3Value_L
    SumBid3Vol_L
    SumBidVol_L
    SumBidVolume
    SumCashDvd
    SumOffer
    SumOffer1Value_L
    SumOffer1Vol_L
    SumOffer2Value_L
    SumOffer2Vol_L
    SumOffer3Value_L
    SumOffer3Vol_L
    SumOfferVol_L
    SumOfferVolume
    TFEXBuyVol_L
    TFEXSellVol_L
    TFEXTurnover
    TFEXVol_L
    TotalValue
    TradeDays
    Trandatetime
    Value
    Volatility
    Volume_L
    VolumeP_L
End Enum

''' <summary>
''' Each alias takes the value of the member it names. InstantPageXML, PriceSETAdvance, Price and
''' PricePlus all equal PriceAdvance (0), and PriceSmartRanking equals SmartRanking (1), so code
''' cannot tell aliases apart, and ToString on 0 may give any of those names.
''' </summary>
Public Enum enumControlType
    PriceAdvance
    SmartRanking
    ' Name used for the price board by the column dialog code
    InstantPageXML = PriceAdvance
    ' Names the 069 PriceSETAdvance window uses
    PriceSETAdvance = PriceAdvance
    Price = PriceAdvance
    PricePlus = PriceAdvance
    PriceSmartRanking = SmartRanking
End Enum

Public Enum enumCustomize
    All
    Valuation
    Fundamental
    Warrant
    TFEX
End Enum

Public Enum enumSymbolType
    ''' <summary>
    ''' None is 0, SetMai 1 and Tfex 2; [SET] below is bracketed because Set is a Visual Basic
    ''' keyword, and it carries SetMai's value.
    ''' </summary>
    None
    SetMai
    Tfex
    ' Name the 069 PriceSETAdvance window uses
    [SET] = SetMai
End Enum

''' <summary>
''' Lists the same board columns as ParamPriceSETAdvance through OffVol10, each one higher because
''' Blank takes 0: idx.PO is 32 where ParamPriceSETAdvance.PO is 31. It spells BasePrice as
''' base_price and writes three turnover names with a lower-case o, so only the number links those
''' pairs.
''' </summary>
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

''' <summary>
''' The field keys of the #092_C reply. A key is the number of the ParamPriceSETAdvance column it
''' fills (the request names columns by that number); keys with no column of their own come after.
''' </summary>
Public Enum enumUMStockUpdated
    ''' <summary>
    ''' Each value copies a ParamPriceSETAdvance member, so casting a key to Integer gives the
    ''' column it fills. Some names differ from the column's own: BookNetVal, PremiumSeq for
    ''' PerPermium, OptionType_W, and DividentYield for DividendYield (not DividentYield_W).
    ''' </summary>
    AccVal = ParamPriceSETAdvance.AccVal
    AccVol = ParamPriceSETAdvance.AccVol
    Asset = ParamPriceSETAdvance.Asset
    AtoCVol = ParamPriceSETAdvance.AtoCVol
    Avg = ParamPriceSETAdvance.Avg
    BasePrice = ParamPriceSETAdvance.BasePrice
    Bid1 = ParamPriceSETAdvance.Bid1
    Bid10 = ParamPriceSETAdvance.Bid10
    Bid2 = ParamPriceSETAdvance.Bid2
    Bid3 = ParamPriceSETAdvance.Bid3
    Bid4 = ParamPriceSETAdvance.Bid4
    Bid5 = ParamPriceSETAdvance.Bid5
    Bid6 = ParamPriceSETAdvance.Bid6
    Bid7 = ParamPriceSETAdvance.Bid7
    Bid8 = ParamPriceSETAdvance.Bid8
    Bid9 = ParamPriceSETAdvance.Bid9
    BidVol1 = ParamPriceSETAdvance.BidVol1
    BidVol10 = ParamPriceSETAdvance.BidVol10
    BidVol2 = ParamPriceSETAdvance.BidVol2
    BidVol3 = ParamPriceSETAdvance.BidVol3
    BidVol4 = ParamPriceSETAdvance.BidVol4
    BidVol5 = ParamPriceSETAdvance.BidVol5
    BidVol6 = ParamPriceSETAdvance.BidVol6
    BidVol7 = ParamPriceSETAdvance.BidVol7
    BidVol8 = ParamPriceSETAdvance.BidVol8
    BidVol9 = ParamPriceSETAdvance.BidVol9
    BigLot = ParamPriceSETAdvance.BigLot
    BlockTrade = ParamPriceSETAdvance.BlockTrade
    BoardLot = ParamPriceSETAdvance.BoardLot
    BookNetVal = ParamPriceSETAdvance.BookNetValue
    BuyVol = ParamPriceSETAdvance.BuyVol
    Ceiling = ParamPriceSETAdvance.Ceiling
    CeilingStk_W = ParamPriceSETAdvance.CeilingStk_W
    Chg = ParamPriceSETAdvance.Chg
    ''' <summary>
    ''' CODE_CF_Old, CODE_WS_Old, ItemPeriod_W (1002) and StrK_W (1003) map to no column; starting
    ''' at 1000 keeps them above the highest column number, 209, so they cannot collide with a
    ''' copied value.
    ''' </summary>
    CODE_CF_Old = 1000
    CODE_WS_Old = 1001
    ComID = ParamPriceSETAdvance.ComID
    ConverRatio_W = ParamPriceSETAdvance.ConverRatio_W
    DE = ParamPriceSETAdvance.DE
    Deals = ParamPriceSETAdvance.Deals
    DividentYield = ParamPriceSETAdvance.DividendYield
    DividentYield_W = ParamPriceSETAdvance.DividentYield_W
    EPS = ParamPriceSETAdvance.EPS
    ExcercisePrice_W = ParamPriceSETAdvance.ExcercisePrice_W
    ExcForeign = ParamPriceSETAdvance.ExcForeign
    ExpirDate_W = ParamPriceSETAdvance.ExpirDate_W
    FixedAssetTurnover = ParamPriceSETAdvance.FixedAssetTurnOver
    Flag = ParamPriceSETAdvance.Flag
    Floor = ParamPriceSETAdvance.Floor
    FloorStk_W = ParamPriceSETAdvance.FloorStk_W
    High = ParamPriceSETAdvance.High
    High52wk = ParamPriceSETAdvance.High52wk
    Impact = ParamPriceSETAdvance.Impact
    Industry = ParamPriceSETAdvance.Industry
    InstrumentClassId = ParamPriceSETAdvance.InstrumentClassId
    InventoryTurnover = ParamPriceSETAdvance.InventoryTurnOver
    InvestmentCashFlow = ParamPriceSETAdvance.InvestmentCashFlow
    ItemPeriod_W = 1002
    Last = ParamPriceSETAdvance.Last
    LastStkPrice_W = ParamPriceSETAdvance.LastStkPrice_W
    ListedShare = ParamPriceSETAdvance.ListedShare
    Low = ParamPriceSETAdvance.Low
    Low52wk = ParamPriceSETAdvance.Low52wk
    MarketCap = ParamPriceSETAdvance.MarketCap
    MarketCodeId = ParamPriceSETAdvance.MarketCodeId
    Multiplier = ParamPriceSETAdvance.Multiplier
    NoWarrant_W = ParamPriceSETAdvance.NoWarrant_W
    Nu_W = ParamPriceSETAdvance.Nu_W
    Off1 = ParamPriceSETAdvance.Off1
    Off10 = ParamPriceSETAdvance.Off10
    Off2 = ParamPriceSETAdvance.Off2
    Off3 = ParamPriceSETAdvance.Off3
    Off4 = ParamPriceSETAdvance.Off4
    Off5 = ParamPriceSETAdvance.Off5
    Off6 = ParamPriceSETAdvance.Off6
    Off7 = ParamPriceSETAdvance.Off7
    Off8 = ParamPriceSETAdvance.Off8
    Off9 = ParamPriceSETAdvance.Off9
    OffVol1 = ParamPriceSETAdvance.OffVol1
    OffVol10 = ParamPriceSETAdvance.OffVol10
    OffVol2 = ParamPriceSETAdvance.OffVol2
    OffVol3 = ParamPriceSETAdvance.OffVol3
    OffVol4 = ParamPriceSETAdvance.OffVol4
    OffVol5 = ParamPriceSETAdvance.OffVol5
    OffVol6 = ParamPriceSETAdvance.OffVol6
    OffVol7 = ParamPriceSETAdvance.OffVol7
    OffVol8 = ParamPriceSETAdvance.OffVol8
    OffVol9 = ParamPriceSETAdvance.OffVol9
    Open = ParamPriceSETAdvance.Open
    OpenInt = ParamPriceSETAdvance.OpenInt
    OperatingCashFlow = ParamPriceSETAdvance.OperatingCashFlow
    OptionType_W = ParamPriceSETAdvance.OptionsType_W
    PBV = ParamPriceSETAdvance.PBV
    PE = ParamPriceSETAdvance.PE
    PerAtoCVol = ParamPriceSETAdvance.PerAtoCVol
    PerBuyVol = ParamPriceSETAdvance.PerBuyVol
    PerChg = ParamPriceSETAdvance.PerChg
    PerCompare = ParamPriceSETAdvance.PerCompare
    PerFluct = ParamPriceSETAdvance.PerFluct
    PerMarket = ParamPriceSETAdvance.PerMarket
    PerSellVol = ParamPriceSETAdvance.PerSellVol
    PerSwing = ParamPriceSETAdvance.PerSwing
    PerYield = ParamPriceSETAdvance.PerYield
    PO = ParamPriceSETAdvance.PO
    POTime = ParamPriceSETAdvance.POTime
    POVolume = ParamPriceSETAdvance.POVolume
    PremiumSeq = ParamPriceSETAdvance.PerPermium
    Prev = ParamPriceSETAdvance.Prev
    PrevLastStkPrice_W = ParamPriceSETAdvance.PrevLastStkPrice_W
    PriorClose = ParamPriceSETAdvance.PriorClose
    PriorSettle = ParamPriceSETAdvance.PriorSettle
    Secnum = ParamPriceSETAdvance.Secnum
    Sector = ParamPriceSETAdvance.Sector
    SellVol = ParamPriceSETAdvance.SellVol
    Settle = ParamPriceSETAdvance.Settle
    ShareType = ParamPriceSETAdvance.ShareType
    StrK_W = 1003
    Swing = ParamPriceSETAdvance.Swing
    Symbol = ParamPriceSETAdvance.Symbol
    Time = ParamPriceSETAdvance.Time
    TotalAssetTurnover = ParamPriceSETAdvance.TotalAssetTurnOver
    Turnover_W = ParamPriceSETAdvance.Turnover_W
    UnderSymbol = ParamPriceSETAdvance.UnderSymbol
    Volatility_W = ParamPriceSETAdvance.Volatility_W
End Enum

''' <summary>
''' The fetched-field marks a page keeps for each symbol, by the ParamPriceSETAdvance number of the column.
''' </summary>
Public Enum ColumnType
    ''' <summary>
    ''' BidVol stands for BidVol1 (21), Change for Chg (3) and PerChange for PerChg (4).
    ''' </summary>
    AccVol = ParamPriceSETAdvance.AccVol
    AllInPremium_W = ParamPriceSETAdvance.AllInPremium_W
    AtoCVol = ParamPriceSETAdvance.AtoCVol
    BidVol = ParamPriceSETAdvance.BidVol1
    BigLot = ParamPriceSETAdvance.BigLot
    BlackScholes_W = ParamPriceSETAdvance.BlackScholes_W
    CeilingStk_W = ParamPriceSETAdvance.CeilingStk_W
    Change = ParamPriceSETAdvance.Chg
    ComID = ParamPriceSETAdvance.ComID
    ConverRatio_W = ParamPriceSETAdvance.ConverRatio_W
    Delta_W = ParamPriceSETAdvance.Delta_W
    DeltaElaticity_W = ParamPriceSETAdvance.DeltaElaticity_W
    DividentYield_W = ParamPriceSETAdvance.DividentYield_W
    ExcercisePrice_W = ParamPriceSETAdvance.ExcercisePrice_W
    ExpirDate_W = ParamPriceSETAdvance.ExpirDate_W
    FloorStk_W = ParamPriceSETAdvance.FloorStk_W
    ''' <summary>
    ''' ForeignMaxHoldingPercent, PercentForeignOwned and pricetospread (1000 to 1002) have no board
    ''' column.
    ''' </summary>
    ForeignMaxHoldingPercent = 1000
    GearingRatio_W = ParamPriceSETAdvance.GearingRatio_W
    InOutMoney_W = ParamPriceSETAdvance.InOutMoney_W
    LastStkPrice_W = ParamPriceSETAdvance.LastStkPrice_W
    NoWarrant_W = ParamPriceSETAdvance.NoWarrant_W
    Nu_W = ParamPriceSETAdvance.Nu_W
    PerAtoCVol = ParamPriceSETAdvance.PerAtoCVol
    PerBuyVol = ParamPriceSETAdvance.PerBuyVol
    PercentForeignOwned = 1001
    PerChange = ParamPriceSETAdvance.PerChg
    Period_W = ParamPriceSETAdvance.Period_W
    PerSellVol = ParamPriceSETAdvance.PerSellVol
    PerSwing = ParamPriceSETAdvance.PerSwing
    PremiumOnBS_W = ParamPriceSETAdvance.PremiumOnBS_W
    PrevLastStkPrice_W = ParamPriceSETAdvance.PrevLastStkPrice_W
    pricetospread = 1002
    SellVol = ParamPriceSETAdvance.SellVol
    StrS_W = ParamPriceSETAdvance.StrS_W
    StrW_W = ParamPriceSETAdvance.strW_W
    StrX_W = ParamPriceSETAdvance.StrX_W
    Swing = ParamPriceSETAdvance.Swing
    Turnover_W = ParamPriceSETAdvance.Turnover_W
    Volatility_W = ParamPriceSETAdvance.Volatility_W
End Enum

''' <summary>
''' Grid columns read by name in the row and PO styling code (idx: column 0 is blank).
''' </summary>
Public Enum eColumnHeader
    ''' <summary>
    ''' Values come from idx, so each is one above its ParamPriceSETAdvance number: Purchase is 32
    ''' (PO) and Volume is 86 (POVolume).
    ''' </summary>
    Symbol = idx.Symbol
    Purchase = idx.PO
    Volume = idx.POVolume
End Enum

''' <summary>
''' Fields of one record of the single-symbol #092_C reply: the key, then its value.
''' </summary>
Public Enum eColumnGetWs_092_C
    ''' <summary>
    ''' When a record is split into fields, index 0 holds the key and index 1 its value.
    ''' </summary>
    Symbol = 0
    CodeGetData = 1
End Enum

''' <summary>
''' Fields of one PO display period: start;end.
''' </summary>
Public Enum eMarketTimeData
    ''' <summary>
    ''' In one start;end pair, index 0 is the period's start and index 1 its end.
    ''' </summary>
    StartTime = 0
    EndTime = 1
End Enum

Public Enum SortedType
    ''' <summary>
    ''' Values copy StockGridList.TypeSort, so a cast in either direction keeps ascending and
    ''' descending.
    ''' </summary>
    Asc = TorneRel.Libraries.StockGridView.StockGridList.TypeSort.ASC
    Desc = TorneRel.Libraries.StockGridView.StockGridList.TypeSort.DESC
End Enum

Namespace Global.TorneRel.Libraries.StockGridView
    ''' <summary>
    ''' The column numbers that the whole-page request (InitialColumnLoad) names, by the
    ''' ParamPriceSETAdvance number of the column; names with no column here come after.
    ''' </summary>
    Public Enum ColumnName
        ''' <summary>
        ''' Grid-only names start at 1000, clear of the board columns. High, Low, Open and Symbol
        ''' reuse their ParamPriceSETAdvance numbers (7, 8, 6, 0), written with the full path
        ''' because this enum lives in the StockGridView namespace.
        ''' </summary>
        BestBidDepth = 1000
        BestOfferDepth = 1001
        BidAskSize = 1002
        BidLine = 1003
        BidLine_BidPrice = 1004
        BidMMID = 1005
        BidPBID = 1006
        BidStatus = 1007
        BidTime = 1008
        ChangeOverPreviousBid = 1009
        ChangeOverPreviousClosed = 1010
        ChangeOverPreviousOffer = 1011
        ChangeOverPreviousOpen = 1012
        Exchange = 1013
        High = Global.TorneRel.Windows.Forms.PriceSETAdvance.ParamPriceSETAdvance.High
        Low = Global.TorneRel.Windows.Forms.PriceSETAdvance.ParamPriceSETAdvance.Low
        Name = 1014
        Open = Global.TorneRel.Windows.Forms.PriceSETAdvance.ParamPriceSETAdvance.Open
        SmartBidLot = 1015
        Symbol = Global.TorneRel.Windows.Forms.PriceSETAdvance.ParamPriceSETAdvance.Symbol
    End Enum
End Namespace
