Partial Class mdiPortal
    Inherits System.Windows.Forms.Form

    'REQUIRED by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPortal))
        Me.TradeLineOrderLogToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.TradeLineOrderLogToolStripMenuItem.Tag = "1014"
        Me.TradeLineOrderLogToolStripMenuItem.Text = "Trade Line Order Log"
        Me.PortfolioTradeMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.ToolStripMenuItem58})
        Me.PortfolioTradeMenu.Enabled = False
        Me.PortfolioTradeMenu.Image = CType(resources.GetObject("PortfolioTradeMenu.Image"), System.Drawing.Image)
        Me.PortfolioTradeMenu.Name = "PortfolioTradeMenu"
        Me.PortfolioTradeMenu.Size = New System.Drawing.Size(85, 24)
        Me.PortfolioTradeMenu.Text = "&Portfolio"
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(99, 22)
        Me.ToolStripMenuItem8.Tag = "231"
        Me.ToolStripMenuItem8.Text = "SET"
        Me.ToolStripMenuItem58.Name = "ToolStripMenuItem58"
        Me.ToolStripMenuItem58.Size = New System.Drawing.Size(99, 22)
        Me.ToolStripMenuItem58.Tag = "256"
        Me.ToolStripMenuItem58.Text = "TFEX"
        '
        'GraphMenuNew
        '
        Me.GraphMenuNew.Enabled = False
        Me.GraphMenuNew.Image = CType(resources.GetObject("GraphMenuNew.Image"), System.Drawing.Image)
        Me.GraphMenuNew.Name = "GraphMenuNew"
        Me.GraphMenuNew.Size = New System.Drawing.Size(71, 24)
        Me.GraphMenuNew.Tag = ""
        Me.GraphMenuNew.Text = "&Graph"
        '
        'NewsMediaMenu
        '
        Me.NewsMediaMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewsMenu, Me.ToolStripSeparator40, Me.ObviNexTVToolStripMenuItem})
        Me.NewsMediaMenu.Enabled = False
        Me.NewsMediaMenu.Image = CType(resources.GetObject("NewsMediaMenu.Image"), System.Drawing.Image)
        Me.NewsMediaMenu.Name = "NewsMediaMenu"
        Me.NewsMediaMenu.Size = New System.Drawing.Size(68, 24)
        Me.NewsMediaMenu.Text = "&News"
        '
        'NewsMenu
        '
        Me.NewsMenu.Name = "NewsMenu"
        Me.NewsMenu.Size = New System.Drawing.Size(173, 22)
        Me.NewsMenu.Tag = "266"
        Me.NewsMenu.Text = "obviNex News"
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        Me.ToolStripSeparator40.Size = New System.Drawing.Size(170, 6)
        '
        'ObviNexTVToolStripMenuItem
        '
        Me.ObviNexTVToolStripMenuItem.Name = "ObviNexTVToolStripMenuItem"
        Me.ObviNexTVToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ObviNexTVToolStripMenuItem.Tag = "456"
        Me.ObviNexTVToolStripMenuItem.Text = "obviNex TV"
        '
        'FundDataMenuItem
        '
        Me.FundDataMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FundGraphToolStripMenuItem, Me.ToolStripSeparator60, Me.ToolStripMenuItem3, Me.ToolStripSeparator61, Me.FundRankingToolStripMenuItem, Me.FundScreenerToolStripMenuItem, Me.FundInfoToolStripMenuItem})
        Me.FundDataMenuItem.Enabled = False
        Me.FundDataMenuItem.Image = CType(resources.GetObject("FundDataMenuItem.Image"), System.Drawing.Image)
        Me.FundDataMenuItem.Name = "FundDataMenuItem"
        Me.FundDataMenuItem.Size = New System.Drawing.Size(66, 24)
        Me.FundDataMenuItem.Text = "&Fund"
        '
        'FundGraphToolStripMenuItem
        '
        Me.FundGraphToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.FundGraphToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FundGraphToolStripMenuItem.Name = "FundGraphToolStripMenuItem"
        Me.FundGraphToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.FundGraphToolStripMenuItem.Tag = "267"
        Me.FundGraphToolStripMenuItem.Text = "Graph"
        '
        'ToolStripSeparator60
        '
        Me.ToolStripSeparator60.Name = "ToolStripSeparator60"
        Me.ToolStripSeparator60.Size = New System.Drawing.Size(146, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormalToolStripMenuItem3, Me.AdvanceToolStripMenuItem})
        Me.ToolStripMenuItem3.Image = My.Resources.Resources.Ellipse5
        Me.ToolStripMenuItem3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(149, 22)
        Me.ToolStripMenuItem3.Tag = ""
        Me.ToolStripMenuItem3.Text = "Price List"
        '
        'NormalToolStripMenuItem3
        '
        Me.NormalToolStripMenuItem3.Image = My.Resources.Resources.Ellipse5
        Me.NormalToolStripMenuItem3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NormalToolStripMenuItem3.Name = "NormalToolStripMenuItem3"
        Me.NormalToolStripMenuItem3.Size = New System.Drawing.Size(120, 22)
        Me.NormalToolStripMenuItem3.Tag = "1007"
        Me.NormalToolStripMenuItem3.Text = "Normal"
        '
        'AdvanceToolStripMenuItem
        '
        Me.AdvanceToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.AdvanceToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AdvanceToolStripMenuItem.Name = "AdvanceToolStripMenuItem"
        Me.AdvanceToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.AdvanceToolStripMenuItem.Tag = "1008"
        Me.AdvanceToolStripMenuItem.Text = "Advance"
        '
        'ToolStripSeparator61
        '
        Me.ToolStripSeparator61.Name = "ToolStripSeparator61"
        Me.ToolStripSeparator61.Size = New System.Drawing.Size(146, 6)
        '
        'FundRankingToolStripMenuItem
        '
        Me.FundRankingToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.FundRankingToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FundRankingToolStripMenuItem.Name = "FundRankingToolStripMenuItem"
        Me.FundRankingToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.FundRankingToolStripMenuItem.Tag = "1006"
        Me.FundRankingToolStripMenuItem.Text = "Fund Ranking"
        '
        'FundScreenerToolStripMenuItem
        '
        Me.FundScreenerToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.FundScreenerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FundScreenerToolStripMenuItem.Name = "FundScreenerToolStripMenuItem"
        Me.FundScreenerToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.FundScreenerToolStripMenuItem.Tag = "1009"
        Me.FundScreenerToolStripMenuItem.Text = "Fund Screener"
        '
        'FundInfoToolStripMenuItem
        '
        Me.FundInfoToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.FundInfoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FundInfoToolStripMenuItem.Name = "FundInfoToolStripMenuItem"
        Me.FundInfoToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.FundInfoToolStripMenuItem.Tag = "1033"
        Me.FundInfoToolStripMenuItem.Text = "Fund Info"
        '
        'ToolStripSeparator47
        '
        Me.ToolStripSeparator47.Name = "ToolStripSeparator47"
        Me.ToolStripSeparator47.Size = New System.Drawing.Size(6, 24)
        '
        'ViewMenu
        '
        Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LockToolStripMenuItem1, Me.ToolStripSeparator36})
        Me.ViewMenu.Enabled = False
        Me.ViewMenu.Name = "ViewMenu"
        Me.ViewMenu.Size = New System.Drawing.Size(68, 24)
        Me.ViewMenu.Text = "&Windows"
        '
        'LockToolStripMenuItem1
        '
        Me.LockToolStripMenuItem1.Image = CType(resources.GetObject("LockToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.LockToolStripMenuItem1.Name = "LockToolStripMenuItem1"
        Me.LockToolStripMenuItem1.Size = New System.Drawing.Size(99, 22)
        Me.LockToolStripMenuItem1.Text = "Lock"
        '
        'ToolStripSeparator36
        '
        Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
        Me.ToolStripSeparator36.Size = New System.Drawing.Size(96, 6)
        '
        'NormalScreenToolStripMenuItem
        '
        Me.NormalScreenToolStripMenuItem.Enabled = False
        Me.NormalScreenToolStripMenuItem.Image = My.Resources.Resources.Full_Screen
        Me.NormalScreenToolStripMenuItem.Name = "NormalScreenToolStripMenuItem"
        Me.NormalScreenToolStripMenuItem.Size = New System.Drawing.Size(96, 24)
        Me.NormalScreenToolStripMenuItem.Text = "Full Screen"
        '
        'FeedbackMenuItem
        '
        Me.FeedbackMenuItem.Enabled = False
        Me.FeedbackMenuItem.Image = CType(resources.GetObject("FeedbackMenuItem.Image"), System.Drawing.Image)
        Me.FeedbackMenuItem.Name = "FeedbackMenuItem"
        Me.FeedbackMenuItem.Size = New System.Drawing.Size(118, 24)
        Me.FeedbackMenuItem.Text = "Send Feedback"
        Me.FeedbackMenuItem.Visible = False
        '
        'BuyPackageItem
        '
        Me.BuyPackageItem.Enabled = False
        Me.BuyPackageItem.Name = "BuyPackageItem"
        Me.BuyPackageItem.Size = New System.Drawing.Size(86, 24)
        Me.BuyPackageItem.Text = "Buy Package"
        Me.BuyPackageItem.Visible = False
        '
        'DebugItem
        '
        Me.DebugItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QueueToolStripMenuItem, Me.DataInTimmingGraphToolStripMenuItem})
        Me.DebugItem.Name = "DebugItem"
        Me.DebugItem.Size = New System.Drawing.Size(54, 24)
        Me.DebugItem.Text = "Debug"
        Me.DebugItem.Visible = False
        '
        'QueueToolStripMenuItem
        '
        Me.QueueToolStripMenuItem.Name = "QueueToolStripMenuItem"
        Me.QueueToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.QueueToolStripMenuItem.Text = "Queue "
        '
        'DataInTimmingGraphToolStripMenuItem
        '
        Me.DataInTimmingGraphToolStripMenuItem.Name = "DataInTimmingGraphToolStripMenuItem"
        Me.DataInTimmingGraphToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.DataInTimmingGraphToolStripMenuItem.Text = "DataIn Timming Graph"
        '
        'ServicesMenuiTem
        '
        Me.ServicesMenuiTem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubScireToolStripMenuItem, Me.ToolStripSeparator44})
        Me.ServicesMenuiTem.Enabled = False
        Me.ServicesMenuiTem.Image = CType(resources.GetObject("ServicesMenuiTem.Image"), System.Drawing.Image)
        Me.ServicesMenuiTem.Name = "ServicesMenuiTem"
        Me.ServicesMenuiTem.Size = New System.Drawing.Size(81, 24)
        Me.ServicesMenuiTem.Text = "Services"
        Me.ServicesMenuiTem.Visible = False
        '
        'SubScireToolStripMenuItem
        '
        Me.SubScireToolStripMenuItem.Image = CType(resources.GetObject("SubScireToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SubScireToolStripMenuItem.Name = "SubScireToolStripMenuItem"
        Me.SubScireToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.SubScireToolStripMenuItem.Text = "SUBSCRIBE"
        '
        'ToolStripSeparator44
        '
        Me.ToolStripSeparator44.Name = "ToolStripSeparator44"
        Me.ToolStripSeparator44.Size = New System.Drawing.Size(129, 6)
        '
        'menunameset
        '
        Me.menunameset.BackColor = System.Drawing.Color.Black
        Me.menunameset.ForeColor = System.Drawing.Color.White
        Me.menunameset.Name = "menunameset"
        Me.menunameset.Size = New System.Drawing.Size(37, 24)
        Me.menunameset.Text = "SET"
        Me.menunameset.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.menunameset.Visible = False
        '
        'menulastset
        '
        Me.menulastset.BackColor = System.Drawing.Color.Black
        Me.menulastset.ForeColor = System.Drawing.Color.LawnGreen
        Me.menulastset.Name = "menulastset"
        Me.menulastset.Size = New System.Drawing.Size(24, 24)
        Me.menulastset.Tag = ""
        Me.menulastset.Text = "-"
        Me.menulastset.Visible = False
        '
        'menuchgset
        '
        Me.menuchgset.BackColor = System.Drawing.Color.Black
        Me.menuchgset.ForeColor = System.Drawing.Color.LawnGreen
        Me.menuchgset.Name = "menuchgset"
        Me.menuchgset.Size = New System.Drawing.Size(24, 24)
        Me.menuchgset.Text = "-"
        Me.menuchgset.Visible = False
        '
        'menuPOSET
        '
        Me.menuPOSET.BackColor = System.Drawing.Color.Black
        Me.menuPOSET.ForeColor = System.Drawing.Color.LawnGreen
        Me.menuPOSET.Name = "menuPOSET"
        Me.menuPOSET.Size = New System.Drawing.Size(24, 24)
        Me.menuPOSET.Text = "-"
        Me.menuPOSET.Visible = False
        '
        'menunametfex
        '
        Me.menunametfex.BackColor = System.Drawing.Color.Black
        Me.menunametfex.ForeColor = System.Drawing.Color.White
        Me.menunametfex.Name = "menunametfex"
        Me.menunametfex.Size = New System.Drawing.Size(69, 24)
        Me.menunametfex.Text = "TFEX-ALL"
        Me.menunametfex.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.menunametfex.Visible = False
        '
        'menuStatustfex
        '
        Me.menuStatustfex.BackColor = System.Drawing.Color.Black
        Me.menuStatustfex.ForeColor = System.Drawing.Color.LawnGreen
        Me.menuStatustfex.Name = "menuStatustfex"
        Me.menuStatustfex.Size = New System.Drawing.Size(24, 24)
        Me.menuStatustfex.Text = "-"
        Me.menuStatustfex.Visible = False
        '
        'menudealtfex
        '
        Me.menudealtfex.BackColor = System.Drawing.Color.Black
        Me.menudealtfex.ForeColor = System.Drawing.Color.LawnGreen
        Me.menudealtfex.Name = "menudealtfex"
        Me.menudealtfex.Size = New System.Drawing.Size(24, 24)
        Me.menudealtfex.Text = "-"
        Me.menudealtfex.Visible = False
        '
        'menuvoltfex
        '
        Me.menuvoltfex.BackColor = System.Drawing.Color.Black
        Me.menuvoltfex.ForeColor = System.Drawing.Color.LawnGreen
        Me.menuvoltfex.Name = "menuvoltfex"
        Me.menuvoltfex.Size = New System.Drawing.Size(24, 24)
        Me.menuvoltfex.Text = "-"
        Me.menuvoltfex.Visible = False
        '
        'ToolStripMenuTwitter
        '
        Me.ToolStripMenuTwitter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripMenuTwitter.Image = My.Resources.Resources.Twitter
        Me.ToolStripMenuTwitter.Name = "ToolStripMenuTwitter"
        Me.ToolStripMenuTwitter.Size = New System.Drawing.Size(32, 24)
        Me.ToolStripMenuTwitter.Visible = False
        '
        'ToolStripMenuFB
        '
        Me.ToolStripMenuFB.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripMenuFB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMenuFB.Image = My.Resources.Resources.Facebook_Logo
        Me.ToolStripMenuFB.Name = "ToolStripMenuFB"
        Me.ToolStripMenuFB.Size = New System.Drawing.Size(32, 24)
        Me.ToolStripMenuFB.Visible = False
        '
        'PanelRight
        '
        Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRight.Controls.Add(Me.ToolStripGraphRight)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelRight.Location = New System.Drawing.Point(1839, 100)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(24, 520)
        Me.PanelRight.TabIndex = 56
        Me.PanelRight.Visible = False
        '
        'NewBrowsermenu
        '
        Me.NewBrowsermenu.Name = "NewBrowsermenu"
        Me.NewBrowsermenu.Size = New System.Drawing.Size(159, 22)
        Me.NewBrowsermenu.Text = "New WebBrowser"
        '
        'TimerIpport
        '
        Me.TimerIpport.Interval = 10000
        '
        'SplitterNews
        '
        Me.SplitterNews.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitterNews.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitterNews.Location = New System.Drawing.Point(0, 620)
        Me.SplitterNews.Name = "SplitterNews"
        Me.SplitterNews.Size = New System.Drawing.Size(1863, 2)
        Me.SplitterNews.TabIndex = 58
        Me.SplitterNews.TabStop = False
        '
        'imglstPopup
        '
        Me.imglstPopup.ImageStream = CType(resources.GetObject("imglstPopup.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstPopup.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstPopup.Images.SetKeyName(0, "Doc.gif")
        Me.imglstPopup.Images.SetKeyName(1, "Rich Text Format_ico_5.ico")
        Me.imglstPopup.Images.SetKeyName(2, "1_ico_5.ico")
        '
        'ContextMenuBCSNewsBar
        '
        Me.ContextMenuBCSNewsBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuBCSNewsBar.Name = "ContextMenuNewsBar"
        Me.ContextMenuBCSNewsBar.Size = New System.Drawing.Size(61, 4)
        '
        'TimerDragDrop
        '
        Me.TimerDragDrop.Interval = 200
        '
        'LabelSymbol
        '
        Me.LabelSymbol.AutoSize = True
        Me.LabelSymbol.BackColor = System.Drawing.Color.Black
        Me.LabelSymbol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelSymbol.Location = New System.Drawing.Point(774, 277)
        Me.LabelSymbol.Name = "LabelSymbol"
        Me.LabelSymbol.Padding = New System.Windows.Forms.Padding(1)
        Me.LabelSymbol.Size = New System.Drawing.Size(90, 22)
        Me.LabelSymbol.TabIndex = 60
        Me.LabelSymbol.Text = "TextSymbol"
        Me.LabelSymbol.Visible = False
        '
        'TimerResizeQuickBar
        '
        Me.TimerResizeQuickBar.Interval = 10
        '
        'PanelLoading
        '
        Me.PanelLoading.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelLoading.Controls.Add(Me.PictureBox1)
        Me.PanelLoading.Controls.Add(Me.WebBrowser1)
        Me.PanelLoading.Location = New System.Drawing.Point(447, 215)
        Me.PanelLoading.Name = "PanelLoading"
        Me.PanelLoading.Size = New System.Drawing.Size(229, 151)
        Me.PanelLoading.TabIndex = 66
        Me.PanelLoading.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-1, -23)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(229, 174)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(227, 149)
        Me.WebBrowser1.TabIndex = 1
        '
        'ContextMenuMdl
        '
        Me.ContextMenuMdl.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuMdl.Name = "ContextMenuMdl"
        Me.ContextMenuMdl.Size = New System.Drawing.Size(61, 4)
        '
        'PanelMainIR
        '
        Me.PanelMainIR.BackColor = System.Drawing.Color.DarkBlue
        Me.PanelMainIR.Controls.Add(Me.PanelSubMainIR)
        Me.PanelMainIR.Location = New System.Drawing.Point(408, 114)
        Me.PanelMainIR.Name = "PanelMainIR"
        Me.PanelMainIR.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelMainIR.Size = New System.Drawing.Size(281, 68)
        Me.PanelMainIR.TabIndex = 0
        Me.PanelMainIR.Visible = False
        '
        'PanelSubMainIR
        '
        Me.PanelSubMainIR.BackColor = System.Drawing.Color.Black
        Me.PanelSubMainIR.CausesValidation = False
        Me.PanelSubMainIR.Controls.Add(Me.LabelIRInfo)
        Me.PanelSubMainIR.Controls.Add(Me.Label5)
        Me.PanelSubMainIR.Controls.Add(Me.Label3)
        Me.PanelSubMainIR.Controls.Add(Me.Label2)
        Me.PanelSubMainIR.Controls.Add(Me.lbIRPerChg)
        Me.PanelSubMainIR.Controls.Add(Me.lbIRSymbol)
        Me.PanelSubMainIR.Controls.Add(Me.lbIRChg)
        Me.PanelSubMainIR.Controls.Add(Me.lbIRLast)
        Me.PanelSubMainIR.Controls.Add(Me.PictureBox2)
        Me.PanelSubMainIR.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PanelSubMainIR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSubMainIR.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.PanelSubMainIR.Location = New System.Drawing.Point(1, 1)
        Me.PanelSubMainIR.Name = "PanelSubMainIR"
        Me.PanelSubMainIR.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelSubMainIR.Size = New System.Drawing.Size(279, 66)
        Me.PanelSubMainIR.TabIndex = 0
        '
        'LabelIRInfo
        '
        Me.LabelIRInfo.BackColor = System.Drawing.Color.DarkBlue
        Me.LabelIRInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelIRInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIRInfo.ForeColor = System.Drawing.Color.White
        Me.LabelIRInfo.Location = New System.Drawing.Point(59, 1)
        Me.LabelIRInfo.Name = "LabelIRInfo"
        Me.LabelIRInfo.Size = New System.Drawing.Size(219, 14)
        Me.LabelIRInfo.TabIndex = 10
        Me.LabelIRInfo.Text = "Invester Relations Info"
        Me.LabelIRInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Yellow
        Me.Label5.Location = New System.Drawing.Point(154, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 15)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "%Chg"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Yellow
        Me.Label3.Location = New System.Drawing.Point(67, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 15)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Chg"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Yellow
        Me.Label2.Location = New System.Drawing.Point(151, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Last"
        '
        'lbIRPerChg
        '
        Me.lbIRPerChg.AutoSize = True
        Me.lbIRPerChg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbIRPerChg.ForeColor = System.Drawing.Color.Yellow
        Me.lbIRPerChg.Location = New System.Drawing.Point(205, 42)
        Me.lbIRPerChg.Name = "lbIRPerChg"
        Me.lbIRPerChg.Size = New System.Drawing.Size(31, 15)
        Me.lbIRPerChg.TabIndex = 6
        Me.lbIRPerChg.Text = "0.00"
        '
        'lbIRSymbol
        '
        Me.lbIRSymbol.AutoSize = True
        Me.lbIRSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbIRSymbol.ForeColor = System.Drawing.Color.Yellow
        Me.lbIRSymbol.Location = New System.Drawing.Point(65, 20)
        Me.lbIRSymbol.Name = "lbIRSymbol"
        Me.lbIRSymbol.Size = New System.Drawing.Size(51, 16)
        Me.lbIRSymbol.TabIndex = 5
        Me.lbIRSymbol.Text = "ADAM"
        '
        'lbIRChg
        '
        Me.lbIRChg.AutoSize = True
        Me.lbIRChg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbIRChg.ForeColor = System.Drawing.Color.Yellow
        Me.lbIRChg.Location = New System.Drawing.Point(107, 42)
        Me.lbIRChg.Name = "lbIRChg"
        Me.lbIRChg.Size = New System.Drawing.Size(31, 15)
        Me.lbIRChg.TabIndex = 4
        Me.lbIRChg.Text = "0.00"
        '
        'lbIRLast
        '
        Me.lbIRLast.AutoSize = True
        Me.lbIRLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbIRLast.ForeColor = System.Drawing.Color.Yellow
        Me.lbIRLast.Location = New System.Drawing.Point(204, 21)
        Me.lbIRLast.Name = "lbIRLast"
        Me.lbIRLast.Size = New System.Drawing.Size(31, 15)
        Me.lbIRLast.TabIndex = 2
        Me.lbIRLast.Text = "0.00"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = CType(resources.GetObject("PictureBox2.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox2.Location = New System.Drawing.Point(1, 1)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(58, 64)
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'ttDescription
        '
        Me.ttDescription.Active = False
        Me.ttDescription.AutomaticDelay = 1000
        Me.ttDescription.AutoPopDelay = 10000
        Me.ttDescription.BackColor = System.Drawing.Color.White
        Me.ttDescription.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ttDescription.InitialDelay = 500
        Me.ttDescription.ReshowDelay = 200
        Me.ttDescription.ShowAlways = True
        Me.ttDescription.StripAmpersands = True
        Me.ttDescription.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ttDescription.ToolTipTitle = "Info guide"
        '
        'TmTimer
        '
        Me.TmTimer.Interval = 30000
        '
        'MenuBarPanel
        '
        Me.MenuBarPanel.BackColor = System.Drawing.Color.DimGray
        Me.MenuBarPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MenuBarPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MenuBarPanel.Controls.Add(Me.Button6)
        Me.MenuBarPanel.Controls.Add(Me.Button5)
        Me.MenuBarPanel.Controls.Add(Me.Button4)
        Me.MenuBarPanel.Controls.Add(Me.Button3)
        Me.MenuBarPanel.Controls.Add(Me.Button2)
        Me.MenuBarPanel.Controls.Add(Me.TextBox2)
        Me.MenuBarPanel.Controls.Add(Me.Button1)
        Me.MenuBarPanel.Controls.Add(Me.TextBox1)
        Me.MenuBarPanel.Controls.Add(Me.Panel4)
        Me.MenuBarPanel.Controls.Add(Me.IndexBoardTFEX)
        Me.MenuBarPanel.Controls.Add(Me.Panel3)
        Me.MenuBarPanel.Controls.Add(Me.IndexBoardSET)
        Me.MenuBarPanel.Controls.Add(Me.oWebBrowserLogoNew)
        Me.MenuBarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MenuBarPanel.Location = New System.Drawing.Point(0, 26)
        Me.MenuBarPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MenuBarPanel.Name = "MenuBarPanel"
        Me.MenuBarPanel.Size = New System.Drawing.Size(1578, 50)
        Me.MenuBarPanel.TabIndex = 7
        Me.MenuBarPanel.Visible = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(1178, 0)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 23)
        Me.Button6.TabIndex = 53
        Me.Button6.Text = "Button6"
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button6.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(1231, 25)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(138, 20)
        Me.Button5.TabIndex = 51
        Me.Button5.Text = "Stock Analysis"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(1250, 0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 50
        Me.Button4.Text = "Login"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(1122, 23)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(103, 23)
        Me.Button3.TabIndex = 49
        Me.Button3.Text = "Test"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1045, 23)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 48
        Me.Button2.Text = "Connect"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(855, 25)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(188, 20)
        Me.TextBox2.TabIndex = 47
        Me.TextBox2.Text = "www.portal.example"
        Me.TextBox2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(1097, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 45
        Me.Button1.Text = "Data In"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(855, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(240, 20)
        Me.TextBox1.TabIndex = 44
        Me.TextBox1.Text = "3S,S50H25;{0};{1};{2};{3};{4};1;158960;214397;34410083027.292;-21.8;S;85717;12354" & _
    "6;13757130220;19825427840;802.4852;200;532567;816.6;1061.5;571.7"
        Me.TextBox1.Visible = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(848, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(5, 48)
        Me.Panel4.TabIndex = 43
        '
        'IndexBoardTFEX
        '
        Me.IndexBoardTFEX.Authorize = False
        Me.IndexBoardTFEX.BackColor = System.Drawing.Color.Black
        Me.IndexBoardTFEX.BoardType = TorneRel.Windows.Forms.IndexBoard.DisplayType.Three
        Me.IndexBoardTFEX.ContextMenuStrip = Me.CMIndexBoardTFEX
        Me.IndexBoardTFEX.DateTimeColor = System.Drawing.Color.Empty
        Me.IndexBoardTFEX.Dock = System.Windows.Forms.DockStyle.Left
        Me.IndexBoardTFEX.DownColor = System.Drawing.Color.Empty
        Me.IndexBoardTFEX.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.IndexBoardTFEX.FontName = "TAHOMA"
        Me.IndexBoardTFEX.FontSize = 8.0!
        Me.IndexBoardTFEX.Interval = 10000
        Me.IndexBoardTFEX.KeyAuth = ""
        Me.IndexBoardTFEX.Location = New System.Drawing.Point(488, 0)
        Me.IndexBoardTFEX.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.IndexBoardTFEX.Name = "IndexBoardTFEX"
        Me.IndexBoardTFEX.NoChgColor = System.Drawing.Color.Empty
        Me.IndexBoardTFEX.NormalColor = System.Drawing.Color.Empty
        Me.IndexBoardTFEX.PointColor = System.Drawing.Color.Black
        Me.IndexBoardTFEX.SetIProxy = Nothing
        Me.IndexBoardTFEX.SetMyHttpVersion = Nothing
        Me.IndexBoardTFEX.SetMyKeepAlive = False
        Me.IndexBoardTFEX.SetMySoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Default
        Me.IndexBoardTFEX.SetMyTimeOut = 0
        Me.IndexBoardTFEX.Size = New System.Drawing.Size(360, 48)
        Me.IndexBoardTFEX.Status = "No data."
        Me.IndexBoardTFEX.TabIndex = 0
        Me.IndexBoardTFEX.TfexToolStripItemCollection = Nothing
        Me.IndexBoardTFEX.UpColor = System.Drawing.Color.Empty
        Me.IndexBoardTFEX.Url = ""
        Me.IndexBoardTFEX.ValueColor = System.Drawing.Color.Empty
        Me.IndexBoardTFEX.VolumeColor = System.Drawing.Color.Empty
        '
        'CMIndexBoardTFEX
        '
        Me.CMIndexBoardTFEX.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CMIndexBoardTFEX.Name = "CMIndexBoardSET"
        Me.CMIndexBoardTFEX.Size = New System.Drawing.Size(61, 4)
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(485, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(3, 48)
        Me.Panel3.TabIndex = 46
        '
        'IndexBoardSET
        '
        Me.IndexBoardSET.Authorize = False
        Me.IndexBoardSET.BackColor = System.Drawing.Color.Black
        Me.IndexBoardSET.BoardType = TorneRel.Windows.Forms.IndexBoard.DisplayType.Three
        Me.IndexBoardSET.ContextMenuStrip = Me.CMIndexBoardSET
        Me.IndexBoardSET.DateTimeColor = System.Drawing.Color.Empty
        Me.IndexBoardSET.Dock = System.Windows.Forms.DockStyle.Left
        Me.IndexBoardSET.DownColor = System.Drawing.Color.Empty
        Me.IndexBoardSET.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.IndexBoardSET.FontName = "TAHOMA"
        Me.IndexBoardSET.FontSize = 8.0!
        Me.IndexBoardSET.Interval = 10000
        Me.IndexBoardSET.KeyAuth = ""
        Me.IndexBoardSET.Location = New System.Drawing.Point(125, 0)
        Me.IndexBoardSET.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.IndexBoardSET.Name = "IndexBoardSET"
        Me.IndexBoardSET.NoChgColor = System.Drawing.Color.Empty
        Me.IndexBoardSET.NormalColor = System.Drawing.Color.Empty
        Me.IndexBoardSET.PointColor = System.Drawing.Color.Black
        Me.IndexBoardSET.SetIProxy = Nothing
        Me.IndexBoardSET.SetMyHttpVersion = Nothing
        Me.IndexBoardSET.SetMyKeepAlive = False
        Me.IndexBoardSET.SetMySoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Default
        Me.IndexBoardSET.SetMyTimeOut = 0
        Me.IndexBoardSET.Size = New System.Drawing.Size(360, 48)
        Me.IndexBoardSET.Status = "No data."
        Me.IndexBoardSET.TabIndex = 1
        Me.IndexBoardSET.TfexToolStripItemCollection = Nothing
        Me.IndexBoardSET.UpColor = System.Drawing.Color.Empty
        Me.IndexBoardSET.Url = ""
        Me.IndexBoardSET.ValueColor = System.Drawing.Color.Empty
        Me.IndexBoardSET.VolumeColor = System.Drawing.Color.Empty
        '
        'CMIndexBoardSET
        '
        Me.CMIndexBoardSET.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CMIndexBoardSET.Name = "CMIndexBoardSET"
        Me.CMIndexBoardSET.Size = New System.Drawing.Size(61, 4)
        '
        'oWebBrowserLogoNew
        '
        Me.oWebBrowserLogoNew.AllowDrop = False
        Me.oWebBrowserLogoNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.oWebBrowserLogoNew.Location = New System.Drawing.Point(0, 0)
        Me.oWebBrowserLogoNew.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.oWebBrowserLogoNew.MinimumSize = New System.Drawing.Size(20, 20)
        Me.oWebBrowserLogoNew.Name = "oWebBrowserLogoNew"
        Me.oWebBrowserLogoNew.Size = New System.Drawing.Size(125, 48)
        Me.oWebBrowserLogoNew.TabIndex = 40
        '
        'pnlWebBrowserMain2
        '
        Me.pnlWebBrowserMain2.BackColor = System.Drawing.Color.Blue
        Me.pnlWebBrowserMain2.Location = New System.Drawing.Point(574, 381)
        Me.pnlWebBrowserMain2.Name = "pnlWebBrowserMain2"
        Me.pnlWebBrowserMain2.Size = New System.Drawing.Size(350, 126)
        Me.pnlWebBrowserMain2.TabIndex = 54
        '
        'pnlWebBrowserStampSession
        '
        Me.pnlWebBrowserStampSession.BackColor = System.Drawing.Color.Fuchsia
        Me.pnlWebBrowserStampSession.Location = New System.Drawing.Point(927, 381)
        Me.pnlWebBrowserStampSession.Name = "pnlWebBrowserStampSession"
        Me.pnlWebBrowserStampSession.Size = New System.Drawing.Size(350, 126)
        Me.pnlWebBrowserStampSession.TabIndex = 52
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(385, 383)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(474, 44)
        Me.Panel5.TabIndex = 45
        '
        'PanelTopMenu
        '
        Me.PanelTopMenu.AutoSize = True
        Me.PanelTopMenu.Controls.Add(Me.MenuBarPanel)
        Me.PanelTopMenu.Controls.Add(Me.MenuBar)
        Me.PanelTopMenu.Controls.Add(Me.SplitterBanner)
        Me.PanelTopMenu.Controls.Add(Me.PanelBannerBrowser)
        Me.PanelTopMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.PanelTopMenu.Name = "PanelTopMenu"
        Me.PanelTopMenu.Size = New System.Drawing.Size(1863, 76)
        Me.PanelTopMenu.TabIndex = 69
        '
        'SplitterBanner
        '
        Me.SplitterBanner.BackColor = System.Drawing.SystemColors.Control
        Me.SplitterBanner.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitterBanner.Dock = System.Windows.Forms.DockStyle.Right
        Me.SplitterBanner.Location = New System.Drawing.Point(1578, 0)
        Me.SplitterBanner.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.SplitterBanner.Name = "SplitterBanner"
        Me.SplitterBanner.Size = New System.Drawing.Size(3, 76)
        Me.SplitterBanner.TabIndex = 45
        Me.SplitterBanner.TabStop = False
        Me.SplitterBanner.Visible = False
        '
        'PanelBannerBrowser
        '
        Me.PanelBannerBrowser.BackColor = System.Drawing.Color.White
        Me.PanelBannerBrowser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBannerBrowser.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelBannerBrowser.Location = New System.Drawing.Point(1581, 0)
        Me.PanelBannerBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelBannerBrowser.Name = "PanelBannerBrowser"
        Me.PanelBannerBrowser.Size = New System.Drawing.Size(282, 76)
        Me.PanelBannerBrowser.TabIndex = 46
        Me.PanelBannerBrowser.Visible = False
        '
        'TimerIR2
        '
        Me.TimerIR2.Interval = 1000
        '
        'TimerFlashRealtime
        '
        Me.TimerFlashRealtime.Enabled = True
        Me.TimerFlashRealtime.Interval = 200
        '
        'CMIndexBoardMainSET
        '
        Me.CMIndexBoardMainSET.BackColor = System.Drawing.Color.Green
        Me.CMIndexBoardMainSET.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CMIndexBoardMainSET.Name = "CMIndexBoardMainSET"
        Me.CMIndexBoardMainSET.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CMIndexBoardMainSET.Size = New System.Drawing.Size(61, 4)
        '
        'CMIndexBoardMainTFEX
        '
        Me.CMIndexBoardMainTFEX.BackColor = System.Drawing.Color.Green
        Me.CMIndexBoardMainTFEX.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CMIndexBoardMainTFEX.Name = "CMIndexBoardMainSET"
        Me.CMIndexBoardMainTFEX.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CMIndexBoardMainTFEX.Size = New System.Drawing.Size(61, 4)
        '
        'Contextdefaultview
        '
        Me.Contextdefaultview.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Contextdefaultview.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RecordViewToolStripMenuItem, Me.DefaultViewToolStripMenuItem})
        Me.Contextdefaultview.Name = "Contextdefaultview"
        Me.Contextdefaultview.Size = New System.Drawing.Size(153, 56)
        '
        'RecordViewToolStripMenuItem
        '
        Me.RecordViewToolStripMenuItem.Image = CType(resources.GetObject("RecordViewToolStripMenuItem.Image"), System.Drawing.Image)
    End Sub
End Class
