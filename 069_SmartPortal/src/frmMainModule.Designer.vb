<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainModule
    Inherits MasterForm
    Implements IFormModule

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        Me.RefControl = Nothing
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents LabelUC As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents pnlControl As System.Windows.Forms.Panel
    Friend WithEvents pnlAuthorize As System.Windows.Forms.Panel
    Friend WithEvents OpenWtthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FundamentalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShortFinancialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlLoading As System.Windows.Forms.Panel
    Friend WithEvents pgbLoading As System.Windows.Forms.ProgressBar
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents AnnualRegistrationStatementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorAlert As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CompareGraphWithToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AlertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripAlertSplit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradeLogAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BidOfferStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BetaViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Form246ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceFundamentalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BetaViewByToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BetaViewBySectorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator200 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BestBidOfferToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarrantToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorM3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DividendAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NetProfitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator100 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IRWebSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SAAConsensusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanBuySellTrendToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanTopFundamentalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvanceTechnicalScanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReturnAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceBySectorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceSET50ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceSET100ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceMAIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorStockFocus As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImpactToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImpactSectorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImpactGainerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImpactLoserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Top30ActiveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectedOpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectedOpenGainerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectedOpenLoserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompareAVG5VolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StockFocusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorRanking As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DirectorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SignHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecurityStatisticToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OverViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FinancialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InvestmentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PaidUpCapitalParChangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightBenefitsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TotalScanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PanelShowNotAuth As System.Windows.Forms.Panel
    Friend WithEvents CoverWarrantToolStripMenuItemCall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceSETHDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PanelKey As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorSplit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlackWhiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PerNetProfitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PEPBVAVGAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FactSheetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CoverWarrantToolStripMenuItemPut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AppearanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorMain2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenWithSeperate As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparatorMain1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparatorMain3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PriceSSETToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FScoreGScoreAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PEPBVZoneAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FundamentalStatusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FundamentalRankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceSETCLMVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceSETTHSIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceSETWBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FactSheetFundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Best10BidOfferToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Vol10SpreadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceBySET50FFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceBySET100FFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorGraphTradeLine As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PriceDRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceByLeveagedETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceByInverseETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceByLeverageInverseETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "Api Code"
    Protected _DialogCancelled As Boolean
    Public SelectedTool As Boolean
    Public ToolButtonClicked As Boolean
    Private _FeatureTypeID As FeatureType

#End Region

    Const RightButtom As Integer = 18
    Public isF11 As Boolean

    Private _OpenWithSymbol As String

    Protected RefControlToolStrips As List(Of ToolStrip)
    Protected RefControlPanels As List(Of System.Windows.Forms.Panel)
    Protected RefControlComboBoxs As List(Of ComboBox)
    Protected RefControlToolStripComboBoxs As List(Of ToolStripComboBox)
    Protected RefControlTextBoxs As List(Of TextBox)
    Protected RefControlToolStripTextBoxs As List(Of ToolStripTextBox)
    Public Q As clsQueueData
    Public doGetWS As Boolean
    Private _FormKeyStandardTemplate As Short
    Private _FormName As String
    Private _ReceiveMsg As String
    Private _FormLink1 As Boolean
    Private _FormLink2 As Boolean
    Private _FormLink3 As Boolean
    Private _FormLink4 As Boolean
    Protected SetRows As Integer
    Protected SetColumns As Integer
    Protected SetPages As Integer

    Public Event ResizeChanged As ResizeChangedEventHandler
    Private _bAuthorize As Boolean
    Private _bBuildIn As Boolean
    Private WithEvents _RefControl As System.Object
    Private B_Loaded As Boolean
    Private bIsDataIn As Boolean
    Private NewModule As ModuleController
    Private item As System.Windows.Forms.ToolStripItem

    Protected strPatheFinKnwoledge As String
    Private strMenuExport As String
    Private strSeparateMenuExport As String
    Private doUpdateTemplate As Boolean

    Public CanDoubleClick As Boolean
    Public CheckOutButton As ButtonItem

    Friend WithEvents ws_OpenForm56 As TorneRel.Libraries.WebService.wsRef.Service
    Friend WithEvents ws_OpenStockFocus As TorneRel.Libraries.WebService.wsRef.Service
    Private strStockFocusSymbol As String
    Private PathStockFocus As String
    Private dictStockFocusComId As Dictionary(Of String, Integer)
    Public Signs As String

    Private booprint As Boolean
    Private booBW As Boolean

End Class
