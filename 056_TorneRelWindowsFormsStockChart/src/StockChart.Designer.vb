Partial Class StockChart
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StockChart))
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.LabelSimulate = New System.Windows.Forms.Label()
        Me.btnDebugging = New System.Windows.Forms.Button()
        Me.pbStatus = New System.Windows.Forms.PictureBox()
        Me.btAddSymbol = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.pnlUserInput = New System.Windows.Forms.Panel()
        Me.cmbSymbol = New System.Windows.Forms.ComboBox()
        Me.TextBoxSimCount = New System.Windows.Forms.TextBox()
        Me.ButtonSim = New System.Windows.Forms.Button()
        Me.pnlScroll = New System.Windows.Forms.Panel()
        Me.pbBottom = New System.Windows.Forms.PictureBox()
        Me.PanelCustomToolstrip = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.btfull = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.bt300 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.bt100 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.bt50 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextChartList = New System.Windows.Forms.ContextMenuStrip()
        Me.ImageList2 = New System.Windows.Forms.ImageList()
        Me.ContextChart = New System.Windows.Forms.ContextMenuStrip()
        Me.ContextChart_SendToBack = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_Seperate1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextChart_AddIndicator = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndicatorBuilderToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripExpertConsult2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextChart_AddIndicatorMoving = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndicatorBuilderToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripExpertConsult3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextChart_AddSignal = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphTradeLineOrderToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.GraphTradeLineOrderMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.IndicatorBuilderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.BackTestAnalysisByScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TradeScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScriptOutputToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextChart_RemoveSymbol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_RemoveIndicator = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_RemoveAllIndicators = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.IntradayToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinuteToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextChart_Simulate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_IndicatorProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_IndicatorList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripClickSimTick = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.TradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextChart_SignalPrice = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_SignalPriceList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_AlertSimulate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_SimulateAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_BestCase = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.LinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkWindow1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkWindow2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkWindow3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkWindow4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.LinkPointLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_DataWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_PointLineWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextChart_PriceStyleProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextChart_Properties = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.ContextTool = New System.Windows.Forms.ContextMenuStrip()
        Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextTool_Color = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Size = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Size_Thin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Size_Medium = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Size_Thick = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Size_VeryThick = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Seperate1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextTool_Remove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Seperator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextTool_Parallel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_ExtendLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_ExtendRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Seperator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextTool_Linked = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Snap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_NoneSnap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_ShadowSnap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_BodySnap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_CustomSnap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Method = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Midpoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Mean = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_FibonacciOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextTool_Revert = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableTradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.ContextIndicator = New System.Windows.Forms.ContextMenuStrip()
        Me.AddIndiactorToNewPanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndicatorCustomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripExpertConsult4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddIndicatorToActivePanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndicatorCustomToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripExpertConsult5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddSignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InitialWorker = New System.ComponentModel.BackgroundWorker()
        Me.ChartWorker = New System.ComponentModel.BackgroundWorker()
        Me.ContextRemoveIndicator = New System.Windows.Forms.ContextMenuStrip()
        Me.RemoveLastIndicatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveOverlay = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveAllIndicatorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataProcessWorker = New System.ComponentModel.BackgroundWorker()
        Me.ContextDebugging = New System.Windows.Forms.ContextMenuStrip()
        Me.DebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RequestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TrendLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FiboRetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FiboArcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EclipseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FiboFanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeedLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FiboTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuadrantToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RaffRegressionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErrorChannelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GannFanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TironLevelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PararelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PointLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnoTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetChartToBWModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreChartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugOptionToolstrip = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcceptDataInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetZoomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayReturnFromSmartwsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveLastIndicatorToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextDebug_SetPeriod = New System.Windows.Forms.ToolStripMenuItem()
        Me.FeedRealtimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowSerieNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FunctionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PeriodsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddIndicatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangePriceStyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CandleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenCloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KagiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenkoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditLastClosepriceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetPanelListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveOverlaysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TESTFunctionIndyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CDialog = New System.Windows.Forms.ColorDialog()
        Me.ContextFunction = New System.Windows.Forms.ContextMenuStrip()
        Me.FibonacciOptionsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PointFigureOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnotationListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnalysisToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DarvasBoxesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BlackWhiteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BlackWhiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetAsDefaultNewWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.DisplayDefaultViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshActiveDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearAllHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ImageWorker = New System.ComponentModel.BackgroundWorker()
        Me.ContextPeriod = New System.Windows.Forms.ContextMenuStrip()
        Me.IntradayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinutesToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WeekToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuarterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.YearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlBody = New System.Windows.Forms.Panel()
        Me.PanelSimTick = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ComboBoxSim = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.PanelTopSimTick = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.PanelTrade = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PanelBuy = New System.Windows.Forms.Panel()
        Me.PanelSell = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btTradeUp = New System.Windows.Forms.Button()
        Me.btTradeDown = New System.Windows.Forms.Button()
        Me.TextBoxTP = New System.Windows.Forms.TextBox()
        Me.PanelTopTrade = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PanelAnnoText = New System.Windows.Forms.Panel()
        Me.tbAnnoText = New System.Windows.Forms.TextBox()
        Me.PanelProp = New System.Windows.Forms.Panel()
        Me.btUp = New System.Windows.Forms.Button()
        Me.btDown = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.rtSource = New System.Windows.Forms.RichTextBox()
        Me.AxStockChartX1 = New AxSTOCKCHARTXLib.AxStockChartX()
        Me.UpdateProxyWorker = New System.ComponentModel.BackgroundWorker()
        Me.CompareWorker = New System.ComponentModel.BackgroundWorker()
        Me.tmRefreshing = New System.Windows.Forms.Timer()
        Me.tmDelayKeyDown = New System.Windows.Forms.Timer()
        Me.tmMouseDownScroll = New System.Windows.Forms.Timer()
        Me.tmCreateToolTimeOut = New System.Windows.Forms.Timer()
        Me.tmChangeScale = New System.Windows.Forms.Timer()
        Me.tmTooltimeout = New System.Windows.Forms.Timer()
        Me.BackgroundDrawing = New System.ComponentModel.BackgroundWorker()
        Me.ContextMenuTheme = New System.Windows.Forms.ContextMenuStrip()
        Me.NoneThemeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.MonoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DBlueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DGreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WhiteSmokeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTipIndy = New System.Windows.Forms.ToolTip()
        Me.ContextIndicator2 = New System.Windows.Forms.ContextMenuStrip()
        Me.TimerNote = New System.Windows.Forms.Timer()
        Me.TimerPaintAX = New System.Windows.Forms.Timer()
        Me.TimerQ = New System.Windows.Forms.Timer()
        Me.TimerIndyMaker = New System.Windows.Forms.Timer()
        Me.TimerIndyMaker2 = New System.Windows.Forms.Timer()
        Me.TimerCheckSizePanel = New System.Windows.Forms.Timer()
        Me.TimerRefreshIndicatorNewRecord = New System.Windows.Forms.Timer()
        Me.TimerSim = New System.Windows.Forms.Timer()
        Me.ImageList3 = New System.Windows.Forms.ImageList()
        Me.pnlTop.SuspendLayout()
        CType(Me.pbStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlUserInput.SuspendLayout()
        Me.pnlScroll.SuspendLayout()
        CType(Me.pbBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCustomToolstrip.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ContextChart.SuspendLayout()
        Me.ContextTool.SuspendLayout()
        Me.ContextIndicator.SuspendLayout()
        Me.ContextRemoveIndicator.SuspendLayout()
        Me.ContextDebugging.SuspendLayout()
        Me.ContextFunction.SuspendLayout()
        Me.ContextPeriod.SuspendLayout()
        Me.pnlBody.SuspendLayout()
        Me.PanelSimTick.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.PanelTopSimTick.SuspendLayout()
        Me.PanelTrade.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelTopTrade.SuspendLayout()
        Me.PanelAnnoText.SuspendLayout()
        Me.PanelProp.SuspendLayout()
        CType(Me.AxStockChartX1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuTheme.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.Transparent
        Me.pnlTop.Controls.Add(Me.LabelSimulate)
        Me.pnlTop.Controls.Add(Me.btnDebugging)
        Me.pnlTop.Controls.Add(Me.pbStatus)
        Me.pnlTop.Controls.Add(Me.btAddSymbol)
        Me.pnlTop.Controls.Add(Me.Button1)
        Me.pnlTop.Controls.Add(Me.pnlUserInput)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(745, 25)
        Me.pnlTop.TabIndex = 20
        '
        'LabelSimulate
        '
        Me.LabelSimulate.AutoSize = True
        Me.LabelSimulate.ForeColor = System.Drawing.Color.Yellow
        Me.LabelSimulate.Location = New System.Drawing.Point(287, 5)
        Me.LabelSimulate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelSimulate.Name = "LabelSimulate"
        Me.LabelSimulate.Size = New System.Drawing.Size(119, 13)
        Me.LabelSimulate.TabIndex = 33
        Me.LabelSimulate.Text = "This graph is simulating."
        Me.LabelSimulate.Visible = False
        '
        'btnDebugging
        '
        Me.btnDebugging.BackColor = System.Drawing.Color.White
        Me.btnDebugging.Location = New System.Drawing.Point(673, 1)
        Me.btnDebugging.Name = "btnDebugging"
        Me.btnDebugging.Size = New System.Drawing.Size(56, 21)
        Me.btnDebugging.TabIndex = 27
        Me.btnDebugging.Text = "Menu"
        Me.btnDebugging.UseVisualStyleBackColor = False
        Me.btnDebugging.Visible = False
        '
        'pbStatus
        '
        Me.pbStatus.BackColor = System.Drawing.Color.Black
        Me.pbStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbStatus.Location = New System.Drawing.Point(204, 0)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(541, 25)
        Me.pbStatus.TabIndex = 30
        Me.pbStatus.TabStop = False
        '
        'btAddSymbol
        '
        Me.btAddSymbol.BackColor = System.Drawing.Color.Gray
        Me.btAddSymbol.Dock = System.Windows.Forms.DockStyle.Left
        Me.btAddSymbol.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btAddSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btAddSymbol.ForeColor = System.Drawing.Color.Green
        Me.btAddSymbol.Image = My.Resources.Resources.chart_bar_add
        Me.btAddSymbol.Location = New System.Drawing.Point(182, 0)
        Me.btAddSymbol.Name = "btAddSymbol"
        Me.btAddSymbol.Size = New System.Drawing.Size(22, 25)
        Me.btAddSymbol.TabIndex = 9
        Me.ToolTipIndy.SetToolTip(Me.btAddSymbol, "Add Overlay Symbol")
        Me.btAddSymbol.UseVisualStyleBackColor = False
        Me.btAddSymbol.Visible = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Yellow
        Me.Button1.Location = New System.Drawing.Point(235, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(47, 21)
        Me.Button1.TabIndex = 4
        Me.Button1.TabStop = False
        Me.Button1.Text = "Test"
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'pnlUserInput
        '
        Me.pnlUserInput.Controls.Add(Me.cmbSymbol)
        Me.pnlUserInput.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlUserInput.Location = New System.Drawing.Point(0, 0)
        Me.pnlUserInput.Name = "pnlUserInput"
        Me.pnlUserInput.Size = New System.Drawing.Size(182, 25)
        Me.pnlUserInput.TabIndex = 32
        '
        'cmbSymbol
        '
        Me.cmbSymbol.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbSymbol.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbSymbol.DropDownHeight = 200
        Me.cmbSymbol.DropDownWidth = 150
        Me.cmbSymbol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSymbol.ForeColor = System.Drawing.Color.White
        Me.cmbSymbol.FormattingEnabled = True
        Me.cmbSymbol.IntegralHeight = False
        Me.cmbSymbol.Location = New System.Drawing.Point(0, 0)
        Me.cmbSymbol.Name = "cmbSymbol"
        Me.cmbSymbol.Size = New System.Drawing.Size(180, 21)
        Me.cmbSymbol.TabIndex = 0
        Me.cmbSymbol.TabStop = False
        Me.cmbSymbol.Tag = "Enter symbol"
        '
        'TextBoxSimCount
        '
        Me.TextBoxSimCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBoxSimCount.Location = New System.Drawing.Point(106, 18)
        Me.TextBoxSimCount.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxSimCount.Name = "TextBoxSimCount"
        Me.TextBoxSimCount.Size = New System.Drawing.Size(65, 20)
        Me.TextBoxSimCount.TabIndex = 34
        Me.TextBoxSimCount.Text = "30"
        '
        'ButtonSim
        '
        Me.ButtonSim.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ButtonSim.Location = New System.Drawing.Point(19, 110)
        Me.ButtonSim.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSim.Name = "ButtonSim"
        Me.ButtonSim.Size = New System.Drawing.Size(152, 20)
        Me.ButtonSim.TabIndex = 33
        Me.ButtonSim.Text = "Play"
        Me.ButtonSim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonSim.UseVisualStyleBackColor = True
        '
        'pnlScroll
        '
        Me.pnlScroll.BackColor = System.Drawing.Color.Black
        Me.pnlScroll.Controls.Add(Me.pbBottom)
        Me.pnlScroll.Controls.Add(Me.PanelCustomToolstrip)
        Me.pnlScroll.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlScroll.ForeColor = System.Drawing.Color.Black
        Me.pnlScroll.Location = New System.Drawing.Point(0, 452)
        Me.pnlScroll.Name = "pnlScroll"
        Me.pnlScroll.Size = New System.Drawing.Size(745, 20)
        Me.pnlScroll.TabIndex = 21
        '
        'pbBottom
        '
        Me.pbBottom.BackColor = System.Drawing.Color.Gray
        Me.pbBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBottom.Location = New System.Drawing.Point(0, 0)
        Me.pbBottom.Name = "pbBottom"
        Me.pbBottom.Size = New System.Drawing.Size(478, 20)
        Me.pbBottom.TabIndex = 25
        Me.pbBottom.TabStop = False
        '
        'PanelCustomToolstrip
        '
        Me.PanelCustomToolstrip.BackColor = System.Drawing.Color.Black
        Me.PanelCustomToolstrip.Controls.Add(Me.ToolStrip1)
        Me.PanelCustomToolstrip.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelCustomToolstrip.Location = New System.Drawing.Point(478, 0)
        Me.PanelCustomToolstrip.Name = "PanelCustomToolstrip"
        Me.PanelCustomToolstrip.Size = New System.Drawing.Size(267, 20)
        Me.PanelCustomToolstrip.TabIndex = 26
        Me.PanelCustomToolstrip.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.Black
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator14, Me.btfull, Me.ToolStripSeparator9, Me.bt300, Me.ToolStripSeparator10, Me.bt100, Me.ToolStripSeparator11, Me.bt50, Me.ToolStripSeparator12})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(267, 20)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.AutoSize = False
        Me.ToolStripButton1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(25, 22)
        Me.ToolStripButton1.Text = "Larger Font"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.AutoSize = False
        Me.ToolStripButton2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(25, 22)
        Me.ToolStripButton2.Text = "Smaller Font"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 20)
        '
        'btfull
        '
        Me.btfull.AutoSize = False
        Me.btfull.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btfull.ForeColor = System.Drawing.Color.White
        Me.btfull.Image = CType(resources.GetObject("btfull.Image"), System.Drawing.Image)
        Me.btfull.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btfull.Name = "btfull"
        Me.btfull.Size = New System.Drawing.Size(50, 22)
        Me.btfull.Text = "FULL"
        Me.btfull.ToolTipText = "full record"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 20)
        '
        'bt300
        '
        Me.bt300.AutoSize = False
        Me.bt300.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.bt300.ForeColor = System.Drawing.Color.White
        Me.bt300.Image = CType(resources.GetObject("bt300.Image"), System.Drawing.Image)
        Me.bt300.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt300.Name = "bt300"
        Me.bt300.Size = New System.Drawing.Size(40, 22)
        Me.bt300.Text = "1 Y"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 20)
        '
        'bt100
        '
        Me.bt100.AutoSize = False
        Me.bt100.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.bt100.ForeColor = System.Drawing.Color.White
        Me.bt100.Image = CType(resources.GetObject("bt100.Image"), System.Drawing.Image)
        Me.bt100.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt100.Name = "bt100"
        Me.bt100.Size = New System.Drawing.Size(40, 22)
        Me.bt100.Text = "6 M"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 20)
        '
        'bt50
        '
        Me.bt50.AutoSize = False
        Me.bt50.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.bt50.ForeColor = System.Drawing.Color.White
        Me.bt50.Image = CType(resources.GetObject("bt50.Image"), System.Drawing.Image)
        Me.bt50.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt50.Name = "bt50"
        Me.bt50.Size = New System.Drawing.Size(40, 22)
        Me.bt50.Text = "3 M"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 20)
        '
        'ContextChartList
        '
        Me.ContextChartList.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextChartList.Name = "ContextMenuStrip1"
        Me.ContextChartList.Size = New System.Drawing.Size(61, 4)
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        Me.ImageList2.Images.SetKeyName(2, "")
        '
        'ContextChart
        '
        Me.ContextChart.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextChart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextChart_SendToBack, Me.ContextChart_Seperate1, Me.ContextChart_AddIndicator, Me.ContextChart_AddIndicatorMoving, Me.ContextChart_AddSignal, Me.GraphTradeLineOrderToolStripSeparator, Me.GraphTradeLineOrderMenuItem, Me.ToolStripSeparator21, Me.IndicatorBuilderToolStripMenuItem, Me.ToolStripSeparator25, Me.BackTestAnalysisByScriptToolStripMenuItem, Me.ToolStripSeparator5, Me.TradeScriptToolStripMenuItem, Me.ToolStripSeparator18, Me.ContextChart_RemoveSymbol, Me.ContextChart_RemoveIndicator, Me.ContextChart_RemoveAllIndicators, Me.ToolStripMenuItem4, Me.ToolStripSeparator19, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripSeparator31, Me.ContextChart_Simulate, Me.ContextChart_IndicatorProperties, Me.ContextChart_IndicatorList, Me.ToolStripSeparator13, Me.ToolStripClickSimTick, Me.ToolStripSeparator32, Me.TradeToolStripMenuItem, Me.ToolStripSeparator30, Me.ContextChart_SignalPrice, Me.ContextChart_SignalPriceList, Me.ContextChart_AlertSimulate, Me.ContextChart_SimulateAnalysis, Me.ContextChart_BestCase, Me.ToolStripSeparator4, Me.LinkToolStripMenuItem, Me.ToolStripSeparator8, Me.LinkPointLineToolStripMenuItem, Me.ContextChart_DataWindow, Me.ContextChart_PointLineWindow, Me.ToolStripSeparator16, Me.ContextChart_PriceStyleProperties, Me.ContextChart_Properties})
        Me.ContextChart.Name = "ContextMenuStrip1"
        Me.ContextChart.Size = New System.Drawing.Size(235, 868)
        '
        'ContextChart_SendToBack
        '
        Me.ContextChart_SendToBack.Image = CType(resources.GetObject("ContextChart_SendToBack.Image"), System.Drawing.Image)
        Me.ContextChart_SendToBack.Name = "ContextChart_SendToBack"
        Me.ContextChart_SendToBack.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_SendToBack.Text = "Send to Back"
        '
        'ContextChart_Seperate1
        '
        Me.ContextChart_Seperate1.Name = "ContextChart_Seperate1"
        Me.ContextChart_Seperate1.Size = New System.Drawing.Size(231, 6)
        '
        'ContextChart_AddIndicator
        '
        Me.ContextChart_AddIndicator.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IndicatorBuilderToolStripMenuItem1, Me.ToolStripSeparator26, Me.ToolStripExpertConsult2, Me.ToolStripSeparator20})
        Me.ContextChart_AddIndicator.Image = My.Resources.Resources.chart_plus
        Me.ContextChart_AddIndicator.Name = "ContextChart_AddIndicator"
        Me.ContextChart_AddIndicator.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_AddIndicator.Text = "Add Indicator to New Panel"
        '
        'IndicatorBuilderToolStripMenuItem1
        '
        Me.IndicatorBuilderToolStripMenuItem1.Image = My.Resources.Resources.stock_function_autopilot
        Me.IndicatorBuilderToolStripMenuItem1.Name = "IndicatorBuilderToolStripMenuItem1"
        Me.IndicatorBuilderToolStripMenuItem1.Size = New System.Drawing.Size(157, 22)
        Me.IndicatorBuilderToolStripMenuItem1.Text = "Indicator Maker"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(154, 6)
        '
        'ToolStripExpertConsult2
        '
        Me.ToolStripExpertConsult2.Image = CType(resources.GetObject("ToolStripExpertConsult2.Image"), System.Drawing.Image)
        Me.ToolStripExpertConsult2.Name = "ToolStripExpertConsult2"
        Me.ToolStripExpertConsult2.Size = New System.Drawing.Size(157, 22)
        Me.ToolStripExpertConsult2.Text = "Expert Consult"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(154, 6)
        '
        'ContextChart_AddIndicatorMoving
        '
        Me.ContextChart_AddIndicatorMoving.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IndicatorBuilderToolStripMenuItem2, Me.ToolStripSeparator27, Me.ToolStripExpertConsult3, Me.ToolStripSeparator22})
        Me.ContextChart_AddIndicatorMoving.Image = My.Resources.Resources.chart
        Me.ContextChart_AddIndicatorMoving.Name = "ContextChart_AddIndicatorMoving"
        Me.ContextChart_AddIndicatorMoving.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_AddIndicatorMoving.Text = "Add Indicator to Active Panel"
        '
        'IndicatorBuilderToolStripMenuItem2
        '
        Me.IndicatorBuilderToolStripMenuItem2.Image = My.Resources.Resources.stock_function_autopilot
        Me.IndicatorBuilderToolStripMenuItem2.Name = "IndicatorBuilderToolStripMenuItem2"
        Me.IndicatorBuilderToolStripMenuItem2.Size = New System.Drawing.Size(157, 22)
        Me.IndicatorBuilderToolStripMenuItem2.Text = "Indicator Maker"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(154, 6)
        '
        'ToolStripExpertConsult3
        '
        Me.ToolStripExpertConsult3.Image = CType(resources.GetObject("ToolStripExpertConsult3.Image"), System.Drawing.Image)
        Me.ToolStripExpertConsult3.Name = "ToolStripExpertConsult3"
        Me.ToolStripExpertConsult3.Size = New System.Drawing.Size(157, 22)
        Me.ToolStripExpertConsult3.Text = "Expert Consult"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(154, 6)
        '
        'ContextChart_AddSignal
        '
        Me.ContextChart_AddSignal.Image = My.Resources.Resources.chart_curve
        Me.ContextChart_AddSignal.Name = "ContextChart_AddSignal"
        Me.ContextChart_AddSignal.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_AddSignal.Text = "Add Signal"
        Me.ContextChart_AddSignal.Visible = False
        '
        'GraphTradeLineOrderToolStripSeparator
        '
        Me.GraphTradeLineOrderToolStripSeparator.Name = "GraphTradeLineOrderToolStripSeparator"
        Me.GraphTradeLineOrderToolStripSeparator.Size = New System.Drawing.Size(231, 6)
        '
        'GraphTradeLineOrderMenuItem
        '
        Me.GraphTradeLineOrderMenuItem.Name = "GraphTradeLineOrderMenuItem"
        Me.GraphTradeLineOrderMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.GraphTradeLineOrderMenuItem.Text = "Trade Line Order"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(231, 6)
        '
        'IndicatorBuilderToolStripMenuItem
        '
        Me.IndicatorBuilderToolStripMenuItem.Image = My.Resources.Resources.stock_function_autopilot
        Me.IndicatorBuilderToolStripMenuItem.Name = "IndicatorBuilderToolStripMenuItem"
        Me.IndicatorBuilderToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.IndicatorBuilderToolStripMenuItem.Text = "Indicator Maker"
        Me.IndicatorBuilderToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(231, 6)
        Me.ToolStripSeparator25.Visible = False
        '
        'BackTestAnalysisByScriptToolStripMenuItem
        '
        Me.BackTestAnalysisByScriptToolStripMenuItem.Image = CType(resources.GetObject("BackTestAnalysisByScriptToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BackTestAnalysisByScriptToolStripMenuItem.Name = "BackTestAnalysisByScriptToolStripMenuItem"
        Me.BackTestAnalysisByScriptToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.BackTestAnalysisByScriptToolStripMenuItem.Text = "Expert Consult"
        Me.BackTestAnalysisByScriptToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(231, 6)
        Me.ToolStripSeparator5.Visible = False
        '
        'TradeScriptToolStripMenuItem
        '
        Me.TradeScriptToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScriptOutputToolStripMenuItem, Me.BackTestToolStripMenuItem})
        Me.TradeScriptToolStripMenuItem.Image = CType(resources.GetObject("TradeScriptToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TradeScriptToolStripMenuItem.Name = "TradeScriptToolStripMenuItem"
        Me.TradeScriptToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.TradeScriptToolStripMenuItem.Text = "Script Custom"
        Me.TradeScriptToolStripMenuItem.Visible = False
        '
        'ScriptOutputToolStripMenuItem
        '
        Me.ScriptOutputToolStripMenuItem.Name = "ScriptOutputToolStripMenuItem"
        Me.ScriptOutputToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ScriptOutputToolStripMenuItem.Text = "Script Output"
        '
        'BackTestToolStripMenuItem
        '
        Me.BackTestToolStripMenuItem.Name = "BackTestToolStripMenuItem"
        Me.BackTestToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.BackTestToolStripMenuItem.Text = "Back Test Analysis"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(231, 6)
        Me.ToolStripSeparator18.Visible = False
        '
        'ContextChart_RemoveSymbol
        '
        Me.ContextChart_RemoveSymbol.Name = "ContextChart_RemoveSymbol"
        Me.ContextChart_RemoveSymbol.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_RemoveSymbol.Text = STR_REMOVE
        Me.ContextChart_RemoveSymbol.Visible = False
        '
        'ContextChart_RemoveIndicator
        '
        Me.ContextChart_RemoveIndicator.Name = "ContextChart_RemoveIndicator"
        Me.ContextChart_RemoveIndicator.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_RemoveIndicator.Text = STR_REMOVE_INDICATOR
        '
        'ContextChart_RemoveAllIndicators
        '
        Me.ContextChart_RemoveAllIndicators.Image = My.Resources.Resources.DeleteHS
        Me.ContextChart_RemoveAllIndicators.Name = "ContextChart_RemoveAllIndicators"
        Me.ContextChart_RemoveAllIndicators.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_RemoveAllIndicators.Text = "Remove All Indicators"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(234, 26)
        Me.ToolStripMenuItem4.Text = "Auto Arrange Panels"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(231, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IntradayToolStripMenuItem2, Me.ToolStripMenuItem5, Me.ToolStripMenuItem17, Me.ToolStripMenuItem18, Me.ToolStripMenuItem19, Me.ToolStripMenuItem20, Me.ToolStripMenuItem21})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(234, 26)
        Me.ToolStripMenuItem2.Text = "Periods"
        '
        'IntradayToolStripMenuItem2
        '
        Me.IntradayToolStripMenuItem2.Name = "IntradayToolStripMenuItem2"
        Me.IntradayToolStripMenuItem2.Size = New System.Drawing.Size(125, 22)
        Me.IntradayToolStripMenuItem2.Text = "Intraday"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MinuteToolStripMenuItem2, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16})
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(125, 22)
        Me.ToolStripMenuItem5.Text = "Minute(s)"
        '
        'MinuteToolStripMenuItem2
        '
        Me.MinuteToolStripMenuItem2.Name = "MinuteToolStripMenuItem2"
        Me.MinuteToolStripMenuItem2.Size = New System.Drawing.Size(138, 22)
        Me.MinuteToolStripMenuItem2.Text = "1 Minute"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem7.Text = "3 Minutes"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem8.Text = "5 Minutes"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem9.Text = "10 Minutes"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem10.Text = "15 Minutes"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem11.Text = "30 Minutes"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem12.Text = "60 Minutes"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem13.Text = "120 Minutes"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem14.Text = "240 Minutes"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem15.Text = "300 Minutes"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripMenuItem16.Text = "Custom..."
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(125, 22)
        Me.ToolStripMenuItem17.Text = "Day"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(125, 22)
        Me.ToolStripMenuItem18.Text = "Week"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(125, 22)
        Me.ToolStripMenuItem19.Text = "Month"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(125, 22)
        Me.ToolStripMenuItem20.Text = "Quarter"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(125, 22)
        Me.ToolStripMenuItem21.Text = "Year"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Image = CType(resources.GetObject("ToolStripMenuItem3.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(234, 26)
        Me.ToolStripMenuItem3.Text = "Refresh Data"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(231, 6)
        '
        'ContextChart_Simulate
        '
        Me.ContextChart_Simulate.CheckOnClick = True
        Me.ContextChart_Simulate.Name = "ContextChart_Simulate"
        Me.ContextChart_Simulate.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_Simulate.Text = "Simulate"
        '
        'ContextChart_IndicatorProperties
        '
        Me.ContextChart_IndicatorProperties.Image = CType(resources.GetObject("ContextChart_IndicatorProperties.Image"), System.Drawing.Image)
        Me.ContextChart_IndicatorProperties.Name = "ContextChart_IndicatorProperties"
        Me.ContextChart_IndicatorProperties.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_IndicatorProperties.Text = "Indicators Properties "
        '
        'ContextChart_IndicatorList
        '
        Me.ContextChart_IndicatorList.Name = "ContextChart_IndicatorList"
        Me.ContextChart_IndicatorList.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_IndicatorList.Text = "Indicators..."
        Me.ContextChart_IndicatorList.Visible = False
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(231, 6)
        '
        'ToolStripClickSimTick
        '
        Me.ToolStripClickSimTick.Name = "ToolStripClickSimTick"
        Me.ToolStripClickSimTick.Size = New System.Drawing.Size(234, 26)
        Me.ToolStripClickSimTick.Text = "Chart Simulator"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(231, 6)
        '
        'TradeToolStripMenuItem
        '
        Me.TradeToolStripMenuItem.Enabled = False
        Me.TradeToolStripMenuItem.Name = "TradeToolStripMenuItem"
        Me.TradeToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.TradeToolStripMenuItem.Text = "Click Trading"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(231, 6)
        '
        'ContextChart_SignalPrice
        '
        Me.ContextChart_SignalPrice.CheckOnClick = True
        Me.ContextChart_SignalPrice.Enabled = False
        Me.ContextChart_SignalPrice.Name = "ContextChart_SignalPrice"
        Me.ContextChart_SignalPrice.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_SignalPrice.Text = STR_FORECAST_SIGNAL
        '
        'ContextChart_SignalPriceList
        '
        Me.ContextChart_SignalPriceList.Enabled = False
        Me.ContextChart_SignalPriceList.Name = "ContextChart_SignalPriceList"
        Me.ContextChart_SignalPriceList.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_SignalPriceList.Text = "Signal Price List"
        Me.ContextChart_SignalPriceList.Visible = False
        '
        'ContextChart_AlertSimulate
        '
        Me.ContextChart_AlertSimulate.CheckOnClick = True
        Me.ContextChart_AlertSimulate.Enabled = False
        Me.ContextChart_AlertSimulate.Image = CType(resources.GetObject("ContextChart_AlertSimulate.Image"), System.Drawing.Image)
        Me.ContextChart_AlertSimulate.Name = "ContextChart_AlertSimulate"
        Me.ContextChart_AlertSimulate.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_AlertSimulate.Text = "Alert Simulate (Optional)"
        '
        'ContextChart_SimulateAnalysis
        '
        Me.ContextChart_SimulateAnalysis.Name = "ContextChart_SimulateAnalysis"
        Me.ContextChart_SimulateAnalysis.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_SimulateAnalysis.Text = "Simulate Analysis"
        '
        'ContextChart_BestCase
        '
        Me.ContextChart_BestCase.Enabled = False
        Me.ContextChart_BestCase.Name = "ContextChart_BestCase"
        Me.ContextChart_BestCase.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_BestCase.Text = "Best Case Simulate (Optional)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(231, 6)
        '
        'LinkToolStripMenuItem
        '
        Me.LinkToolStripMenuItem.CheckOnClick = True
        Me.LinkToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LinkWindow1, Me.LinkWindow2, Me.LinkWindow3, Me.LinkWindow4})
        Me.LinkToolStripMenuItem.Name = "LinkToolStripMenuItem"
        Me.LinkToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.LinkToolStripMenuItem.Text = "Link Window"
        '
        'LinkWindow1
        '
        Me.LinkWindow1.Name = "LinkWindow1"
        Me.LinkWindow1.Size = New System.Drawing.Size(80, 22)
        Me.LinkWindow1.Text = "1"
        '
        'LinkWindow2
        '
        Me.LinkWindow2.Name = "LinkWindow2"
        Me.LinkWindow2.Size = New System.Drawing.Size(80, 22)
        Me.LinkWindow2.Text = "2"
        '
        'LinkWindow3
        '
        Me.LinkWindow3.Name = "LinkWindow3"
        Me.LinkWindow3.Size = New System.Drawing.Size(80, 22)
        Me.LinkWindow3.Text = "3"
        '
        'LinkWindow4
        '
        Me.LinkWindow4.Name = "LinkWindow4"
        Me.LinkWindow4.Size = New System.Drawing.Size(80, 22)
        Me.LinkWindow4.Text = "4"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(231, 6)
        '
        'LinkPointLineToolStripMenuItem
        '
        Me.LinkPointLineToolStripMenuItem.CheckOnClick = True
        Me.LinkPointLineToolStripMenuItem.Name = "LinkPointLineToolStripMenuItem"
        Me.LinkPointLineToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.LinkPointLineToolStripMenuItem.Text = "Link PointLine"
        '
        'ContextChart_DataWindow
        '
        Me.ContextChart_DataWindow.Name = "ContextChart_DataWindow"
        Me.ContextChart_DataWindow.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_DataWindow.Text = "Data Window"
        '
        'ContextChart_PointLineWindow
        '
        Me.ContextChart_PointLineWindow.Name = "ContextChart_PointLineWindow"
        Me.ContextChart_PointLineWindow.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_PointLineWindow.Text = "PointLine Window"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(231, 6)
        '
        'ContextChart_PriceStyleProperties
        '
        Me.ContextChart_PriceStyleProperties.Name = "ContextChart_PriceStyleProperties"
        Me.ContextChart_PriceStyleProperties.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_PriceStyleProperties.Text = "Price Style Properties..."
        Me.ContextChart_PriceStyleProperties.Visible = False
        '
        'ContextChart_Properties
        '
        Me.ContextChart_Properties.Image = CType(resources.GetObject("ContextChart_Properties.Image"), System.Drawing.Image)
        Me.ContextChart_Properties.Name = "ContextChart_Properties"
        Me.ContextChart_Properties.Size = New System.Drawing.Size(234, 26)
        Me.ContextChart_Properties.Text = "Chart Properties"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(48, 48)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ContextTool
        '
        Me.ContextTool.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextTool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PropertiesToolStripMenuItem, Me.ToolStripSeparator7, Me.ContextTool_Color, Me.ContextTool_Size, Me.ContextTool_Seperate1, Me.ContextTool_Remove, Me.ContextTool_Seperator2, Me.ContextTool_Parallel, Me.ContextTool_ExtendLeft, Me.ContextTool_ExtendRight, Me.ContextTool_Seperator3, Me.ContextTool_Linked, Me.ContextTool_Snap, Me.ContextTool_Method, Me.ContextTool_FibonacciOption, Me.ContextTool_Revert, Me.EnableTradeToolStripMenuItem})
        Me.ContextTool.Name = "ContextTool"
        Me.ContextTool.Size = New System.Drawing.Size(184, 366)
        '
        'PropertiesToolStripMenuItem
        '
        Me.PropertiesToolStripMenuItem.Image = My.Resources.Resources.PropertiesHS
        Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
        Me.PropertiesToolStripMenuItem.Size = New System.Drawing.Size(183, 26)
        Me.PropertiesToolStripMenuItem.Text = "Properties..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(180, 6)
        '
        'ContextTool_Color
        '
        Me.ContextTool_Color.Name = "ContextTool_Color"
        Me.ContextTool_Color.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_Color.Text = "Color..."
        '
        'ContextTool_Size
        '
        Me.ContextTool_Size.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextTool_Size_Thin, Me.ContextTool_Size_Medium, Me.ContextTool_Size_Thick, Me.ContextTool_Size_VeryThick})
        Me.ContextTool_Size.Name = "ContextTool_Size"
        Me.ContextTool_Size.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_Size.Text = "Size"
        '
        'ContextTool_Size_Thin
        '
        Me.ContextTool_Size_Thin.CheckOnClick = True
        Me.ContextTool_Size_Thin.Name = "ContextTool_Size_Thin"
        Me.ContextTool_Size_Thin.Size = New System.Drawing.Size(127, 22)
        Me.ContextTool_Size_Thin.Text = "Thin"
        '
        'ContextTool_Size_Medium
        '
        Me.ContextTool_Size_Medium.CheckOnClick = True
        Me.ContextTool_Size_Medium.Name = "ContextTool_Size_Medium"
        Me.ContextTool_Size_Medium.Size = New System.Drawing.Size(127, 22)
        Me.ContextTool_Size_Medium.Text = "Medium"
        '
        'ContextTool_Size_Thick
        '
        Me.ContextTool_Size_Thick.CheckOnClick = True
        Me.ContextTool_Size_Thick.Name = "ContextTool_Size_Thick"
        Me.ContextTool_Size_Thick.Size = New System.Drawing.Size(127, 22)
        Me.ContextTool_Size_Thick.Text = "Thick"
        '
        'ContextTool_Size_VeryThick
        '
        Me.ContextTool_Size_VeryThick.CheckOnClick = True
        Me.ContextTool_Size_VeryThick.Name = "ContextTool_Size_VeryThick"
        Me.ContextTool_Size_VeryThick.Size = New System.Drawing.Size(127, 22)
        Me.ContextTool_Size_VeryThick.Text = "Very Thick"
        '
        'ContextTool_Seperate1
        '
        Me.ContextTool_Seperate1.Name = "ContextTool_Seperate1"
        Me.ContextTool_Seperate1.Size = New System.Drawing.Size(180, 6)
        '
        'ContextTool_Remove
        '
        Me.ContextTool_Remove.Image = My.Resources.Resources.DeleteHS
        Me.ContextTool_Remove.Name = "ContextTool_Remove"
        Me.ContextTool_Remove.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_Remove.Text = STR_REMOVE
        '
        'ContextTool_Seperator2
        '
        Me.ContextTool_Seperator2.Name = "ContextTool_Seperator2"
        Me.ContextTool_Seperator2.Size = New System.Drawing.Size(180, 6)
        '
        'ContextTool_Parallel
        '
        Me.ContextTool_Parallel.Name = "ContextTool_Parallel"
        Me.ContextTool_Parallel.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_Parallel.Text = "Create Parallel Line"
        '
        'ContextTool_ExtendLeft
        '
        Me.ContextTool_ExtendLeft.CheckOnClick = True
        Me.ContextTool_ExtendLeft.Name = "ContextTool_ExtendLeft"
        Me.ContextTool_ExtendLeft.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_ExtendLeft.Text = "Extend Left"
        '
        'ContextTool_ExtendRight
        '
        Me.ContextTool_ExtendRight.CheckOnClick = True
        Me.ContextTool_ExtendRight.Name = "ContextTool_ExtendRight"
        Me.ContextTool_ExtendRight.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_ExtendRight.Text = "Extend Right"
        '
        'ContextTool_Seperator3
        '
        Me.ContextTool_Seperator3.Name = "ContextTool_Seperator3"
        Me.ContextTool_Seperator3.Size = New System.Drawing.Size(180, 6)
        '
        'ContextTool_Linked
        '
        Me.ContextTool_Linked.CheckOnClick = True
        Me.ContextTool_Linked.Name = "ContextTool_Linked"
        Me.ContextTool_Linked.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_Linked.Text = "Linked"
        '
        'ContextTool_Snap
        '
        Me.ContextTool_Snap.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextTool_NoneSnap, Me.ContextTool_ShadowSnap, Me.ContextTool_BodySnap, Me.ContextTool_CustomSnap})
        Me.ContextTool_Snap.Name = "ContextTool_Snap"
        Me.ContextTool_Snap.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_Snap.Text = "Snap"
        '
        'ContextTool_NoneSnap
        '
        Me.ContextTool_NoneSnap.CheckOnClick = True
        Me.ContextTool_NoneSnap.Name = "ContextTool_NoneSnap"
        Me.ContextTool_NoneSnap.Size = New System.Drawing.Size(125, 22)
        Me.ContextTool_NoneSnap.Text = "None"
        '
        'ContextTool_ShadowSnap
        '
        Me.ContextTool_ShadowSnap.CheckOnClick = True
        Me.ContextTool_ShadowSnap.Name = "ContextTool_ShadowSnap"
        Me.ContextTool_ShadowSnap.Size = New System.Drawing.Size(125, 22)
        Me.ContextTool_ShadowSnap.Text = "Shadow"
        '
        'ContextTool_BodySnap
        '
        Me.ContextTool_BodySnap.CheckOnClick = True
        Me.ContextTool_BodySnap.Name = "ContextTool_BodySnap"
        Me.ContextTool_BodySnap.Size = New System.Drawing.Size(125, 22)
        Me.ContextTool_BodySnap.Text = "Body"
        '
        'ContextTool_CustomSnap
        '
        Me.ContextTool_CustomSnap.CheckOnClick = True
        Me.ContextTool_CustomSnap.Name = "ContextTool_CustomSnap"
        Me.ContextTool_CustomSnap.Size = New System.Drawing.Size(125, 22)
        Me.ContextTool_CustomSnap.Text = "Custom..."
        '
        'ContextTool_Method
        '
        Me.ContextTool_Method.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextTool_Midpoint, Me.ContextTool_Mean})
        Me.ContextTool_Method.Name = "ContextTool_Method"
        Me.ContextTool_Method.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_Method.Text = "Method"
        '
        'ContextTool_Midpoint
        '
        Me.ContextTool_Midpoint.CheckOnClick = True
        Me.ContextTool_Midpoint.Name = "ContextTool_Midpoint"
        Me.ContextTool_Midpoint.Size = New System.Drawing.Size(123, 22)
        Me.ContextTool_Midpoint.Text = "Midpoint"
        '
        'ContextTool_Mean
        '
        Me.ContextTool_Mean.CheckOnClick = True
        Me.ContextTool_Mean.Name = "ContextTool_Mean"
        Me.ContextTool_Mean.Size = New System.Drawing.Size(123, 22)
        Me.ContextTool_Mean.Text = "Mean"
        '
        'ContextTool_FibonacciOption
        '
        Me.ContextTool_FibonacciOption.Name = "ContextTool_FibonacciOption"
        Me.ContextTool_FibonacciOption.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_FibonacciOption.Text = "Fibonacci Options..."
        Me.ContextTool_FibonacciOption.Visible = False
        '
        'ContextTool_Revert
        '
        Me.ContextTool_Revert.CheckOnClick = True
        Me.ContextTool_Revert.Name = "ContextTool_Revert"
        Me.ContextTool_Revert.Size = New System.Drawing.Size(183, 26)
        Me.ContextTool_Revert.Text = "Revert"
        '
        'EnableTradeToolStripMenuItem
        '
        Me.EnableTradeToolStripMenuItem.Name = "EnableTradeToolStripMenuItem"
        Me.EnableTradeToolStripMenuItem.Size = New System.Drawing.Size(183, 26)
        Me.EnableTradeToolStripMenuItem.Text = "Enable Trade Line"
        Me.EnableTradeToolStripMenuItem.Visible = False
        '
        'Worker
        '
        Me.Worker.WorkerReportsProgress = True
        Me.Worker.WorkerSupportsCancellation = True
        '
        'ContextIndicator
        '
        Me.ContextIndicator.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextIndicator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddIndiactorToNewPanelToolStripMenuItem, Me.AddIndicatorToActivePanelToolStripMenuItem, Me.AddSignToolStripMenuItem})
        Me.ContextIndicator.Name = "ContextIndicator"
        Me.ContextIndicator.Size = New System.Drawing.Size(231, 82)
        '
        'AddIndiactorToNewPanelToolStripMenuItem
        '
        Me.AddIndiactorToNewPanelToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IndicatorCustomToolStripMenuItem, Me.ToolStripSeparator28, Me.ToolStripExpertConsult4, Me.ToolStripSeparator23})
        Me.AddIndiactorToNewPanelToolStripMenuItem.Image = My.Resources.Resources.chart_plus
        Me.AddIndiactorToNewPanelToolStripMenuItem.Name = "AddIndiactorToNewPanelToolStripMenuItem"
        Me.AddIndiactorToNewPanelToolStripMenuItem.Size = New System.Drawing.Size(230, 26)
        Me.AddIndiactorToNewPanelToolStripMenuItem.Text = "Add Indicator to new Panel"
        '
        'IndicatorCustomToolStripMenuItem
        '
        Me.IndicatorCustomToolStripMenuItem.Image = My.Resources.Resources.stock_function_autopilot
        Me.IndicatorCustomToolStripMenuItem.Name = "IndicatorCustomToolStripMenuItem"
        Me.IndicatorCustomToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.IndicatorCustomToolStripMenuItem.Text = "Indicator Maker"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(154, 6)
        '
        'ToolStripExpertConsult4
        '
        Me.ToolStripExpertConsult4.Image = CType(resources.GetObject("ToolStripExpertConsult4.Image"), System.Drawing.Image)
        Me.ToolStripExpertConsult4.Name = "ToolStripExpertConsult4"
        Me.ToolStripExpertConsult4.Size = New System.Drawing.Size(157, 22)
        Me.ToolStripExpertConsult4.Text = "Expert Consult"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(154, 6)
        '
        'AddIndicatorToActivePanelToolStripMenuItem
        '
        Me.AddIndicatorToActivePanelToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IndicatorCustomToolStripMenuItem1, Me.ToolStripSeparator29, Me.ToolStripExpertConsult5, Me.ToolStripSeparator24})
        Me.AddIndicatorToActivePanelToolStripMenuItem.Image = My.Resources.Resources.chart
        Me.AddIndicatorToActivePanelToolStripMenuItem.Name = "AddIndicatorToActivePanelToolStripMenuItem"
        Me.AddIndicatorToActivePanelToolStripMenuItem.Size = New System.Drawing.Size(230, 26)
        Me.AddIndicatorToActivePanelToolStripMenuItem.Text = "Add Indicator to active Panel"
        '
        'IndicatorCustomToolStripMenuItem1
        '
        Me.IndicatorCustomToolStripMenuItem1.Image = My.Resources.Resources.stock_function_autopilot
        Me.IndicatorCustomToolStripMenuItem1.Name = "IndicatorCustomToolStripMenuItem1"
        Me.IndicatorCustomToolStripMenuItem1.Size = New System.Drawing.Size(157, 22)
        Me.IndicatorCustomToolStripMenuItem1.Text = "Indicator Maker"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(154, 6)
        '
        'ToolStripExpertConsult5
        '
        Me.ToolStripExpertConsult5.Image = CType(resources.GetObject("ToolStripExpertConsult5.Image"), System.Drawing.Image)
        Me.ToolStripExpertConsult5.Name = "ToolStripExpertConsult5"
        Me.ToolStripExpertConsult5.Size = New System.Drawing.Size(157, 22)
        Me.ToolStripExpertConsult5.Text = "Expert Consult"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(154, 6)
        '
        'AddSignToolStripMenuItem
        '
        Me.AddSignToolStripMenuItem.Image = My.Resources.Resources.chart_curve
        Me.AddSignToolStripMenuItem.Name = "AddSignToolStripMenuItem"
        Me.AddSignToolStripMenuItem.Size = New System.Drawing.Size(230, 26)
        Me.AddSignToolStripMenuItem.Text = "Add Signal"
        Me.AddSignToolStripMenuItem.Visible = False
        '
        'InitialWorker
        '
        Me.InitialWorker.WorkerReportsProgress = True
        Me.InitialWorker.WorkerSupportsCancellation = True
        '
        'ChartWorker
        '
        Me.ChartWorker.WorkerReportsProgress = True
        Me.ChartWorker.WorkerSupportsCancellation = True
        '
        'ContextRemoveIndicator
        '
        Me.ContextRemoveIndicator.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextRemoveIndicator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveLastIndicatorToolStripMenuItem, Me.RemoveOverlay, Me.ToolStripSeparator17, Me.RemoveAllIndicatorsToolStripMenuItem})
        Me.ContextRemoveIndicator.Name = "ContextRemoveIndicator"
        Me.ContextRemoveIndicator.Size = New System.Drawing.Size(193, 88)
        '
        'RemoveLastIndicatorToolStripMenuItem
        '
        Me.RemoveLastIndicatorToolStripMenuItem.Name = "RemoveLastIndicatorToolStripMenuItem"
        Me.RemoveLastIndicatorToolStripMenuItem.Size = New System.Drawing.Size(192, 26)
        Me.RemoveLastIndicatorToolStripMenuItem.Text = "Remove last indicator"
        '
        'RemoveOverlay
        '
        Me.RemoveOverlay.Name = "RemoveOverlay"
        Me.RemoveOverlay.Size = New System.Drawing.Size(192, 26)
        Me.RemoveOverlay.Text = "Remove all overlays"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(189, 6)
        '
        'RemoveAllIndicatorsToolStripMenuItem
        '
        Me.RemoveAllIndicatorsToolStripMenuItem.Image = My.Resources.Resources.DeleteHS
        Me.RemoveAllIndicatorsToolStripMenuItem.Name = "RemoveAllIndicatorsToolStripMenuItem"
        Me.RemoveAllIndicatorsToolStripMenuItem.Size = New System.Drawing.Size(192, 26)
        Me.RemoveAllIndicatorsToolStripMenuItem.Text = "Remove all indicators"
        '
        'DataProcessWorker
        '
        Me.DataProcessWorker.WorkerReportsProgress = True
        Me.DataProcessWorker.WorkerSupportsCancellation = True
        '
        'ContextDebugging
        '
        Me.ContextDebugging.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextDebugging.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DebugToolStripMenuItem, Me.RequestToolStripMenuItem, Me.SetChartToBWModeToolStripMenuItem, Me.RestoreChartToolStripMenuItem, Me.ShowLogsToolStripMenuItem, Me.DebugOptionToolstrip, Me.ToolStripMenuItem1, Me.RemoveLastIndicatorToolStripMenuItem1, Me.ContextDebug_SetPeriod, Me.FeedRealtimeToolStripMenuItem, Me.ZoomInToolStripMenuItem, Me.ZoomOutToolStripMenuItem, Me.ShowSerieNameToolStripMenuItem, Me.ToolStripSeparator6, Me.ShowDataToolStripMenuItem, Me.FunctionToolStripMenuItem, Me.PeriodsToolStripMenuItem, Me.RemoveToolToolStripMenuItem, Me.AddIndicatorToolStripMenuItem, Me.ChangePriceStyleToolStripMenuItem, Me.EditLastClosepriceToolStripMenuItem, Me.GetPanelListToolStripMenuItem, Me.RemoveOverlaysToolStripMenuItem, Me.TESTFunctionIndyToolStripMenuItem})
        Me.ContextDebugging.Name = "ContextDebugging"
        Me.ContextDebugging.Size = New System.Drawing.Size(222, 516)
        '
        'DebugToolStripMenuItem
        '
        Me.DebugToolStripMenuItem.Name = "DebugToolStripMenuItem"
        Me.DebugToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.DebugToolStripMenuItem.Text = "Debug Window"
        '
        'RequestToolStripMenuItem
        '
        Me.RequestToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TrendLineToolStripMenuItem, Me.FiboRetToolStripMenuItem, Me.RToolStripMenuItem, Me.FiboArcToolStripMenuItem, Me.EclipseToolStripMenuItem, Me.FiboFanToolStripMenuItem, Me.SpeedLineToolStripMenuItem, Me.FiboTimeToolStripMenuItem, Me.QuadrantToolStripMenuItem, Me.RaffRegressionToolStripMenuItem, Me.ErrorChannelToolStripMenuItem, Me.GannFanToolStripMenuItem, Me.TironLevelToolStripMenuItem, Me.TextToolStripMenuItem, Me.PararelToolStripMenuItem, Me.HorizontalToolStripMenuItem, Me.PointLineToolStripMenuItem, Me.TestToolStripMenuItem, Me.AnnoTextToolStripMenuItem})
        Me.RequestToolStripMenuItem.Name = "RequestToolStripMenuItem"
        Me.RequestToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.RequestToolStripMenuItem.Text = "Add Linestudy"
        '
        'TrendLineToolStripMenuItem
        '
        Me.TrendLineToolStripMenuItem.Name = "TrendLineToolStripMenuItem"
        Me.TrendLineToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.TrendLineToolStripMenuItem.Text = "Trend Line"
        '
        'FiboRetToolStripMenuItem
        '
        Me.FiboRetToolStripMenuItem.Name = "FiboRetToolStripMenuItem"
        Me.FiboRetToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.FiboRetToolStripMenuItem.Text = "Fibo Ret"
        '
        'RToolStripMenuItem
        '
        Me.RToolStripMenuItem.Name = "RToolStripMenuItem"
        Me.RToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.RToolStripMenuItem.Text = "Rectangle"
        '
        'FiboArcToolStripMenuItem
        '
        Me.FiboArcToolStripMenuItem.Name = "FiboArcToolStripMenuItem"
        Me.FiboArcToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.FiboArcToolStripMenuItem.Text = "Fibo Arc"
        '
        'EclipseToolStripMenuItem
        '
        Me.EclipseToolStripMenuItem.Name = "EclipseToolStripMenuItem"
        Me.EclipseToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.EclipseToolStripMenuItem.Text = "Eclipse"
        '
        'FiboFanToolStripMenuItem
        '
        Me.FiboFanToolStripMenuItem.Name = "FiboFanToolStripMenuItem"
        Me.FiboFanToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.FiboFanToolStripMenuItem.Text = "Fibo Fan"
        '
        'SpeedLineToolStripMenuItem
        '
        Me.SpeedLineToolStripMenuItem.Name = "SpeedLineToolStripMenuItem"
        Me.SpeedLineToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.SpeedLineToolStripMenuItem.Text = "Speed Line"
        '
        'FiboTimeToolStripMenuItem
        '
        Me.FiboTimeToolStripMenuItem.Name = "FiboTimeToolStripMenuItem"
        Me.FiboTimeToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.FiboTimeToolStripMenuItem.Text = "Fibo Time"
        '
        'QuadrantToolStripMenuItem
        '
        Me.QuadrantToolStripMenuItem.Name = "QuadrantToolStripMenuItem"
        Me.QuadrantToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.QuadrantToolStripMenuItem.Text = "Quadrant"
        '
        'RaffRegressionToolStripMenuItem
        '
        Me.RaffRegressionToolStripMenuItem.Name = "RaffRegressionToolStripMenuItem"
        Me.RaffRegressionToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.RaffRegressionToolStripMenuItem.Text = "Raff Regression"
        '
        'ErrorChannelToolStripMenuItem
        '
        Me.ErrorChannelToolStripMenuItem.Name = "ErrorChannelToolStripMenuItem"
        Me.ErrorChannelToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.ErrorChannelToolStripMenuItem.Text = "Error Channel"
        '
        'GannFanToolStripMenuItem
        '
        Me.GannFanToolStripMenuItem.Name = "GannFanToolStripMenuItem"
        Me.GannFanToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.GannFanToolStripMenuItem.Text = "Gann Fan"
        '
        'TironLevelToolStripMenuItem
        '
        Me.TironLevelToolStripMenuItem.Name = "TironLevelToolStripMenuItem"
        Me.TironLevelToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.TironLevelToolStripMenuItem.Text = "Tiron Level"
        '
        'TextToolStripMenuItem
        '
        Me.TextToolStripMenuItem.Name = "TextToolStripMenuItem"
        Me.TextToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.TextToolStripMenuItem.Text = "Text"
        '
        'PararelToolStripMenuItem
        '
        Me.PararelToolStripMenuItem.Name = "PararelToolStripMenuItem"
        Me.PararelToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.PararelToolStripMenuItem.Text = "Parelel"
        '
        'HorizontalToolStripMenuItem
        '
        Me.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem"
        Me.HorizontalToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.HorizontalToolStripMenuItem.Text = "Horizontal"
        '
        'PointLineToolStripMenuItem
        '
        Me.PointLineToolStripMenuItem.Name = "PointLineToolStripMenuItem"
        Me.PointLineToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.PointLineToolStripMenuItem.Text = "PointLine"
        '
        'TestToolStripMenuItem
        '
        Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
        Me.TestToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.TestToolStripMenuItem.Text = "test"
        '
        'AnnoTextToolStripMenuItem
        '
        Me.AnnoTextToolStripMenuItem.Name = "AnnoTextToolStripMenuItem"
        Me.AnnoTextToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.AnnoTextToolStripMenuItem.Text = "Anno Text"
        '
        'SetChartToBWModeToolStripMenuItem
        '
        Me.SetChartToBWModeToolStripMenuItem.Name = "SetChartToBWModeToolStripMenuItem"
        Me.SetChartToBWModeToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SetChartToBWModeToolStripMenuItem.Text = "SetChartToBWMode"
        '
        'RestoreChartToolStripMenuItem
        '
        Me.RestoreChartToolStripMenuItem.Name = "RestoreChartToolStripMenuItem"
        Me.RestoreChartToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.RestoreChartToolStripMenuItem.Text = "RestoreChart"
        '
        'ShowLogsToolStripMenuItem
        '
        Me.ShowLogsToolStripMenuItem.Name = "ShowLogsToolStripMenuItem"
        Me.ShowLogsToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ShowLogsToolStripMenuItem.Text = "Show/Hide Logs"
        '
        'DebugOptionToolstrip
        '
        Me.DebugOptionToolstrip.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AcceptDataInToolStripMenuItem, Me.ResetZoomToolStripMenuItem, Me.DisplayReturnFromSmartwsToolStripMenuItem})
        Me.DebugOptionToolstrip.Name = "DebugOptionToolstrip"
        Me.DebugOptionToolstrip.Size = New System.Drawing.Size(221, 22)
        Me.DebugOptionToolstrip.Text = "Debug Option"
        '
        'AcceptDataInToolStripMenuItem
        '
        Me.AcceptDataInToolStripMenuItem.Checked = True
        Me.AcceptDataInToolStripMenuItem.CheckOnClick = True
        Me.AcceptDataInToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AcceptDataInToolStripMenuItem.Name = "AcceptDataInToolStripMenuItem"
        Me.AcceptDataInToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.AcceptDataInToolStripMenuItem.Text = "Accept DataIn"
        '
        'ResetZoomToolStripMenuItem
        '
        Me.ResetZoomToolStripMenuItem.Name = "ResetZoomToolStripMenuItem"
        Me.ResetZoomToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.ResetZoomToolStripMenuItem.Text = "Reset Zoom"
        '
        'DisplayReturnFromSmartwsToolStripMenuItem
        '
        Me.DisplayReturnFromSmartwsToolStripMenuItem.CheckOnClick = True
        Me.DisplayReturnFromSmartwsToolStripMenuItem.Name = "DisplayReturnFromSmartwsToolStripMenuItem"
        Me.DisplayReturnFromSmartwsToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.DisplayReturnFromSmartwsToolStripMenuItem.Text = "Display return from smartws"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(221, 22)
        Me.ToolStripMenuItem1.Text = "Show Compare"
        '
        'RemoveLastIndicatorToolStripMenuItem1
        '
        Me.RemoveLastIndicatorToolStripMenuItem1.Name = "RemoveLastIndicatorToolStripMenuItem1"
        Me.RemoveLastIndicatorToolStripMenuItem1.Size = New System.Drawing.Size(221, 22)
        Me.RemoveLastIndicatorToolStripMenuItem1.Text = "Remove Last Indicator"
        '
        'ContextDebug_SetPeriod
        '
        Me.ContextDebug_SetPeriod.Name = "ContextDebug_SetPeriod"
        Me.ContextDebug_SetPeriod.Size = New System.Drawing.Size(221, 22)
        Me.ContextDebug_SetPeriod.Text = "Set Start/End Date"
        '
        'FeedRealtimeToolStripMenuItem
        '
        Me.FeedRealtimeToolStripMenuItem.Checked = True
        Me.FeedRealtimeToolStripMenuItem.CheckOnClick = True
        Me.FeedRealtimeToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FeedRealtimeToolStripMenuItem.Name = "FeedRealtimeToolStripMenuItem"
        Me.FeedRealtimeToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.FeedRealtimeToolStripMenuItem.Text = "AutoDisplayRealtimeRecord"
        '
        'ZoomInToolStripMenuItem
        '
        Me.ZoomInToolStripMenuItem.Name = "ZoomInToolStripMenuItem"
        Me.ZoomInToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ZoomInToolStripMenuItem.Text = "ZoomIn"
        '
        'ZoomOutToolStripMenuItem
        '
        Me.ZoomOutToolStripMenuItem.Name = "ZoomOutToolStripMenuItem"
        Me.ZoomOutToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ZoomOutToolStripMenuItem.Text = "ZoomOut"
        '
        'ShowSerieNameToolStripMenuItem
        '
        Me.ShowSerieNameToolStripMenuItem.Name = "ShowSerieNameToolStripMenuItem"
        Me.ShowSerieNameToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ShowSerieNameToolStripMenuItem.Text = "Chart Properties"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(218, 6)
        '
        'ShowDataToolStripMenuItem
        '
        Me.ShowDataToolStripMenuItem.Name = "ShowDataToolStripMenuItem"
        Me.ShowDataToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ShowDataToolStripMenuItem.Text = "Show Data"
        '
        'FunctionToolStripMenuItem
        '
        Me.FunctionToolStripMenuItem.Name = "FunctionToolStripMenuItem"
        Me.FunctionToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.FunctionToolStripMenuItem.Text = "Function"
        '
        'PeriodsToolStripMenuItem
        '
        Me.PeriodsToolStripMenuItem.Name = "PeriodsToolStripMenuItem"
        Me.PeriodsToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.PeriodsToolStripMenuItem.Text = "Periods"
        '
        'RemoveToolToolStripMenuItem
        '
        Me.RemoveToolToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllToolStripMenuItem, Me.SelectedToolStripMenuItem})
        Me.RemoveToolToolStripMenuItem.Name = "RemoveToolToolStripMenuItem"
        Me.RemoveToolToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.RemoveToolToolStripMenuItem.Text = "Remove Tool"
        '
        'AllToolStripMenuItem
        '
        Me.AllToolStripMenuItem.Name = "AllToolStripMenuItem"
        Me.AllToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.AllToolStripMenuItem.Text = "All"
        '
        'SelectedToolStripMenuItem
        '
        Me.SelectedToolStripMenuItem.Name = "SelectedToolStripMenuItem"
        Me.SelectedToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.SelectedToolStripMenuItem.Text = "Selected"
        '
        'AddIndicatorToolStripMenuItem
        '
        Me.AddIndicatorToolStripMenuItem.Name = "AddIndicatorToolStripMenuItem"
        Me.AddIndicatorToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.AddIndicatorToolStripMenuItem.Text = "Add Indicator"
        '
        'ChangePriceStyleToolStripMenuItem
        '
        Me.ChangePriceStyleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CandleToolStripMenuItem, Me.LineToolStripMenuItem, Me.BarToolStripMenuItem, Me.OpenCloseToolStripMenuItem, Me.KagiToolStripMenuItem, Me.RenkoToolStripMenuItem, Me.PFToolStripMenuItem})
        Me.ChangePriceStyleToolStripMenuItem.Name = "ChangePriceStyleToolStripMenuItem"
        Me.ChangePriceStyleToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ChangePriceStyleToolStripMenuItem.Text = "Price Style"
        '
        'CandleToolStripMenuItem
        '
        Me.CandleToolStripMenuItem.Name = "CandleToolStripMenuItem"
        Me.CandleToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.CandleToolStripMenuItem.Text = "Candle"
        '
        'LineToolStripMenuItem
        '
        Me.LineToolStripMenuItem.Name = "LineToolStripMenuItem"
        Me.LineToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.LineToolStripMenuItem.Text = "Line"
        '
        'BarToolStripMenuItem
        '
        Me.BarToolStripMenuItem.Name = "BarToolStripMenuItem"
        Me.BarToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.BarToolStripMenuItem.Text = "Bar"
        '
        'OpenCloseToolStripMenuItem
        '
        Me.OpenCloseToolStripMenuItem.Name = "OpenCloseToolStripMenuItem"
        Me.OpenCloseToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.OpenCloseToolStripMenuItem.Text = "OpenClose"
        '
        'KagiToolStripMenuItem
        '
        Me.KagiToolStripMenuItem.Name = "KagiToolStripMenuItem"
        Me.KagiToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.KagiToolStripMenuItem.Text = "Kagi"
        '
        'RenkoToolStripMenuItem
        '
        Me.RenkoToolStripMenuItem.Name = "RenkoToolStripMenuItem"
        Me.RenkoToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.RenkoToolStripMenuItem.Text = "Renko"
        '
        'PFToolStripMenuItem
        '
        Me.PFToolStripMenuItem.Name = "PFToolStripMenuItem"
        Me.PFToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.PFToolStripMenuItem.Text = "P&&F"
        '
        'EditLastClosepriceToolStripMenuItem
        '
        Me.EditLastClosepriceToolStripMenuItem.Name = "EditLastClosepriceToolStripMenuItem"
        Me.EditLastClosepriceToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.EditLastClosepriceToolStripMenuItem.Text = "Edit last closeprice"
        '
        'GetPanelListToolStripMenuItem
        '
        Me.GetPanelListToolStripMenuItem.Name = "GetPanelListToolStripMenuItem"
        Me.GetPanelListToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.GetPanelListToolStripMenuItem.Text = "GetPanelList"
        '
        'RemoveOverlaysToolStripMenuItem
        '
        Me.RemoveOverlaysToolStripMenuItem.Name = "RemoveOverlaysToolStripMenuItem"
        Me.RemoveOverlaysToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.RemoveOverlaysToolStripMenuItem.Text = "Remove Overlays"
        '
        'TESTFunctionIndyToolStripMenuItem
        '
        Me.TESTFunctionIndyToolStripMenuItem.Name = "TESTFunctionIndyToolStripMenuItem"
        Me.TESTFunctionIndyToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.TESTFunctionIndyToolStripMenuItem.Text = "TEST Function Indy"
        '
        'ContextFunction
        '
        Me.ContextFunction.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextFunction.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FibonacciOptionsToolStripMenuItem1, Me.PointFigureOptionsToolStripMenuItem, Me.AnotationListToolStripMenuItem, Me.AnalysisToolsToolStripMenuItem, Me.ToolStripSeparator1, Me.PrintToolStripMenuItem, Me.CopyToolStripMenuItem1, Me.ToolStripSeparator2, Me.ImportTemplateToolStripMenuItem, Me.ExportToolStripMenuItem, Me.SetAsDefaultNewWindowToolStripMenuItem, Me.RemoveDefaultToolStripMenuItem, Me.ToolStripSeparator3, Me.DisplayDefaultViewToolStripMenuItem, Me.RefreshActiveDataToolStripMenuItem, Me.ClearAllHistoryToolStripMenuItem})
        Me.ContextFunction.Name = "ContextFunction"
        Me.ContextFunction.Size = New System.Drawing.Size(219, 360)
        '
        'FibonacciOptionsToolStripMenuItem1
        '
        Me.FibonacciOptionsToolStripMenuItem1.Name = "FibonacciOptionsToolStripMenuItem1"
        Me.FibonacciOptionsToolStripMenuItem1.Size = New System.Drawing.Size(218, 26)
        Me.FibonacciOptionsToolStripMenuItem1.Text = "Fibonacci Options..."
        Me.FibonacciOptionsToolStripMenuItem1.Visible = False
        '
        'PointFigureOptionsToolStripMenuItem
        '
        Me.PointFigureOptionsToolStripMenuItem.Name = "PointFigureOptionsToolStripMenuItem"
        Me.PointFigureOptionsToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.PointFigureOptionsToolStripMenuItem.Text = "Point && Figure Options..."
        Me.PointFigureOptionsToolStripMenuItem.Visible = False
        '
        'AnotationListToolStripMenuItem
        '
        Me.AnotationListToolStripMenuItem.Name = "AnotationListToolStripMenuItem"
        Me.AnotationListToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.AnotationListToolStripMenuItem.Text = "Anotation List"
        '
        'AnalysisToolsToolStripMenuItem
        '
        Me.AnalysisToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DarvasBoxesToolStripMenuItem})
        Me.AnalysisToolsToolStripMenuItem.Name = "AnalysisToolsToolStripMenuItem"
        Me.AnalysisToolsToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.AnalysisToolsToolStripMenuItem.Text = "Analysis Tools"
        '
        'DarvasBoxesToolStripMenuItem
        '
        Me.DarvasBoxesToolStripMenuItem.CheckOnClick = True
        Me.DarvasBoxesToolStripMenuItem.Name = "DarvasBoxesToolStripMenuItem"
        Me.DarvasBoxesToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.DarvasBoxesToolStripMenuItem.Text = "Darvas Boxes"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(215, 6)
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColorToolStripMenuItem, Me.BlackWhiteToolStripMenuItem1})
        Me.PrintToolStripMenuItem.Image = CType(resources.GetObject("PrintToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.PrintToolStripMenuItem.Text = "Print"
        '
        'ColorToolStripMenuItem
        '
        Me.ColorToolStripMenuItem.Name = "ColorToolStripMenuItem"
        Me.ColorToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ColorToolStripMenuItem.Text = "Color"
        '
        'BlackWhiteToolStripMenuItem1
        '
        Me.BlackWhiteToolStripMenuItem1.Name = "BlackWhiteToolStripMenuItem1"
        Me.BlackWhiteToolStripMenuItem1.Size = New System.Drawing.Size(149, 22)
        Me.BlackWhiteToolStripMenuItem1.Text = "Black && White"
        '
        'CopyToolStripMenuItem1
        '
        Me.CopyToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColorToolStripMenuItem1, Me.BlackWhiteToolStripMenuItem})
        Me.CopyToolStripMenuItem1.Name = "CopyToolStripMenuItem1"
        Me.CopyToolStripMenuItem1.Size = New System.Drawing.Size(218, 26)
        Me.CopyToolStripMenuItem1.Text = "Copy"
        '
        'ColorToolStripMenuItem1
        '
        Me.ColorToolStripMenuItem1.Name = "ColorToolStripMenuItem1"
        Me.ColorToolStripMenuItem1.Size = New System.Drawing.Size(149, 22)
        Me.ColorToolStripMenuItem1.Text = "Color"
        '
        'BlackWhiteToolStripMenuItem
        '
        Me.BlackWhiteToolStripMenuItem.Name = "BlackWhiteToolStripMenuItem"
        Me.BlackWhiteToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.BlackWhiteToolStripMenuItem.Text = "Black && White"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(215, 6)
        '
        'ImportTemplateToolStripMenuItem
        '
        Me.ImportTemplateToolStripMenuItem.Name = "ImportTemplateToolStripMenuItem"
        Me.ImportTemplateToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.ImportTemplateToolStripMenuItem.Text = "Import Template..."
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TeToolStripMenuItem, Me.ExcelToolStripMenuItem, Me.TextFileToolStripMenuItem, Me.PictureToolStripMenuItem})
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.ExportToolStripMenuItem.Text = "Export"
        '
        'TeToolStripMenuItem
        '
        Me.TeToolStripMenuItem.Name = "TeToolStripMenuItem"
        Me.TeToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.TeToolStripMenuItem.Text = "Template"
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = "ExcelToolStripMenuItem"
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.ExcelToolStripMenuItem.Text = "Excel"
        '
        'TextFileToolStripMenuItem
        '
        Me.TextFileToolStripMenuItem.Name = "TextFileToolStripMenuItem"
        Me.TextFileToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.TextFileToolStripMenuItem.Text = "Text File"
        '
        'PictureToolStripMenuItem
        '
        Me.PictureToolStripMenuItem.Name = "PictureToolStripMenuItem"
        Me.PictureToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.PictureToolStripMenuItem.Text = "Picture"
        '
        'SetAsDefaultNewWindowToolStripMenuItem
        '
        Me.SetAsDefaultNewWindowToolStripMenuItem.Name = "SetAsDefaultNewWindowToolStripMenuItem"
        Me.SetAsDefaultNewWindowToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.SetAsDefaultNewWindowToolStripMenuItem.Text = "Set as default new window"
        '
        'RemoveDefaultToolStripMenuItem
        '
        Me.RemoveDefaultToolStripMenuItem.Image = My.Resources.Resources.DeleteHS
        Me.RemoveDefaultToolStripMenuItem.Name = "RemoveDefaultToolStripMenuItem"
        Me.RemoveDefaultToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.RemoveDefaultToolStripMenuItem.Text = "Remove default"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(215, 6)
        '
        'DisplayDefaultViewToolStripMenuItem
        '
        Me.DisplayDefaultViewToolStripMenuItem.Name = "DisplayDefaultViewToolStripMenuItem"
        Me.DisplayDefaultViewToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.DisplayDefaultViewToolStripMenuItem.Text = "Display default view"
        '
        'RefreshActiveDataToolStripMenuItem
        '
        Me.RefreshActiveDataToolStripMenuItem.Image = CType(resources.GetObject("RefreshActiveDataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RefreshActiveDataToolStripMenuItem.Name = "RefreshActiveDataToolStripMenuItem"
        Me.RefreshActiveDataToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.RefreshActiveDataToolStripMenuItem.Text = "Refresh active data"
        '
        'ClearAllHistoryToolStripMenuItem
        '
        Me.ClearAllHistoryToolStripMenuItem.Name = "ClearAllHistoryToolStripMenuItem"
        Me.ClearAllHistoryToolStripMenuItem.Size = New System.Drawing.Size(218, 26)
        Me.ClearAllHistoryToolStripMenuItem.Text = "Clear all history data"
        '
        'ImageWorker
        '
        Me.ImageWorker.WorkerReportsProgress = True
        Me.ImageWorker.WorkerSupportsCancellation = True
        '
        'ContextPeriod
        '
        Me.ContextPeriod.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextPeriod.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IntradayToolStripMenuItem, Me.MinutesToolStripMenuItem, Me.DayToolStripMenuItem, Me.WeekToolStripMenuItem, Me.MonthToolStripMenuItem, Me.QuarterToolStripMenuItem, Me.YearToolStripMenuItem})
        Me.ContextPeriod.Name = "ContextPeriod"
        Me.ContextPeriod.Size = New System.Drawing.Size(126, 158)
        '
        'IntradayToolStripMenuItem
        '
        Me.IntradayToolStripMenuItem.Name = "IntradayToolStripMenuItem"
        Me.IntradayToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.IntradayToolStripMenuItem.Text = "Intraday"
        '
        'MinutesToolStripMenuItem
        '
        Me.MinutesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MinuteToolStripMenuItem, Me.MinutesToolStripMenuItem1, Me.MinutesToolStripMenuItem3, Me.MinutesToolStripMenuItem4, Me.MinutesToolStripMenuItem5, Me.MinutesToolStripMenuItem6, Me.MinutesToolStripMenuItem7, Me.MinutesToolStripMenuItem8, Me.MinutesToolStripMenuItem9, Me.MinutesToolStripMenuItem2, Me.CustomToolStripMenuItem})
        Me.MinutesToolStripMenuItem.Name = "MinutesToolStripMenuItem"
        Me.MinutesToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.MinutesToolStripMenuItem.Text = "Minute(s)"
        '
        'MinuteToolStripMenuItem
        '
        Me.MinuteToolStripMenuItem.Name = "MinuteToolStripMenuItem"
        Me.MinuteToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.MinuteToolStripMenuItem.Text = "1 Minute"
        '
        'MinutesToolStripMenuItem1
        '
        Me.MinutesToolStripMenuItem1.Name = "MinutesToolStripMenuItem1"
        Me.MinutesToolStripMenuItem1.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem1.Text = "3 Minutes"
        '
        'MinutesToolStripMenuItem3
        '
        Me.MinutesToolStripMenuItem3.Name = "MinutesToolStripMenuItem3"
        Me.MinutesToolStripMenuItem3.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem3.Text = "5 Minutes"
        '
        'MinutesToolStripMenuItem4
        '
        Me.MinutesToolStripMenuItem4.Name = "MinutesToolStripMenuItem4"
        Me.MinutesToolStripMenuItem4.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem4.Text = "10 Minutes"
        '
        'MinutesToolStripMenuItem5
        '
        Me.MinutesToolStripMenuItem5.Name = "MinutesToolStripMenuItem5"
        Me.MinutesToolStripMenuItem5.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem5.Text = "15 Minutes"
        '
        'MinutesToolStripMenuItem6
        '
        Me.MinutesToolStripMenuItem6.Name = "MinutesToolStripMenuItem6"
        Me.MinutesToolStripMenuItem6.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem6.Text = "30 Minutes"
        '
        'MinutesToolStripMenuItem7
        '
        Me.MinutesToolStripMenuItem7.Name = "MinutesToolStripMenuItem7"
        Me.MinutesToolStripMenuItem7.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem7.Text = "60 Minutes"
        '
        'MinutesToolStripMenuItem8
        '
        Me.MinutesToolStripMenuItem8.Name = "MinutesToolStripMenuItem8"
        Me.MinutesToolStripMenuItem8.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem8.Text = "120 Minutes"
        '
        'MinutesToolStripMenuItem9
        '
        Me.MinutesToolStripMenuItem9.Name = "MinutesToolStripMenuItem9"
        Me.MinutesToolStripMenuItem9.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem9.Text = "240 Minutes"
        '
        'MinutesToolStripMenuItem2
        '
        Me.MinutesToolStripMenuItem2.Name = "MinutesToolStripMenuItem2"
        Me.MinutesToolStripMenuItem2.Size = New System.Drawing.Size(138, 22)
        Me.MinutesToolStripMenuItem2.Text = "300 Minutes"
        '
        'CustomToolStripMenuItem
        '
        Me.CustomToolStripMenuItem.Name = "CustomToolStripMenuItem"
        Me.CustomToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.CustomToolStripMenuItem.Text = "Custom..."
        '
        'DayToolStripMenuItem
        '
        Me.DayToolStripMenuItem.Name = "DayToolStripMenuItem"
        Me.DayToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.DayToolStripMenuItem.Text = "Day"
        '
        'WeekToolStripMenuItem
        '
        Me.WeekToolStripMenuItem.Name = "WeekToolStripMenuItem"
        Me.WeekToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.WeekToolStripMenuItem.Text = "Week"
        '
        'MonthToolStripMenuItem
        '
        Me.MonthToolStripMenuItem.Name = "MonthToolStripMenuItem"
        Me.MonthToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.MonthToolStripMenuItem.Text = "Month"
        '
        'QuarterToolStripMenuItem
        '
        Me.QuarterToolStripMenuItem.Name = "QuarterToolStripMenuItem"
        Me.QuarterToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.QuarterToolStripMenuItem.Text = "Quarter"
        '
        'YearToolStripMenuItem
        '
        Me.YearToolStripMenuItem.Name = "YearToolStripMenuItem"
        Me.YearToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.YearToolStripMenuItem.Text = "Year"
        '
        'pnlBody
        '
        Me.pnlBody.Controls.Add(Me.PanelSimTick)
        Me.pnlBody.Controls.Add(Me.PanelTrade)
        Me.pnlBody.Controls.Add(Me.PanelAnnoText)
        Me.pnlBody.Controls.Add(Me.PanelProp)
        Me.pnlBody.Controls.Add(Me.ListBox1)
        Me.pnlBody.Controls.Add(Me.rtSource)
        Me.pnlBody.Controls.Add(Me.AxStockChartX1)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(0, 25)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Size = New System.Drawing.Size(745, 427)
        Me.pnlBody.TabIndex = 33
        '
        'PanelSimTick
        '
        Me.PanelSimTick.BackColor = System.Drawing.Color.Black
        Me.PanelSimTick.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSimTick.Controls.Add(Me.Panel6)
        Me.PanelSimTick.Controls.Add(Me.Panel9)
        Me.PanelSimTick.Controls.Add(Me.PanelTopSimTick)
        Me.PanelSimTick.Location = New System.Drawing.Point(10, 192)
        Me.PanelSimTick.Name = "PanelSimTick"
        Me.PanelSimTick.Size = New System.Drawing.Size(190, 161)
        Me.PanelSimTick.TabIndex = 37
        Me.PanelSimTick.Visible = False
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.Panel6.Controls.Add(Me.Button4)
        Me.Panel6.Controls.Add(Me.ButtonSim)
        Me.Panel6.Controls.Add(Me.ComboBoxSim)
        Me.Panel6.Controls.Add(Me.Label2)
        Me.Panel6.Controls.Add(Me.Label1)
        Me.Panel6.Controls.Add(Me.TextBoxSimCount)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 22)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(188, 137)
        Me.Panel6.TabIndex = 4
        '
        'Button4
        '
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Button4.Location = New System.Drawing.Point(19, 81)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(152, 20)
        Me.Button4.TabIndex = 39
        Me.Button4.Text = "Cut Data"
        Me.Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button4.UseVisualStyleBackColor = True
        '
        'ComboBoxSim
        '
        Me.ComboBoxSim.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ComboBoxSim.FormattingEnabled = True
        Me.ComboBoxSim.Items.AddRange(New Object() {"Low", "Medium", "Fast"})
        Me.ComboBoxSim.Location = New System.Drawing.Point(106, 46)
        Me.ComboBoxSim.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSim.Name = "ComboBoxSim"
        Me.ComboBoxSim.Size = New System.Drawing.Size(66, 21)
        Me.ComboBoxSim.TabIndex = 37
        Me.ComboBoxSim.Text = "Low"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(16, 19)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Number of Tick :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(48, 49)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Speed:"
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 22)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(188, 137)
        Me.Panel9.TabIndex = 3
        '
        'PanelTopSimTick
        '
        Me.PanelTopSimTick.BackColor = System.Drawing.Color.Black
        Me.PanelTopSimTick.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTopSimTick.Controls.Add(Me.Label3)
        Me.PanelTopSimTick.Controls.Add(Me.Button6)
        Me.PanelTopSimTick.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTopSimTick.Location = New System.Drawing.Point(0, 0)
        Me.PanelTopSimTick.Name = "PanelTopSimTick"
        Me.PanelTopSimTick.Size = New System.Drawing.Size(188, 22)
        Me.PanelTopSimTick.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(2, 3)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Chart Simulator"
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.DimGray
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button6.Location = New System.Drawing.Point(168, 1)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(17, 17)
        Me.Button6.TabIndex = 0
        Me.Button6.Text = "X"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'PanelTrade
        '
        Me.PanelTrade.BackColor = System.Drawing.Color.Black
        Me.PanelTrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTrade.Controls.Add(Me.Panel4)
        Me.PanelTrade.Controls.Add(Me.Panel3)
        Me.PanelTrade.Controls.Add(Me.Panel2)
        Me.PanelTrade.Controls.Add(Me.PanelTopTrade)
        Me.PanelTrade.Location = New System.Drawing.Point(201, 1)
        Me.PanelTrade.Name = "PanelTrade"
        Me.PanelTrade.Size = New System.Drawing.Size(212, 117)
        Me.PanelTrade.TabIndex = 10
        Me.PanelTrade.Visible = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.Panel4.Controls.Add(Me.PanelBuy)
        Me.Panel4.Controls.Add(Me.PanelSell)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 50)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(210, 65)
        Me.Panel4.TabIndex = 4
        '
        'PanelBuy
        '
        Me.PanelBuy.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.PanelBuy.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelBuy.Location = New System.Drawing.Point(106, 0)
        Me.PanelBuy.Name = "PanelBuy"
        Me.PanelBuy.Size = New System.Drawing.Size(104, 65)
        Me.PanelBuy.TabIndex = 1
        '
        'PanelSell
        '
        Me.PanelSell.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.PanelSell.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelSell.Location = New System.Drawing.Point(0, 0)
        Me.PanelSell.Name = "PanelSell"
        Me.PanelSell.Size = New System.Drawing.Size(104, 65)
        Me.PanelSell.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 50)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(210, 65)
        Me.Panel3.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btTradeUp)
        Me.Panel2.Controls.Add(Me.btTradeDown)
        Me.Panel2.Controls.Add(Me.TextBoxTP)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 22)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(210, 28)
        Me.Panel2.TabIndex = 1
        '
        'btTradeUp
        '
        Me.btTradeUp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btTradeUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btTradeUp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btTradeUp.Image = My.Resources.Resources.control_right
        Me.btTradeUp.Location = New System.Drawing.Point(158, 0)
        Me.btTradeUp.Name = "btTradeUp"
        Me.btTradeUp.Size = New System.Drawing.Size(50, 26)
        Me.btTradeUp.TabIndex = 2
        Me.btTradeUp.UseVisualStyleBackColor = True
        '
        'btTradeDown
        '
        Me.btTradeDown.Dock = System.Windows.Forms.DockStyle.Left
        Me.btTradeDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btTradeDown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btTradeDown.Image = CType(resources.GetObject("btTradeDown.Image"), System.Drawing.Image)
        Me.btTradeDown.Location = New System.Drawing.Point(0, 0)
        Me.btTradeDown.Name = "btTradeDown"
        Me.btTradeDown.Size = New System.Drawing.Size(50, 26)
        Me.btTradeDown.TabIndex = 1
        Me.btTradeDown.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.btTradeDown.UseVisualStyleBackColor = True
        '
        'TextBoxTP
        '
        Me.TextBoxTP.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.TextBoxTP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxTP.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TextBoxTP.ForeColor = System.Drawing.Color.Yellow
        Me.TextBoxTP.Location = New System.Drawing.Point(53, 4)
        Me.TextBoxTP.Name = "TextBoxTP"
        Me.TextBoxTP.Size = New System.Drawing.Size(100, 19)
        Me.TextBoxTP.TabIndex = 0
        Me.TextBoxTP.Text = "100"
        Me.TextBoxTP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PanelTopTrade
        '
        Me.PanelTopTrade.BackColor = System.Drawing.Color.Black
        Me.PanelTopTrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTopTrade.Controls.Add(Me.Button3)
        Me.PanelTopTrade.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTopTrade.Location = New System.Drawing.Point(0, 0)
        Me.PanelTopTrade.Name = "PanelTopTrade"
        Me.PanelTopTrade.Size = New System.Drawing.Size(210, 22)
        Me.PanelTopTrade.TabIndex = 5
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.DimGray
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button3.Location = New System.Drawing.Point(190, 1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(17, 17)
        Me.Button3.TabIndex = 0
        Me.Button3.Text = "X"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'PanelAnnoText
        '
        Me.PanelAnnoText.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAnnoText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelAnnoText.Controls.Add(Me.tbAnnoText)
        Me.PanelAnnoText.Location = New System.Drawing.Point(567, 395)
        Me.PanelAnnoText.Name = "PanelAnnoText"
        Me.PanelAnnoText.Size = New System.Drawing.Size(124, 25)
        Me.PanelAnnoText.TabIndex = 9
        Me.PanelAnnoText.Visible = False
        '
        'tbAnnoText
        '
        Me.tbAnnoText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbAnnoText.Location = New System.Drawing.Point(0, 0)
        Me.tbAnnoText.Name = "tbAnnoText"
        Me.tbAnnoText.Size = New System.Drawing.Size(120, 20)
        Me.tbAnnoText.TabIndex = 0
        '
        'PanelProp
        '
        Me.PanelProp.BackColor = System.Drawing.Color.Black
        Me.PanelProp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProp.Controls.Add(Me.btUp)
        Me.PanelProp.Controls.Add(Me.btDown)
        Me.PanelProp.Controls.Add(Me.Button2)
        Me.PanelProp.Location = New System.Drawing.Point(727, 355)
        Me.PanelProp.Name = "PanelProp"
        Me.PanelProp.Size = New System.Drawing.Size(56, 20)
        Me.PanelProp.TabIndex = 8
        Me.PanelProp.Visible = False
        '
        'btUp
        '
        Me.btUp.BackColor = System.Drawing.Color.Black
        Me.btUp.BackgroundImage = CType(resources.GetObject("btUp.BackgroundImage"), System.Drawing.Image)
        Me.btUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btUp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btUp.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btUp.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.btUp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Khaki
        Me.btUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btUp.Location = New System.Drawing.Point(0, 0)
        Me.btUp.Name = "btUp"
        Me.btUp.Size = New System.Drawing.Size(18, 18)
        Me.btUp.TabIndex = 3
        Me.btUp.UseVisualStyleBackColor = False
        '
        'btDown
        '
        Me.btDown.BackColor = System.Drawing.Color.Black
        Me.btDown.BackgroundImage = CType(resources.GetObject("btDown.BackgroundImage"), System.Drawing.Image)
        Me.btDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btDown.Dock = System.Windows.Forms.DockStyle.Right
        Me.btDown.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btDown.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.btDown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Khaki
        Me.btDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btDown.Location = New System.Drawing.Point(18, 0)
        Me.btDown.Name = "btDown"
        Me.btDown.Size = New System.Drawing.Size(18, 18)
        Me.btDown.TabIndex = 2
        Me.btDown.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Black
        Me.Button2.BackgroundImage = CType(resources.GetObject("Button2.BackgroundImage"), System.Drawing.Image)
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Button2.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.Button2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Khaki
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(36, 0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(18, 18)
        Me.Button2.TabIndex = 0
        Me.Button2.UseVisualStyleBackColor = False
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(419, 20)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(461, 134)
        Me.ListBox1.TabIndex = 6
        Me.ListBox1.Visible = False
        '
        'rtSource
        '
        Me.rtSource.Location = New System.Drawing.Point(628, 180)
        Me.rtSource.Name = "rtSource"
        Me.rtSource.Size = New System.Drawing.Size(263, 152)
        Me.rtSource.TabIndex = 3
        Me.rtSource.Text = ""
        Me.rtSource.Visible = False
        '
        'AxStockChartX1
        '
        Me.AxStockChartX1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxStockChartX1.Enabled = True
        Me.AxStockChartX1.Location = New System.Drawing.Point(0, 0)
        Me.AxStockChartX1.Name = "AxStockChartX1"
        Me.AxStockChartX1.OcxState = CType(resources.GetObject("AxStockChartX1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxStockChartX1.Size = New System.Drawing.Size(745, 427)
        Me.AxStockChartX1.TabIndex = 0
        '
        'UpdateProxyWorker
        '
        Me.UpdateProxyWorker.WorkerReportsProgress = True
        Me.UpdateProxyWorker.WorkerSupportsCancellation = True
        '
        'tmRefreshing
        '
        Me.tmRefreshing.Interval = 250
        '
        'tmDelayKeyDown
        '
        Me.tmDelayKeyDown.Interval = 50
        '
        'tmCreateToolTimeOut
        '
        Me.tmCreateToolTimeOut.Interval = 7000
        '
        'tmTooltimeout
        '
        Me.tmTooltimeout.Interval = 1000
        '
        'ContextMenuTheme
        '
        Me.ContextMenuTheme.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuTheme.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoneThemeMenuItem, Me.ToolStripSeparator15, Me.MonoToolStripMenuItem, Me.OutlineToolStripMenuItem, Me.DBlueToolStripMenuItem, Me.DGreenToolStripMenuItem, Me.WhiteSmokeToolStripMenuItem})
        Me.ContextMenuTheme.Name = "ContextMenuTheme"
        Me.ContextMenuTheme.Size = New System.Drawing.Size(145, 142)
        '
        'NoneThemeMenuItem
        '
        Me.NoneThemeMenuItem.Name = "NoneThemeMenuItem"
        Me.NoneThemeMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.NoneThemeMenuItem.Text = "None"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(141, 6)
        '
        'MonoToolStripMenuItem
        '
        Me.MonoToolStripMenuItem.Name = "MonoToolStripMenuItem"
        Me.MonoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.MonoToolStripMenuItem.Text = "Mono"
        '
        'OutlineToolStripMenuItem
        '
        Me.OutlineToolStripMenuItem.Name = "OutlineToolStripMenuItem"
        Me.OutlineToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.OutlineToolStripMenuItem.Text = "Outline Style"
        '
        'DBlueToolStripMenuItem
        '
        Me.DBlueToolStripMenuItem.Name = "DBlueToolStripMenuItem"
        Me.DBlueToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.DBlueToolStripMenuItem.Text = "3 D Blue"
        '
        'DGreenToolStripMenuItem
        '
        Me.DGreenToolStripMenuItem.Name = "DGreenToolStripMenuItem"
        Me.DGreenToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.DGreenToolStripMenuItem.Text = "3 D Green"
        '
        'WhiteSmokeToolStripMenuItem
        '
        Me.WhiteSmokeToolStripMenuItem.Name = "WhiteSmokeToolStripMenuItem"
        Me.WhiteSmokeToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.WhiteSmokeToolStripMenuItem.Text = "White Smoke"
        '
        'ToolTipIndy
        '
        Me.ToolTipIndy.ShowAlways = True
        Me.ToolTipIndy.StripAmpersands = True
        Me.ToolTipIndy.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'ContextIndicator2
        '
        Me.ContextIndicator2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextIndicator2.Name = "ContextIndicator"
        Me.ContextIndicator2.Size = New System.Drawing.Size(61, 4)
        '
        'TimerPaintAX
        '
        Me.TimerPaintAX.Interval = 500
        '
        'TimerQ
        '
        Me.TimerQ.Interval = 1
        '
        'TimerRefreshIndicatorNewRecord
        '
        Me.TimerRefreshIndicatorNewRecord.Interval = 1000
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, "")
        Me.ImageList3.Images.SetKeyName(1, "")
        Me.ImageList3.Images.SetKeyName(2, "")
        Me.ImageList3.Images.SetKeyName(3, "check.jpg")
        Me.ImageList3.Images.SetKeyName(4, "topic.gif")
        Me.ImageList3.Images.SetKeyName(5, "GArrowRight.GIF")
        Me.ImageList3.Images.SetKeyName(6, "logo_excel.gif")
        Me.ImageList3.Images.SetKeyName(7, "XP People 2.ico")
        '
        'StockChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.pnlScroll)
        Me.Controls.Add(Me.pnlTop)
        Me.DoubleBuffered = True
        Me.Name = "StockChart"
        Me.Size = New System.Drawing.Size(745, 472)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.pbStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlUserInput.ResumeLayout(False)
        Me.pnlScroll.ResumeLayout(False)
        CType(Me.pbBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCustomToolstrip.ResumeLayout(False)
        Me.PanelCustomToolstrip.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ContextChart.ResumeLayout(False)
        Me.ContextTool.ResumeLayout(False)
        Me.ContextIndicator.ResumeLayout(False)
        Me.ContextRemoveIndicator.ResumeLayout(False)
        Me.ContextDebugging.ResumeLayout(False)
        Me.ContextFunction.ResumeLayout(False)
        Me.ContextPeriod.ResumeLayout(False)
        Me.pnlBody.ResumeLayout(False)
        Me.PanelSimTick.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.PanelTopSimTick.ResumeLayout(False)
        Me.PanelTopSimTick.PerformLayout()
        Me.PanelTrade.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.PanelTopTrade.ResumeLayout(False)
        Me.PanelAnnoText.ResumeLayout(False)
        Me.PanelAnnoText.PerformLayout()
        Me.PanelProp.ResumeLayout(False)
        CType(Me.AxStockChartX1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuTheme.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
