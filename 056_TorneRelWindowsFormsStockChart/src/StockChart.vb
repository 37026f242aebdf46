' Declares the state, constants and events of a Windows Forms user control that hosts an ActiveX
' chart (AxStockChartX1). It includes designer-created panels, menus, background workers and
' timers; flags and numeric settings that steer loading, drawing, scripting and trading; string
' identifiers for price styles, commands and indicators; web-service references; and the events
' the control raises to its host. Nothing here runs logic. Each field starts at its type default
' (False, 0 or Nothing) except the constants, Queue and dictToolsSymbol, which exist as soon as
' the control is constructed. Fields marked WithEvents attach any Handles clauses in the class to
' whatever object is currently assigned.
Imports System.ComponentModel
Imports System.Threading
Imports System.Net
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.Serialization.Graph
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebServiceAPI
Imports System.Web
Imports System.Web.Services
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Windows.Forms.StockChart.ctrlChartSettings
Imports TorneRel.Windows.Forms.StockChart.ChartConstants
Imports TradeScriptLib


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Designer-managed controls and components. Because each is Friend WithEvents, a handler with
    ''' a Handles clause naming the field is attached when the designer assigns the object. It is
    ''' moved to the new object, or detached, if the field is later set to another instance or
    ''' Nothing.
    ''' </summary>
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents cmbSymbol As ComboBox
    Friend WithEvents pnlScroll As System.Windows.Forms.Panel
    Friend WithEvents ContextChartList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ContextChart As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextChart_SendToBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextChart_Seperate1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextChart_IndicatorList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextChart_Properties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ContextTool As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextTool_Color As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Seperate1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextTool_Remove As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' BackgroundWorker raises DoWork on a thread-pool thread. Controls such as AxStockChartX1 or
    ''' cmbSymbol must not be touched there directly. ProgressChanged and RunWorkerCompleted come
    ''' back on the UI thread when RunWorkerAsync was called from it. The same holds for
    ''' InitialWorker, ChartWorker, DataProcessWorker, ImageWorker and BackgroundDrawing.
    ''' </summary>
    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnDebugging As System.Windows.Forms.Button
    Friend WithEvents ContextIndicator As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InitialWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ContextChart_AddIndicator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextChart_RemoveIndicator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextChart_IndicatorProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChartWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ContextRemoveIndicator As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveLastIndicatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveAllIndicatorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextChart_AddSignal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataProcessWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ContextDebugging As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextTool_Size As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents ContextTool_Size_Thin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Size_Medium As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Size_Thick As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Size_VeryThick As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextFunction As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FibonacciOptionsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlackWhiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RefreshActiveDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearAllHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FunctionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImageWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ContextChart_SimulateAnalysis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Parallel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Seperator2 As ToolStripSeparator
    Friend WithEvents ContextChart_RemoveAllIndicators As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents LineToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BarToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenCloseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents KagiToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenkoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PFToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' Written as System.Windows.Forms.Timer because System.Threading is imported and also defines
    ''' a Timer, so the bare name would be ambiguous. Forms timers tick on the UI thread, so a slow
    ''' Tick handler holds up painting and input.
    ''' </summary>
    Friend WithEvents tmRefreshing As System.Windows.Forms.Timer
    Friend WithEvents ContextChart_Simulate As ToolStripMenuItem
    Friend WithEvents ContextTool_Linked As ToolStripMenuItem
    Friend WithEvents tmDelayKeyDown As System.Windows.Forms.Timer
    Friend WithEvents ContextChart_SignalPrice As ToolStripMenuItem
    Friend WithEvents EditLastClosepriceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextChart_SignalPriceList As ToolStripMenuItem
    Friend WithEvents GetPanelListToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextChart_BestCase As ToolStripMenuItem
    Friend WithEvents ContextChart_AlertSimulate As ToolStripMenuItem
    Friend WithEvents tmMouseDownScroll As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents LinkWindow1 As ToolStripMenuItem
    Friend WithEvents LinkWindow2 As ToolStripMenuItem
    Friend WithEvents LinkWindow3 As ToolStripMenuItem
    Friend WithEvents LinkWindow4 As ToolStripMenuItem
    Friend WithEvents ContextTool_Revert As ToolStripMenuItem
    Friend WithEvents AcceptDataInToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ResetZoomToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DisplayReturnFromSmartwsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DebugToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tmCreateToolTimeOut As System.Windows.Forms.Timer
    Friend WithEvents tmChangeScale As System.Windows.Forms.Timer
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents tmTooltimeout As System.Windows.Forms.Timer
    Friend WithEvents BackgroundDrawing As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' ActiveX wrapper that hosts the chart. A COM control lives on the UI thread's single-threaded
    ''' apartment, so calls to it from a worker thread's DoWork need to go through Invoke or
    ''' BeginInvoke.
    ''' </summary>
    Friend WithEvents AxStockChartX1 As AxSTOCKCHARTXLib.AxStockChartX
    Friend WithEvents PanelCustomToolstrip As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents bt300 As ToolStripButton
    Friend WithEvents bt100 As ToolStripButton
    Friend WithEvents btfull As ToolStripButton
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents bt50 As ToolStripButton
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton

#Region "Declare"

#Region "Error Handling"

#End Region

#Region "Common Members"
    ''' <summary>
    ''' These are plain public fields, not properties. A host that assigns one gets no validation
    ''' and no change notification, and the new value matters only when code that reads the field
    ''' next runs.
    ''' </summary>
    Public CanAutoSnap As Boolean
    Public CanSlideFibo As Boolean
    Public CanPanelTrade As Boolean
    Public DrawMode As Boolean
    Public bBarTradeIsLogin As Boolean
    Public bSupportefinBarTradeAndTradeLineOrder As Boolean
    Public bTradeLineOrderLink As Boolean

    ''' <summary>
    ''' Unlike dictToolsSymbol this dictionary has no initializer, so it stays Nothing until
    ''' something assigns it. Calling Add or ContainsKey before then throws NullReferenceException.
    ''' </summary>
    Public dictFundSymbols As Dictionary(Of String, SymbolFundItem)
    Public SupportFundData As Boolean
    Private bFirstLoadFundSymbol As Boolean


    ''' <summary>
    ''' One statement declares two String fields. Both start as Nothing: the &amp; operator treats
    ''' Nothing as an empty string, but calling an instance member such as Length on either one
    ''' throws.
    ''' </summary>
    Public contentAdjustPrice, signAdjustPrice As String
    Public showAdjustPrice As Boolean
    ''' <summary>
    ''' Double fields start at 0. Double division by zero does not throw: 5 / 0 gives
    ''' PositiveInfinity and 0 / 0 gives NaN. Any ratio taken while one of these is still 0
    ''' therefore carries those values forward silently.
    ''' </summary>
    Public adjust_price, close_before_adjust As Double
    Public strDisplayContentAdjust As String
    Public timeShowAdjust As Integer

    Public UseLimitCalendarView As Boolean
    Public PeriodLimitCalendarView As Integer
    Public PeriodLimitRecordCalendarView As Integer

#End Region

    Public autoToolChangePeriod As Boolean
    Public spaceRight As Integer
    Public LimitMonths As Integer

#Region "Script Settings"
    ''' <summary>
    ''' Public despite the leading underscore, so the host can set it directly like the other flags
    ''' in this region.
    ''' </summary>
    Public _SupportTradescript As Boolean
    Public _SupportBackTest As Boolean

    Public AccountList As String
    ''' <summary>
    ''' RaiseEvent on an event with no subscribers does nothing. When there are subscribers, every
    ''' handler runs synchronously on the raising thread before RaiseEvent returns.
    ''' </summary>
    Public Event UnRegisSpacebar As UnRegisSpacebarEventHandler
    Public Event RegisSpacebar As RegisSpacebarEventHandler
    Public intMaxTradeLineOrderNumber As Integer
    Public pathBackTest As String
    Public PathHelpTradescript As String
    Public PathHelpBackTest As String
    Public pathTrdescript As String

#End Region

#Region "Indicator Builder List"
    ''' <summary>
    ''' WithEvents on a form field lets Handles clauses in this class receive the form's events.
    ''' Assigning a new form instance moves those handlers to it.
    ''' </summary>
    Friend WithEvents frmIndyBuilderList As frmIndicatorCustom
#End Region




    ''' <summary>
    ''' Only INTRADAY_HISTORY_PERIOD is Friend; the other six are Private, so the rest of the
    ''' assembly sees just that one. Const values are substituted at compile time wherever they are
    ''' used.
    ''' </summary>
    Friend Const INTRADAY_HISTORY_PERIOD As Integer = 3
    Private Const MINUTE_HISTORY_PERIOD As Integer = 7
    Private Const DAY_HISTORY_PERIOD As Integer = 30
    Private Const WEEK_HISTORY_PERIOD As Integer = 100
    Private Const MONTH_HISTORY_PERIOD As Integer = 12
    Private Const QUARTER_HISTORY_PERIOD As Integer = 4
    Private Const YEAR_HISTORY_PERIOD As Integer = 5

#Region "Tool"
    ''' <summary>
    ''' Command identifiers whose string value matches the constant name. Under the default Option
    ''' Compare Binary, a comparison with these is exact and case-sensitive, so "sys_line" does not
    ''' match SYS_LINE.
    ''' </summary>
    Private Const SYS_LINE As String = "SYS_LINE"
    Private Const SYS_CANDLE As String = "SYS_CANDLE"
    Private Const SYS_BAR As String = "SYS_BAR"
    Private Const SYS_OPEN_CLOSE As String = "SYS_OPEN_CLOSE"
    Private Const SYS_STANDARD As String = "SYS_STANDARD"
    Private Const SYS_CANDLE_VOL As String = "SYS_CANDLE_VOL"
    Private Const SYS_EQ_VOL As String = "SYS_EQ_VOL"
    Private Const SYS_EQ_VOL_SHADOW As String = "SYS_EQ_VOL_SHADOW"
    Private Const SYS_KAGI As String = "SYS_KAGI"
    Private Const SYS_HEIKIN_ASHI As String = "SYS_HEIKIN_ASHI"
    Private Const SYS_BREAK_STRONG_TREND As String = "SYS_BREAK_STRONG_TREND"
    Private Const SYS_PF As String = "SYS_PF"
    Private Const SYS_RENKO As String = "SYS_RENKO"
    Private Const SYS_3LB As String = "SYS_3LB"
    Private Const SYS_TIC As String = "SYS_TIC"
    Private Const SYS_DAY As String = "SYS_DAY"
    Private Const SYS_WEEK As String = "SYS_WEEK"
    Private Const SYS_MONTH As String = "SYS_MONTH"
    Private Const SYS_QUARTER As String = "SYS_QUARTER"
    Private Const SYS_YEAR As String = "SYS_YEAR"
    Private Const SYS_SCALE As String = "SYS_SCALE"
    Private Const SYS_SCALELINEAR As String = "SYS_SCALELINEAR"
    Private Const SYS_SCALELOG As String = "SYS_SCALELOG"
    Private Const SYS_SCALEPERCENT As String = "SYS_SCALEPERCENT"
    Private Const SYS_SCALEPERCENTTIC As String = "SYS_SCALEPERCENTTIC"
    ''' <summary>
    ''' SYS_REFRESH and SYS_REFRESH_ALL are the only Public command identifiers in this region, so
    ''' they are the only ones outside code can name.
    ''' </summary>
    Public Const SYS_REFRESH As String = "SYS_REFRESH"
    Public Const SYS_REFRESH_ALL As String = "SYS_REFRESH_ALL"
    Private Const SYS_ZOOM As String = "SYS_ZOOM"
    Private Const SYS_UNZOOM As String = "SYS_UNZOOM"
    Private Const SYS_RESETSTATE As String = "SYS_RESETSTATE"
    Private Const SYS_LOAD_PROFILE As String = "SYS_LOAD_PROFILE"
    Private Const SYS_SAVE_PROFILE As String = "SYS_SAVE_PROFILE"
#End Region

#Region "Indicator"
    ''' <summary>
    ''' Indicator identifiers. Most hold a string equal to their name, but some do not, so any
    ''' stored or received key must match the string value, not the constant's name.
    ''' </summary>
    Private Const IND_BB As String = "IND_BB"
    ''' <summary>
    ''' One such case: the name is IND_RB but the value is "IND_RBO". Likewise IND_II holds
    ''' "IND_III".
    ''' </summary>
    Private Const IND_RB As String = "IND_RBO"
    Private Const IND_DC As String = "IND_DC"
    Private Const IND_HL As String = "IND_HL"
    Private Const IND_ENV As String = "IND_ENV"
    Private Const IND_KC As String = "IND_KC"
    Private Const IND_II As String = "IND_III"

    Private Const IND_AVG As String = "IND_AVG"
    Private Const IND_VAL As String = "IND_VAL"
    Private Const IND_VOL As String = "IND_VOL"
    Private Const IND_OPENINT As String = "IND_OPENINT"
    Private Const IND_SETTLE As String = "IND_SETTLE"
    Private Const IND_BASIS As String = "IND_BASIS"
    Private Const IND_PBASIS As String = "IND_PBASIS"
    Private Const IND_PE As String = "IND_PE"
    Private Const IND_PBV As String = "IND_PBV"
    Private Const IND_ADV As String = "IND_ADV"
    Private Const IND_DEC As String = "IND_DEC"
    Private Const IND_NVDR As String = "IND_NVDR"
    Private Const IND_NVDR_VAL As String = "IND_NVDR_VAL"
    Private Const IND_PNVDR_VOL As String = "IND_PNVDR_VOL"
    Private Const IND_PNVDR_VAL As String = "IND_PNVDR_VAL"
    Private Const IND_NVDR_AVGPRICE As String = "IND_NVDR_AVGPRICE"
    Private Const IND_NVDR_TRADE_VAL As String = "IND_NVDR_TRADE_VAL"
    Private Const IND_PNVDR_TRADE_VAL As String = "IND_PNVDR_TRADE_VAL"
    Private Const IND_PNVDR_TRADE_VOL As String = "IND_PNVDR_TRADE_VOL"

    Private Const IND_ACCDL As String = "IND_ACCDL"
    Private Const IND_ACCUM As String = "IND_ACCUM"
    Private Const IND_ADLINE As String = "IND_ADLINE"
    Private Const IND_ADLINEB As String = "IND_ADLINEB"
    Private Const IND_ADLINEV As String = "IND_ADLINEV"
    Private Const IND_ADRATIO As String = "IND_ADRATIO"
    Private Const IND_ADIS As String = "IND_ADIS"
    Private Const IND_MDP As String = "IND_MDP"
    Private Const IND_PROC As String = "IND_PROC"
    Private Const IND_STD As String = "IND_STD"
    Private Const IND_TYP As String = "IND_TYP"
    Private Const IND_VROC As String = "IND_VROC"
    Private Const IND_WC As String = "IND_WC"

    Private Const IND_AVGOHLC As String = "IND_AVGOHLC"
    Private Const IND_PREMIUM As String = "IND_PREMIUM"
    Private Const IND_PFLUCT As String = "IND_PFLUCT"
    Private Const IND_AVGHL As String = "IND_AVGHL"
    Private Const IND_AVGOC As String = "IND_AVGOC"
    Private Const IND_HHV As String = "IND_HHV"
    Private Const IND_HML As String = "IND_HML"
    Private Const IND_LLV As String = "IND_LLV"
    Private Const IND_HHP As String = "IND_HHP"
    Private Const IND_HLP As String = "IND_HLP"

    Private Const IND_ACCS As String = "IND_ACCS"
    Private Const IND_CCI As String = "IND_CCI"
    Private Const IND_CMF As String = "IND_CMF"
    Private Const IND_CRS As String = "IND_CRS"
    Private Const IND_MASS As String = "IND_MASS"
    Private Const IND_MOF As String = "IND_MOF"
    Private Const IND_NEGV As String = "IND_NEGV"
    Private Const IND_OBV As String = "IND_OBV"
    Private Const IND_PERF As String = "IND_PERF"
    Private Const IND_POST As String = "IND_POST"
    Private Const IND_PVT As String = "IND_PVT"
    Private Const IND_RSI As String = "IND_RSI"
    Private Const IND_STOM As String = "IND_STOM"
    Private Const IND_SWG As String = "IND_SWG"
    Private Const IND_TV As String = "IND_TV"

    Private Const IND_FORC As String = "IND_FORC"
    Private Const IND_ITCP As String = "IND_ITCP"
    Private Const IND_SLOP As String = "IND_SLOP"
    Private Const IND_SQAR As String = "IND_SQAR"
    Private Const IND_UL As String = "IND_UL"

    Private Const IND_BMAV As String = "IND_BMAV"
    Private Const IND_HMAV As String = "IND_HMAV"
    Private Const IND_EMAV As String = "IND_EMAV"
    Private Const IND_MMAV As String = "IND_MMAV"
    Private Const IND_SMAV As String = "IND_SMAV"
    ''' <summary>
    ''' Declared without an As clause. A Const takes the type of its initializer, so this one is a
    ''' String like its neighbours.
    ''' </summary>
    Private Const IND_SMAV_SMOOTH = "IND_SMAV_SMOOTH"
    Private Const IND_SMOOTH As String = "IND_SMOOTH"
    Private Const IND_TAMAV As String = "IND_TAMAV"
    Private Const IND_TSMAV As String = "IND_TSMAV"
    Private Const IND_VIDYA As String = "IND_VIDYA"
    Private Const IND_VMAV As String = "IND_VMAV"
    Private Const IND_WWS As String = "IND_WWS"
    Private Const IND_WMAV As String = "IND_WMAV"

    Private Const IND_ACC As String = "IND_ACC"
    Private Const IND_ADX As String = "IND_ADX"
    Private Const IND_ATR As String = "IND_ATR"
    Private Const IND_CMO As String = "IND_CMO"
    Private Const IND_CVO As String = "IND_CVO"
    Private Const IND_DPO As String = "IND_DPO"
    Private Const IND_CPC As String = "IND_CPC"
    Private Const IND_EOM As String = "IND_EOM"
    Private Const IND_FSTO As String = "IND_FSTO"
    Private Const IND_MACD As String = "IND_MACD"
    Private Const IND_MACDO As String = "IND_MACDO"
    Private Const IND_MACDOH As String = "IND_MACDOH"
    Private Const IND_MACDH As String = "IND_MACDH"
    Private Const IND_MACDIH As String = "IND_MACDIH"
    Private Const IND_DIP As String = "IND_DIP"
    Private Const IND_DIN As String = "IND_DIN"
    Private Const IND_DX As String = "IND_DX"
    Private Const IND_MOM As String = "IND_MOM"
    Private Const IND_PRAB As String = "IND_PRAB"
    Private Const IND_PRO As String = "IND_PRO"
    Private Const IND_SSTO As String = "IND_SSTO"
    Private Const IND_MSTO As String = "IND_MSTO"
    Private Const IND_STO As String = "IND_STO"
    Private Const IND_TRIX As String = "IND_TRIX"
    Private Const IND_TR As String = "IND_TR"
    Private Const IND_ULO As String = "IND_ULO"
    Private Const IND_VAD As String = "IND_VAD"
    Private Const IND_VHF As String = "IND_VHF"
    Private Const IND_VOLO As String = "IND_VOLO"
    Private Const IND_WILLR As String = "IND_WILLR"
    Private Const IND_WLAD As String = "IND_WLAD"

    Private Const IND_SIM_ADX As String = "IND_SIM_ADX"
    Private Const IND_SIM_MACD As String = "IND_SIM_MACD"
    Private Const IND_SIM_RSI As String = "IND_SIM_RSI"
    Private Const IND_SIM_PRAB As String = "IND_SIM_PRAB"
    Private Const IND_SIM_WILLR As String = "IND_SIM_WILLR"
    Private Const IND_SIM_FSTO As String = "IND_SIM_FSTO"
    Private Const IND_SIM_SSTO As String = "IND_SIM_SSTO"
    Private Const IND_SIM_SMAV As String = "IND_SIM_SMAV"
    Private Const IND_SIM_EMAV As String = "IND_SIM_EMAV"
    Private Const IND_SIM_ESMAV As String = "IND_SIM_ESMAV"
    Private Const IND_SIM_WSMAV As String = "IND_SIM_WSMAV"
    Private Const IND_SIM_WEMAV As String = "IND_SIM_WEMAV"
    Private Const IND_SIM_RSISMAV As String = "IND_SIM_RSISMAV"

    Private Const IND_OBL As String = "IND_OBL"
    Private Const IND_OSL As String = "IND_OSL"
    Private Const IND_PREV As String = "IND_PREV"
    Private Const IND_PCHG As String = "IND_PCHG"
    Private Const IND_VLINE As String = "IND_VLINE"
    Private Const IND_ROP As String = "IND_ROP"
    Private Const IND_SIM_ROP As String = "IND_SIM_ROP"

    Private Const IND_PHPC As String = "IND_PHPC"
    Private Const IND_PLPC As String = "IND_PLPC"
    Private Const IND_PHLPC As String = "IND_PHLPC"
    Private Const IND_FPS As String = "IND_FPS"
    Private Const IND_NEWS As String = "IND_NEWS"
    Private Const IND_ACTIVITY As String = "IND_ACTIVITY"
    Private Const IND_HOTNEWS As String = "IND_HOTNEWS"
    Private Const IND_EXCLUSIVE As String = "IND_EXCLUSIVE"

    Private Const IND_HAMMER As String = "IND_HAMMER"
    Private Const IND_BEAR_ENGULF As String = "IND_BEAR_ENGULF"
    Private Const IND_BULL_ENGULF As String = "IND_BULL_ENGULF"
    ''' <summary>
    ''' The string value is "IND_DARK_CLOUND", spelled as written, and comparisons must use that
    ''' exact text.
    ''' </summary>
    Private Const IND_DARK_CLUND As String = "IND_DARK_CLOUND"
    Private Const IND_HANGING As String = "IND_HANGING"

    Private Const IND_BBW As String = "IND_BBW"

    Private Const IND_BVS As String = "IND_BVS"
    Private Const IND_T_EPS As String = "IND_T_EPS"
    Private Const IND_GSCORE As String = "IND_GSCORE"
    Private Const IND_FSCORE As String = "IND_FSCORE"
    ''' <summary>
    ''' Short values: "IND_BVSG" here and "IND_T_EPSG" on the next line, unlike the longer constant
    ''' names.
    ''' </summary>
    Private Const IND_BVS_GROWTH_PERCENT As String = "IND_BVSG"
    Private Const IND_TEPS_GROWTH_PERCENT As String = "IND_T_EPSG"
    Private Const IND_ As String = "IND_FSCORE"
    ''' <summary>
    ''' This group is named IND_EP_* but its values use the prefix "IND_EXP". For example,
    ''' IND_EP_PBV_BAND holds "IND_EXPBV_BAND".
    ''' </summary>
    Private Const IND_EP_PE As String = "IND_EXPE"
    Private Const IND_EP_PE_MARKET As String = "IND_EXPE_MARKET"
    Private Const IND_EP_PE_INDUS As String = "IND_EXPE_INDUS"
    Private Const IND_EP_PE_SECTOR As String = "IND_EXPE_SECTOR"
    Private Const IND_EP_PE_BAND As String = "IND_EXPE_BAND"
    Private Const IND_EP_PBV_BAND As String = "IND_EXPBV_BAND"
    Private Const IND_EP_PBV As String = "IND_EXPBV"
    Private Const IND_EP_PBV_MARKET As String = "IND_EXPBV_MARKET"
    Private Const IND_EP_PBV_INDUS As String = "IND_EXPBV_INDUS"
    Private Const IND_EP_PBV_SECTOR As String = "IND_EXPBV_SECTOR"
    Private Const IND_AO As String = "IND_AO"
    Private Const IND_THEZONE As String = "IND_THEZONE"
    Private Const IND_AC As String = "IND_AC"
    Private Const IND_GO As String = "IND_GO"
    Private Const IND_D_MACD As String = "IND_D_MACD"
    Private Const IND_ZIGZAG As String = "IND_ZIGZAG"
    Private Const IND_RP_TXIUF As String = "IND_RP_TXIUF"
    Private Const IND_RP_TXIUC As String = "IND_RP_TXIUC"
    Private Const IND_RP_TXIUI As String = "IND_RP_TXIUI"
    Private Const IND_URP_TXIUF As String = "IND_URP_TXIUF"
    Private Const IND_URP_TXIUC As String = "IND_URP_TXIUC"
    Private Const IND_URP_TXIUI As String = "IND_URP_TXIUI"
    Private Const IND_COSTAVG_TXIUF As String = "IND_COSTAVG_TXIUF"
    Private Const IND_COSTAVG_TXIUC As String = "IND_COSTAVG_TXIUC"
    Private Const IND_COSTAVG_TXIUI As String = "IND_COSTAVG_TXIUI"
    Private Const IND_RP_F As String = "IND_RP_F"
    Private Const IND_RP_C As String = "IND_RP_C"
    Private Const IND_RP_B As String = "IND_RP_B"
    Private Const IND_RP_I As String = "IND_RP_I"
    Private Const IND_URP_F As String = "IND_URP_F"
    Private Const IND_URP_C As String = "IND_URP_C"
    Private Const IND_URP_B As String = "IND_URP_B"
    Private Const IND_URP_I As String = "IND_URP_I"
    Private Const IND_ALG As String = "IND_ALG"
    Private Const IND_SQUEEZE As String = "IND_SQUEEZE"
    Private Const IND_ZIGZAG_EFIN As String = "IND_ZIGZAG_EFIN"
    ''' <summary>
    ''' The value is "IND_FT", not "IND_FISHER".
    ''' </summary>
    Private Const IND_FISHER As String = "IND_FT"
    Private Const IND_FRACTALS As String = "IND_FRACTALS"
    Private Const IND_PIVOT As String = "IND_PIVOT"
    Private Const IND_BEAR_P As String = "IND_BEAR_P"
    Private Const IND_BULL_P As String = "IND_BULL_P"
    Private Const IND_AROON As String = "IND_AROON"
    Private Const IND_AROONO As String = "IND_AROONO"
    Private Const IND_QSTICK_EMA As String = "IND_QSTICK_EMA"
    Private Const IND_PPO As String = "IND_PPO"
    Private Const IND_PVO As String = "IND_PVO"
    Private Const IND_QSTICK_SMA As String = "IND_QSTICK_SMA"
    Private Const IND_PB As String = "IND_PB"
    Private Const IND_PBO As String = "IND_PBO"
    Private Const IND_BB_PERCENT_B As String = "IND_BB_PERCENT_B"
    Private Const IND_DIO As String = "IND_DIO"
    Private Const IND_IC As String = "IND_IC"
    Private Const IND_IEC As String = "IND_IEC"
    Private Const IND_BS_VOL As String = "IND_BS_VOL"
    Private Const IND_MAVO As String = "IND_MAVO"
    ''' <summary>
    ''' The value is "IND_ICHIMOKU", shorter than the constant name.
    ''' </summary>
    Private Const IND_ICHIMOKU_KINKO_HYO As String = "IND_ICHIMOKU"
    Private Const IND_SUM_OPENINT As String = "IND_SUM_OPENINT"
    Private Const IND_TD As String = "IND_TD"
    Private Const IND_DIVIDEND As String = "IND_DIVIDEND"
    ''' <summary>
    ''' These names are mixed-case but their values are all upper-case. With binary comparison,
    ''' "IND_CostAVGForeign" would not match IND_CostAVGForeign.
    ''' </summary>
    Private Const IND_CostAVGForeign As String = "IND_COSTAVGFOREIGN"
    Private Const IND_CostAVGLocalInvestors As String = "IND_COSTAVGLOCALINVESTORS"
    Private Const IND_CostAVGProprietary As String = "IND_COSTAVGPROPRIETARY"
    Private Const IND_CostAVGLocalInstitutions As String = "IND_COSTAVGLOCALINSTITUTIONS"
    Private Const IND_CVI As String = "IND_CVI"
    Private Const IND_CVL As String = "IND_CVL"

    Private Const IND_ALPHA As String = "IND_ALPHA"
    Private Const IND_BETA As String = "IND_BETA"
    Private Const IND_DCT As String = "IND_DCT"
    Private Const IND_DD As String = "IND_DD"
    Private Const IND_ER As String = "IND_ER"
    Private Const IND_INFOR As String = "IND_INFOR"
    Private Const IND_KTS As String = "IND_KTS"
    Private Const IND_MXD As String = "IND_MXD"
    Private Const IND_OMG As String = "IND_OMG"
    Private Const IND_PI As String = "IND_PI"
    Private Const IND_PR As String = "IND_PR"
    Private Const IND_RSQ As String = "IND_RSQ"    'R-Square
    Private Const IND_SHR As String = "IND_SHR"
    Private Const IND_SKN As String = "IND_SKN"
    Private Const IND_STR As String = "IND_STR"
    Private Const IND_SD As String = "IND_SD"
    Private Const IND_UCAP As String = "IND_UCAP"
    Private Const IND_VAR As String = "IND_VAR"
    Private Const IND_NBSV As String = "IND_NBSV"

#End Region

#Region "SYS COMMAND"
    ''' <summary>
    ''' Public display strings that the host can reuse. STR_OPTIONAL already includes its
    ''' parentheses, so callers append it as is.
    ''' </summary>
    Public Const STR_FORECAST_SIGNAL As String = "Forecast Signal"

    Public Const STR_OPTIONAL As String = "(Optional)"

    Public Const STR_ALERT_SIMULATE As String = "Alert Simulate"
    Public Const STR_BESTCASE_SIMULATE As String = "Best Case Simulate"

    Public Const STR_REMOVE_INDICATOR As String = "Remove Indicator"
    Public Const STR_REMOVE As String = "Remove"
#End Region

    ''' <summary>
    ''' Despite the constant-style name, this is a variable that starts at 0 until assigned.
    ''' </summary>
    Private LIMIT_COMPARE_SYMBOL As Integer
    Private ChartActiveIndex As Integer

    ''' <summary>
    ''' Protected Friend makes the list visible to derived classes and to the whole assembly. It is
    ''' Nothing until created, so reading Count before then throws.
    ''' </summary>
    Protected Friend Charts As List(Of Chart)

    Friend WithEvents ActiveChartOverlay As List(Of Chart)

    ''' <summary>
    ''' Reassigning any of these Active* WithEvents fields switches which object's events reach the
    ''' class's Handles-bound handlers; setting one to Nothing stops them.
    ''' </summary>
    Friend WithEvents ActivePanel As Panel
    Friend WithEvents ActiveStatus As Status
    Friend WithEvents ActiveNavigator As Navigator
    Public booBudistDate As Boolean
    Public LoadingTemplateUseDefaultView As Boolean
    Public autoMoveBoxValue As Boolean
    Public autoShowMenuPanel As Boolean

    ''' <summary>
    ''' Retry state. TimerRetry is WithEvents but is not among the designer fields above, so it is
    ''' Nothing until code creates it.
    ''' </summary>
    Friend RetryCounter As Integer
    Friend RetryTimeOutSeconds As Integer
    Friend Retring As Boolean
    Friend WithEvents TimerRetry As System.Windows.Forms.Timer
    Public UserSetVisibleRecord As Boolean
    Private LastCreatedTool As LineStudy


    Friend usingKeyUpDown As Boolean
    Public UseCrosshair As Boolean

    Private CompressionTransfer As Boolean

    Friend Debugging As Boolean
    Private DebugString As String
    Friend RefreshingData As Boolean
    Private SupportIVV As Boolean
    Private SupportSIV As Boolean

    Public userLoadTemplate As Boolean
    Private userChangePeriod As Boolean
    Private userCreatingIndicator As Boolean

    ''' <summary>
    ''' Tool configuration objects that start as Nothing until loaded.
    ''' </summary>
    Friend ToolConfigurations As ToolConfig
    Private ToolDefaultItem As ToolConfigItem
    Private ToolCustomItem As ToolConfigItem

    Public oListOfTFEXInterest As List(Of String)

    Private AllowNewsIR As Boolean
    Private ChartChanged As Boolean

    Public ControlState As mdlGlobal.ControlStates
    Private _isWsLoading As Boolean

    Private PointLineChangeStat As Boolean

    'Get last acc volume & acc value
    Friend LastAccVolume As Decimal
    ''' <summary>
    ''' Decimal keeps base-10 amounts exact. Adding 0.1 and 0.2 as Decimal gives exactly 0.3,
    ''' whereas in Double the sum differs from 0.3. Running totals of volume and value therefore do
    ''' not drift from rounding.
    ''' </summary>
    Friend LastAccValue As Decimal

    ''' <summary>
    ''' These Decimal fields start at 0, the same starting point as the LastAcc* pair above.
    ''' </summary>
    Friend RealtimeAccVolume As Decimal
    Friend RealtimeAccValue As Decimal
    Friend RealtimeExcVolume As Decimal
    Friend RealtimeExcValue As Decimal

    ''' <summary>
    ''' These analysis and recordset objects start as Nothing until assigned.
    ''' </summary>
    Friend TAGlobal As GlobalTechnical
    Private RS As Recordset
    Private RS_SIM As List(Of String)

    Public CommandList As SysCommand
    Private masterCompare As Dictionary(Of String, String)
    Private _Logging As Boolean
    Private _CheckExistSymbol As Boolean


    ''' <summary>
    ''' RecordOpen and the two accumulators are Decimal like the LastAcc* and RealtimeAcc* fields.
    ''' RecordTimestamp is held as a String, not a Date.
    ''' </summary>
    Friend RealtimeMode As Boolean
    Private RecordOpen As Decimal
    Private RecordTimestamp As String
    Private RecordAccVolume As Decimal
    Private RecordAccValue As Decimal


    Private StartTicks As Long
    Private SumTicks As Long
    Private EventTicks As Long

    Public Event openScaleY As openScaleYEventHandler
    Public Event openScaleX As openScaleXEventHandler

    Public RememberToolPeriod As Boolean

    ''' <summary>
    ''' Form references are Nothing until created. A closed form that has been disposed still leaves
    ''' the field non-Nothing, so testing for Nothing alone does not show whether the form can be
    ''' shown again; IsDisposed does.
    ''' </summary>
    Private frmData As frmDataManager
    Private frmChartPrintPreview As frmPrintPreview
    Private frmSimulateAnalysis As frmSimulatePanel
    Private frmDataPoint As frmDataPointWindow
    Private frmAnotation As frmAnotationTextManager
    ''' <summary>
    ''' WithEvents, unlike the Private form fields above, so handlers in this class can react to
    ''' this form's events.
    ''' </summary>
    Friend WithEvents frmDownloadDataOverlay As frmDownloadManagerOverlay
    Private frmSignalPriceData As frmSignalPrice

    Private LoadFromTemplate As Boolean

#End Region

#Region "Web Reference"
    Private m_KeyAuth As String
    Private m_URL As String
    Private m_FundUrl As String
    ''' <summary>
    ''' WithEvents lets Handles clauses in this class receive events raised by these service
    ''' objects. Each field is Nothing until assigned, and a Handles-bound handler is attached only
    ''' while an object is present.
    ''' </summary>
    Friend WithEvents m_WsFund As RefAPI
    Friend WithEvents Ws_SERV_DATE As wsRef.Service
    Friend WithEvents WsOverlay As wsRef.Service

#End Region
    ''' <summary>
    ''' The proxy starts as Nothing; a WebProxy applies to a request only when it is assigned to
    ''' that request or client.
    ''' </summary>
    Private WSProxy As System.Net.WebProxy
    Private gcCounter As Long
    Private ForceUpdate As Boolean
    Private nNewRecord As Boolean
    Private countTooltimeout As Integer
    Private _NewWindowForCompare As Boolean
    Private m_AutoComplete As Boolean
    Private m_strSymbolList As String

    ''' <summary>
    ''' Shared fields hold one value for every StockChart instance in the process. A write made
    ''' through any one chart is seen by all the others.
    ''' </summary>
    Public Shared globalServerDate As String
    Public Shared globalCommandList As String
    Public Shared userCurrentDate As String

    Private bCreateVolumeDefault As Boolean
    Private bCreateValueDefaultForFunds As Boolean

    Friend m_Started As Boolean
    Private m_MouseWheel As Boolean

#Region "Config List"
    ''' <summary>
    ''' Path strings start as Nothing. Passing one that is still Nothing to Path.Combine throws
    ''' ArgumentNullException.
    ''' </summary>
    Private _CachePath As String
    Private _CacheSymbol As String
    Private _ConfigPath As String
    Public ConfigOldToolPath As String
#End Region

#Region "Boardcast"
    Private SymbolQueue As String
    Friend ActiveProxy As Proxy
    Friend ActiveProxyOverlay As Proxy
    Private LastLineStudy As Tool
    ''' <summary>
    ''' Fully qualified because System.Windows.Forms also defines a Message type, and with both in
    ''' scope the bare name would be ambiguous.
    ''' </summary>
    Private qMessage As TorneRel.Libraries.BroadcastMsg.Message
    ''' <summary>
    ''' The New clause creates the queue during construction, so it exists before any handler runs.
    ''' WithEvents binds its events to Handles clauses at that moment.
    ''' </summary>
    Friend WithEvents Queue As New MessageQueue
    Private doDataIn As Boolean
    Private userYSizeChange As Integer
    Private userRemovingIndicator As Boolean
#End Region

#Region "Events"

    ''' <summary>
    ''' Events use their own delegate types. Handlers run on whatever thread raises the event, so an
    ''' event raised from a BackgroundWorker's DoWork would reach the host off the UI thread.
    ''' </summary>
    Public Event DisplayDrawingTimeoutWithIn As DisplayDrawingTimeoutWithInEventHandler
    Public Event ItemChanged As ItemChangedEventHandler
    Public Event AddIndicatorCompleted As AddIndicatorCompletedEventHandler
    Public Event UpdateIndicatorCompleted As UpdateIndicatorCompletedEventHandler
    Public Event ResizePanelCompleted As ResizePanelCompletedEventHandler
    Public Event Changed As ChangedEventHandler
    Public Event Actived As ActivedEventHandler

    Public Event ClickProperties As ClickPropertiesEventHandler
    Public Event ClickSendToBack As ClickSendToBackEventHandler
    Public Event ClickBringToFront As ClickBringToFrontEventHandler
    Public Event LoadControlCompleted As LoadControlCompletedEventHandler
    Public Event InitialCompleted As InitialCompletedEventHandler
    Public Event LoadSymbolCompleted As LoadSymbolCompletedEventHandler
    Public Event SymbolNotFound As SymbolNotFoundEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event DrawToolCompleted As DrawToolCompletedEventHandler
    Public Event DrawAnotationCompleted As DrawAnotationCompletedEventHandler
    Public Event ToolCancelled As ToolCancelledEventHandler
    Public Event ToolMoved As ToolMovedEventHandler
    Public Event DataScrollChanged As DataScrollChangedEventHandler
    Public Event StartGetWs As StartGetWsEventHandler

    Public Event PeriodChanged As PeriodChangedEventHandler

    ''' <summary>
    ''' An event named Logging and the field _Logging can coexist because VB keeps an event's
    ''' delegate in a hidden field named LoggingEvent.
    ''' </summary>
    Public Event Logging As LoggingEventHandler

    Public Event OpenNewWindow As OpenNewWindowEventHandler
    Public Event RemoveLineStudyCompleted As RemoveLineStudyCompletedEventHandler
    Public Event RemoveAnotationCompleted As RemoveAnotationCompletedEventHandler
    Public Event LinkChanged As LinkChangedEventHandler
    Public Event LinkPointLineChanged As LinkPointLineChangedEventHandler
    Public Event MovingPointLine As MovingPointLineEventHandler
    Public Event SelectedTool As SelectedToolEventHandler
    Public Event PointLineChanged As PointLineChangedEventHandler
    Public Event RemoveIndicatorCompleted As RemoveIndicatorCompletedEventHandler
    Public Event RequestImportTemplate As RequestImportTemplateEventHandler
    Public Event RequestExportTemplate As RequestExportTemplateEventHandler
    Public Event RequestSetAsDefault As RequestSetAsDefaultEventHandler
    Public Event RequestRemoveDefault As RequestRemoveDefaultEventHandler
    Public Event ShowChartSettings As ShowChartSettingsEventHandler
    Public Event OpenNewWindowCompare As OpenNewWindowCompareEventHandler
    Public Event AlertSimulation As AlertSimulationEventHandler
    Public Event DisplayBestCaseReport As DisplayBestCaseReportEventHandler

    Public Event OpenNews As OpenNewsEventHandler
    Public Event OpenActivity As OpenActivityEventHandler

    Public Event LoadTemplate As LoadTemplateEventHandler
    Public Event SaveTemplate As SaveTemplateEventHandler
    Public Event ShowPriceStyleSetting As ShowPriceStyleSettingEventHandler
    Public Event LoadProfile As LoadProfileEventHandler
    Public Event SaveProfile As SaveProfileEventHandler

    Public Event UpdatedLastRecord As UpdatedLastRecordEventHandler
#End Region

    Public useCarlendarView As Boolean
    Private HeightTemp As Double
    ''' <summary>
    ''' Price fields are Double and start at 0. Double cannot hold most decimal fractions exactly,
    ''' so comparing two prices for equality is reliable only with a tolerance or after rounding.
    ''' </summary>
    Public CeilingPrice As Double
    Public FloorPrice As Double
    Public LastPrice As Double
    Public PrevPrice As Double
    Public IPOPrice As Double
    Public Chg As Double
    Public PChg As Double

    Public currentValueYTEXT As Integer
    Public currentRecordTEXT As Integer

    Private doSimulated As Boolean
    ''' <summary>
    ''' Dictionary(Of Integer, Double) is Nothing until assigned. Reading a missing key through the
    ''' indexer throws KeyNotFoundException, while TryGetValue returns False and leaves the output
    ''' at 0.
    ''' </summary>
    Private dictTempSectorClosePrice As Dictionary(Of Integer, Double)
    Private doRefreshIndi As Boolean
    Private dobNewRecord As Boolean
    Private doChangedOHLC As Boolean
    Private doChangedVolValue As Boolean


    ''' <summary>
    ''' Trade events: RaiseEvent returns only after every handler has run, so the raising code
    ''' continues only once the host has finished handling the request.
    ''' </summary>
    Public Event Buy_TRADE As Buy_TRADEEventHandler
    Public Event Sell_TRADE As Sell_TRADEEventHandler
    Private _PointLineDataIn As Integer

    Public Event CreateIndicatorsGraph As CreateIndicatorsGraphEventHandler

    Private oListOfCommands As List(Of String)

    Public modeTablet As Boolean
    Public booLoad As Boolean
    Public ModeGentImage As Boolean

    Public booStartUpGraph As Boolean

    Private LastPointMoudeXR As Integer
    Private LastPointMoudeYR As Integer
    Private _PriceCurMoveMousrUp As Double
    Public bDoLoadTradeLineOrderAction As Boolean

    ''' <summary>
    ''' Starts as Nothing until a move begins.
    ''' </summary>
    Private oMoveTradeLineOrderItem As TradeLineOrderItemMovePosition

    Public booFlagUserDelete As Boolean
    Public booFlagUserDeleteTwo As Boolean


    Private recordEndUpdate As Integer
    Private recordStartUpdate As Integer

    Private _bActionSetDate As Boolean

    Public Event refreshTOCOM As refreshTOCOMEventHandler
    Private doRefreshTocom As Boolean
    Private curDateTocom As String
    Public LoadTemplateLastVisibleRecord As Integer

    ''' <summary>
    ''' Two-level map keyed by String at both levels. An outer entry must exist before a Tool can be
    ''' stored under an inner key. With the default comparer both levels are case-sensitive, so
    ''' "abc" and "ABC" are separate keys. Dictionary.Add with an existing key throws
    ''' ArgumentException, and reading a missing key through the indexer throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public dictToolsSymbol As New Dictionary(Of String, Dictionary(Of String, Tool))

    ''' <summary>
    ''' Because handlers run synchronously before RaiseEvent returns, a handler can write a result
    ''' into a public field such as strVolOnhand or strCreditBalance, and the raising code can read
    ''' it on the next line.
    ''' </summary>
    Public Event GetAccountTradeID As GetAccountTradeIDEventHandler
    Public Event GetVolOnHand As GetVolOnHandEventHandler
    Public strVolOnhand As String
    Public curPIN As String
    Public Event GetCreditBalance As GetCreditBalanceEventHandler
    Public Event GetCurPinToChart As GetCurPinToChartEventHandler
    Public Event CheckTradeLineOrderLimit As CheckTradeLineOrderLimitEventHandler
    Public strCreditBalance As String
    Public strCreditBalanceInfo As String

    ''' <summary>
    ''' The field and the CheckTradeLineOrderDuplicatePrice event below differ only by the "b"
    ''' prefix, so the names do not collide.
    ''' </summary>
    Public bCheckTradeLineOrderDuplicatePrice As Boolean


    Public Event UserGoToTradeLineForDelete As UserGoToTradeLineForDeleteEventHandler

    Public Event AddNewTradeLineOrder As AddNewTradeLineOrderEventHandler
    Public Event EditTradeLineOrder As EditTradeLineOrderEventHandler
    Public Event CheckTradeLineOrderDuplicatePrice As CheckTradeLineOrderDuplicatePriceEventHandler
    Public Event RemoveTradeLineOrder As RemoveTradeLineOrderEventHandler
    Public Event EnabledTradeLineOrder As EnabledTradeLineOrderEventHandler
    Public Event MovedTradeLineOrder As MovedTradeLineOrderEventHandler

    Private FlagRemovepanel As Boolean

    Public Event OpenStockFocusRight As OpenStockFocusRightEventHandler
    Public Event OpenStockFocusParChange As OpenStockFocusParChangeEventHandler

    Private intRefreshGraphCandleNumber As Integer

    Public Event LoadAddTradeLineOrderSuccess As LoadAddTradeLineOrderSuccessEventHandler

    Public CurrentAccountBarTrade As String
    Private doFormOredrList As Boolean

    ''' <summary>
    ''' Int64 is the same type as Long. With integer overflow checks on, which is the default,
    ''' incrementing past Int64.MaxValue throws OverflowException rather than wrapping.
    ''' </summary>
    Private CountUpdated As Int64
    Private doAgaingUpdate As Boolean

    Public Event AxMouseClick As AxMouseClickEventHandler

    Public doFullScreenIndy As Boolean

    Public Event UpdateControllerSave As UpdateControllerSaveEventHandler

#Region "Tradescript"

    ''' <summary>
    ''' Script output and backtest objects of types from the imported TradeScriptLib. Both are
    ''' Nothing until assigned.
    ''' </summary>
    Public TS_OUTPUT As ScriptOutput
    Public TS_Backtest As Backtest
    Friend WithEvents frmExpertConsult As frmExpertConsult
    Public doCreateMakertExpert As Boolean
    Public doCreateMakertExpert2 As Boolean
#End Region

    Public Event DeleateFileTS As DeleateFileTSEventHandler

    ''' <summary>
    ''' Prices and volumes as Double, each starting at 0.
    ''' </summary>
    Public TPBPrice As Double
    Public TPBVol As Double
    Public TPSPrice As Double
    Public TPSVol As Double

    Private y_MovePTrade_X As Double
    Private y_MovePTrade_Y As Double
    Public ClickMovePanelTrade As Boolean
    Public ClickMovePanelSimTick As Boolean

    Public Event SendCommandBarTrade As SendCommandBarTradeEventHandler

    ''' <summary>
    ''' A further WithEvents service reference of the same type as Ws_SERV_DATE and WsOverlay. Its
    ''' events reach only handlers whose Handles clause names ws_TP.
    ''' </summary>
    Friend WithEvents ws_TP As wsRef.Service

    Public PINErrorDesc As String

    Public booPIN As Boolean
    ''' <summary>
    ''' A flag paired with a description String. The String stays Nothing until set, so text built
    ''' from it needs the &amp; operator rather than instance calls.
    ''' </summary>
    Public TradeLineOrderLimit As Boolean
    Public TradeLineOrderLimitDesc As String
    Public Event verifyPin As verifyPinEventHandler

End Class
