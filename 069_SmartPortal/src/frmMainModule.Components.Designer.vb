Partial Class frmMainModule
    Inherits SmartPortal.MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainModule))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenWtthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IRWebSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorStockFocus = New System.Windows.Forms.ToolStripSeparator()
        Me.StockFocusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OverViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DirectorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FinancialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InvestmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PaidUpCapitalParChangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightBenefitsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SignHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecurityStatisticToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FactSheetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FactSheetFundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorAlert = New System.Windows.Forms.ToolStripSeparator()
        Me.BidOfferStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BestBidOfferToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Best10BidOfferToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Vol10SpreadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WarrantToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CoverWarrantToolStripMenuItemCall = New System.Windows.Forms.ToolStripMenuItem()
        Me.CoverWarrantToolStripMenuItemPut = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceBySectorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceMAIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceSET50ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceBySET50FFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceSET100ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceBySET100FFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceSSETToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceSETCLMVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceSETHDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceSETTHSIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceSETWBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceDRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceETFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceByLeveagedETFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceByInverseETFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceByLeverageInverseETFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorM3 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DividendAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NetProfitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReturnAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TradeLogAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VolumeAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PEPBVAVGAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PerNetProfitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FScoreGScoreAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PEPBVZoneAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BetaViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BetaViewByToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BetaViewBySectorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FundamentalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form246ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PriceFundamentalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShortFinancialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.FundamentalStatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FundamentalRankingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator100 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnnualRegistrationStatementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SAAConsensusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScanBuySellTrendToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScanTopFundamentalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdvanceTechnicalScanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TotalScanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator200 = New System.Windows.Forms.ToolStripSeparator()
        Me.RankingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpactToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpactSectorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpactGainerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpactLoserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Top30ActiveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectedOpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectedOpenGainerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectedOpenLoserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompareAVG5VolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorRanking = New System.Windows.Forms.ToolStripSeparator()
        Me.CompareGraphWithToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorGraphTradeLine = New System.Windows.Forms.ToolStripSeparator()
        Me.GraphTradeLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenWithSeperate = New System.Windows.Forms.ToolStripSeparator()
        Me.RangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorMain1 = New System.Windows.Forms.ToolStripSeparator()
        Me.LinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorMain2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AlertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripAlertSplit = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BlackWhiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorSplit = New System.Windows.Forms.ToolStripSeparator()
        Me.AppearanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorMain3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnlLoading = New System.Windows.Forms.Panel()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.pgbLoading = New System.Windows.Forms.ProgressBar()
        Me.pnlAuthorize = New System.Windows.Forms.Panel()
        Me.PanelShowNotAuth = New System.Windows.Forms.Panel()
        Me.PanelKey = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.pnlControl = New System.Windows.Forms.Panel()
        Me.LabelUC = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.pnlLoading.SuspendLayout()
        Me.pnlAuthorize.SuspendLayout()
        Me.PanelShowNotAuth.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.pnlControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenWtthToolStripMenuItem, Me.ToolStripSeparatorGraphTradeLine, Me.GraphTradeLineToolStripMenuItem, Me.OpenWithSeperate, Me.RangeToolStripMenuItem, Me.ToolStripSeparatorMain1, Me.LinkToolStripMenuItem, Me.ToolStripSeparatorMain2, Me.AlertToolStripMenuItem, Me.ToolStripAlertSplit, Me.PrintToolStripMenuItem, Me.CopyToolStripMenuItem, Me.ToolStripSeparatorSplit, Me.AppearanceToolStripMenuItem, Me.ToolStripSeparatorMain3})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(160, 254)
        Me.ContextMenuStrip1.Text = "Open With"
        '
        'OpenWtthToolStripMenuItem
        '
        Me.OpenWtthToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GraphToolStripMenuItem, Me.NewsToolStripMenuItem, Me.IRWebSiteToolStripMenuItem, Me.ToolStripSeparatorStockFocus, Me.StockFocusToolStripMenuItem, Me.FactSheetFundToolStripMenuItem, Me.ToolStripSeparatorAlert, Me.BidOfferStripMenuItem, Me.WarrantToolStripMenuItem, Me.CoverWarrantToolStripMenuItemCall, Me.CoverWarrantToolStripMenuItemPut, Me.PriceToolStripMenuItem, Me.PriceBySectorToolStripMenuItem, Me.PriceMAIToolStripMenuItem, Me.PriceSET50ToolStripMenuItem, Me.PriceBySET50FFToolStripMenuItem, Me.PriceSET100ToolStripMenuItem, Me.PriceBySET100FFToolStripMenuItem, Me.PriceSSETToolStripMenuItem, Me.PriceSETCLMVToolStripMenuItem, Me.PriceSETHDToolStripMenuItem, Me.PriceSETTHSIToolStripMenuItem, Me.PriceSETWBToolStripMenuItem, Me.PriceDRToolStripMenuItem, Me.PriceETFToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripSeparatorM3, Me.AnalysisToolStripMenuItem, Me.BetaViewToolStripMenuItem, Me.FundamentalToolStripMenuItem, Me.ScanToolStripMenuItem, Me.ToolStripSeparator200, Me.RankingToolStripMenuItem, Me.ToolStripSeparatorRanking, Me.CompareGraphWithToolStripMenuItem})
        Me.OpenWtthToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.OpenWtthToolStripMenuItem.Name = "OpenWtthToolStripMenuItem"
        Me.OpenWtthToolStripMenuItem.Size = New System.Drawing.Size(159, 26)
        Me.OpenWtthToolStripMenuItem.Text = "Open With"
        Me.OpenWtthToolStripMenuItem.Visible = False
        '
        'GraphToolStripMenuItem
        '
        Me.GraphToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GraphToolStripMenuItem.Image = My.Resources.graphhs
        Me.GraphToolStripMenuItem.Name = "GraphToolStripMenuItem"
        Me.GraphToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.GraphToolStripMenuItem.Text = "Graph"
        '
        'NewsToolStripMenuItem
        '
        Me.NewsToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.NewsToolStripMenuItem.Name = "NewsToolStripMenuItem"
        Me.NewsToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.NewsToolStripMenuItem.Text = "News"
        '
        'IRWebSiteToolStripMenuItem
        '
        Me.IRWebSiteToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.IRWebSiteToolStripMenuItem.Image = My.Resources.irplus_2
        Me.IRWebSiteToolStripMenuItem.Name = "IRWebSiteToolStripMenuItem"
        Me.IRWebSiteToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.IRWebSiteToolStripMenuItem.Text = "Investor Relations"
        '
        'ToolStripSeparatorStockFocus
        '
        Me.ToolStripSeparatorStockFocus.Name = "ToolStripSeparatorStockFocus"
        Me.ToolStripSeparatorStockFocus.Size = New System.Drawing.Size(168, 6)
        '
        'StockFocusToolStripMenuItem
        '
        Me.StockFocusToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OverViewToolStripMenuItem, Me.DirectorToolStripMenuItem, Me.HolderToolStripMenuItem, Me.FinancialToolStripMenuItem, Me.InvestmentToolStripMenuItem, Me.PaidUpCapitalParChangeToolStripMenuItem, Me.RightBenefitsToolStripMenuItem, Me.SignHistoryToolStripMenuItem, Me.SecurityStatisticToolStripMenuItem, Me.FactSheetToolStripMenuItem})
        Me.StockFocusToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.StockFocusToolStripMenuItem.Name = "StockFocusToolStripMenuItem"
        Me.StockFocusToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.StockFocusToolStripMenuItem.Text = "Stock Focus"
        '
        'OverViewToolStripMenuItem
        '
        Me.OverViewToolStripMenuItem.Name = "OverViewToolStripMenuItem"
        Me.OverViewToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.OverViewToolStripMenuItem.Text = "Overview"
        '
        'DirectorToolStripMenuItem
        '
        Me.DirectorToolStripMenuItem.Name = "DirectorToolStripMenuItem"
        Me.DirectorToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.DirectorToolStripMenuItem.Text = "Directors"
        '
        'HolderToolStripMenuItem
        '
        Me.HolderToolStripMenuItem.Name = "HolderToolStripMenuItem"
        Me.HolderToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.HolderToolStripMenuItem.Text = "Shareholders"
        '
        'FinancialToolStripMenuItem
        '
        Me.FinancialToolStripMenuItem.Name = "FinancialToolStripMenuItem"
        Me.FinancialToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.FinancialToolStripMenuItem.Text = "Financial Statement"
        '
        'InvestmentToolStripMenuItem
        '
        Me.InvestmentToolStripMenuItem.Name = "InvestmentToolStripMenuItem"
        Me.InvestmentToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.InvestmentToolStripMenuItem.Text = "Investment"
        '
        'PaidUpCapitalParChangeToolStripMenuItem
        '
        Me.PaidUpCapitalParChangeToolStripMenuItem.Name = "PaidUpCapitalParChangeToolStripMenuItem"
        Me.PaidUpCapitalParChangeToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.PaidUpCapitalParChangeToolStripMenuItem.Text = "Paid-Up Capital && Par Change"
        '
        'RightBenefitsToolStripMenuItem
        '
        Me.RightBenefitsToolStripMenuItem.Name = "RightBenefitsToolStripMenuItem"
        Me.RightBenefitsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.RightBenefitsToolStripMenuItem.Text = "Rights && Benefits"
        '
        'SignHistoryToolStripMenuItem
        '
        Me.SignHistoryToolStripMenuItem.Name = "SignHistoryToolStripMenuItem"
        Me.SignHistoryToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.SignHistoryToolStripMenuItem.Text = "Sign History"
        '
        'SecurityStatisticToolStripMenuItem
        '
        Me.SecurityStatisticToolStripMenuItem.Name = "SecurityStatisticToolStripMenuItem"
        Me.SecurityStatisticToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.SecurityStatisticToolStripMenuItem.Text = "Security Statistics"
        '
        'FactSheetToolStripMenuItem
        '
        Me.FactSheetToolStripMenuItem.Name = "FactSheetToolStripMenuItem"
        Me.FactSheetToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.FactSheetToolStripMenuItem.Text = "Fact Sheet"
        '
        'FactSheetFundToolStripMenuItem
        '
        Me.FactSheetFundToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FactSheetFundToolStripMenuItem.Name = "FactSheetFundToolStripMenuItem"
        Me.FactSheetFundToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.FactSheetFundToolStripMenuItem.Text = "Fact Sheet (Fund)"
        '
        'ToolStripSeparatorAlert
        '
        Me.ToolStripSeparatorAlert.Name = "ToolStripSeparatorAlert"
        Me.ToolStripSeparatorAlert.Size = New System.Drawing.Size(168, 6)
        '
        'BidOfferStripMenuItem
        '
        Me.BidOfferStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BestBidOfferToolStripMenuItem, Me.VolToolStripMenuItem, Me.Best10BidOfferToolStripMenuItem, Me.Vol10SpreadToolStripMenuItem})
        Me.BidOfferStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BidOfferStripMenuItem.Name = "BidOfferStripMenuItem"
        Me.BidOfferStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.BidOfferStripMenuItem.Text = "BidOffer"
        '
        'BestBidOfferToolStripMenuItem
        '
        Me.BestBidOfferToolStripMenuItem.Name = "BestBidOfferToolStripMenuItem"
        Me.BestBidOfferToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.BestBidOfferToolStripMenuItem.Text = "Best Bid-Offer"
        '
        'VolToolStripMenuItem
        '
        Me.VolToolStripMenuItem.Name = "VolToolStripMenuItem"
        Me.VolToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.VolToolStripMenuItem.Text = "%Vol"
        '
        'Best10BidOfferToolStripMenuItem
        '
        Me.Best10BidOfferToolStripMenuItem.Name = "Best10BidOfferToolStripMenuItem"
        Me.Best10BidOfferToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Best10BidOfferToolStripMenuItem.Text = "Best 10 Bid-Offer"
        '
        'Vol10SpreadToolStripMenuItem
        '
        Me.Vol10SpreadToolStripMenuItem.Name = "Vol10SpreadToolStripMenuItem"
        Me.Vol10SpreadToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Vol10SpreadToolStripMenuItem.Text = "%Vol (10 Spread)"
        '
        'WarrantToolStripMenuItem
        '
        Me.WarrantToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.WarrantToolStripMenuItem.Name = "WarrantToolStripMenuItem"
        Me.WarrantToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.WarrantToolStripMenuItem.Text = "Warrant"
        '
        'CoverWarrantToolStripMenuItemCall
        '
        Me.CoverWarrantToolStripMenuItemCall.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoverWarrantToolStripMenuItemCall.Name = "CoverWarrantToolStripMenuItemCall"
        Me.CoverWarrantToolStripMenuItemCall.Size = New System.Drawing.Size(171, 26)
        Me.CoverWarrantToolStripMenuItemCall.Text = "DW - Call"
        '
        'CoverWarrantToolStripMenuItemPut
        '
        Me.CoverWarrantToolStripMenuItemPut.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoverWarrantToolStripMenuItemPut.Name = "CoverWarrantToolStripMenuItemPut"
        Me.CoverWarrantToolStripMenuItemPut.Size = New System.Drawing.Size(171, 26)
        Me.CoverWarrantToolStripMenuItemPut.Text = "DW - Put"
        '
        'PriceToolStripMenuItem
        '
        Me.PriceToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceToolStripMenuItem.Name = "PriceToolStripMenuItem"
        Me.PriceToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceToolStripMenuItem.Text = "Price"
        '
        'PriceBySectorToolStripMenuItem
        '
        Me.PriceBySectorToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PriceBySectorToolStripMenuItem.Name = "PriceBySectorToolStripMenuItem"
        Me.PriceBySectorToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceBySectorToolStripMenuItem.Text = "Price by Sector"
        '
        'PriceMAIToolStripMenuItem
        '
        Me.PriceMAIToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PriceMAIToolStripMenuItem.Name = "PriceMAIToolStripMenuItem"
        Me.PriceMAIToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceMAIToolStripMenuItem.Text = "Price by 'MAI'"
        '
        'PriceSET50ToolStripMenuItem
        '
        Me.PriceSET50ToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PriceSET50ToolStripMenuItem.Name = "PriceSET50ToolStripMenuItem"
        Me.PriceSET50ToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceSET50ToolStripMenuItem.Text = "Price by 'SET50'"
        '
        'PriceBySET50FFToolStripMenuItem
        '
        Me.PriceBySET50FFToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceBySET50FFToolStripMenuItem.Name = "PriceBySET50FFToolStripMenuItem"
        Me.PriceBySET50FFToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceBySET50FFToolStripMenuItem.Text = "Price by 'SET50FF'"
        '
        'PriceSET100ToolStripMenuItem
        '
        Me.PriceSET100ToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PriceSET100ToolStripMenuItem.Name = "PriceSET100ToolStripMenuItem"
        Me.PriceSET100ToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceSET100ToolStripMenuItem.Text = "Price by 'SET100'"
        '
        'PriceBySET100FFToolStripMenuItem
        '
        Me.PriceBySET100FFToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceBySET100FFToolStripMenuItem.Name = "PriceBySET100FFToolStripMenuItem"
        Me.PriceBySET100FFToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceBySET100FFToolStripMenuItem.Text = "Price by 'SET100FF'"
        '
        'PriceSSETToolStripMenuItem
        '
        Me.PriceSSETToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceSSETToolStripMenuItem.Name = "PriceSSETToolStripMenuItem"
        Me.PriceSSETToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceSSETToolStripMenuItem.Text = "Price by 'sSET'"
        '
        'PriceSETCLMVToolStripMenuItem
        '
        Me.PriceSETCLMVToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceSETCLMVToolStripMenuItem.Name = "PriceSETCLMVToolStripMenuItem"
        Me.PriceSETCLMVToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceSETCLMVToolStripMenuItem.Text = "Price by 'SETCLMV'"
        '
        'PriceSETHDToolStripMenuItem
        '
        Me.PriceSETHDToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PriceSETHDToolStripMenuItem.Name = "PriceSETHDToolStripMenuItem"
        Me.PriceSETHDToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceSETHDToolStripMenuItem.Text = "Price by 'SETHD'"
        '
        'PriceSETTHSIToolStripMenuItem
        '
        Me.PriceSETTHSIToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceSETTHSIToolStripMenuItem.Name = "PriceSETTHSIToolStripMenuItem"
        Me.PriceSETTHSIToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceSETTHSIToolStripMenuItem.Text = "Price by 'SETTHSI'"
        '
        'PriceSETWBToolStripMenuItem
        '
        Me.PriceSETWBToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceSETWBToolStripMenuItem.Name = "PriceSETWBToolStripMenuItem"
        Me.PriceSETWBToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceSETWBToolStripMenuItem.Text = "Price by 'SETWB'"
        '
        'PriceDRToolStripMenuItem
        '
        Me.PriceDRToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceDRToolStripMenuItem.Image = My.Resources.Ellipse5
        Me.PriceDRToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PriceDRToolStripMenuItem.Name = "PriceDRToolStripMenuItem"
        Me.PriceDRToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceDRToolStripMenuItem.Text = "Price by 'DR'"
        '
        'PriceETFToolStripMenuItem
        '
        Me.PriceETFToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PriceETFToolStripMenuItem.Image = My.Resources.Ellipse5
        Me.PriceETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PriceETFToolStripMenuItem.Name = "PriceETFToolStripMenuItem"
        Me.PriceETFToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.PriceETFToolStripMenuItem.Text = "Price by 'ETF'"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PriceByLeveagedETFToolStripMenuItem, Me.PriceByInverseETFToolStripMenuItem, Me.PriceByLeverageInverseETFToolStripMenuItem})
        Me.ToolStripMenuItem1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ToolStripMenuItem1.Image = My.Resources.Ellipse5
        Me.ToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(171, 26)
        Me.ToolStripMenuItem1.Text = "Price by 'L&&I ETF'"
        '
        'PriceByLeveagedETFToolStripMenuItem
        '
        Me.PriceByLeveagedETFToolStripMenuItem.Image = My.Resources.Ellipse5
        Me.PriceByLeveagedETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PriceByLeveagedETFToolStripMenuItem.Name = "PriceByLeveagedETFToolStripMenuItem"
        Me.PriceByLeveagedETFToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.PriceByLeveagedETFToolStripMenuItem.Text = "Price by 'Leveraged ETF'"
        '
        'PriceByInverseETFToolStripMenuItem
        '
        Me.PriceByInverseETFToolStripMenuItem.Image = My.Resources.Ellipse5
        Me.PriceByInverseETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PriceByInverseETFToolStripMenuItem.Name = "PriceByInverseETFToolStripMenuItem"
        Me.PriceByInverseETFToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.PriceByInverseETFToolStripMenuItem.Text = "Price by 'Inverse ETF'"
        '
        'PriceByLeverageInverseETFToolStripMenuItem
        '
        Me.PriceByLeverageInverseETFToolStripMenuItem.Image = My.Resources.Ellipse5
        Me.PriceByLeverageInverseETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PriceByLeverageInverseETFToolStripMenuItem.Name = "PriceByLeverageInverseETFToolStripMenuItem"
        Me.PriceByLeverageInverseETFToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.PriceByLeverageInverseETFToolStripMenuItem.Text = "Price by 'Leveraged Inverse ETF'"
        '
        'ToolStripSeparatorM3
        '
        Me.ToolStripSeparatorM3.Name = "ToolStripSeparatorM3"
        Me.ToolStripSeparatorM3.Size = New System.Drawing.Size(168, 6)
        '
        'AnalysisToolStripMenuItem
        '
        Me.AnalysisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DividendAnalysisToolStripMenuItem, Me.NetProfitToolStripMenuItem, Me.ReturnAnalysisToolStripMenuItem, Me.TradeLogAnalysisToolStripMenuItem, Me.VolumeAnalysisToolStripMenuItem, Me.PEPBVAVGAnalysisToolStripMenuItem, Me.PerNetProfitToolStripMenuItem1, Me.FScoreGScoreAnalysisToolStripMenuItem, Me.PEPBVZoneAnalysisToolStripMenuItem})
        Me.AnalysisToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.AnalysisToolStripMenuItem.Name = "AnalysisToolStripMenuItem"
        Me.AnalysisToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.AnalysisToolStripMenuItem.Text = "Analysis"
        '
        'DividendAnalysisToolStripMenuItem
        '
        Me.DividendAnalysisToolStripMenuItem.Name = "DividendAnalysisToolStripMenuItem"
        Me.DividendAnalysisToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.DividendAnalysisToolStripMenuItem.Text = "Dividend Analysis"
        '
        'NetProfitToolStripMenuItem
        '
        Me.NetProfitToolStripMenuItem.Name = "NetProfitToolStripMenuItem"
        Me.NetProfitToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.NetProfitToolStripMenuItem.Text = "Net Profit Analysis"
        '
        'ReturnAnalysisToolStripMenuItem
        '
        Me.ReturnAnalysisToolStripMenuItem.Name = "ReturnAnalysisToolStripMenuItem"
        Me.ReturnAnalysisToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.ReturnAnalysisToolStripMenuItem.Text = "Return Analysis"
        '
        'TradeLogAnalysisToolStripMenuItem
        '
        Me.TradeLogAnalysisToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.TradeLogAnalysisToolStripMenuItem.Name = "TradeLogAnalysisToolStripMenuItem"
        Me.TradeLogAnalysisToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.TradeLogAnalysisToolStripMenuItem.Text = "Trade Logs Analysis"
        '
        'VolumeAnalysisToolStripMenuItem
        '
        Me.VolumeAnalysisToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.VolumeAnalysisToolStripMenuItem.Name = "VolumeAnalysisToolStripMenuItem"
        Me.VolumeAnalysisToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.VolumeAnalysisToolStripMenuItem.Text = "Volume Analysis"
        '
        'PEPBVAVGAnalysisToolStripMenuItem
        '
        Me.PEPBVAVGAnalysisToolStripMenuItem.Name = "PEPBVAVGAnalysisToolStripMenuItem"
        Me.PEPBVAVGAnalysisToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.PEPBVAVGAnalysisToolStripMenuItem.Text = "P/E && P/BV Avg Analysis"
        '
        'PerNetProfitToolStripMenuItem1
        '
        Me.PerNetProfitToolStripMenuItem1.Name = "PerNetProfitToolStripMenuItem1"
        Me.PerNetProfitToolStripMenuItem1.Size = New System.Drawing.Size(208, 22)
        Me.PerNetProfitToolStripMenuItem1.Text = "%Net Profit Margin Analysis"
        '
        'FScoreGScoreAnalysisToolStripMenuItem
        '
        Me.FScoreGScoreAnalysisToolStripMenuItem.Name = "FScoreGScoreAnalysisToolStripMenuItem"
        Me.FScoreGScoreAnalysisToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.FScoreGScoreAnalysisToolStripMenuItem.Text = "F-Score G-Score Analysis"
        '
        'PEPBVZoneAnalysisToolStripMenuItem
        '
        Me.PEPBVZoneAnalysisToolStripMenuItem.Name = "PEPBVZoneAnalysisToolStripMenuItem"
        Me.PEPBVZoneAnalysisToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.PEPBVZoneAnalysisToolStripMenuItem.Text = "P/E && P/BV Zone Analysis"
        '
        'BetaViewToolStripMenuItem
        '
        Me.BetaViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BetaViewByToolStripMenuItem, Me.BetaViewBySectorToolStripMenuItem})
        Me.BetaViewToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BetaViewToolStripMenuItem.Name = "BetaViewToolStripMenuItem"
        Me.BetaViewToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.BetaViewToolStripMenuItem.Text = "Beta View"
        '
        'BetaViewByToolStripMenuItem
        '
        Me.BetaViewByToolStripMenuItem.Name = "BetaViewByToolStripMenuItem"
        Me.BetaViewByToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.BetaViewByToolStripMenuItem.Text = "Beta View By Symbol"
        '
        'BetaViewBySectorToolStripMenuItem
        '
        Me.BetaViewBySectorToolStripMenuItem.Name = "BetaViewBySectorToolStripMenuItem"
        Me.BetaViewBySectorToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.BetaViewBySectorToolStripMenuItem.Text = "Beta View By Sector"
        '
        'FundamentalToolStripMenuItem
        '
        Me.FundamentalToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form246ToolStripMenuItem, Me.PriceFundamentalToolStripMenuItem, Me.ShortFinancialToolStripMenuItem, Me.ToolStripSeparator1, Me.FundamentalStatusToolStripMenuItem, Me.FundamentalRankingToolStripMenuItem, Me.ToolStripSeparator100, Me.AnnualRegistrationStatementToolStripMenuItem, Me.SAAConsensusToolStripMenuItem})
        Me.FundamentalToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FundamentalToolStripMenuItem.Name = "FundamentalToolStripMenuItem"
        Me.FundamentalToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.FundamentalToolStripMenuItem.Text = "Fundamental"
        '
        'Form246ToolStripMenuItem
        '
        Me.Form246ToolStripMenuItem.Name = "Form246ToolStripMenuItem"
        Me.Form246ToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.Form246ToolStripMenuItem.Text = "Form246"
        '
        'PriceFundamentalToolStripMenuItem
        '
        Me.PriceFundamentalToolStripMenuItem.Name = "PriceFundamentalToolStripMenuItem"
        Me.PriceFundamentalToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.PriceFundamentalToolStripMenuItem.Text = "Price && Fundamental"
        '
        'ShortFinancialToolStripMenuItem
        '
        Me.ShortFinancialToolStripMenuItem.Name = "ShortFinancialToolStripMenuItem"
        Me.ShortFinancialToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ShortFinancialToolStripMenuItem.Text = "Short Financial"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(218, 6)
        '
        'FundamentalStatusToolStripMenuItem
        '
        Me.FundamentalStatusToolStripMenuItem.Name = "FundamentalStatusToolStripMenuItem"
        Me.FundamentalStatusToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.FundamentalStatusToolStripMenuItem.Text = "Fundamental Status"
        '
        'FundamentalRankingToolStripMenuItem
        '
        Me.FundamentalRankingToolStripMenuItem.Name = "FundamentalRankingToolStripMenuItem"
        Me.FundamentalRankingToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.FundamentalRankingToolStripMenuItem.Text = "Fundamental Ranking"
        '
        'ToolStripSeparator100
        '
        Me.ToolStripSeparator100.Name = "ToolStripSeparator100"
        Me.ToolStripSeparator100.Size = New System.Drawing.Size(218, 6)
        '
        'AnnualRegistrationStatementToolStripMenuItem
        '
        Me.AnnualRegistrationStatementToolStripMenuItem.Name = "AnnualRegistrationStatementToolStripMenuItem"
        Me.AnnualRegistrationStatementToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.AnnualRegistrationStatementToolStripMenuItem.Text = "Annual Registration Statement"
        '
        'SAAConsensusToolStripMenuItem
        '
        Me.SAAConsensusToolStripMenuItem.Name = "SAAConsensusToolStripMenuItem"
        Me.SAAConsensusToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SAAConsensusToolStripMenuItem.Text = "SAA Consensus"
        '
        'ScanToolStripMenuItem
        '
        Me.ScanToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScanBuySellTrendToolStripMenuItem, Me.ScanTopFundamentalToolStripMenuItem, Me.AdvanceTechnicalScanToolStripMenuItem, Me.TotalScanToolStripMenuItem})
        Me.ScanToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ScanToolStripMenuItem.Name = "ScanToolStripMenuItem"
        Me.ScanToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.ScanToolStripMenuItem.Text = "Scan"
        '
        'ScanBuySellTrendToolStripMenuItem
        '
        Me.ScanBuySellTrendToolStripMenuItem.Name = "ScanBuySellTrendToolStripMenuItem"
        Me.ScanBuySellTrendToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.ScanBuySellTrendToolStripMenuItem.Text = "Buy Sell Trend Scan"
        '
        'ScanTopFundamentalToolStripMenuItem
        '
        Me.ScanTopFundamentalToolStripMenuItem.Name = "ScanTopFundamentalToolStripMenuItem"
        Me.ScanTopFundamentalToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.ScanTopFundamentalToolStripMenuItem.Text = "Top Fundamental Scan "
        '
        'AdvanceTechnicalScanToolStripMenuItem
        '
        Me.AdvanceTechnicalScanToolStripMenuItem.Name = "AdvanceTechnicalScanToolStripMenuItem"
        Me.AdvanceTechnicalScanToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.AdvanceTechnicalScanToolStripMenuItem.Text = "Advance Technical Scan"
        '
        'TotalScanToolStripMenuItem
        '
        Me.TotalScanToolStripMenuItem.Name = "TotalScanToolStripMenuItem"
        Me.TotalScanToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.TotalScanToolStripMenuItem.Text = "Total Scan"
        '
        'ToolStripSeparator200
        '
        Me.ToolStripSeparator200.Name = "ToolStripSeparator200"
        Me.ToolStripSeparator200.Size = New System.Drawing.Size(168, 6)
        '
        'RankingToolStripMenuItem
        '
        Me.RankingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImpactToolStripMenuItem, Me.Top30ActiveToolStripMenuItem, Me.ProjectedOpenToolStripMenuItem, Me.CompareAVG5VolToolStripMenuItem})
        Me.RankingToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankingToolStripMenuItem.Name = "RankingToolStripMenuItem"
        Me.RankingToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.RankingToolStripMenuItem.Text = "Ranking"
        '
        'ImpactToolStripMenuItem
        '
        Me.ImpactToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImpactSectorToolStripMenuItem, Me.ImpactGainerToolStripMenuItem, Me.ImpactLoserToolStripMenuItem})
        Me.ImpactToolStripMenuItem.Name = "ImpactToolStripMenuItem"
        Me.ImpactToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.ImpactToolStripMenuItem.Text = "Impact"
        '
        'ImpactSectorToolStripMenuItem
        '
        Me.ImpactSectorToolStripMenuItem.Name = "ImpactSectorToolStripMenuItem"
        Me.ImpactSectorToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.ImpactSectorToolStripMenuItem.Text = "Impact Sector"
        '
        'ImpactGainerToolStripMenuItem
        '
        Me.ImpactGainerToolStripMenuItem.Name = "ImpactGainerToolStripMenuItem"
        Me.ImpactGainerToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.ImpactGainerToolStripMenuItem.Text = "Impact Gainer"
        '
        'ImpactLoserToolStripMenuItem
        '
        Me.ImpactLoserToolStripMenuItem.Name = "ImpactLoserToolStripMenuItem"
        Me.ImpactLoserToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.ImpactLoserToolStripMenuItem.Text = "Impact Loser"
        '
        'Top30ActiveToolStripMenuItem
        '
        Me.Top30ActiveToolStripMenuItem.Name = "Top30ActiveToolStripMenuItem"
        Me.Top30ActiveToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.Top30ActiveToolStripMenuItem.Text = "Top 30 Active"
        '
        'ProjectedOpenToolStripMenuItem
        '
        Me.ProjectedOpenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProjectedOpenGainerToolStripMenuItem, Me.ProjectedOpenLoserToolStripMenuItem})
        Me.ProjectedOpenToolStripMenuItem.Name = "ProjectedOpenToolStripMenuItem"
        Me.ProjectedOpenToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.ProjectedOpenToolStripMenuItem.Text = "Projected Open"
        '
        'ProjectedOpenGainerToolStripMenuItem
        '
        Me.ProjectedOpenGainerToolStripMenuItem.Name = "ProjectedOpenGainerToolStripMenuItem"
        Me.ProjectedOpenGainerToolStripMenuItem.Size = New System.Drawing.Size(105, 22)
        Me.ProjectedOpenGainerToolStripMenuItem.Text = "Gainer"
        '
        'ProjectedOpenLoserToolStripMenuItem
        '
        Me.ProjectedOpenLoserToolStripMenuItem.Name = "ProjectedOpenLoserToolStripMenuItem"
        Me.ProjectedOpenLoserToolStripMenuItem.Size = New System.Drawing.Size(105, 22)
        Me.ProjectedOpenLoserToolStripMenuItem.Text = "Loser"
        '
        'CompareAVG5VolToolStripMenuItem
        '
        Me.CompareAVG5VolToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerticalToolStripMenuItem, Me.HorizontalToolStripMenuItem})
        Me.CompareAVG5VolToolStripMenuItem.Name = "CompareAVG5VolToolStripMenuItem"
        Me.CompareAVG5VolToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.CompareAVG5VolToolStripMenuItem.Text = "Compare AVG 5Vol"
        '
        'VerticalToolStripMenuItem
        '
        Me.VerticalToolStripMenuItem.Name = "VerticalToolStripMenuItem"
        Me.VerticalToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.VerticalToolStripMenuItem.Text = "Vertical"
        '
        'HorizontalToolStripMenuItem
        '
        Me.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem"
        Me.HorizontalToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.HorizontalToolStripMenuItem.Text = "Horizontal"
        '
        'ToolStripSeparatorRanking
        '
        Me.ToolStripSeparatorRanking.Name = "ToolStripSeparatorRanking"
        Me.ToolStripSeparatorRanking.Size = New System.Drawing.Size(168, 6)
        '
        'CompareGraphWithToolStripMenuItem
        '
        Me.CompareGraphWithToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.CompareGraphWithToolStripMenuItem.Image = My.Resources.Graph2
        Me.CompareGraphWithToolStripMenuItem.Name = "CompareGraphWithToolStripMenuItem"
        Me.CompareGraphWithToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.CompareGraphWithToolStripMenuItem.Text = "Compare Graph"
        '
        'ToolStripSeparatorGraphTradeLine
        '
        Me.ToolStripSeparatorGraphTradeLine.Name = "ToolStripSeparatorGraphTradeLine"
        Me.ToolStripSeparatorGraphTradeLine.Size = New System.Drawing.Size(156, 6)
        Me.ToolStripSeparatorGraphTradeLine.Visible = False
        '
        'GraphTradeLineToolStripMenuItem
        '
        Me.GraphTradeLineToolStripMenuItem.Name = "GraphTradeLineToolStripMenuItem"
        Me.GraphTradeLineToolStripMenuItem.Size = New System.Drawing.Size(159, 26)
        Me.GraphTradeLineToolStripMenuItem.Text = "Trade Line Order"
        Me.GraphTradeLineToolStripMenuItem.Visible = False
        '
        'OpenWithSeperate
        '
        Me.OpenWithSeperate.Name = "OpenWithSeperate"
        Me.OpenWithSeperate.Size = New System.Drawing.Size(156, 6)
        '
        'RangeToolStripMenuItem
        '
        Me.RangeToolStripMenuItem.Name = "RangeToolStripMenuItem"
        Me.RangeToolStripMenuItem.Size = New System.Drawing.Size(159, 26)
        Me.RangeToolStripMenuItem.Text = "Arrange"
        '
        'ToolStripSeparatorMain1
        '
        Me.ToolStripSeparatorMain1.Name = "ToolStripSeparatorMain1"
        Me.ToolStripSeparatorMain1.Size = New System.Drawing.Size(156, 6)
        '
        'LinkToolStripMenuItem
        '
        Me.LinkToolStripMenuItem.Name = "LinkToolStripMenuItem"
        Me.LinkToolStripMenuItem.Size = New System.Drawing.Size(159, 26)
        Me.LinkToolStripMenuItem.Text = "Link"
        '
        'ToolStripSeparatorMain2
        '
        Me.ToolStripSeparatorMain2.Name = "ToolStripSeparatorMain2"
        Me.ToolStripSeparatorMain2.Size = New System.Drawing.Size(156, 6)
        '
        'AlertToolStripMenuItem
        '
        Me.AlertToolStripMenuItem.Image = My.Resources.BackgroundSoundHS
        Me.AlertToolStripMenuItem.Name = "AlertToolStripMenuItem"
        Me.AlertToolStripMenuItem.Size = New System.Drawing.Size(159, 26)
        Me.AlertToolStripMenuItem.Text = "Alert Setting"
        Me.AlertToolStripMenuItem.Visible = False
        '
        'ToolStripAlertSplit
        '
        Me.ToolStripAlertSplit.Name = "ToolStripAlertSplit"
        Me.ToolStripAlertSplit.Size = New System.Drawing.Size(156, 6)
        Me.ToolStripAlertSplit.Visible = False
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColorToolStripMenuItem, Me.BlackWhiteToolStripMenuItem})
        Me.PrintToolStripMenuItem.Image = CType(resources.GetObject("PrintToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(159, 26)
        Me.PrintToolStripMenuItem.Text = "Print Screen"
        Me.PrintToolStripMenuItem.Visible = False
        '
        'ColorToolStripMenuItem
        '
        Me.ColorToolStripMenuItem.Name = "ColorToolStripMenuItem"
        Me.ColorToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.ColorToolStripMenuItem.Text = "Color"
        '
        'BlackWhiteToolStripMenuItem
        '
        Me.BlackWhiteToolStripMenuItem.Name = "BlackWhiteToolStripMenuItem"
        Me.BlackWhiteToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.BlackWhiteToolStripMenuItem.Text = "Mono"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(159, 26)
        Me.CopyToolStripMenuItem.Text = "Copy"
        Me.CopyToolStripMenuItem.Visible = False
        '
        'ToolStripSeparatorSplit
        '
        Me.ToolStripSeparatorSplit.Name = "ToolStripSeparatorSplit"
        Me.ToolStripSeparatorSplit.Size = New System.Drawing.Size(156, 6)
        Me.ToolStripSeparatorSplit.Visible = False
        '
        'AppearanceToolStripMenuItem
        '
        Me.AppearanceToolStripMenuItem.Name = "AppearanceToolStripMenuItem"
        Me.AppearanceToolStripMenuItem.Size = New System.Drawing.Size(159, 26)
        Me.AppearanceToolStripMenuItem.Text = "Appearance"
        '
        'ToolStripSeparatorMain3
        '
        Me.ToolStripSeparatorMain3.Name = "ToolStripSeparatorMain3"
        Me.ToolStripSeparatorMain3.Size = New System.Drawing.Size(156, 6)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "check.jpg")
        Me.ImageList1.Images.SetKeyName(4, "topic.gif")
        Me.ImageList1.Images.SetKeyName(5, "GArrowRight.GIF")
        Me.ImageList1.Images.SetKeyName(6, "logo_excel.gif")
        Me.ImageList1.Images.SetKeyName(7, "XP People 2.ico")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(47, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 26)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Custom Tab Control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in custom mode"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(47, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 26)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Custom Tab Control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in custom mode"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(47, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 26)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Custom Tab Control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in custom mode"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(47, 43)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 26)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Custom Tab Control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in custom mode"
        '
        'pnlLoading
        '
        Me.pnlLoading.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlLoading.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLoading.Controls.Add(Me.lblLoading)
        Me.pnlLoading.Controls.Add(Me.pgbLoading)
        Me.pnlLoading.ForeColor = System.Drawing.Color.Black
        Me.pnlLoading.Location = New System.Drawing.Point(272, 392)
        Me.pnlLoading.Name = "pnlLoading"
        Me.pnlLoading.Size = New System.Drawing.Size(124, 47)
        Me.pnlLoading.TabIndex = 3
        Me.pnlLoading.Visible = False
        '
        'lblLoading
        '
        Me.lblLoading.AutoSize = True
        Me.lblLoading.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblLoading.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblLoading.Location = New System.Drawing.Point(7, 2)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(110, 17)
        Me.lblLoading.TabIndex = 1
        Me.lblLoading.Text = "Loading data..."
        '
        'pgbLoading
        '
        Me.pgbLoading.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pgbLoading.Location = New System.Drawing.Point(8, 27)
        Me.pgbLoading.Name = "pgbLoading"
        Me.pgbLoading.Size = New System.Drawing.Size(89, 11)
        Me.pgbLoading.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pgbLoading.TabIndex = 0
        '
        'pnlAuthorize
        '
        Me.pnlAuthorize.Controls.Add(Me.PanelShowNotAuth)
        Me.pnlAuthorize.Location = New System.Drawing.Point(57, 35)
        Me.pnlAuthorize.Name = "pnlAuthorize"
        Me.pnlAuthorize.Size = New System.Drawing.Size(508, 122)
        Me.pnlAuthorize.TabIndex = 2
        Me.pnlAuthorize.Visible = False
        '
        'PanelShowNotAuth
        '
        Me.PanelShowNotAuth.BackColor = System.Drawing.Color.Black
        Me.PanelShowNotAuth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelShowNotAuth.Controls.Add(Me.PanelKey)
        Me.PanelShowNotAuth.Controls.Add(Me.Label1)
        Me.PanelShowNotAuth.Controls.Add(Me.Panel3)
        Me.PanelShowNotAuth.Controls.Add(Me.PictureBox1)
        Me.PanelShowNotAuth.Controls.Add(Me.Panel5)
        Me.PanelShowNotAuth.Controls.Add(Me.Panel2)
        Me.PanelShowNotAuth.Location = New System.Drawing.Point(156, 34)
        Me.PanelShowNotAuth.Name = "PanelShowNotAuth"
        Me.PanelShowNotAuth.Size = New System.Drawing.Size(180, 45)
        Me.PanelShowNotAuth.TabIndex = 3
        '
        'PanelKey
        '
        Me.PanelKey.BackColor = System.Drawing.Color.Yellow
        Me.PanelKey.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelKey.Location = New System.Drawing.Point(0, 1)
        Me.PanelKey.Name = "PanelKey"
        Me.PanelKey.Size = New System.Drawing.Size(1, 41)
        Me.PanelKey.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Yellow
        Me.Label1.Location = New System.Drawing.Point(37, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 41)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Not Authorized !"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Yellow
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(177, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1, 41)
        Me.Panel3.TabIndex = 6
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = My.Resources.lock_yellow
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(2, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(34, 38)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Yellow
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(178, 1)
        Me.Panel5.TabIndex = 6
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Yellow
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 42)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(178, 1)
        Me.Panel2.TabIndex = 5
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Yellow
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(178, 1)
        Me.Panel4.TabIndex = 6
        '
        'pnlControl
        '
        Me.pnlControl.BackColor = System.Drawing.Color.Black
        Me.pnlControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlControl.Controls.Add(Me.LabelUC)
        Me.pnlControl.Location = New System.Drawing.Point(57, 163)
        Me.pnlControl.Name = "pnlControl"
        Me.pnlControl.Size = New System.Drawing.Size(508, 223)
        Me.pnlControl.TabIndex = 2
        '
        'LabelUC
        '
        Me.LabelUC.AutoSize = True
        Me.LabelUC.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelUC.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUC.Location = New System.Drawing.Point(151, 59)
        Me.LabelUC.Name = "LabelUC"
        Me.LabelUC.Size = New System.Drawing.Size(209, 24)
        Me.LabelUC.TabIndex = 1
        Me.LabelUC.Text = "Under Development !"
        Me.LabelUC.Visible = False
        '
        'frmMainModule
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Controls.Add(Me.pnlLoading)
        Me.Controls.Add(Me.pnlAuthorize)
        Me.Controls.Add(Me.pnlControl)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmMainModule"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Tag = "438"
        Me.Text = "obviNex"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.pnlLoading.ResumeLayout(False)
        Me.pnlLoading.PerformLayout()
        Me.pnlAuthorize.ResumeLayout(False)
        Me.PanelShowNotAuth.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.pnlControl.ResumeLayout(False)
        Me.pnlControl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
