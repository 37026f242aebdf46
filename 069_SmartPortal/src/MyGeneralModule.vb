' Defines the shared enumerations and the configuration structure used across the portal: feature
' identifiers, template and module-property kinds, a yes/no flag, graph options, quote fields and
' trade-line columns and conditions. Most enums give every member an explicit number, so their
' values stay fixed when members are moved. ModulePropertyType numbers its members implicitly from
' 0, so its values depend on member order. FeatureType also ends with alias members that reuse
' values declared earlier. MyConfig is a value type holding connection, session, path, proxy and
' web-service settings as public fields.
Imports System.Windows.Forms
Imports TorneRel.Libraries.WebService

''' <summary>
''' Values run 0 to 4 with no gaps, so an uninitialized variable of this type reads UpdateOfSave.
''' </summary>
Public Enum UpdateTemplateType
    UpdateOfSave = 0
    UpdateOfClose = 1
    UpdateOfCloseAll = 2
    UpdateOfCloseAllBusThis = 3
    UpdateOfDelete = 4
End Enum

''' <summary>
''' Share is 0, so an uninitialized TypeSymbol reads Share rather than an empty value.
''' </summary>
Public Enum TypeSymbol
    Share = 0
    Foreign = 1
    Warrant = 2
    Q = 3
End Enum

''' <summary>
''' Every member has an explicit value, and the values are neither contiguous nor kept in source
''' order: 7, 10, 65, 75 and 80 are skipped, and KeepTemplateServer = 84 is declared before
''' SupportOldTFEX = 81. Visual Basic accepts two members with the same value without complaint, so
''' search the whole enum for a number before adding a member, or the new name silently becomes an
''' alias of an existing feature.
''' </summary>
Public Enum FeatureType
    None = 0
    IndexBarSET = 1
    IndexBarTFEX = 2
    Template = 3
    ImportTemplate = 4
    ExportTemplate = 5
    QuickLinkTemplate = 6
    QuickLinkAlerts = 8
    QuickLink = 9
    FavoriteLinkIE = 11
    seldaRathaiNewsBar = 12
    BrokerNewsBar = 13
    SmartBrowser = 14
    RSSManager = 15
    WebTechnicalAnalysis = 16

    ' ----------- option ------------
    OptionsGeneral = 17
    OptionsColors = 18
    OptionsFont = 19
    OptionsConnection = 20
    OptionsRestoreDefault = 21


    AlertNormal = 22
    AlertAdvance = 23
    Hotkey = 24
    FormHotkeyList = 25
    AlertPopup = 26
    FormTreeviewSymbol = 27
    ErrorList = 28
    HelpOnline = 29

    NotAutoProxyDetect = 30
    IndexBar = 31
    QuickBar = 32
    NewsBar = 33
    TaskBar = 34
    ViewWindowsOnMenu = 35
    SendFeesBack = 36
    FormConnectionStatus = 37
    IRLink = 38
    OpenWithSystem = 39 ' 20090521 -- Bug Fix --
    OpenWithAlert = 40 ' 20090521 -- Bug Fix --
    ChangeBoardcastGateway = 41 ' 20091127
    ConvertTemplate = 42 ' 20091203
    eFinKnowledge = 43

    ' 20090619 -- Bug Fix --
    MenuGraphTool = 44
    MenuFullScreen = 45
    OpenWithCompareGraph = 46
    ' 20090916 -- ByPass Check Cookies --
    ByPassCheckCookies = 47
    ATO_ATC_TIME = 48
    MP_TIME = 49
    MenuTrade = 50
    TreeviewTrade = 51
    LogoutSystem = 52
    TrueHitStat = 53
    TopBanner = 54
    ' 20111019 -- Do Not Feature --
    WebServiceOptions = 55
    CompressionMode = 56
    InsertMenu = 57
    DragDrop = 58
    Export = 59
    ' J004:20110106 News Migration
    BannerNews = 60
    Community = 61
    PropertiesNewsDetail = 62 ' 20120601
    ConvertSendBuySell = 63 ' 20120908 -- SET Adjustment Fee --
    Services = 64 ' 20121128 -- Services Button --
    ''' <summary>
    ''' The value jumps from Services = 64 to 66 here; 65 is not assigned to any member.
    ''' </summary>
    DigitInerestRateFuture = 66 ' 20130506 -- Digit Interest And Future Change --
    SupportPOVolume = 67 ' 20130709 -- Support PreOpen Volume --
    Ipport = 68 ' 20130716 -- Ipport Agent --
    RTDExcel = 69 ' 20130726 -- Enabled Excel Via RTD --
    UploadDownloadTemplate = 70 ' 20131114 -- Upload Download Template --
    DownloadSpecialTemplate = 71 ' TE259   20140401 -- Download Special Template --
    CheckLastAccess = 72 ' TE277    20140411 -- Check Last Access --
    FontSizeByScreen = 73 ' TE287    20140605 -- Font Size By Screen --
    ' T056:20170924
    SupportTickData = 74
    ' T068:20180510
    INOUTForm = 76
    ' T070:20180613
    SOCIALMenu = 77
    PRINTSCREEN = 78
    ''' <summary>
    ''' After SHOWMeaning = 79 the next members take 84 and then 81 to 83; 80 is never assigned.
    ''' </summary>
    SHOWMeaning = 79
    'TE302 : 20150729
    KeepTemplateServer = 84
    'TE299 : 20150728
    SupportOldTFEX = 81

    ' TE307 : 20150903
    ENABLE_GROUP_TP = 82
    ' TE309 20150916
    SHARE_FACEBOOK = 83

    '///////////////////////////////////////////////
    'BCS
    ' 20100316 -- BCS Project --
    SupportBCS = 10000
    SendMessageBCS = 10001 ' 20100319 -- BCS Project --

    ''' <summary>
    ''' Only 100 to 102 and 113 are used in the 100s; 103 to 112 belong to no member.
    ''' </summary>
    UpdateTemplate = 100
    Buy = 101
    Sell = 102
    IRLinkFromService = 113

    ' -----------------------Features Market List---------------------------
    MarketInfo = 200
    SectorIndex = 201
    IndustryIndex = 202 '[Set2012] - Financial Info PageNav
    PopForDayTrade = 203
    TradeLog = 204
    ' --------------------------Features Ticker---------------------------
    TickerNormal = 205
    TickerExpand = 206
    ' ------------------------Features Price Info------------------------
    PriceNormal = 207
    PriceHighLow = 208
    PriceSector = 209
    PriceSET50 = 210
    PriceSET100 = 211

    ' 20120418 -- MAI Project --
    PriceMAI = 212

    ' ----------------------Features Best Bid and Offer------------------
    ThreeBestBidOffer = 213
    ' ----------------------------Features BidOfferVolume---------------
    BidOfferVolume = 214
    'Warrant
    Warrant = 215
    'ImpactStock
    ImpactStock = 216
    'ImpactSector
    ImpactSector = 217
    'ImpactGainer
    ImpactGainer = 218
    'Impact Loser
    ImpactLoser = 219
    ' ------------------------------Features MostActive------------------
    MostActiveMainBoardVolume = 220
    MostActiveMainBoardValue = 221
    MostActiveMainBoardGainer = 222
    MostActiveMainBoardLoser = 223
    MostActiveForeignVolume = 224
    MostActiveForeignValue = 225
    MostActiveForeignGainer = 226
    MostActiveForeignLoser = 227

    ' ----------------------------Features PortfolioSet---------------
    PortfolioSET = 231

    Fundamental = 232
    Forecast = 233
    Form246_2 = 234

    PriceANDFundamental = 235
    SpreadPriceAnalysis = 236
    BigVolumeAnalysis = 237
    VolumeAnalysis = 238
    CancleAnalysis = 239
    ReturnAnalysis = 240
    BetaViewBySymbol = 241
    BetaViewBySector = 242
    DividendAnalysis = 243
    ShortFinancialAnalysis = 244
    NetProfileAnalysis = 245

    'Cash Analysis
    AnalysisSET = 246

    'Financial Info
    SectorSummary = 247
    PutThroughSummary = 248
    DealSummary = 249

    'Services
    LastOddLot = 250

    'TFEX
    TickerTFEX = 251
    ThreeBestBidOfferTFEX = 252
    PriceTFEX = 253
    OptionQuoteTFEX = 254
    GreekView = 255
    PortfolioTFEX = 256
    MostActiveVolumeTFEX = 257
    MostActiveValueTFEX = 258
    MostActiveGainerTFEX = 259
    MostActiveLoserTFEX = 260
    MostActiveOpenIntTFEX = 261

    ' 20090401 -- Bond, Forex, Commodity --
    Bond = 262
    ForeignIndex = 263
    ForeignExchange = 264
    Commodities = 265
    News = 266
    Graph = 267
    InterBankRates = 268
    LoanRates = 269
    DepositRates = 270
    RPRates = 271

    ' 20120502 -- Project Top Trade, Top Volume, Value, Open Interest, Active --
    MostActivePeriodTrade = 272
    MostActivePeriodVolume = 273
    MostActivePeriodValue = 274

    ' 20120420 -- Project Open Interest --
    ProjectOpenGainer = 275
    ProjectOpenLoser = 276

    ' 20120420 -- Project Compare Average 5 Volume --
    CompareAvgVol5Vertical = 277
    CompareAvgVol5Horizontal = 278
    TopActive = 279

    'Option
    MostActiveVolumeTFEXOption = 280
    MostActiveValueTFEXOption = 281
    MostActiveGainerTFEXOption = 282
    MostActiveLoserTFEXOption = 283
    MostActiveOpenIntTFEXOption = 284

    ' 20120601 -- Properties News Detail --
    NewsDetail = 285

    ' Template High/Low
    TickerTFEXExpand = 289

    'Finance Info Set
    TopPBV = 290
    Top30DividendYield = 291
    TopEarningPerShare = 292
    Top30PE = 293

    'Market MAI Part II:20100215
    MostActiveMAIVolume = 294
    MostActiveMAIValue = 295
    MostActiveMAIGainer = 296
    MostActiveMAILoser = 297

    ' 20130925 -- Custom Page --
    CustomPage = 298
    BidOfferVolumeTFEX = 299
    TradLogTFEX = 300 ' 20131224
    VolumeAnalysisTFEX = 301 ' 20140803

    ' 20140326 -- eFinTrade --
    eFinTrade = 302

    ' TE268 : 20140512
    AnnualRegistrationStatement = 303
    ScanBuySellTrend = 304

    ' TE257 : 20140603 -- Most Swing
    MostSwingMainboard = 305
    MostSwingForeign = 306
    MostSwingMAI = 307

    ' TE281 : 20140526 -- Combination Series
    CombinationSeries = 308
    BankRate = 309

    ' TE295 : 20150119 -- Scan Top Fundamental
    ScanTopFundamental = 310
    TechnicalAnalysis = 311
    PriceSETAdvance = 312

    ' TE314 : 20150123 -- SAA Consensus --
    SAAConsensus = 313
    TotalScan = 314
    FuturesAnalysis = 315

    ' TE285 : 20150407 -- Smart Alert --
    SmartAlert = 316

    ' TE340     20150708 --Block Trade--
    BlockTradeSummary = 317

    ' TE316 : 20150813 SAA Consensus TFEX
    SAAConsensusTFEX = 318

    'TE360 : 20151005 --PriceSETHD--
    PriceSETHD = 319

    'TE121 : 20150508
    DisplayBuySellTFEX = 350
    'TE147 : 20150512
    SelectItemTreeviewNewsBar = 351
    eFinTradeTemplate = 352 'TE362 : 20151007 --eFinTradeTemplate--

    'TE368 : 20151116
    PriceTFEXAdvance = 353

    'TE344 : 20160311 --MarketInfoTFEX--
    MarketInfoTFEX = 354

    ''' <summary>
    ''' Declared among the 350s but valued 436, so by number it sits between NVDR = 435 and
    ''' TradeReportSummary = 437, which are declared further down; 438 is not used.
    ''' </summary>
    SupportTfexOnly = 436 'TE440 20170509

    ' T059:20171113
    StockQuoteF2 = 400
    WarrantF3 = 401
    ForeignF4 = 402
    MostActiveF5 = 403
    CompareAvgVol5F6 = 404
    GraphF7 = 405
    NewsF8 = 406
    PortfolioSETF9 = 407
    ImpactF10 = 408
    StockInfoF11 = 409
    Mix1 = 410
    Mix2 = 411
    TFEXQuote = 412
    TFEXMostActive = 413
    TFEXPortfolio = 414
    TFEXMostActiveOption = 415
    TFEXOptionQuote = 416
    StockInfoAnalysis = 417
    ' T071:20180810
    NewsForeign = 418
    AnalysisStock = 419
    Market = 420

    Exchange = 421
    ' TE455:20180129
    FundFlow = 422
    PriceWarrant = 423
    ' TE458:20180201
    ProbabilityAnalysis = 424
    ' TE462 : 20180329
    Scan = 425
    ' TE465:20180426
    FutureQuote = 426
    ' TE497:20180717
    XDRanking = 427
    Top30Warrant = 428
    ' TE472:20180208
    MostActiveGainerTfexSingleStk = 429
    MostActiveLoserTfexSingleStk = 430
    MostActiveOpenIntTfexSingleStk = 431
    MostActiveVolumeTfexSingleStk = 432
    MostActiveValueTfexSingleStk = 433

    YahooFinance = 434
    NVDR = 435
    ' Q011:20200924
    TradeReportSummary = 437
    ' Q015:20210427
    i2TradeWindow = 439
    ' Q015:20210427
    i2TradeWindowInfo = 440

    'CS01 Smart Ranking
    SmartRankingSET = 441
    SmartRankingTFEX = 442
    'CS08
    PePbvAvgAnalysis = 443
    StockInsightNews = 444
    ' 20210419 CS11
    RevenueAnalysis = 445
    PerNetProfitMarginAnalysis = 446
    NVDRCostAverage = 447
    AccumulateNVDRRanking = 448
    MostActiveDerivativeBoardVolume = 449
    MostActiveDerivativeBoardValue = 450
    MostActiveDerivativeBoardGainer = 451
    MostActiveDerivativeBoardLoser = 452
    ' Q022:20211207
    FundamentalStatus = 453

    ' V028-X2:20200222 - Smart Ranking/Smart Insight/StockAnalysisInfo
    FundamentalRanking = 454

    'V028-CS14
    ComparativeRelativeStrength = 455

    'V028-TE503
    SeldaraThaiTV = 456

    'V028-CS16
    PercentNVDRTradeRanking = 457

    FScoreGScoreAnalysis = 458
    PricesSET = 459
    PriceSETCLMV = 460 'V028-TE543
    PriceSETTHSI = 461 'TE545
    PePbvZoneAnalysis = 462
    PriceSETWB = 463
    ''' <summary>
    ''' Numbering jumps from PriceSETWB = 463 to 1002 here, leaving 1000 and 1001 unused; from here
    ''' the members run one by one up to FundInfo = 1033.
    ''' </summary>
    PATH_i2INFO = 1002
    KeepLogUsageFeature = 1003
    KeepLogUsageGraphIndicator = 1004
    BuyPackage = 1005

    FundRanking = 1006
    PriceFundNormal = 1007
    PriceFundAdvance = 1008
    FundScreener = 1009
    TickerBigLotBSSet = 1010
    TickerBigLotBSTfex = 1011
    BidOfferVol10Spread = 1012 'TE582:20201111
    BidOffer10Spread = 1013 'TE596:20210119
    TradeLineOrder = 1014 'TE597
    PriceSET50FF = 1015 'TE578:20201022
    PriceSET100FF = 1016 'TE598:20201204
    efinTradeBuySellWidget = 1017 'TE629
    TradeLineOrderLog = 1018
    valsaTecWindowInfo = 1019
    OffensiveStrength = 1020 'FELIX THEME
    DefensiveStrength = 1021 'FELIX THEME
    ForeignInvestment = 1022 'TE835
    CPIVsInterestRate = 1023
    StockAnalysisWeb = 1024
    MostActiveDRBoardVolume = 1025
    MostActiveDRBoardValue = 1026
    MostActiveDRBoardGainer = 1027
    MostActiveDRBoardLoser = 1028
    MostActiveETFBoardVolume = 1029
    MostActiveETFBoardValue = 1030
    MostActiveETFBoardGainer = 1031
    MostActiveETFBoardLoser = 1032
    FundInfo = 1033
    ''' <summary>
    ''' Declared at the end of the 1000s but valued 10002, next to SupportBCS = 10000 and
    ''' SendMessageBCS = 10001 rather than 1034.
    ''' </summary>
    FundWsToken = 10002
    ' Name used by BetaViewBySector for the chart window it opens
    TEXT_SINGLE_CHART_LIST = Graph
    ' Other names the callers use for the members above.
    tordanoTradeBuySellWidget = efinTradeBuySellWidget
    ''' <summary>
    ''' Each alias takes the value of the member it names: fenriVanBuySellWidget and
    ''' tordanoTradeBuySellWidget are 1017, tordaNoTrade and fenriVan are 302, EfinanceThaiTV and
    ''' ObviNexTV are 456, and TEXT_SINGLE_CHART_LIST is 267. For a value shared by several names,
    ''' ToString and [Enum].GetName may return any of those names, so compare values, not name
    ''' strings.
    ''' </summary>
    fenriVanBuySellWidget = efinTradeBuySellWidget
    tordaNoTrade = eFinTrade
    fenriVan = eFinTrade
    EfinanceThaiTV = SeldaraThaiTV
    ObviNexTV = SeldaraThaiTV
    LINK = SmartBrowser
    ''' <summary>
    ''' BrokerByFund is 1007, the same as PriceFundNormal, and LINK is 14, the same as SmartBrowser.
    ''' In a Select Case that lists both names of a pair, only the first matching Case runs.
    ''' </summary>
    BrokerByFund = PriceFundNormal
End Enum

''' <summary>
''' blank = 0 is what an unassigned variable of this type holds.
''' </summary>
Public Enum UploadDownloadTemplateType
    blank = 0
    System = 1
    Broker = 2
    Special = 3
    User = 4
End Enum

''' <summary>
''' Only SymbolList has an explicit value; every later member is one more than the member above it,
''' and comment or blank lines take no number. So BgColor is 1, Column is 22, RiskFreeRate is 23,
''' Sell is 47 and PortAfetList is 70. Inserting or removing a member shifts the value of every
''' member after it.
''' </summary>
Public Enum ModulePropertyType
    SymbolList = 0
    BgColor
    GridColor
    FontName
    FontSize
    FilterType
    FilterMain
    FilterForeign
    FilterWarrant
    FilterUp
    FilterDown
    FilterNoChg
    BuySellStyle
    ColumnStyle
    Rows
    Flash
    DateTimeColor
    VolumeColor
    PrevColor
    FloorColor
    CeilingColor
    NormalColor
    Column

    '-------BidOffer Volume----------------------
    RiskFreeRate
    TradingDay
    Dividend
    Language
    StartDate
    EndDate
    WhereDate
    '---------------------------------BidOfferVolume
    PrevNum
    NumPrevNum
    '---------------------------bidOfferVolume
    Multimedia
    Prevtype

    FilterSymbol

    'Check BidOfferVol Highlight
    CheckBoxHighlight
    HighLightStock
    HighLightSector

    Sector

    'TE101 : 20150417
    'Smart NewsBar
    Source
    Category
    Topic
    HotNewsColor

    'TE151 - 20160427
    Lower
    Upper
    'TE148 : 20150518
    Price
    QtyPrice
    ''' <summary>
    ''' ModulePropertyType.Sell is 47 and is separate from FeatureType.Sell = 102; the two enums
    ''' share the name but not the value.
    ''' </summary>
    Sell
    QtySell
    Vat
    Cm

    'CI 20200120 FundScreener
    TypeForeign

    'TE318 : 20150806
    Link

    'TE337: 20150721
    SymbolPrice1
    SymbolPrice2
    SymbolPrice3

    'TE345 : 20160425
    Time

    'TE398 : 20180410
    DiffLeft
    DiffRight
    DiffCenter

    'CI20201122 Version 26 Improvement
    SymbolGroupList
    PeriodValue1
    PeriodValue2
    PeriodValue3
    PeriodValue4

    'CI20220128 Item View
    MostActiveType
    SortColumn
    SortOption

    'CI20220420 Item AutoTradeLine
    ValueIM
    ValueMM
    ''' <summary>
    ''' PortAfetList is the last member at 70, so a member appended after it takes 71 without moving
    ''' any existing value.
    ''' </summary>
    PortAfetList
End Enum


''' <summary>
''' In Visual Basic CInt(True) is -1, not 1, so converting a Boolean straight to an Integer does not
''' land on Yes; map True and False to these members explicitly.
''' </summary>
Public Enum YesNoType
    No = 0
    Yes = 1
End Enum


''' <summary>
''' standard_template = 0 is the value of any unassigned variable of this type.
''' </summary>
Public Enum enumTemplateTypeId
    standard_template = 0
    customize_template = 1
End Enum

''' <summary>
''' unknown = 0 is what an unassigned field of this type reads, so a data type that was never set
''' cannot be taken for xml_compress, json_string or plain_text.
''' </summary>
Public Enum enumTemplateDataType
    unknown = 0
    xml_compress = 1
    json_string = 2
    plain_text = 3
End Enum


''' <summary>
''' The eight options are numbered 0 to 7 in declared order; CreateLineStudy is the default of an
''' unassigned variable.
''' </summary>
Public Enum OptionsGraph
    CreateLineStudy = 0
    ChangePriceStyle = 1
    ChangeChartType = 2
    RemoveTool = 3
    ZoomIn = 4
    ZoomOut = 5
    ZoomManual = 6
    ResetZoom = 7
End Enum

''' <summary>
''' Last = 0 is the default, and Time = 5 and Timestamp = 6 are separate members with separate
''' values.
''' </summary>
Public Enum FieldType
    Last = 0
    Chg = 1
    PChg = 2
    Vol = 3
    Value = 4
    Time = 5
    Timestamp = 6
End Enum

''' <summary>
''' Values run 0 to 8 in declared order with no gaps, so delete = 8 is the ninth and last entry and
''' status = 0 is the default.
''' </summary>
Public Enum enumTradeLineCol
    status = 0
    account = 1
    side = 2
    symbol = 3
    condition = 4
    price = 5
    vol = 6
    timestamp = 7
    delete = 8
End Enum

''' <summary>
''' The four conditions are numbered 0 to 3 with no gaps, and LessThan = 0 is the default of an
''' unassigned variable.
''' </summary>
Public Enum enumTradeLineOrderConditions
    LessThan = 0
    GreaterThen = 1
    LessEqual = 2
    GreaterEqual = 3
End Enum

''' <summary>
''' Dim inside a Structure declares a Public field, so every setting can be written by any code
''' holding the value. Assigning a MyConfig or passing it ByVal copies every field, and changes to
''' the copy do not reach the original. Myproxy and ProtocalVersion are class references, though, so
''' such copies still share the same WebProxy and Version objects.
''' </summary>
Public Structure MyConfig
    Dim KeyAuth As String
    Dim WebService As String
    Dim WebServiceTemplate As String
    Dim WebServiceFundUrl As String
    Dim MainWebPrefixUri As String
    Dim WebServicePrefixUri As String
    Dim ScriptErrorsSuppressed As Boolean
    Dim BroadcastIP As String
    ''' <summary>
    ''' Broadcast ports here and in BroadcastPortAFET are stored as String, so they must be parsed
    ''' before use as a numeric port; an unassigned port is Nothing, not 0.
    ''' </summary>
    Dim BroadcastPort As String
    Dim BroadcastIPAFET As String
    Dim BroadcastPortAFET As String
    Dim MainWeb As String
    Dim UserID As String
    Dim SessionID As String
    Dim Customer_ID As String
    Dim Customer_UserID As String
    Dim LastAccess As String
    Dim MachineCookies As String
    Dim REMOTE_NAME As String
    Dim DateTimeServer As String
    Dim FolderGraphUpdate As String
    ''' <summary>
    ''' Screen dimensions are Strings here, unlike MaxHeight and MaxWidth in MyVariable, which are
    ''' Integer.
    ''' </summary>
    Dim ScreenHeight As String
    Dim ScreenWidth As String
    Dim VersionStockChartX As String
    Dim PathStockChartX As String
    Dim LinkIR As String
    Dim TemplateSystem As String
    Dim InitialData As String
    Dim LocalTemplateUserSmartRankingPath As String
    Dim LocalTemplateUserPriceAdvancePath As String
    Dim LocalFavoriteFolderPath As String
    Dim LocalTemplateUserTradescript As String
    Dim LocalTemplateUserBackTest As String
    Dim LocalRootPath As String
    Dim LocalUserPath As String
    Dim LocalTemplatePath As String
    Dim LocalConfigPath As String
    Dim LocalConfigRemindUserExpiredPath As String
    Dim LocalConfigTradeLineOrdersConfirmTermsAndConditions As String
    Dim LocalConfigTradeLineOrders As String
    Dim LocalConfigTradeLineOrdersLogs As String
    Dim LocalConfigNewsAgreementRssFeed As String
    Dim LocalSecurityProtocolPath As String
    Dim LocalConfigToolPath As String
    Dim LocalSmartAlertPath As String
    Dim LocalConfigColorFile As String
    Dim LocalConfigGeneralFile As String
    Dim LocalConfigConnectionFile As String
    Dim LocalConfigTemplateFile As String
    Dim LocalConfigAlertFile As String
    Dim LocalConfigAlertPopupFile As String
    Dim LocalConfigFontFile As String
    Dim LocalConfigChartSetting As String
    Dim LocalStandardTemplate As String
    Dim LocalRSS As String
    Dim LocalDetailNews As String
    Dim LocalConfigBCSFile As String
    Dim LocalCacheChart As String
    Dim LocalCachePath As String
    Dim LocalCacheSymbolSETFile As String
    Dim LocalTemplateUserPortfolioPath As String
    Dim LocalTemplateWebServicePath As String
    Dim LocalSmartAlertDetail As String
    Dim LocalCacheUserListProxyAuthen As String
    Dim LocalConfigTheme As String
    Dim LocalConfigPicTheme As String
    Dim BroadcastSmartAlertIP As String
    Dim BroadcastSmartAlertPort As String
    Dim BetaVersion As String
    Dim Myproxy As Net.WebProxy
    Dim WebServiceEFINTrade As String
    Dim LimitEFINTrade As String
    Dim ThemeStandard As String
    Dim StartUpTemplate As String
    Dim ProtocalVersion As Version
    ''' <summary>
    ''' Unassigned, KeepAlive is False and TimeoutWS is 0.
    ''' </summary>
    Dim KeepAlive As Boolean
    Dim TimeoutWS As Integer
    ''' <summary>
    ''' An unassigned SoapVersion holds 0, which is SoapProtocolVersion.Default.
    ''' </summary>
    Dim SoapVersion As Web.Services.Protocols.SoapProtocolVersion
    Dim SecurityProtocol As String
    Dim ForceTemplate As String
    Dim LocalTemplateUserScanTopFundamentalPath As String
    Dim LocalTemplateUserToTalScanPath As String
    Dim LocalTemplateUserFundScreenerPath As String
    Dim LocalFundUserFactSheetPath As String
    Dim LocalTemplateUserAdvanceTechnicalScanPath As String

    Dim Session_WebID As String
    Dim myMacAddress As String     ' RCF_003:20080331 Security RCF :03-
    ' -- Private Address --
    Dim LocalIP As String     ' RCF_003:20080331 Security RCF :03-
    Dim Session_takeover As String

    'CS13 Fund User
    Dim LocalTemplateUserFundRankingPath As String
End Structure
