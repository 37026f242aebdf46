Partial Class mdiPortal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the MDI Windows Form Designer
    'It can be modified using the MDI Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPortal))
        Me.TFEXToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TradeLogAnalysisToolStripMenuItem2, Me.VolumeAnalysisToolStripMenuItem2, Me.FeatureAnalysisToolStripMenuItem})
        Me.TFEXToolStripMenuItem4.Name = "TFEXToolStripMenuItem4"
        Me.TFEXToolStripMenuItem4.Size = New System.Drawing.Size(99, 22)
        Me.TFEXToolStripMenuItem4.Text = "TFEX"
        '
        'TradeLogAnalysisToolStripMenuItem2
        '
        Me.TradeLogAnalysisToolStripMenuItem2.Name = "TradeLogAnalysisToolStripMenuItem2"
        Me.TradeLogAnalysisToolStripMenuItem2.Size = New System.Drawing.Size(171, 22)
        Me.TradeLogAnalysisToolStripMenuItem2.Tag = "300"
        Me.TradeLogAnalysisToolStripMenuItem2.Text = "Trade Log Analysis"
        '
        'VolumeAnalysisToolStripMenuItem2
        '
        Me.VolumeAnalysisToolStripMenuItem2.Name = "VolumeAnalysisToolStripMenuItem2"
        Me.VolumeAnalysisToolStripMenuItem2.Size = New System.Drawing.Size(171, 22)
        Me.VolumeAnalysisToolStripMenuItem2.Tag = "301"
        Me.VolumeAnalysisToolStripMenuItem2.Text = "Volume Analysis"
        '
        'FeatureAnalysisToolStripMenuItem
        '
        Me.FeatureAnalysisToolStripMenuItem.Name = "FeatureAnalysisToolStripMenuItem"
        Me.FeatureAnalysisToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.FeatureAnalysisToolStripMenuItem.Tag = "318"
        Me.FeatureAnalysisToolStripMenuItem.Text = "Futures Analysis"
        '
        'BetaViewToolStripMenuItem1
        '
        Me.BetaViewToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BetaViewBySymbolToolStripMenuItem, Me.BetaViewBySectorlToolStripMenuItem})
        Me.BetaViewToolStripMenuItem1.Name = "BetaViewToolStripMenuItem1"
        Me.BetaViewToolStripMenuItem1.Size = New System.Drawing.Size(125, 22)
        Me.BetaViewToolStripMenuItem1.Text = "Beta View"
        '
        'BetaViewBySymbolToolStripMenuItem
        '
        Me.BetaViewBySymbolToolStripMenuItem.Name = "BetaViewBySymbolToolStripMenuItem"
        Me.BetaViewBySymbolToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.BetaViewBySymbolToolStripMenuItem.Tag = "241"
        Me.BetaViewBySymbolToolStripMenuItem.Text = "Beta View by Symbol"
        '
        'BetaViewBySectorlToolStripMenuItem
        '
        Me.BetaViewBySectorlToolStripMenuItem.Name = "BetaViewBySectorlToolStripMenuItem"
        Me.BetaViewBySectorlToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.BetaViewBySectorlToolStripMenuItem.Tag = "242"
        Me.BetaViewBySectorlToolStripMenuItem.Text = "Beta View by Sector"
        '
        'RankingMenu
        '
        Me.RankingMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SETToolStripMenuItem6, Me.TFEXToolStripMenuItem5, Me.ToolStripSeparator18, Me.SmartRankingToolStripMenuItem1})
        Me.RankingMenu.Enabled = False
        Me.RankingMenu.Image = CType(resources.GetObject("RankingMenu.Image"), System.Drawing.Image)
        Me.RankingMenu.Name = "RankingMenu"
        Me.RankingMenu.Size = New System.Drawing.Size(82, 24)
        Me.RankingMenu.Text = "&Ranking"
        '
        'SETToolStripMenuItem6
        '
        Me.SETToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImpactToolStripMenuItem1, Me.MostActiveMainToolStripMenuItem, Me.MostActiveMaiToolStripMenuItem1, Me.MostActiveForeignToolStripMenuItem, Me.MostActiveDWToolStripMenuItem1, Me.MostActiveDRToolStripMenuItem, Me.MostActiveETFToolStripMenuItem, Me.MostActiveByPeriodToolStripMenuItem, Me.MostSwingToolStripMenuItem1, Me.ProjectedOpenToolStripMenuItem, Me.CompareAvgVol5ToolStripMenuItem, Me.TopRankingToolStripMenuItem1, Me.Top30ActiveToolStripMenuItem, Me.Top30WarrantToolStripMenuItem1, Me.XDRankingToolStripMenuItem1, Me.AccumulateNVDRRankingToolStripMenuItem1, Me.NvdrRankingToolStripMenuItem})
        Me.SETToolStripMenuItem6.Name = "SETToolStripMenuItem6"
        Me.SETToolStripMenuItem6.Size = New System.Drawing.Size(151, 22)
        Me.SETToolStripMenuItem6.Text = "SET"
        '
        'ImpactToolStripMenuItem1
        '
        Me.ImpactToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StockToolStripMenuItem, Me.SectorToolStripMenuItem, Me.GainerToolStripMenuItem3, Me.LoserToolStripMenuItem3})
        Me.ImpactToolStripMenuItem1.Name = "ImpactToolStripMenuItem1"
        Me.ImpactToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.ImpactToolStripMenuItem1.Text = "Impact"
        '
        'StockToolStripMenuItem
        '
        Me.StockToolStripMenuItem.Name = "StockToolStripMenuItem"
        Me.StockToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.StockToolStripMenuItem.Tag = "216"
        Me.StockToolStripMenuItem.Text = "Stock"
        '
        'SectorToolStripMenuItem
        '
        Me.SectorToolStripMenuItem.Name = "SectorToolStripMenuItem"
        Me.SectorToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.SectorToolStripMenuItem.Tag = "217"
        Me.SectorToolStripMenuItem.Text = "Sector"
        '
        'GainerToolStripMenuItem3
        '
        Me.GainerToolStripMenuItem3.Name = "GainerToolStripMenuItem3"
        Me.GainerToolStripMenuItem3.Size = New System.Drawing.Size(108, 22)
        Me.GainerToolStripMenuItem3.Tag = "218"
        Me.GainerToolStripMenuItem3.Text = "Gainer"
        '
        'LoserToolStripMenuItem3
        '
        Me.LoserToolStripMenuItem3.Name = "LoserToolStripMenuItem3"
        Me.LoserToolStripMenuItem3.Size = New System.Drawing.Size(108, 22)
        Me.LoserToolStripMenuItem3.Tag = "219"
        Me.LoserToolStripMenuItem3.Text = "Loser"
        '
        'MostActiveMainToolStripMenuItem
        '
        Me.MostActiveMainToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem4, Me.ValueToolStripMenuItem3, Me.GainerToolStripMenuItem4, Me.LoserToolStripMenuItem4})
        Me.MostActiveMainToolStripMenuItem.Name = "MostActiveMainToolStripMenuItem"
        Me.MostActiveMainToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.MostActiveMainToolStripMenuItem.Text = "Most Active Main"
        '
        'VolumeToolStripMenuItem4
        '
        Me.VolumeToolStripMenuItem4.Name = "VolumeToolStripMenuItem4"
        Me.VolumeToolStripMenuItem4.Size = New System.Drawing.Size(114, 22)
        Me.VolumeToolStripMenuItem4.Tag = "220"
        Me.VolumeToolStripMenuItem4.Text = "Volume"
        '
        'ValueToolStripMenuItem3
        '
        Me.ValueToolStripMenuItem3.Name = "ValueToolStripMenuItem3"
        Me.ValueToolStripMenuItem3.Size = New System.Drawing.Size(114, 22)
        Me.ValueToolStripMenuItem3.Tag = "221"
        Me.ValueToolStripMenuItem3.Text = "Value"
        '
        'GainerToolStripMenuItem4
        '
        Me.GainerToolStripMenuItem4.Name = "GainerToolStripMenuItem4"
        Me.GainerToolStripMenuItem4.Size = New System.Drawing.Size(114, 22)
        Me.GainerToolStripMenuItem4.Tag = "222"
        Me.GainerToolStripMenuItem4.Text = "Gainer"
        '
        'LoserToolStripMenuItem4
        '
        Me.LoserToolStripMenuItem4.Name = "LoserToolStripMenuItem4"
        Me.LoserToolStripMenuItem4.Size = New System.Drawing.Size(114, 22)
        Me.LoserToolStripMenuItem4.Tag = "223"
        Me.LoserToolStripMenuItem4.Text = "Loser"
        '
        'MostActiveMaiToolStripMenuItem1
        '
        Me.MostActiveMaiToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem5, Me.ValueToolStripMenuItem4, Me.GainerToolStripMenuItem5, Me.LoserToolStripMenuItem5})
        Me.MostActiveMaiToolStripMenuItem1.Name = "MostActiveMaiToolStripMenuItem1"
        Me.MostActiveMaiToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.MostActiveMaiToolStripMenuItem1.Text = "Most Active mai"
        '
        'VolumeToolStripMenuItem5
        '
        Me.VolumeToolStripMenuItem5.Name = "VolumeToolStripMenuItem5"
        Me.VolumeToolStripMenuItem5.Size = New System.Drawing.Size(114, 22)
        Me.VolumeToolStripMenuItem5.Tag = "294"
        Me.VolumeToolStripMenuItem5.Text = "Volume"
        '
        'ValueToolStripMenuItem4
        '
        Me.ValueToolStripMenuItem4.Name = "ValueToolStripMenuItem4"
        Me.ValueToolStripMenuItem4.Size = New System.Drawing.Size(114, 22)
        Me.ValueToolStripMenuItem4.Tag = "295"
        Me.ValueToolStripMenuItem4.Text = "Value"
        '
        'GainerToolStripMenuItem5
        '
        Me.GainerToolStripMenuItem5.Name = "GainerToolStripMenuItem5"
        Me.GainerToolStripMenuItem5.Size = New System.Drawing.Size(114, 22)
        Me.GainerToolStripMenuItem5.Tag = "296"
        Me.GainerToolStripMenuItem5.Text = "Gainer"
        '
        'LoserToolStripMenuItem5
        '
        Me.LoserToolStripMenuItem5.Name = "LoserToolStripMenuItem5"
        Me.LoserToolStripMenuItem5.Size = New System.Drawing.Size(114, 22)
        Me.LoserToolStripMenuItem5.Tag = "297"
        Me.LoserToolStripMenuItem5.Text = "Loser"
        '
        'MostActiveForeignToolStripMenuItem
        '
        Me.MostActiveForeignToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem6, Me.ValueToolStripMenuItem5, Me.GainerToolStripMenuItem6, Me.LoserToolStripMenuItem6})
        Me.MostActiveForeignToolStripMenuItem.Name = "MostActiveForeignToolStripMenuItem"
        Me.MostActiveForeignToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.MostActiveForeignToolStripMenuItem.Text = "Most Active Foreign"
        '
        'VolumeToolStripMenuItem6
        '
        Me.VolumeToolStripMenuItem6.Name = "VolumeToolStripMenuItem6"
        Me.VolumeToolStripMenuItem6.Size = New System.Drawing.Size(114, 22)
        Me.VolumeToolStripMenuItem6.Tag = "224"
        Me.VolumeToolStripMenuItem6.Text = "Volume"
        '
        'ValueToolStripMenuItem5
        '
        Me.ValueToolStripMenuItem5.Name = "ValueToolStripMenuItem5"
        Me.ValueToolStripMenuItem5.Size = New System.Drawing.Size(114, 22)
        Me.ValueToolStripMenuItem5.Tag = "225"
        Me.ValueToolStripMenuItem5.Text = "Value"
        '
        'GainerToolStripMenuItem6
        '
        Me.GainerToolStripMenuItem6.Name = "GainerToolStripMenuItem6"
        Me.GainerToolStripMenuItem6.Size = New System.Drawing.Size(114, 22)
        Me.GainerToolStripMenuItem6.Tag = "226"
        Me.GainerToolStripMenuItem6.Text = "Gainer"
        '
        'LoserToolStripMenuItem6
        '
        Me.LoserToolStripMenuItem6.Name = "LoserToolStripMenuItem6"
        Me.LoserToolStripMenuItem6.Size = New System.Drawing.Size(114, 22)
        Me.LoserToolStripMenuItem6.Tag = "227"
        Me.LoserToolStripMenuItem6.Text = "Loser"
        '
        'MostActiveDWToolStripMenuItem1
        '
        Me.MostActiveDWToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem7, Me.ValueToolStripMenuItem6, Me.GainerToolStripMenuItem7, Me.LoserToolStripMenuItem7})
        Me.MostActiveDWToolStripMenuItem1.Name = "MostActiveDWToolStripMenuItem1"
        Me.MostActiveDWToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.MostActiveDWToolStripMenuItem1.Text = "Most Active DW"
        '
        'VolumeToolStripMenuItem7
        '
        Me.VolumeToolStripMenuItem7.Name = "VolumeToolStripMenuItem7"
        Me.VolumeToolStripMenuItem7.Size = New System.Drawing.Size(114, 22)
        Me.VolumeToolStripMenuItem7.Tag = "449"
        Me.VolumeToolStripMenuItem7.Text = "Volume"
        '
        'ValueToolStripMenuItem6
        '
        Me.ValueToolStripMenuItem6.Name = "ValueToolStripMenuItem6"
        Me.ValueToolStripMenuItem6.Size = New System.Drawing.Size(114, 22)
        Me.ValueToolStripMenuItem6.Tag = "450"
        Me.ValueToolStripMenuItem6.Text = "Value"
        '
        'GainerToolStripMenuItem7
        '
        Me.GainerToolStripMenuItem7.Name = "GainerToolStripMenuItem7"
        Me.GainerToolStripMenuItem7.Size = New System.Drawing.Size(114, 22)
        Me.GainerToolStripMenuItem7.Tag = "451"
        Me.GainerToolStripMenuItem7.Text = "Gainer"
        '
        'LoserToolStripMenuItem7
        '
        Me.LoserToolStripMenuItem7.Name = "LoserToolStripMenuItem7"
        Me.LoserToolStripMenuItem7.Size = New System.Drawing.Size(114, 22)
        Me.LoserToolStripMenuItem7.Tag = "452"
        Me.LoserToolStripMenuItem7.Text = "Loser"
        '
        'MostActiveDRToolStripMenuItem
        '
        Me.MostActiveDRToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem, Me.ValueToolStripMenuItem, Me.GainerToolStripMenuItem, Me.LoserToolStripMenuItem})
        Me.MostActiveDRToolStripMenuItem.Name = "MostActiveDRToolStripMenuItem"
        Me.MostActiveDRToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.MostActiveDRToolStripMenuItem.Text = "Most Active DR"
        '
        'VolumeToolStripMenuItem
        '
        Me.VolumeToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.VolumeToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VolumeToolStripMenuItem.Name = "VolumeToolStripMenuItem"
        Me.VolumeToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.VolumeToolStripMenuItem.Tag = "1025"
        Me.VolumeToolStripMenuItem.Text = "Volume"
        '
        'ValueToolStripMenuItem
        '
        Me.ValueToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.ValueToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ValueToolStripMenuItem.Name = "ValueToolStripMenuItem"
        Me.ValueToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.ValueToolStripMenuItem.Tag = "1026"
        Me.ValueToolStripMenuItem.Text = "Value"
        '
        'GainerToolStripMenuItem
        '
        Me.GainerToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.GainerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.GainerToolStripMenuItem.Name = "GainerToolStripMenuItem"
        Me.GainerToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.GainerToolStripMenuItem.Tag = "1027"
        Me.GainerToolStripMenuItem.Text = "Gainer"
        '
        'LoserToolStripMenuItem
        '
        Me.LoserToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.LoserToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LoserToolStripMenuItem.Name = "LoserToolStripMenuItem"
        Me.LoserToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.LoserToolStripMenuItem.Tag = "1028"
        Me.LoserToolStripMenuItem.Text = "Loser"
        '
        'MostActiveETFToolStripMenuItem
        '
        Me.MostActiveETFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem1, Me.ValueToolStripMenuItem1, Me.GainerToolStripMenuItem1, Me.LoserToolStripMenuItem1})
        Me.MostActiveETFToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.MostActiveETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MostActiveETFToolStripMenuItem.Name = "MostActiveETFToolStripMenuItem"
        Me.MostActiveETFToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.MostActiveETFToolStripMenuItem.Text = "Most Active ETF"
        '
        'VolumeToolStripMenuItem1
        '
        Me.VolumeToolStripMenuItem1.Image = My.Resources.Resources.Ellipse5
        Me.VolumeToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VolumeToolStripMenuItem1.Name = "VolumeToolStripMenuItem1"
        Me.VolumeToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.VolumeToolStripMenuItem1.Tag = "1029"
        Me.VolumeToolStripMenuItem1.Text = "Volume"
        '
        'ValueToolStripMenuItem1
        '
        Me.ValueToolStripMenuItem1.Image = My.Resources.Resources.Ellipse5
        Me.ValueToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ValueToolStripMenuItem1.Name = "ValueToolStripMenuItem1"
        Me.ValueToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.ValueToolStripMenuItem1.Tag = "1030"
        Me.ValueToolStripMenuItem1.Text = "Value"
        '
        'GainerToolStripMenuItem1
        '
        Me.GainerToolStripMenuItem1.Image = My.Resources.Resources.Ellipse5
        Me.GainerToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.GainerToolStripMenuItem1.Name = "GainerToolStripMenuItem1"
        Me.GainerToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.GainerToolStripMenuItem1.Tag = "1031"
        Me.GainerToolStripMenuItem1.Text = "Gainer"
        '
        'LoserToolStripMenuItem1
        '
        Me.LoserToolStripMenuItem1.Image = My.Resources.Resources.Ellipse5
        Me.LoserToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LoserToolStripMenuItem1.Name = "LoserToolStripMenuItem1"
        Me.LoserToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.LoserToolStripMenuItem1.Tag = "1032"
        Me.LoserToolStripMenuItem1.Text = "Loser"
        '
        'MostActiveByPeriodToolStripMenuItem
        '
        Me.MostActiveByPeriodToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TradeToolStripMenuItem, Me.VolumeToolStripMenuItem8, Me.ValueToolStripMenuItem7})
        Me.MostActiveByPeriodToolStripMenuItem.Name = "MostActiveByPeriodToolStripMenuItem"
        Me.MostActiveByPeriodToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.MostActiveByPeriodToolStripMenuItem.Text = "Most Active by Period"
        '
        'TradeToolStripMenuItem
        '
        Me.TradeToolStripMenuItem.Name = "TradeToolStripMenuItem"
        Me.TradeToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.TradeToolStripMenuItem.Tag = "272"
        Me.TradeToolStripMenuItem.Text = "Trade"
        '
        'VolumeToolStripMenuItem8
        '
        Me.VolumeToolStripMenuItem8.Name = "VolumeToolStripMenuItem8"
        Me.VolumeToolStripMenuItem8.Size = New System.Drawing.Size(114, 22)
        Me.VolumeToolStripMenuItem8.Tag = "273"
        Me.VolumeToolStripMenuItem8.Text = "Volume"
        '
        'ValueToolStripMenuItem7
        '
        Me.ValueToolStripMenuItem7.Name = "ValueToolStripMenuItem7"
        Me.ValueToolStripMenuItem7.Size = New System.Drawing.Size(114, 22)
        Me.ValueToolStripMenuItem7.Tag = "274"
        Me.ValueToolStripMenuItem7.Text = "Value"
        '
        'MostSwingToolStripMenuItem1
        '
        Me.MostSwingToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainToolStripMenuItem1, Me.MaiToolStripMenuItem1, Me.ForeignToolStripMenuItem1})
        Me.MostSwingToolStripMenuItem1.Name = "MostSwingToolStripMenuItem1"
        Me.MostSwingToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.MostSwingToolStripMenuItem1.Text = "Most Swing"
        '
        'MainToolStripMenuItem1
        '
        Me.MainToolStripMenuItem1.Name = "MainToolStripMenuItem1"
        Me.MainToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.MainToolStripMenuItem1.Tag = "305"
        Me.MainToolStripMenuItem1.Text = "Main"
        '
        'MaiToolStripMenuItem1
        '
        Me.MaiToolStripMenuItem1.Name = "MaiToolStripMenuItem1"
        Me.MaiToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.MaiToolStripMenuItem1.Tag = "307"
        Me.MaiToolStripMenuItem1.Text = "mai"
        '
        'ForeignToolStripMenuItem1
        '
        Me.ForeignToolStripMenuItem1.Name = "ForeignToolStripMenuItem1"
        Me.ForeignToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.ForeignToolStripMenuItem1.Tag = "306"
        Me.ForeignToolStripMenuItem1.Text = "Foreign"
        '
        'ProjectedOpenToolStripMenuItem
        '
        Me.ProjectedOpenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GainerToolStripMenuItem8, Me.LoserToolStripMenuItem8})
        Me.ProjectedOpenToolStripMenuItem.Name = "ProjectedOpenToolStripMenuItem"
        Me.ProjectedOpenToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.ProjectedOpenToolStripMenuItem.Text = "Projected Open"
        '
        'GainerToolStripMenuItem8
        '
        Me.GainerToolStripMenuItem8.Name = "GainerToolStripMenuItem8"
        Me.GainerToolStripMenuItem8.Size = New System.Drawing.Size(108, 22)
        Me.GainerToolStripMenuItem8.Tag = "275"
        Me.GainerToolStripMenuItem8.Text = "Gainer"
        '
        'LoserToolStripMenuItem8
        '
        Me.LoserToolStripMenuItem8.Name = "LoserToolStripMenuItem8"
        Me.LoserToolStripMenuItem8.Size = New System.Drawing.Size(108, 22)
        Me.LoserToolStripMenuItem8.Tag = "276"
        Me.LoserToolStripMenuItem8.Text = "Loser"
        '
        'CompareAvgVol5ToolStripMenuItem
        '
        Me.CompareAvgVol5ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerticalToolStripMenuItem, Me.HorizontalToolStripMenuItem})
        Me.CompareAvgVol5ToolStripMenuItem.Name = "CompareAvgVol5ToolStripMenuItem"
        Me.CompareAvgVol5ToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.CompareAvgVol5ToolStripMenuItem.Text = "Compare Avg Vol5"
        '
        'VerticalToolStripMenuItem
        '
        Me.VerticalToolStripMenuItem.Name = "VerticalToolStripMenuItem"
        Me.VerticalToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.VerticalToolStripMenuItem.Tag = "277"
        Me.VerticalToolStripMenuItem.Text = "Vertical"
        '
        'HorizontalToolStripMenuItem
        '
        Me.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem"
        Me.HorizontalToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.HorizontalToolStripMenuItem.Tag = "278"
        Me.HorizontalToolStripMenuItem.Text = "Horizontal"
        '
        'TopRankingToolStripMenuItem1
        '
        Me.TopRankingToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Top30PBVToolStripMenuItem, Me.Top30DividendYieldToolStripMenuItem1, Me.Top30PEToolStripMenuItem1})
        Me.TopRankingToolStripMenuItem1.Name = "TopRankingToolStripMenuItem1"
        Me.TopRankingToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.TopRankingToolStripMenuItem1.Text = "Top Ranking"
        '
        'Top30PBVToolStripMenuItem
        '
        Me.Top30PBVToolStripMenuItem.Name = "Top30PBVToolStripMenuItem"
        Me.Top30PBVToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.Top30PBVToolStripMenuItem.Tag = "290"
        Me.Top30PBVToolStripMenuItem.Text = "Top 30 P/BV"
        '
        'Top30DividendYieldToolStripMenuItem1
        '
        Me.Top30DividendYieldToolStripMenuItem1.Name = "Top30DividendYieldToolStripMenuItem1"
        Me.Top30DividendYieldToolStripMenuItem1.Size = New System.Drawing.Size(187, 22)
        Me.Top30DividendYieldToolStripMenuItem1.Tag = "291"
        Me.Top30DividendYieldToolStripMenuItem1.Text = "Top 30 Dividend Yield"
        '
        'Top30PEToolStripMenuItem1
        '
        Me.Top30PEToolStripMenuItem1.Name = "Top30PEToolStripMenuItem1"
        Me.Top30PEToolStripMenuItem1.Size = New System.Drawing.Size(187, 22)
        Me.Top30PEToolStripMenuItem1.Tag = "293"
        Me.Top30PEToolStripMenuItem1.Text = "Top 30 P/E"
        '
        'Top30ActiveToolStripMenuItem
        '
        Me.Top30ActiveToolStripMenuItem.Name = "Top30ActiveToolStripMenuItem"
        Me.Top30ActiveToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.Top30ActiveToolStripMenuItem.Tag = "279"
        Me.Top30ActiveToolStripMenuItem.Text = "Top 30 Active"
        '
        'Top30WarrantToolStripMenuItem1
        '
        Me.Top30WarrantToolStripMenuItem1.Name = "Top30WarrantToolStripMenuItem1"
        Me.Top30WarrantToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.Top30WarrantToolStripMenuItem1.Tag = "428"
        Me.Top30WarrantToolStripMenuItem1.Text = "Top 30 Warrant"
        '
        'XDRankingToolStripMenuItem1
        '
        Me.XDRankingToolStripMenuItem1.Name = "XDRankingToolStripMenuItem1"
        Me.XDRankingToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.XDRankingToolStripMenuItem1.Tag = "427"
        Me.XDRankingToolStripMenuItem1.Text = "XD Ranking"
        '
        'AccumulateNVDRRankingToolStripMenuItem1
        '
        Me.AccumulateNVDRRankingToolStripMenuItem1.Name = "AccumulateNVDRRankingToolStripMenuItem1"
        Me.AccumulateNVDRRankingToolStripMenuItem1.Size = New System.Drawing.Size(223, 22)
        Me.AccumulateNVDRRankingToolStripMenuItem1.Tag = "448"
        Me.AccumulateNVDRRankingToolStripMenuItem1.Text = "Accumulate NVDR Ranking"
        '
        'NvdrRankingToolStripMenuItem
        '
        Me.NvdrRankingToolStripMenuItem.Name = "NvdrRankingToolStripMenuItem"
        Me.NvdrRankingToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.NvdrRankingToolStripMenuItem.Tag = "257"
        Me.NvdrRankingToolStripMenuItem.Text = "%NVDR Trade Value Ranking"
        '
        'TFEXToolStripMenuItem5
        '
        Me.TFEXToolStripMenuItem5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MostActiveFutureToolStripMenuItem, Me.MostActiveOptionToolStripMenuItem1, Me.MostActiveSingleStockToolStripMenuItem})
        Me.TFEXToolStripMenuItem5.Name = "TFEXToolStripMenuItem5"
        Me.TFEXToolStripMenuItem5.Size = New System.Drawing.Size(151, 22)
        Me.TFEXToolStripMenuItem5.Text = "TFEX"
        '
        'MostActiveFutureToolStripMenuItem
        '
        Me.MostActiveFutureToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem9, Me.ValueToolStripMenuItem8, Me.GainerToolStripMenuItem9, Me.LoserToolStripMenuItem9, Me.OpenInterestToolStripMenuItem2})
        Me.MostActiveFutureToolStripMenuItem.Name = "MostActiveFutureToolStripMenuItem"
        Me.MostActiveFutureToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.MostActiveFutureToolStripMenuItem.Text = "Most Active Future"
        '
        'VolumeToolStripMenuItem9
        '
        Me.VolumeToolStripMenuItem9.Name = "VolumeToolStripMenuItem9"
        Me.VolumeToolStripMenuItem9.Size = New System.Drawing.Size(145, 22)
        Me.VolumeToolStripMenuItem9.Tag = "257"
        Me.VolumeToolStripMenuItem9.Text = "Volume"
        '
        'ValueToolStripMenuItem8
        '
        Me.ValueToolStripMenuItem8.Name = "ValueToolStripMenuItem8"
        Me.ValueToolStripMenuItem8.Size = New System.Drawing.Size(145, 22)
        Me.ValueToolStripMenuItem8.Tag = "258"
        Me.ValueToolStripMenuItem8.Text = "Value"
        '
        'GainerToolStripMenuItem9
        '
        Me.GainerToolStripMenuItem9.Name = "GainerToolStripMenuItem9"
        Me.GainerToolStripMenuItem9.Size = New System.Drawing.Size(145, 22)
        Me.GainerToolStripMenuItem9.Tag = "259"
        Me.GainerToolStripMenuItem9.Text = "Gainer"
        '
        'LoserToolStripMenuItem9
        '
        Me.LoserToolStripMenuItem9.Name = "LoserToolStripMenuItem9"
        Me.LoserToolStripMenuItem9.Size = New System.Drawing.Size(145, 22)
        Me.LoserToolStripMenuItem9.Tag = "260"
        Me.LoserToolStripMenuItem9.Text = "Loser"
        '
        'OpenInterestToolStripMenuItem2
        '
        Me.OpenInterestToolStripMenuItem2.Name = "OpenInterestToolStripMenuItem2"
        Me.OpenInterestToolStripMenuItem2.Size = New System.Drawing.Size(145, 22)
        Me.OpenInterestToolStripMenuItem2.Tag = "261"
        Me.OpenInterestToolStripMenuItem2.Text = "Open Interest"
        '
        'MostActiveOptionToolStripMenuItem1
        '
        Me.MostActiveOptionToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem10, Me.ValueToolStripMenuItem9, Me.GainerToolStripMenuItem10, Me.LoserToolStripMenuItem10, Me.OpenInterestToolStripMenuItem3})
        Me.MostActiveOptionToolStripMenuItem1.Name = "MostActiveOptionToolStripMenuItem1"
        Me.MostActiveOptionToolStripMenuItem1.Size = New System.Drawing.Size(204, 22)
        Me.MostActiveOptionToolStripMenuItem1.Text = "Most Active Option"
        '
        'VolumeToolStripMenuItem10
        '
        Me.VolumeToolStripMenuItem10.Name = "VolumeToolStripMenuItem10"
        Me.VolumeToolStripMenuItem10.Size = New System.Drawing.Size(145, 22)
        Me.VolumeToolStripMenuItem10.Tag = "280"
        Me.VolumeToolStripMenuItem10.Text = "Volume"
        '
        'ValueToolStripMenuItem9
        '
        Me.ValueToolStripMenuItem9.Name = "ValueToolStripMenuItem9"
        Me.ValueToolStripMenuItem9.Size = New System.Drawing.Size(145, 22)
        Me.ValueToolStripMenuItem9.Tag = "281"
        Me.ValueToolStripMenuItem9.Text = "Value"
        '
        'GainerToolStripMenuItem10
        '
        Me.GainerToolStripMenuItem10.Name = "GainerToolStripMenuItem10"
        Me.GainerToolStripMenuItem10.Size = New System.Drawing.Size(145, 22)
        Me.GainerToolStripMenuItem10.Tag = "282"
        Me.GainerToolStripMenuItem10.Text = "Gainer"
        '
        'LoserToolStripMenuItem10
        '
        Me.LoserToolStripMenuItem10.Name = "LoserToolStripMenuItem10"
        Me.LoserToolStripMenuItem10.Size = New System.Drawing.Size(145, 22)
        Me.LoserToolStripMenuItem10.Tag = "283"
        Me.LoserToolStripMenuItem10.Text = "Loser"
        '
        'OpenInterestToolStripMenuItem3
        '
        Me.OpenInterestToolStripMenuItem3.Name = "OpenInterestToolStripMenuItem3"
        Me.OpenInterestToolStripMenuItem3.Size = New System.Drawing.Size(145, 22)
        Me.OpenInterestToolStripMenuItem3.Tag = "284"
        Me.OpenInterestToolStripMenuItem3.Text = "Open Interest"
        '
        'MostActiveSingleStockToolStripMenuItem
        '
        Me.MostActiveSingleStockToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem11, Me.ValueToolStripMenuItem10, Me.GainerToolStripMenuItem11, Me.LoserToolStripMenuItem11, Me.OpenInterestToolStripMenuItem4})
        Me.MostActiveSingleStockToolStripMenuItem.Name = "MostActiveSingleStockToolStripMenuItem"
        Me.MostActiveSingleStockToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.MostActiveSingleStockToolStripMenuItem.Text = "Most Active Single Stock"
        '
        'VolumeToolStripMenuItem11
        '
        Me.VolumeToolStripMenuItem11.Name = "VolumeToolStripMenuItem11"
        Me.VolumeToolStripMenuItem11.Size = New System.Drawing.Size(145, 22)
        Me.VolumeToolStripMenuItem11.Tag = "432"
        Me.VolumeToolStripMenuItem11.Text = "Volume"
        '
        'ValueToolStripMenuItem10
        '
        Me.ValueToolStripMenuItem10.Name = "ValueToolStripMenuItem10"
        Me.ValueToolStripMenuItem10.Size = New System.Drawing.Size(145, 22)
        Me.ValueToolStripMenuItem10.Tag = "433"
        Me.ValueToolStripMenuItem10.Text = "Value"
        '
        'GainerToolStripMenuItem11
        '
        Me.GainerToolStripMenuItem11.Name = "GainerToolStripMenuItem11"
        Me.GainerToolStripMenuItem11.Size = New System.Drawing.Size(145, 22)
        Me.GainerToolStripMenuItem11.Tag = "429"
        Me.GainerToolStripMenuItem11.Text = "Gainer"
        '
        'LoserToolStripMenuItem11
        '
        Me.LoserToolStripMenuItem11.Name = "LoserToolStripMenuItem11"
        Me.LoserToolStripMenuItem11.Size = New System.Drawing.Size(145, 22)
        Me.LoserToolStripMenuItem11.Tag = "430"
        Me.LoserToolStripMenuItem11.Text = "Loser"
        '
        'OpenInterestToolStripMenuItem4
        '
        Me.OpenInterestToolStripMenuItem4.Name = "OpenInterestToolStripMenuItem4"
        Me.OpenInterestToolStripMenuItem4.Size = New System.Drawing.Size(145, 22)
        Me.OpenInterestToolStripMenuItem4.Tag = "431"
        Me.OpenInterestToolStripMenuItem4.Text = "Open Interest"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(148, 6)
        '
        'SmartRankingToolStripMenuItem1
        '
        Me.SmartRankingToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SectorSmartRankingToolStripMenuItem, Me.IndustrySmartRankingToolStripMenuItem, Me.MAISmartRankingToolStripMenuItem1, Me.SET50SmartRankingToolStripMenuItem, Me.SET100SmartRankingToolStripMenuItem, Me.sSETSmartRankingToolStripMenuItem1, Me.SETWSSmartRankingToolStripMenuItem1, Me.SETCLMVSmartRankingToolStripMenuItem1, Me.SETHDSmartRankingToolStripMenuItem1, Me.SETTHSISmartRankingToolStripMenuItem1, Me.WarrantSmartRankingToolStripMenuItem1, Me.DerivativeSmartRankingWarrantCallToolStripMenuItem, Me.DerivativeSmartRankingWarrantPutToolStripMenuItem, Me.SET50FFSmartRankingToolStripMenuItem1, Me.SET100FFSmartRankingToolStripMenuItem1, Me.DRToolStripMenuItem1, Me.ETFToolStripMenuItem1})
        Me.SmartRankingToolStripMenuItem1.Name = "SmartRankingToolStripMenuItem1"
        Me.SmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(151, 22)
        Me.SmartRankingToolStripMenuItem1.Tag = "441"
        Me.SmartRankingToolStripMenuItem1.Text = "Smart Ranking"
        '
        'SectorSmartRankingToolStripMenuItem
        '
        Me.SectorSmartRankingToolStripMenuItem.Name = "SectorSmartRankingToolStripMenuItem"
        Me.SectorSmartRankingToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.SectorSmartRankingToolStripMenuItem.Text = "Sector"
        '
        'IndustrySmartRankingToolStripMenuItem
        '
        Me.IndustrySmartRankingToolStripMenuItem.Name = "IndustrySmartRankingToolStripMenuItem"
        Me.IndustrySmartRankingToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.IndustrySmartRankingToolStripMenuItem.Text = "Industry"
        '
        'MAISmartRankingToolStripMenuItem1
        '
        Me.MAISmartRankingToolStripMenuItem1.Name = "MAISmartRankingToolStripMenuItem1"
        Me.MAISmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.MAISmartRankingToolStripMenuItem1.Text = "mai"
        '
        'SET50SmartRankingToolStripMenuItem
        '
        Me.SET50SmartRankingToolStripMenuItem.Name = "SET50SmartRankingToolStripMenuItem"
        Me.SET50SmartRankingToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.SET50SmartRankingToolStripMenuItem.Text = "SET50"
        '
        'SET100SmartRankingToolStripMenuItem
        '
        Me.SET100SmartRankingToolStripMenuItem.Name = "SET100SmartRankingToolStripMenuItem"
        Me.SET100SmartRankingToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.SET100SmartRankingToolStripMenuItem.Text = "SET100"
        '
        'sSETSmartRankingToolStripMenuItem1
        '
        Me.sSETSmartRankingToolStripMenuItem1.Name = "sSETSmartRankingToolStripMenuItem1"
        Me.sSETSmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.sSETSmartRankingToolStripMenuItem1.Text = "sSET"
        '
        'SETWSSmartRankingToolStripMenuItem1
        '
        Me.SETWSSmartRankingToolStripMenuItem1.Name = "SETWSSmartRankingToolStripMenuItem1"
        Me.SETWSSmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.SETWSSmartRankingToolStripMenuItem1.Text = "SETWB"
        '
        'SETCLMVSmartRankingToolStripMenuItem1
        '
        Me.SETCLMVSmartRankingToolStripMenuItem1.Name = "SETCLMVSmartRankingToolStripMenuItem1"
        Me.SETCLMVSmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.SETCLMVSmartRankingToolStripMenuItem1.Text = "SETCLMV"
        '
        'SETHDSmartRankingToolStripMenuItem1
        '
        Me.SETHDSmartRankingToolStripMenuItem1.Name = "SETHDSmartRankingToolStripMenuItem1"
        Me.SETHDSmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.SETHDSmartRankingToolStripMenuItem1.Text = "SETHD"
        '
        'SETTHSISmartRankingToolStripMenuItem1
        '
        Me.SETTHSISmartRankingToolStripMenuItem1.Name = "SETTHSISmartRankingToolStripMenuItem1"
        Me.SETTHSISmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.SETTHSISmartRankingToolStripMenuItem1.Text = "SETTHSI"
        '
        'WarrantSmartRankingToolStripMenuItem1
        '
        Me.WarrantSmartRankingToolStripMenuItem1.Name = "WarrantSmartRankingToolStripMenuItem1"
        Me.WarrantSmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.WarrantSmartRankingToolStripMenuItem1.Text = "Warrant"
        '
        'DerivativeSmartRankingWarrantCallToolStripMenuItem
        '
        Me.DerivativeSmartRankingWarrantCallToolStripMenuItem.Name = "DerivativeSmartRankingWarrantCallToolStripMenuItem"
        Me.DerivativeSmartRankingWarrantCallToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.DerivativeSmartRankingWarrantCallToolStripMenuItem.Text = "DW Call"
        '
        'DerivativeSmartRankingWarrantPutToolStripMenuItem
        '
        Me.DerivativeSmartRankingWarrantPutToolStripMenuItem.Name = "DerivativeSmartRankingWarrantPutToolStripMenuItem"
        Me.DerivativeSmartRankingWarrantPutToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.DerivativeSmartRankingWarrantPutToolStripMenuItem.Text = "DW Put"
        '
        'SET50FFSmartRankingToolStripMenuItem1
        '
        Me.SET50FFSmartRankingToolStripMenuItem1.Name = "SET50FFSmartRankingToolStripMenuItem1"
        Me.SET50FFSmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.SET50FFSmartRankingToolStripMenuItem1.Text = "SET50FF"
        '
        'SET100FFSmartRankingToolStripMenuItem1
        '
        Me.SET100FFSmartRankingToolStripMenuItem1.Name = "SET100FFSmartRankingToolStripMenuItem1"
        Me.SET100FFSmartRankingToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.SET100FFSmartRankingToolStripMenuItem1.Text = "SET100FF"
        '
        'DRToolStripMenuItem1
        '
        Me.DRToolStripMenuItem1.Name = "DRToolStripMenuItem1"
        Me.DRToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.DRToolStripMenuItem1.Text = "DR"
        '
        'ETFToolStripMenuItem1
        '
        Me.ETFToolStripMenuItem1.Name = "ETFToolStripMenuItem1"
        Me.ETFToolStripMenuItem1.Size = New System.Drawing.Size(123, 22)
        Me.ETFToolStripMenuItem1.Text = "ETF"
        '
        'ScanMenu
        '
        Me.ScanMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScanBuySellTrendToolStripMenuItem, Me.ScanTopFundamentalToolStripMenuItem, Me.AdvanceTechnicalToolStripMenuItem, Me.TotalScanToolStripMenuItem})
        Me.ScanMenu.Enabled = False
        Me.ScanMenu.Image = CType(resources.GetObject("ScanMenu.Image"), System.Drawing.Image)
        Me.ScanMenu.Name = "ScanMenu"
        Me.ScanMenu.Size = New System.Drawing.Size(64, 24)
        Me.ScanMenu.Text = "&Scan"
        '
        'ScanBuySellTrendToolStripMenuItem
        '
        Me.ScanBuySellTrendToolStripMenuItem.Name = "ScanBuySellTrendToolStripMenuItem"
        Me.ScanBuySellTrendToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.ScanBuySellTrendToolStripMenuItem.Tag = "304"
        Me.ScanBuySellTrendToolStripMenuItem.Text = "Buy Sell Trend Scan"
        '
        'ScanTopFundamentalToolStripMenuItem
        '
        Me.ScanTopFundamentalToolStripMenuItem.Name = "ScanTopFundamentalToolStripMenuItem"
        Me.ScanTopFundamentalToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.ScanTopFundamentalToolStripMenuItem.Tag = "310"
        Me.ScanTopFundamentalToolStripMenuItem.Text = "Top Fundamental Scan"
        '
        'AdvanceTechnicalToolStripMenuItem
        '
        Me.AdvanceTechnicalToolStripMenuItem.Name = "AdvanceTechnicalToolStripMenuItem"
        Me.AdvanceTechnicalToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.AdvanceTechnicalToolStripMenuItem.Tag = "311"
        Me.AdvanceTechnicalToolStripMenuItem.Text = "Advance Technical Scan"
        '
        'TotalScanToolStripMenuItem
        '
        Me.TotalScanToolStripMenuItem.Image = CType(resources.GetObject("TotalScanToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TotalScanToolStripMenuItem.Name = "TotalScanToolStripMenuItem"
        Me.TotalScanToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.TotalScanToolStripMenuItem.Tag = "314"
        Me.TotalScanToolStripMenuItem.Text = "Total Scan"
        '
        'FundamentalMenu
        '
        Me.FundamentalMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem26, Me.Form246ToolStripMenuItem, Me.StockInfoMenuItem, Me.ShortFinanceialToolStripMenuItem, Me.ToolStripSeparator19, Me.FundamentalStatusToolStripMenuItem, Me.FundamentalRankingToolStripMenuItem, Me.ToolStripSeparator20, Me.ComparativeRelativeStrengthToolStripMenuItem, Me.ToolStripSeparator21, Me.AnalysisToolStripMenuItem3, Me.ToolStripSeparator63, Me.ThailandFincialHealthToolStripMenuItem})
        Me.FundamentalMenu.Enabled = False
        Me.FundamentalMenu.Image = CType(resources.GetObject("FundamentalMenu.Image"), System.Drawing.Image)
        Me.FundamentalMenu.Name = "FundamentalMenu"
        Me.FundamentalMenu.Size = New System.Drawing.Size(109, 24)
        Me.FundamentalMenu.Text = "&Fundamental"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(234, 22)
        Me.ToolStripMenuItem26.Tag = "232"
        Me.ToolStripMenuItem26.Text = "Fundamental"
        '
        'Form246ToolStripMenuItem
        '
        Me.Form246ToolStripMenuItem.Name = "Form246ToolStripMenuItem"
        Me.Form246ToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.Form246ToolStripMenuItem.Tag = "234"
        Me.Form246ToolStripMenuItem.Text = "Form 246"
        '
        'StockInfoMenuItem
        '
        Me.StockInfoMenuItem.Name = "StockInfoMenuItem"
        Me.StockInfoMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.StockInfoMenuItem.Tag = "235"
        Me.StockInfoMenuItem.Text = "Price && Fundamental"
        '
        'ShortFinanceialToolStripMenuItem
        '
        Me.ShortFinanceialToolStripMenuItem.Name = "ShortFinanceialToolStripMenuItem"
        Me.ShortFinanceialToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.ShortFinanceialToolStripMenuItem.Tag = "244"
        Me.ShortFinanceialToolStripMenuItem.Text = "Short Financial"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(231, 6)
        '
        'FundamentalStatusToolStripMenuItem
        '
        Me.FundamentalStatusToolStripMenuItem.Name = "FundamentalStatusToolStripMenuItem"
        Me.FundamentalStatusToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.FundamentalStatusToolStripMenuItem.Tag = "453"
        Me.FundamentalStatusToolStripMenuItem.Text = "Fundamental Status"
        '
        'FundamentalRankingToolStripMenuItem
        '
        Me.FundamentalRankingToolStripMenuItem.Name = "FundamentalRankingToolStripMenuItem"
        Me.FundamentalRankingToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.FundamentalRankingToolStripMenuItem.Tag = "454"
        Me.FundamentalRankingToolStripMenuItem.Text = "Fundamental Ranking"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(231, 6)
        '
        'ComparativeRelativeStrengthToolStripMenuItem
        '
        Me.ComparativeRelativeStrengthToolStripMenuItem.Name = "ComparativeRelativeStrengthToolStripMenuItem"
        Me.ComparativeRelativeStrengthToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.ComparativeRelativeStrengthToolStripMenuItem.Tag = "455"
        Me.ComparativeRelativeStrengthToolStripMenuItem.Text = "Comparative Relative Strength"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(231, 6)
        '
        'AnalysisToolStripMenuItem3
        '
        Me.AnalysisToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DividendAnalysisToolStripMenuItem, Me.NetProfitToolStripMenuItem, Me.RevenueAnalysisToolStripMenuItem, Me.PEPBVAVGAnalysisToolStripMenuItem, Me.NetProfitMarginAnalysisToolStripMenuItem, Me.FScoreGScoreAnalysisToolStripMenuItem, Me.PEPBVZoneAnalysisToolStripMenuItem})
        Me.AnalysisToolStripMenuItem3.Name = "AnalysisToolStripMenuItem3"
        Me.AnalysisToolStripMenuItem3.Size = New System.Drawing.Size(234, 22)
        Me.AnalysisToolStripMenuItem3.Text = "Analysis"
        '
        'DividendAnalysisToolStripMenuItem
        '
        Me.DividendAnalysisToolStripMenuItem.Name = "DividendAnalysisToolStripMenuItem"
        Me.DividendAnalysisToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.DividendAnalysisToolStripMenuItem.Tag = "243"
        Me.DividendAnalysisToolStripMenuItem.Text = "Dividend Analysis"
        '
        'NetProfitToolStripMenuItem
        '
        Me.NetProfitToolStripMenuItem.Name = "NetProfitToolStripMenuItem"
        Me.NetProfitToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.NetProfitToolStripMenuItem.Tag = "245"
        Me.NetProfitToolStripMenuItem.Text = "Net Profit Analysis"
        '
        'RevenueAnalysisToolStripMenuItem
        '
        Me.RevenueAnalysisToolStripMenuItem.Name = "RevenueAnalysisToolStripMenuItem"
        Me.RevenueAnalysisToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.RevenueAnalysisToolStripMenuItem.Tag = "445"
        Me.RevenueAnalysisToolStripMenuItem.Text = "Revenue Analysis"
        '
        'PEPBVAVGAnalysisToolStripMenuItem
        '
        Me.PEPBVAVGAnalysisToolStripMenuItem.Name = "PEPBVAVGAnalysisToolStripMenuItem"
        Me.PEPBVAVGAnalysisToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.PEPBVAVGAnalysisToolStripMenuItem.Tag = "443"
        Me.PEPBVAVGAnalysisToolStripMenuItem.Text = "P/E && P/BV Avg Analysis"
        '
        'NetProfitMarginAnalysisToolStripMenuItem
        '
        Me.NetProfitMarginAnalysisToolStripMenuItem.Name = "NetProfitMarginAnalysisToolStripMenuItem"
        Me.NetProfitMarginAnalysisToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.NetProfitMarginAnalysisToolStripMenuItem.Tag = "446"
        Me.NetProfitMarginAnalysisToolStripMenuItem.Text = "%Net Profit Margin Analysis"
        '
        'FScoreGScoreAnalysisToolStripMenuItem
        '
        Me.FScoreGScoreAnalysisToolStripMenuItem.Name = "FScoreGScoreAnalysisToolStripMenuItem"
        Me.FScoreGScoreAnalysisToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.FScoreGScoreAnalysisToolStripMenuItem.Tag = "458"
        Me.FScoreGScoreAnalysisToolStripMenuItem.Text = "F-Score G-Score Analysis"
        '
        'PEPBVZoneAnalysisToolStripMenuItem
        '
        Me.PEPBVZoneAnalysisToolStripMenuItem.Name = "PEPBVZoneAnalysisToolStripMenuItem"
        Me.PEPBVZoneAnalysisToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.PEPBVZoneAnalysisToolStripMenuItem.Tag = "462"
        Me.PEPBVZoneAnalysisToolStripMenuItem.Text = "P/E && P/BV Zone Analysis"
        '
        'ToolStripSeparator63
        '
        Me.ToolStripSeparator63.Name = "ToolStripSeparator63"
        Me.ToolStripSeparator63.Size = New System.Drawing.Size(231, 6)
        '
        'ThailandFincialHealthToolStripMenuItem
        '
        Me.ThailandFincialHealthToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DefensiveStrengthToolStripMenuItem, Me.ForeignInvestmentToolStripMenuItem, Me.CPIVsInterestRateToolStripMenuItem, Me.OffensiveStrengthToolStripMenuItem})
        Me.ThailandFincialHealthToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ThailandFincialHealthToolStripMenuItem.Name = "ThailandFincialHealthToolStripMenuItem"
        Me.ThailandFincialHealthToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.ThailandFincialHealthToolStripMenuItem.Text = "Financial Health of Thailand"
        '
        'DefensiveStrengthToolStripMenuItem
        '
        Me.DefensiveStrengthToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DefensiveStrengthToolStripMenuItem.Name = "DefensiveStrengthToolStripMenuItem"
        Me.DefensiveStrengthToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.DefensiveStrengthToolStripMenuItem.Tag = "1021"
        Me.DefensiveStrengthToolStripMenuItem.Text = "Defensive Strength"
        '
        'ForeignInvestmentToolStripMenuItem
        '
        Me.ForeignInvestmentToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ForeignInvestmentToolStripMenuItem.Name = "ForeignInvestmentToolStripMenuItem"
        Me.ForeignInvestmentToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ForeignInvestmentToolStripMenuItem.Tag = "1022"
        Me.ForeignInvestmentToolStripMenuItem.Text = "Foreign Investment"
        '
        'CPIVsInterestRateToolStripMenuItem
        '
        Me.CPIVsInterestRateToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CPIVsInterestRateToolStripMenuItem.Name = "CPIVsInterestRateToolStripMenuItem"
        Me.CPIVsInterestRateToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.CPIVsInterestRateToolStripMenuItem.Tag = "1023"
        Me.CPIVsInterestRateToolStripMenuItem.Text = "Interest Rate"
        '
        'OffensiveStrengthToolStripMenuItem
        '
        Me.OffensiveStrengthToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OffensiveStrengthToolStripMenuItem.Name = "OffensiveStrengthToolStripMenuItem"
        Me.OffensiveStrengthToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.OffensiveStrengthToolStripMenuItem.Tag = "1020"
        Me.OffensiveStrengthToolStripMenuItem.Text = "Offensive Strength"
        '
        'MenuefinTradeBar
        '
        Me.MenuefinTradeBar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BarTradeToolStripMenuItem, Me.AutoTradeToolStripMenuItem, Me.TradeLineOrderToolStripMenuItem, Me.TradeLineOrderLogToolStripMenuItem})
        Me.MenuefinTradeBar.Enabled = False
        Me.MenuefinTradeBar.Image = CType(resources.GetObject("MenuefinTradeBar.Image"), System.Drawing.Image)
        Me.MenuefinTradeBar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuefinTradeBar.Name = "MenuefinTradeBar"
        Me.MenuefinTradeBar.Size = New System.Drawing.Size(81, 24)
        Me.MenuefinTradeBar.Text = "&Bar Trade"
        '
        'BarTradeToolStripMenuItem
        '
        Me.BarTradeToolStripMenuItem.Name = "BarTradeToolStripMenuItem"
        Me.BarTradeToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.BarTradeToolStripMenuItem.Tag = "302"
        Me.BarTradeToolStripMenuItem.Text = "efin Bar Trade"
        '
        'AutoTradeToolStripMenuItem
        '
        Me.AutoTradeToolStripMenuItem.Name = "AutoTradeToolStripMenuItem"
        Me.AutoTradeToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.AutoTradeToolStripMenuItem.Tag = "440"
        Me.AutoTradeToolStripMenuItem.Text = "efin MelbeVio"
        '
        'TradeLineOrderToolStripMenuItem
        '
        Me.TradeLineOrderToolStripMenuItem.Name = "TradeLineOrderToolStripMenuItem"
        Me.TradeLineOrderToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.TradeLineOrderToolStripMenuItem.Tag = "1014"
        Me.TradeLineOrderToolStripMenuItem.Text = "Trade Line Order"
        '
        'TradeLineOrderLogToolStripMenuItem
        '
        Me.TradeLineOrderLogToolStripMenuItem.Name = "TradeLineOrderLogToolStripMenuItem"
        End Sub

    End Class
