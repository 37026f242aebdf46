' Holds the application's shared state as public module-level fields: symbol and fund lookups,
' autocomplete sources, settings objects, open-form references, template bookkeeping and
' trade-line order data. A VB Module's members are shared and can be reached without qualification
' from any code in the project, so each field is one process-wide instance with no locking, and
' callers on different threads must coordinate among themselves. Inline initializers run in
' declaration order when the module is first touched. Fields without an initializer start as
' Nothing, zero or False and must be assigned before use.
Imports TorneRel.Libraries.WebService
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.EncryptCharacter
Imports tordaNoStockPickUp.Core.Models
Imports TorneRel.Libraries.WebServiceTemplate
Imports TorneRel.Infrastructure.Models
Imports TorneRel.Libraries.WebServiceAPI
Imports System.Globalization
Imports TorneRel.Windows.Forms.TradeLineOrder
Imports TorneRel.Windows.Forms.IndexBoard
Imports TorneRel.Windows.Forms.DataclsResources
Imports TorneRel.Windows.Forms.StockChart

Module mdlMain

    ''' <summary>
    ''' Starts as an empty string, not Nothing, so string operations on it work before anything
    ''' assigns it.
    ''' </summary>
    Public AccountList As String = ""
    Public strTempKeyUserAgent As String = "Mozilla"
    Public oEncryptDecrypt As EncryptCharacter
    Public strKeyForEncryptCode As String = "YOUR_ENCRYPT_KEY"
    Public bSupportNew10BidOffer As Boolean = True
    ''' <summary>
    ''' Resolves to the current user's local application data folder when the module initializes.
    ''' </summary>
    Public strGlobalFolderPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Public _strUrlStandardTemplateUrl As String = ""
    ''' <summary>
    ''' Built from strGlobalFolderPath, so it must stay declared after that field. If it moved
    ''' above, VB string concatenation would treat the still-Nothing value as empty and yield a bare
    ''' "\tordanoStockPickUp\Templates".
    ''' </summary>
    Public strAppDataLocalRootPath As String = strGlobalFolderPath + "\tordanoStockPickUp\Templates"
    Public strJwtToken As String = ""
    Public bIsDisplayTemplateMenuOld As Boolean = True
    ''' <summary>
    ''' Both of these start as Nothing rather than an empty dictionary, so each must be created
    ''' before the first Add or lookup.
    ''' </summary>
    Public dictMarketStatusSET As Dictionary(Of String, String) = Nothing
    Public dictFlagSET As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' These sector and industry symbol lists have no initializer and stay Nothing until assigned.
    ''' </summary>
    Public arrSymbolListSector As List(Of String)
    Public arrSymbolListIndustry As List(Of String)
    Public arrSymbolListIndustryMAI As List(Of String)
    ''' <summary>
    ''' The fund collections from here down are created eagerly, so items can be added or looked up
    ''' right away without a null check.
    ''' </summary>
    Public arrSymbolListFund As List(Of String) = New List(Of String)
    Public dictSymbolFund As Dictionary(Of String, SymbolFundItem) = New Dictionary(Of String, SymbolFundItem)
    Public m_Fund As List(Of SymbolFundItem) = New List(Of SymbolFundItem)
    Public dictFundBroker As Dictionary(Of String, clsFundBrokerItem) = New Dictionary(Of String, clsFundBrokerItem)
    Public dictFundCategory As Dictionary(Of String, clsFundCategoryItem) = New Dictionary(Of String, clsFundCategoryItem)
    ''' <summary>
    ''' Two-level map: the outer key selects an inner dictionary of categories. Each inner
    ''' dictionary must be created and stored under its outer key before categories can be added to
    ''' it.
    ''' </summary>
    Public dictFundCategoryByAsset As Dictionary(Of String, Dictionary(Of String, clsFundCategoryItem)) = New Dictionary(Of String, Dictionary(Of String, clsFundCategoryItem))
    Public dictFundTaxAllowance As Dictionary(Of String, clsFundTaxAllowanceItem) = New Dictionary(Of String, clsFundTaxAllowanceItem)
    Public dictFundSymbolOthers As Dictionary(Of String, SymbolFundItem) = New Dictionary(Of String, SymbolFundItem)
    ''' <summary>
    ''' None of the foreign, TFEX, warrant and index symbol lists through this block has an
    ''' initializer, so each is Nothing until assigned.
    ''' </summary>
    Public arrSymbolListForeign As List(Of String)
    Public arrSymbolListTfex As List(Of String)
    Public arrListMaiSymbol As List(Of String)
    Public arrListWarrantSymbol As List(Of String)
    Public arrListCoverWarrantSymbol As List(Of String)
    Public arrListSet50Symbol As List(Of String)
    Public arrListSet100Symbol As List(Of String)
    Public arrListTfexFutureSymbol As List(Of String)
    Public arrListTfexOptionSymbol As List(Of String)
    Public arrListTfexTradingSymbol As List(Of String)
    Public arrListTfexOptionQuoteSymbol As List(Of String)
    Public arrListTfexSingle As List(Of String)
    Public arrListTfexContinuousSymbol As List(Of String)
    Public arrListSETVISymbol As List(Of String)
    Public arrListTFEXCombinationSeries As List(Of String)
    ''' <summary>
    ''' Array reference, Nothing until assigned, so its length cannot be read beforehand.
    ''' </summary>
    Public arrTempCoverWarrant As String()
    ''' <summary>
    ''' Constructed as part of module initialization, so one frmResize instance exists from the
    ''' first access to the module onward and is shared by all callers.
    ''' </summary>
    Public FormResize As New frmResize
    Public dicIndustry As Dictionary(Of String, clsIndustry)
    Public strWebBrowserHeader As String
    Public dicIndustryMAI As Dictionary(Of String, clsIndustry)
    Public dicSector As Dictionary(Of String, clsSector)
    Public dicSET As Dictionary(Of String, clsSymbol)
    ''' <summary>
    ''' Created eagerly, unlike the neighbouring dicSET, dicSecnumSET and TFEX dictionaries, which
    ''' stay Nothing until assigned.
    ''' </summary>
    Public dicListedIR As Dictionary(Of String, clsSymbol) = New Dictionary(Of String, clsSymbol)
    Public dicSecnumSET As Dictionary(Of String, clsSymbol)
    Public dicTFEXALL As Dictionary(Of String, clsSymbolTFEX)
    Public dicTFEXTRADING As Dictionary(Of String, clsSymbolTFEXTrading)
    Public dictTFEXCombinationSeries As Dictionary(Of String, clsTFEXCombinationSeries)
    ''' <summary>
    ''' Keyed by the FeatureType enum, so each feature maps to at most one clsPermission.
    ''' </summary>
    Public dictPermission As Dictionary(Of FeatureType, clsPermission) = New Dictionary(Of FeatureType, clsPermission)
    Public bIsActivateSuccess As Boolean = False
    Public dictGroupConfig As Dictionary(Of String, String)

    ''' <summary>
    ''' Each autocomplete collection starts empty and belongs to one input context. Entries are
    ''' added with Add or AddRange and are independent of the other collections.
    ''' </summary>
    Public AutoCPCustomSourceFund As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceSet As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceSector As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceIndustry As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourcePriceHL As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceGraph As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceNews As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceStockInfo As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceSetAndTFEX As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceWarrant As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceTFEX As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceTFEXFuture As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceAlert As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceTFEXOptionQuote As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceCombinationSeries As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public AutoCPCustomSourceFutureAnalysis As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public SupportBCS As Boolean = False
    ''' <summary>
    ''' These TFEX grouping structures are Nothing until assigned.
    ''' </summary>
    Public DicSymbols As Dictionary(Of String, List(Of String))
    Public ComboboxListTFEX As [String]()
    Public dicGroupTFEX As Dictionary(Of String, List(Of String))
    Public oListOfSymbolToru As List(Of String)
    Public dicQueryMeaning As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Public arrGraphMaxDescription As String()
    Public MainActiveStatus As Boolean = False
    Public bIsShowPopUp As Boolean = False
    Public strFontList As List(Of String) = New List(Of String)
    Public frmSetFontDialog As frmFontSettingDialog
    ''' <summary>
    ''' Despite the dict prefix, these three are Lists. They keep insertion order, allow duplicate
    ''' controls and offer no lookup by key.
    ''' </summary>
    Public dictQuickBarGridView As List(Of DataGridView) = New List(Of DataGridView)
    Public dictQuickBarToolStrip As List(Of ToolStrip) = New List(Of ToolStrip)
    Public dictQuickTabControl As List(Of TabControl) = New List(Of TabControl)
    Public dictWarrant As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))

    Public PathSAAConsensus As String
    Public PathSAAConsensusTFEX As String
    Public CanAddIndicatorComapre As Boolean

    ''' <summary>
    ''' Held as Integer, so only whole values are possible.
    ''' </summary>
    Public SizeGripBorder As Integer = 4
    Public SizeTitleBar As Integer = 17
    Public objFontName As String = "TAHOMA"
    ''' <summary>
    ''' The default font size is an Integer, so a fractional point size cannot be stored here.
    ''' </summary>
    Public objFontSize As Integer = 8

    Public dictSymbolSecnum As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Public arrSymbolListSet As List(Of String)
    Public arrSymbolListSetOnly As List(Of String)
    Public bSendMessageBCS As Boolean
    Public QuerySystemTrade As String = ""
    Public HostSystemTrade As String = ""
    Public frmDisplayLoadTemplateInfo As frmDisplayLoadTemplateInfoF = Nothing
    Public PROJECTID_RESEARCH As String = ""
    Public SECURITY_RESEARCH As String = ""
    Public PROJECTID_PR As String = ""
    Public SECURITY_PR As String = ""
    Public SpreadValue As String = ""
    Public ListOfTFEXInterest As List(Of String)
    Public strRemoveInstrumentType As String = ""
    ''' <summary>
    ''' Starts at 100.
    ''' </summary>
    Public DequeueLimit As Integer = 100
    Public dictReplaceSymbol As Dictionary(Of String, String)
    Public dictPermissionUpTemplate As Dictionary(Of UploadDownloadTemplateType, Integer)
    Public dictTemplateOnServer As Dictionary(Of UploadDownloadTemplateType, List(Of clsUploadDownloadTemplate))
    Public dictTemplateUploading As Dictionary(Of String, clsUploadDownloadTemplate)
    ''' <summary>
    ''' Held as a Long, with 20,000,000 as the initial value.
    ''' </summary>
    Public SizeLimit As Long = 20000000
    Public dictShareType As Dictionary(Of String, String)
    Public dictShareTypeIsWarrant As List(Of String)
    Public dictShareTypeSymbol As Dictionary(Of String, List(Of String))
    Public dictMarketStatus As Dictionary(Of String, String)
    ''' <summary>
    ''' These template-name lists are created empty and allow duplicates, since List does not check
    ''' for existing entries.
    ''' </summary>
    Public oDeleteTemplates As New List(Of String)
    Public oFavoriteStandardTemplates As New List(Of String)
    Public oFavoriteCustomTemplates As New List(Of String)
    Public frmHotKey As frmHotkeySetting = Nothing
    Public frmHotKeyListView As frmHotkeyList = Nothing
    Public saveMsgBCS As prjNews.clsNewsIDList = Nothing
    Public strListMarket_Symbol As New List(Of String)
    ''' <summary>
    ''' Starts at -1, a value outside any non-negative index.
    ''' </summary>
    Public LinkModuleNumber As Integer = -1
    Public strListSETHD As New List(Of String)
    Public strListsSET As New List(Of String)
    Public strListSETCLMV As New List(Of String)
    Public strListSETTHSI As New List(Of String)
    Public strListSET50FF As New List(Of String)
    Public strListSET100FF As New List(Of String)
    Public arrListOfSymbolDR As New List(Of String)
    Public arrListOfSymbolW As New List(Of String)
    Public arrListOfSymbolETF As New List(Of String)
    Public arrListOfSymbolLIETF As New List(Of String)
    Public arrListOfSymbol2L_LeveragedETFs As List(Of String) = New List(Of String)
    Public arrListOfSymbol1R_InverseETFs As List(Of String) = New List(Of String)
    Public arrListOfSymbol2R_LeveragedInverseETFs As List(Of String) = New List(Of String)
    ''' <summary>
    ''' The four display names pair with the four clsIndustry keys below by prefix (1L, 2L, 1R, 2R).
    ''' The 1L key is "G_ETF" rather than "1L_ETF", so a key cannot be derived from the prefix.
    ''' </summary>
    Public str1L_ETFName As String = "ETF"  'ETF Group Name
    Public str2L_ETFName As String = "Leveraged ETF"
    Public str1R_ETFName As String = "Inverse ETF"
    Public str2R_ETFName As String = "Leveraged Inverse ETF"
    Public str1L_ETFKey As String = "G_ETF"  ' clsIndustry Key
    Public str2L_ETFKey As String = "2L_ETF"  ' clsIndustry Key
    Public str1R_ETFKey As String = "1R_ETF"  ' clsIndustry Key
    Public str2R_ETFKey As String = "2R_ETF"  ' clsIndustry Key
    Public arrListOfSymbolDRx As New List(Of String)
    Public strListSETWB As New List(Of String)
    ''' <summary>
    ''' Most-active bookkeeping keyed by FeatureType. Each dictionary holds one Integer per feature,
    ''' except the DW exclusion below, which holds a Boolean.
    ''' </summary>
    Public dictMostActiveSetCurIdx As Dictionary(Of FeatureType, Integer) = New Dictionary(Of FeatureType, Integer)
    Public dictMostActiveTfexCurIdx As Dictionary(Of FeatureType, Integer) = New Dictionary(Of FeatureType, Integer)
    Public dictMostActiveSetExcludeW As Dictionary(Of FeatureType, Integer) = New Dictionary(Of FeatureType, Integer)
    Public dictMostActiveExcludeETF As Dictionary(Of FeatureType, Integer) = New Dictionary(Of FeatureType, Integer)
    Public dictMostActiveExclude1R_ETF As Dictionary(Of FeatureType, Integer) = New Dictionary(Of FeatureType, Integer)
    Public dictMostActiveExclude2R_ETF As Dictionary(Of FeatureType, Integer) = New Dictionary(Of FeatureType, Integer)
    Public dictMostActiveExclude2L_ETF As Dictionary(Of FeatureType, Integer) = New Dictionary(Of FeatureType, Integer)
    Public dictMostActiveSetExcludeDW As Dictionary(Of FeatureType, Boolean) = New Dictionary(Of FeatureType, Boolean)
    Public frmTotalScanManageFavorite As frmManageFavorite = Nothing
    ''' <summary>
    ''' Byte fields hold 0 to 255. With VB's default checked arithmetic, incrementing past 255
    ''' throws OverflowException instead of wrapping.
    ''' </summary>
    Public bytMostActiveDW As Byte = 0
    Public bytMostActiveDR As Byte = 0
    Public bytMostActiceETF As Byte = 0
    Public frmMainAppRef As mdiPortal = Nothing
    ''' <summary>
    ''' Portfolio and criteria maps start as Nothing and must be created before use, unlike
    ''' dictChartTemplates, which is created eagerly.
    ''' </summary>
    Public dictPortfolioSet As Dictionary(Of String, ModuleController) = Nothing
    Public dictCriteriaData As Dictionary(Of String, ModuleController) = Nothing
    Public dictChartTemplates As Dictionary(Of String, ChartTemplateItem) = New Dictionary(Of String, ChartTemplateItem)
    Public dictTotalScanFavoriteSymbol As Dictionary(Of String, MyFavorite) = Nothing
    Public frmAlertPopupWindow As frmAlertPopup = Nothing
    Public frmAlert As frmAlertSetting = Nothing
    Public arrSign As List(Of String) = Nothing
    Public arrRightBenefit As List(Of String) = Nothing
    ''' <summary>
    ''' The m_ model singletons below start as Nothing and are only usable after assignment.
    ''' </summary>
    Public m_Industry As clsIndustry = Nothing
    Public m_Sector As clsSector = Nothing
    Public m_Symbol As clsSymbol = Nothing
    Public m_IndexInfo As clsIndexInfo = Nothing
    Public m_SET As clsSET = Nothing
    Public m_MAI As clsMAI = Nothing
    Public m_TFEX As clsTFEX = Nothing
    Public m_FOREIGN As clsFOREIGN = Nothing

    Public strChartToolNews5 As String = ""
    Public BarTradeMain As tordaNoBarTrade.BarTrade_NewDesign = Nothing
    Public strBarTradeParam As String = ""
    Public m_AccountID As String
    Public m_acc As String
    Public m_idPortfolio As String
    Public ds_i2Trade As DataSet = Nothing
    Public booBudistDate As Boolean
    ''' <summary>
    ''' ColorTranslator.FromHtml parses the hex triplet. #00964C gives R=0, G=150, B=76, and #FF4242
    ''' below gives R=255, G=66, B=66.
    ''' </summary>
    Public BidOffVolUpColor As Color = ColorTranslator.FromHtml("#00964C")
    Public BidOffVolDownColor As Color = ColorTranslator.FromHtml("#FF4242")

    ''' <summary>
    ''' These timestamp maps are Nothing until assigned. Each value is a DateTime stored per string
    ''' key.
    ''' </summary>
    Public dictKeepXmlTemplates As Dictionary(Of String, DateTime)
    Public dictKeepXmlChart As Dictionary(Of String, DateTime)
    Public _dictFileLastUpdate As Dictionary(Of String, DateTime)
    Public _saltWS As String = "YOUR_WS_SALT"
    Public supportSETWB As Boolean = True
    Public strTempMainConfigUrl As String = ""
    Public strTempWebBrowserMain2NewUrl As String = ""
    Public strTempMainStampSessionUrl As String = ""
    Public dictTempRemoveOldTemplates As New Dictionary(Of String, String)
    Public dictHotKeysName As New Dictionary(Of Integer, String)
    Public dictTradeLineStatus As New Dictionary(Of String, prjNews.GetTradeLineStatusItem)
    ''' <summary>
    ''' Both coordinates start at 0.
    ''' </summary>
    Public dblTempXBarTradeMain As Double = 0
    Public dblTempYBarTradeMain As Double = 0
    ''' <summary>
    ''' No initializer, so each of these Byte fields starts at 0.
    ''' </summary>
    Public bytMostActiveTfexFuture As Byte
    Public bytMostActiveTfexOption As Byte
    Public bytMostActiveTfexSingleStk As Byte
    Public bytMostActiveMainboard As Byte
    Public bytMostActiveForeign As Byte
    Public bytMostActiveMAI As Byte
    Public TradeLineOrderCmd As String = ""
    Public frmTradeLineOrderTransection As TorneRel.Windows.Forms.TradeLineOrder.frmTradeLineOrderTransectionF = Nothing
    Public oTradeLineOrders As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrders = Nothing
    Public oTradeLineOrdersLogs As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrdersLogs = Nothing
    ''' <summary>
    ''' Two-level map: string key, then a Double key for each TradeLineOrderItem. Double keys match
    ''' only on exact equality, so a value computed along a different arithmetic path may miss an
    ''' existing entry.
    ''' </summary>
    Public dictTradeLineOrders As Dictionary(Of String, Dictionary(Of Double, TradeLineOrderItem)) = New Dictionary(Of String, Dictionary(Of Double, TradeLineOrderItem))
    ''' <summary>
    ''' Starts at 15.
    ''' </summary>
    Public intMaxRequestWsTradeLineNumber As Integer = 15 'default max. request wstraderorder = 15.
    Public bSupportefinBarTradeAndTradeLineOrder As Boolean = True
    Public bBarTradeIsLogin As Boolean = False
    Public bSupportSETTHSIChangeNewName As Boolean = True
    ''' <summary>
    ''' SortedDictionary keeps its keys ordered by the default string comparer, so enumeration comes
    ''' back in key order instead of insertion order. Both fields start as Nothing.
    ''' </summary>
    Public dictTradeScripts As SortedDictionary(Of String, TradeScriptItem) = Nothing
    Public dictTemplateInfoDetail As SortedDictionary(Of String, TemplateInfoDetailItem) = Nothing
    Public bIsAutoImportTemplate As Boolean = False
    Public bIsUseNewWebBrowser As Boolean = True
    Public strPackageCode As String = "basic"
    Public oActiveBarTrade1 As Object = Nothing
    ''' <summary>
    ''' Created eagerly and keyed by string, one TemplateDataItem per key.
    ''' </summary>
    Public dictRequestTemplateData As Dictionary(Of String, TemplateDataItem) = New Dictionary(Of String, TemplateDataItem)
    Public _strGetTemplateDataErrorMsg As String = ""
    Public _strWebSiteStandardTemplateUrlAPi As String = ""
    Public bSupportNewTemplateSystem As Boolean = True
    Public bWriteDebugLog As Boolean = False
    Public frmBarTradeLogin As frmBarTradeMainLoginF = Nothing
    Public strUrlActivateMemberAPI As String = ""
    Public strCurrentBarTradeAccount As String = ""
    ''' <summary>
    ''' Stored as the string "N" rather than a Boolean, so code must compare it as text.
    ''' </summary>
    Public strLoginFromBrokerViaSSO As String = "N"
    ''' <summary>
    ''' Each dialog is stored as both key and value. The dictionary works as a set of open dialogs,
    ''' and adding the same form twice throws ArgumentException.
    ''' </summary>
    Public dictDisplayConfirmOrderDialogs As Dictionary(Of frmConfirmTradeLineSignalMatchedF, frmConfirmTradeLineSignalMatchedF) = New Dictionary(Of frmConfirmTradeLineSignalMatchedF, frmConfirmTradeLineSignalMatchedF)
    ''' <summary>
    ''' Both trade-line limits start at -1, a value outside the range of real counts and seconds.
    ''' </summary>
    Public intTradeLineOrderLimitNumber As Integer = -1
    Public bIsSupportAutoTrade As Boolean = False
    Public intTradeLineOrderExpiredSecond As Integer = -1

    Public dblLeftDynamic As Double = 0
    Public dblTopDynamic As Double = 0
    Public PinTradeLineOrder As String = ""
    ''' <summary>
    ''' Nothing until assigned, so enumerating it first throws NullReferenceException.
    ''' </summary>
    Public oListOfAccounts As List(Of String) = Nothing
    Public oCurLineType As LineStudy
    Public bReadyDrawingTradeLineOrder As Boolean = False
    ''' <summary>
    ''' Values are Single, so they carry about seven significant digits.
    ''' </summary>
    Public dictIPO As New Dictionary(Of String, Single)
    ''' <summary>
    ''' Created eagerly, one shared TemplateCollection for the process.
    ''' </summary>
    Public TemplateList As TemplateCollection = New TemplateCollection

    ''' <summary>
    ''' Both browser references stay Nothing until a WebBrowser control is assigned.
    ''' </summary>
    Public WebBrowserTruehit As System.Windows.Forms.WebBrowser = Nothing
    Public WebBrowserMain2 As System.Windows.Forms.WebBrowser = Nothing
    Public CommandString As String = ""
    ''' <summary>
    ''' Created eagerly with New, so it is never Nothing unless something resets it.
    ''' </summary>
    Public m_BoardcastList As New clsBoardcastList
    Public arrSymbolListSetMaiExcludeDW As List(Of String)

    Public strUserIdFromStartButton As String = ""
    Public strUserIdFromFileConfig As String = ""
    Public bIsParamGetFundData As Boolean = False
    Public bInitialFactSheetUrl As Boolean = False
    Public bRetryInitialFactSheetUrl As Boolean = False
    Public strTrademanToken As String = ""
    Public bIsWixInstallation As Boolean = True
    ''' <summary>
    ''' Application.ProductVersion is appended once at module initialization, so the resulting
    ''' string changes whenever the product version changes.
    ''' </summary>
    Public strFundApiSecretKey As String = "YOUR_FUND_API_SECRET_PREFIX" + Application.ProductVersion
    Public bStockAnalysisPermission As Boolean = False
    Public bIsSupportSET50FF As Boolean = False
    Public bIsSupportSET100FF As Boolean = False
    Public bIsSupportSETTHSIChangeName As Boolean = True
    Public strGroupId As String = ""
    Public strValidLocation As String = ""
    Public strSET50FFUseName As String = "SET50FF"
    Public strSETTHSIUseName As String = "SETESG"
    Public strSET100FFUseName As String = "SET100FF"
    Public strCommandLineArguments As String = ""
    Public bIsRestartApplication As Boolean = False
    ''' <summary>
    ''' Paired with the arrSymbolListSetUnderlying list below. The collection exists from startup,
    ''' but the list is Nothing until assigned.
    ''' </summary>
    Public AutoCPCustomSourceSetUnderlying As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Public arrSymbolListSetUnderlying As List(Of String)

#Region "-- MainVariable --"

    ''' <summary>
    ''' The main settings objects have no initializer and are Nothing until assigned.
    ''' MainProxyConnection shares clsConnectionSetting with MainConnection but is a separate
    ''' reference.
    ''' </summary>
    Public MainConfig As MyConfig
    Public MainVar As MyVariable
    Public MainColor As clsColorSetting
    Public MainGeneral As clsGeneralSetting
    Public MainConnection As clsConnectionSetting
    Public MainChartSetting As clsChartSetting
    Public MainDetailNews As clsDetailNews
    Public MainStandardTemplate As clsStandardTemplate
    Public MainProxyConnection As clsConnectionSetting
    Public MainFont As clsFontSetting

#End Region
    Public fieldTypeTemp As FieldType


    Public SupportSymbolPrefixSector As String = ""
    Public SupportSymbolPrefixForeignIndex As String = ""
    Public NewsForeignIndexCategoryId As String = ""
    Public strDefaultFundSymbol As String = ""
    Public oFundDataModel As FundDataModelItem = Nothing

    Public bytMainboard As Byte
    Public bytTfexMainBoard As Byte


    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this form's events. Assigning a new form detaches
    ''' handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Public WithEvents frmStandardTemplate As frmStandardTemplateNewF = Nothing

    ''' <summary>
    ''' Unbounded FIFO queues: items come out in the order they were enqueued, and nothing here caps
    ''' their length.
    ''' </summary>
    Public oQueueUsageGraphIndicator As Queue(Of String) = New Queue(Of String)

    Public dictNewseFinColumnTypePath As Dictionary(Of String, String) = New Dictionary(Of String, String)

    Public oQueueUsageFeatureLog As Queue(Of FeatureType) = New Queue(Of FeatureType)

    ''' <summary>
    ''' A fixed en-US culture, so text formatted with it does not depend on the user's regional
    ''' settings.
    ''' </summary>
    Public oGlobalCulture As CultureInfo = New CultureInfo("en-US")
    ''' <summary>
    ''' Computed once at module initialization as year-month-day with hyphens. It relies on
    ''' oGlobalCulture being declared first; if that were still Nothing, ToString would fall back to
    ''' the current culture, and a culture with a non-Gregorian default calendar such as th-TH would
    ''' produce a different year.
    ''' </summary>
    Public strLatestMaxTimestampDRx As String = Now.ToString("yyyy-MM-dd", oGlobalCulture)
    Public strDRGroupName As String = "DR"

End Module
