Partial Class mdiPortal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPortal))
        Me.ToolStripButtonFuture.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonFuture.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonFuture.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripButtonFuture.Image = CType(resources.GetObject("ToolStripButtonFuture.Image"), System.Drawing.Image)
        Me.ToolStripButtonFuture.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFuture.Name = "ToolStripButtonFuture"
        Me.ToolStripButtonFuture.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonOption
        '
        Me.ToolStripButtonOption.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonOption.Enabled = False
        Me.ToolStripButtonOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripButtonOption.Image = CType(resources.GetObject("ToolStripButtonOption.Image"), System.Drawing.Image)
        Me.ToolStripButtonOption.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOption.Name = "ToolStripButtonOption"
        Me.ToolStripButtonOption.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonSingleStk
        '
        Me.ToolStripButtonSingleStk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonSingleStk.Enabled = False
        Me.ToolStripButtonSingleStk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripButtonSingleStk.Image = CType(resources.GetObject("ToolStripButtonSingleStk.Image"), System.Drawing.Image)
        Me.ToolStripButtonSingleStk.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSingleStk.Name = "ToolStripButtonSingleStk"
        Me.ToolStripButtonSingleStk.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripButtonSingleStk.Text = "ToolStripButton3"
        '
        'ToolStripSeparator48
        '
        Me.ToolStripSeparator48.Name = "ToolStripSeparator48"
        Me.ToolStripSeparator48.Size = New System.Drawing.Size(6, 25)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(47, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 26)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Custom Tab Control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in custom mode"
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
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(47, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 26)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Custom Tab Control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in custom mode"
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
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(47, 43)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 26)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Custom Tab Control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in custom mode"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(47, 43)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 26)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Custom Tab Control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in custom mode"
        '
        'TimerProgessbar
        '
        Me.TimerProgessbar.Interval = 1
        '
        'MenuBar
        '
        Me.MenuBar.BackColor = System.Drawing.SystemColors.Control
        Me.MenuBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ButtonShowStatus, Me.tsIR, Me.FileMenu, Me.ToolStripExcel, Me.MarketMenu, Me.PriceMenu, Me.RankingMenu, Me.ScanMenu, Me.FundamentalMenu, Me.MenuefinTradeBar, Me.PortfolioTradeMenu, Me.GraphMenuNew, Me.NewsMediaMenu, Me.FundDataMenuItem, Me.ToolStripSeparator47, Me.ViewMenu, Me.NormalScreenToolStripMenuItem, Me.FeedbackMenuItem, Me.BuyPackageItem, Me.DebugItem, Me.ServicesMenuiTem, Me.menunameset, Me.menulastset, Me.menuchgset, Me.menuPOSET, Me.menunametfex, Me.menuStatustfex, Me.menudealtfex, Me.menuvoltfex, Me.ToolStripMenuTwitter, Me.ToolStripMenuFB})
        Me.MenuBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuBar.Location = New System.Drawing.Point(0, 0)
        Me.MenuBar.Name = "MenuBar"
        Me.MenuBar.Padding = New System.Windows.Forms.Padding(6, 1, 0, 1)
        Me.MenuBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuBar.Size = New System.Drawing.Size(1578, 26)
        Me.MenuBar.TabIndex = 5
        Me.MenuBar.Text = "MenuStrip"
        '
        'ButtonShowStatus
        '
        Me.ButtonShowStatus.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonShowStatus.BackColor = System.Drawing.Color.Black
        Me.ButtonShowStatus.DoubleClickEnabled = True
        Me.ButtonShowStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ButtonShowStatus.ForeColor = System.Drawing.Color.Red
        Me.ButtonShowStatus.Name = "ButtonShowStatus"
        Me.ButtonShowStatus.Size = New System.Drawing.Size(63, 24)
        Me.ButtonShowStatus.Text = "OFFLINE"
        '
        'tsIR
        '
        Me.tsIR.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsIR.BackColor = System.Drawing.Color.White
        Me.tsIR.DoubleClickEnabled = True
        Me.tsIR.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsIR.ForeColor = System.Drawing.Color.Yellow
        Me.tsIR.Image = CType(resources.GetObject("tsIR.Image"), System.Drawing.Image)
        Me.tsIR.ImageTransparentColor = System.Drawing.Color.White
        Me.tsIR.Name = "tsIR"
        Me.tsIR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tsIR.Size = New System.Drawing.Size(44, 24)
        Me.tsIR.Text = "-"
        Me.tsIR.ToolTipText = "Double Click For Show IRPLUS"
        Me.tsIR.Visible = False
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TemplateToolStripMenuItem, Me.ImportToolStripMenuItem, Me.ImportChartToolStripMenuItem, Me.ExportToolStripMenuItem, Me.ToolStripSeparator1, Me.WorkOfflineToolStripMenuItem, Me.ToolStripSeparator2, Me.CloseAllToolStripMenuItem1, Me.HotToolStripMenuItem, Me.ToolStripSeparator3, Me.SettingToolStripMenuItem, Me.ToolStripSeparator62, Me.SendFeedbackToolStripMenuItem, Me.SmartBrownserToolStripMenuItem, Me.SmartRTD, Me.ToolStripSeparator5, Me.ExitToolStripMenuItem})
        Me.FileMenu.Enabled = False
        Me.FileMenu.Image = CType(resources.GetObject("FileMenu.Image"), System.Drawing.Image)
        Me.FileMenu.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(57, 24)
        Me.FileMenu.Text = "&File"
        '
        'TemplateToolStripMenuItem
        '
        Me.TemplateToolStripMenuItem.Image = CType(resources.GetObject("TemplateToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TemplateToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.TemplateToolStripMenuItem.Name = "TemplateToolStripMenuItem"
        Me.TemplateToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.TemplateToolStripMenuItem.Text = "&Template..."
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Enabled = False
        Me.ImportToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.ImportToolStripMenuItem.Tag = "4"
        Me.ImportToolStripMenuItem.Text = "&Import Template..."
        '
        'ImportChartToolStripMenuItem
        '
        Me.ImportChartToolStripMenuItem.Enabled = False
        Me.ImportChartToolStripMenuItem.Name = "ImportChartToolStripMenuItem"
        Me.ImportChartToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.ImportChartToolStripMenuItem.Tag = "4"
        Me.ImportChartToolStripMenuItem.Text = "Import Chart..."
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Enabled = False
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.ExportToolStripMenuItem.Tag = "5"
        Me.ExportToolStripMenuItem.Text = "&Export Template..."
        Me.ExportToolStripMenuItem.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(171, 6)
        '
        'WorkOfflineToolStripMenuItem
        '
        Me.WorkOfflineToolStripMenuItem.CheckOnClick = True
        Me.WorkOfflineToolStripMenuItem.Name = "WorkOfflineToolStripMenuItem"
        Me.WorkOfflineToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.WorkOfflineToolStripMenuItem.Text = "Work Offline"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(171, 6)
        '
        'CloseAllToolStripMenuItem1
        '
        Me.CloseAllToolStripMenuItem1.Name = "CloseAllToolStripMenuItem1"
        Me.CloseAllToolStripMenuItem1.Size = New System.Drawing.Size(174, 26)
        Me.CloseAllToolStripMenuItem1.Text = "Clear Screen"
        '
        'HotToolStripMenuItem
        '
        Me.HotToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewMenu_HotKeyList, Me.ViewMenu_AlertPopup, Me.SmartAlertToolStripMenuItem, Me.SymbolToolStripMenuItem, Me.TerToolStripMenuLog, Me.UpdateDescriptionToolStripMenuItem, Me.DisclaimerToolStripMenuItem, Me.TermsAndConditionToolStripMenuItem, Me.ToolStripSeparator6, Me.ScreenToolStripMenuItem, Me.FullScreenToolStripMenuItem})
        Me.HotToolStripMenuItem.Name = "HotToolStripMenuItem"
        Me.HotToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.HotToolStripMenuItem.Text = "View"
        '
        'ViewMenu_HotKeyList
        '
        Me.ViewMenu_HotKeyList.Name = "ViewMenu_HotKeyList"
        Me.ViewMenu_HotKeyList.Size = New System.Drawing.Size(328, 26)
        Me.ViewMenu_HotKeyList.Text = "Hotkeys List"
        '
        'ViewMenu_AlertPopup
        '
        Me.ViewMenu_AlertPopup.Image = CType(resources.GetObject("ViewMenu_AlertPopup.Image"), System.Drawing.Image)
        Me.ViewMenu_AlertPopup.Name = "ViewMenu_AlertPopup"
        Me.ViewMenu_AlertPopup.Size = New System.Drawing.Size(328, 26)
        Me.ViewMenu_AlertPopup.Text = "Alert Popup"
        '
        'SmartAlertToolStripMenuItem
        '
        Me.SmartAlertToolStripMenuItem.Enabled = False
        Me.SmartAlertToolStripMenuItem.Name = "SmartAlertToolStripMenuItem"
        Me.SmartAlertToolStripMenuItem.Size = New System.Drawing.Size(328, 26)
        Me.SmartAlertToolStripMenuItem.Text = "Smart Alert"
        Me.SmartAlertToolStripMenuItem.Visible = False
        '
        'SymbolToolStripMenuItem
        '
        Me.SymbolToolStripMenuItem.Name = "SymbolToolStripMenuItem"
        Me.SymbolToolStripMenuItem.Size = New System.Drawing.Size(328, 26)
        Me.SymbolToolStripMenuItem.Text = "Symbol"
        '
        'TerToolStripMenuLog
        '
        Me.TerToolStripMenuLog.Image = CType(resources.GetObject("TerToolStripMenuLog.Image"), System.Drawing.Image)
        Me.TerToolStripMenuLog.Name = "TerToolStripMenuLog"
        Me.TerToolStripMenuLog.Size = New System.Drawing.Size(328, 26)
        Me.TerToolStripMenuLog.Text = "Error List"
        '
        'UpdateDescriptionToolStripMenuItem
        '
        Me.UpdateDescriptionToolStripMenuItem.Name = "UpdateDescriptionToolStripMenuItem"
        Me.UpdateDescriptionToolStripMenuItem.Size = New System.Drawing.Size(328, 26)
        Me.UpdateDescriptionToolStripMenuItem.Text = "What's New"
        '
        'TermsAndConditionToolStripMenuItem
        '
        Me.TermsAndConditionToolStripMenuItem.Name = "TermsAndConditionToolStripMenuItem"
        Me.TermsAndConditionToolStripMenuItem.Size = New System.Drawing.Size(328, 26)
        Me.TermsAndConditionToolStripMenuItem.Text = "Terms and Conditions (Graph: Trade Line Order)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(325, 6)
        '
        'ScreenToolStripMenuItem
        '
        Me.ScreenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BannerBarToolStripMenuItem, Me.QuickBarToolStripMenuItem, Me.NewsBarToolStripMenuItem, Me.StatusBarToolStripMenuItem})
        Me.ScreenToolStripMenuItem.Name = "ScreenToolStripMenuItem"
        Me.ScreenToolStripMenuItem.Size = New System.Drawing.Size(328, 26)
        Me.ScreenToolStripMenuItem.Text = "Smart Bar"
        '
        'BannerBarToolStripMenuItem
        '
        Me.BannerBarToolStripMenuItem.Name = "BannerBarToolStripMenuItem"
        Me.BannerBarToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.BannerBarToolStripMenuItem.Text = "Index Bar"
        '
        'QuickBarToolStripMenuItem
        '
        Me.QuickBarToolStripMenuItem.Name = "QuickBarToolStripMenuItem"
        Me.QuickBarToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.QuickBarToolStripMenuItem.Text = "Quick Bar"
        '
        'NewsBarToolStripMenuItem
        '
        Me.NewsBarToolStripMenuItem.Name = "NewsBarToolStripMenuItem"
        Me.NewsBarToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.NewsBarToolStripMenuItem.Text = "Bar Trade"
        '
        'StatusBarToolStripMenuItem
        '
        Me.StatusBarToolStripMenuItem.Name = "StatusBarToolStripMenuItem"
        Me.StatusBarToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.StatusBarToolStripMenuItem.Text = "Task Bar"
        '
        'FullScreenToolStripMenuItem
        '
        Me.FullScreenToolStripMenuItem.Image = CType(resources.GetObject("FullScreenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FullScreenToolStripMenuItem.Name = "FullScreenToolStripMenuItem"
        Me.FullScreenToolStripMenuItem.Size = New System.Drawing.Size(328, 26)
        Me.FullScreenToolStripMenuItem.Text = "Full Screen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(171, 6)
        '
        'SettingToolStripMenuItem
        '
        Me.SettingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsSettingsMenu, Me.ToolStripSeparator9, Me.AlertSettingsMenu, Me.HotKeySettingsMenu})
        Me.SettingToolStripMenuItem.Name = "SettingToolStripMenuItem"
        Me.SettingToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.SettingToolStripMenuItem.Text = "Settings"
        '
        'OptionsSettingsMenu
        '
        Me.OptionsSettingsMenu.Image = CType(resources.GetObject("OptionsSettingsMenu.Image"), System.Drawing.Image)
        Me.OptionsSettingsMenu.Name = "OptionsSettingsMenu"
        Me.OptionsSettingsMenu.Size = New System.Drawing.Size(126, 22)
        Me.OptionsSettingsMenu.Text = "Options..."
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(123, 6)
        '
        'AlertSettingsMenu
        '
        Me.AlertSettingsMenu.Name = "AlertSettingsMenu"
        Me.AlertSettingsMenu.Size = New System.Drawing.Size(126, 22)
        Me.AlertSettingsMenu.Text = "Alert..."
        '
        'HotKeySettingsMenu
        '
        Me.HotKeySettingsMenu.Name = "HotKeySettingsMenu"
        Me.HotKeySettingsMenu.Size = New System.Drawing.Size(126, 22)
        Me.HotKeySettingsMenu.Text = "Hotkeys..."
        '
        'ToolStripSeparator62
        '
        Me.ToolStripSeparator62.Name = "ToolStripSeparator62"
        Me.ToolStripSeparator62.Size = New System.Drawing.Size(171, 6)
        '
        'SendFeedbackToolStripMenuItem
        '
        Me.SendFeedbackToolStripMenuItem.Enabled = False
        Me.SendFeedbackToolStripMenuItem.Name = "SendFeedbackToolStripMenuItem"
        Me.SendFeedbackToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.SendFeedbackToolStripMenuItem.Text = "Send Feedback"
        Me.SendFeedbackToolStripMenuItem.Visible = False
        '
        'SmartBrownserToolStripMenuItem
        '
        Me.SmartBrownserToolStripMenuItem.Name = "SmartBrownserToolStripMenuItem"
        Me.SmartBrownserToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.SmartBrownserToolStripMenuItem.Tag = "14"
        Me.SmartBrownserToolStripMenuItem.Text = "Smart Browser"
        '
        'SmartRTD
        '
        Me.SmartRTD.Enabled = False
        Me.SmartRTD.Name = "SmartRTD"
        Me.SmartRTD.Size = New System.Drawing.Size(174, 26)
        Me.SmartRTD.Text = "Smart RTD"
        Me.SmartRTD.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(171, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShowShortcutKeys = False
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(174, 26)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ToolStripExcel
        '
        Me.ToolStripExcel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripExcel.BackColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripExcel.DoubleClickEnabled = True
        Me.ToolStripExcel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripExcel.ForeColor = System.Drawing.Color.Lime
        Me.ToolStripExcel.Image = CType(resources.GetObject("ToolStripExcel.Image"), System.Drawing.Image)
        Me.ToolStripExcel.Name = "ToolStripExcel"
        Me.ToolStripExcel.Size = New System.Drawing.Size(62, 24)
        Me.ToolStripExcel.Text = "RTD"
        Me.ToolStripExcel.Visible = False
        '
        'MarketMenu
        '
        Me.MarketMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MarketInfoToolStripMenuItem1, Me.ToolStripSeparator10, Me.IndustryIndexToolStripMenuItem, Me.SectorIndexToolStripMenuItem, Me.ToolStripSeparator11, Me.ForeignMenu, Me.ToolStripSeparator12, Me.BankRateMenu, Me.ToolStripMenuItem15, Me.ToolStripSeparator15, Me.AnalysisToolStripMenuItem1, Me.TestFormBuySellToolStripMenuItem, Me.TestFormBuySellToolStripMenuItem1})
        Me.MarketMenu.Enabled = False
        Me.MarketMenu.Image = CType(resources.GetObject("MarketMenu.Image"), System.Drawing.Image)
        Me.MarketMenu.Name = "MarketMenu"
        Me.MarketMenu.Size = New System.Drawing.Size(76, 24)
        Me.MarketMenu.Text = "&Market"
        '
        'MarketInfoToolStripMenuItem1
        '
        Me.MarketInfoToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SETToolStripMenuItem, Me.TFEXToolStripMenuItem6})
        Me.MarketInfoToolStripMenuItem1.Name = "MarketInfoToolStripMenuItem1"
        Me.MarketInfoToolStripMenuItem1.Size = New System.Drawing.Size(188, 22)
        Me.MarketInfoToolStripMenuItem1.Text = "Market Info"
        '
        'SETToolStripMenuItem
        '
        Me.SETToolStripMenuItem.Name = "SETToolStripMenuItem"
        Me.SETToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.SETToolStripMenuItem.Tag = "200"
        Me.SETToolStripMenuItem.Text = "SET"
        '
        'TFEXToolStripMenuItem6
        '
        Me.TFEXToolStripMenuItem6.Name = "TFEXToolStripMenuItem6"
        Me.TFEXToolStripMenuItem6.Size = New System.Drawing.Size(99, 22)
        Me.TFEXToolStripMenuItem6.Tag = "354"
        Me.TFEXToolStripMenuItem6.Text = "TFEX"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(185, 6)
        '
        'IndustryIndexToolStripMenuItem
        '
        Me.IndustryIndexToolStripMenuItem.Name = "IndustryIndexToolStripMenuItem"
        Me.IndustryIndexToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.IndustryIndexToolStripMenuItem.Tag = "202"
        Me.IndustryIndexToolStripMenuItem.Text = "Industry Index"
        '
        'SectorIndexToolStripMenuItem
        '
        Me.SectorIndexToolStripMenuItem.Name = "SectorIndexToolStripMenuItem"
        Me.SectorIndexToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.SectorIndexToolStripMenuItem.Tag = "201"
        Me.SectorIndexToolStripMenuItem.Text = "Sector Index"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(185, 6)
        '
        'ForeignMenu
        '
        Me.ForeignMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ForeignIndexToolStripMenuItem, Me.ForeignExchangeToolStripMenuItem, Me.ComoditiesToolStripMenuItem})
        Me.ForeignMenu.Name = "ForeignMenu"
        Me.ForeignMenu.Size = New System.Drawing.Size(188, 22)
        Me.ForeignMenu.Text = "Foreign"
        '
        'ForeignIndexToolStripMenuItem
        '
        Me.ForeignIndexToolStripMenuItem.Name = "ForeignIndexToolStripMenuItem"
        Me.ForeignIndexToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ForeignIndexToolStripMenuItem.Tag = "263"
        Me.ForeignIndexToolStripMenuItem.Text = "Foreign Index"
        '
        'ForeignExchangeToolStripMenuItem
        '
        Me.ForeignExchangeToolStripMenuItem.Name = "ForeignExchangeToolStripMenuItem"
        Me.ForeignExchangeToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ForeignExchangeToolStripMenuItem.Tag = "264"
        Me.ForeignExchangeToolStripMenuItem.Text = "Foreign Exchange"
        '
        'ComoditiesToolStripMenuItem
        '
        Me.ComoditiesToolStripMenuItem.Name = "ComoditiesToolStripMenuItem"
        Me.ComoditiesToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ComoditiesToolStripMenuItem.Tag = "265"
        Me.ComoditiesToolStripMenuItem.Text = "Commodities"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(185, 6)
        '
        'BankRateMenu
        '
        Me.BankRateMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem73, Me.ToolStripMenuItem75, Me.ToolStripMenuItem74, Me.ToolStripMenuItem76})
        Me.BankRateMenu.Name = "BankRateMenu"
        Me.BankRateMenu.Size = New System.Drawing.Size(188, 22)
        Me.BankRateMenu.Text = "Bank Rate"
        '
        'ToolStripMenuItem73
        '
        Me.ToolStripMenuItem73.Name = "ToolStripMenuItem73"
        Me.ToolStripMenuItem73.Size = New System.Drawing.Size(155, 22)
        Me.ToolStripMenuItem73.Tag = "268"
        Me.ToolStripMenuItem73.Text = "Interbank Rates"
        '
        'ToolStripMenuItem75
        '
        Me.ToolStripMenuItem75.Name = "ToolStripMenuItem75"
        Me.ToolStripMenuItem75.Size = New System.Drawing.Size(155, 22)
        Me.ToolStripMenuItem75.Tag = "270"
        Me.ToolStripMenuItem75.Text = "Deposit Rates"
        '
        'ToolStripMenuItem74
        '
        Me.ToolStripMenuItem74.Name = "ToolStripMenuItem74"
        Me.ToolStripMenuItem74.Size = New System.Drawing.Size(155, 22)
        Me.ToolStripMenuItem74.Tag = "269"
        Me.ToolStripMenuItem74.Text = "Loan Rates"
        '
        'ToolStripMenuItem76
        '
        Me.ToolStripMenuItem76.Name = "ToolStripMenuItem76"
        Me.ToolStripMenuItem76.Size = New System.Drawing.Size(155, 22)
        Me.ToolStripMenuItem76.Tag = "271"
        Me.ToolStripMenuItem76.Text = "R/P Rates"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SETToolStripMenuItem1, Me.TFEXToolStripMenuItem})
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem15.Text = "Report"
        '
        'SETToolStripMenuItem1
        '
        Me.SETToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem28, Me.LatOddLotSummaryToolStripMenuItem, Me.TradeReportSummaryToolStripMenuItem1})
        Me.SETToolStripMenuItem1.Name = "SETToolStripMenuItem1"
        Me.SETToolStripMenuItem1.Size = New System.Drawing.Size(99, 22)
        Me.SETToolStripMenuItem1.Text = "SET"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        Me.ToolStripMenuItem28.Size = New System.Drawing.Size(194, 22)
        Me.ToolStripMenuItem28.Tag = "247"
        Me.ToolStripMenuItem28.Text = "Sector Summary"
        '
        'LatOddLotSummaryToolStripMenuItem
        '
        Me.LatOddLotSummaryToolStripMenuItem.Name = "LatOddLotSummaryToolStripMenuItem"
        Me.LatOddLotSummaryToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.LatOddLotSummaryToolStripMenuItem.Tag = "250"
        Me.LatOddLotSummaryToolStripMenuItem.Text = "Last Odd lot Summary"
        '
        'TradeReportSummaryToolStripMenuItem1
        '
        Me.TradeReportSummaryToolStripMenuItem1.Name = "TradeReportSummaryToolStripMenuItem1"
        Me.TradeReportSummaryToolStripMenuItem1.Size = New System.Drawing.Size(194, 22)
        Me.TradeReportSummaryToolStripMenuItem1.Tag = "437"
        Me.TradeReportSummaryToolStripMenuItem1.Text = "Trade Report Summary"
        '
        'TFEXToolStripMenuItem
        '
        Me.TFEXToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BlockTradeSummaryToolStripMenuItem})
        Me.TFEXToolStripMenuItem.Name = "TFEXToolStripMenuItem"
        Me.TFEXToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.TFEXToolStripMenuItem.Text = "TFEX"
        '
        'BlockTradeSummaryToolStripMenuItem
        '
        Me.BlockTradeSummaryToolStripMenuItem.Name = "BlockTradeSummaryToolStripMenuItem"
        Me.BlockTradeSummaryToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.BlockTradeSummaryToolStripMenuItem.Tag = "317"
        Me.BlockTradeSummaryToolStripMenuItem.Text = "Block Trade Summary"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(185, 6)
        '
        'AnalysisToolStripMenuItem1
        '
        Me.AnalysisToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProbabilityAnalysisToolStripMenuItem, Me.StockAnalysisToolStripMenuItem})
        Me.AnalysisToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AnalysisToolStripMenuItem1.Name = "AnalysisToolStripMenuItem1"
        Me.AnalysisToolStripMenuItem1.Size = New System.Drawing.Size(188, 22)
        Me.AnalysisToolStripMenuItem1.Text = "Analysis"
        '
        'ProbabilityAnalysisToolStripMenuItem
        '
        Me.ProbabilityAnalysisToolStripMenuItem.Name = "ProbabilityAnalysisToolStripMenuItem"
        Me.ProbabilityAnalysisToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.ProbabilityAnalysisToolStripMenuItem.Tag = "424"
        Me.ProbabilityAnalysisToolStripMenuItem.Text = "Probability Analysis"
        '
        'StockAnalysisToolStripMenuItem
        '
        Me.StockAnalysisToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StockAnalysisToolStripMenuItem.Name = "StockAnalysisToolStripMenuItem"
        Me.StockAnalysisToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.StockAnalysisToolStripMenuItem.Tag = "1024"
        Me.StockAnalysisToolStripMenuItem.Text = "Stock Analysis"
        '
        'TestFormBuySellToolStripMenuItem
        '
        Me.TestFormBuySellToolStripMenuItem.Name = "TestFormBuySellToolStripMenuItem"
        Me.TestFormBuySellToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.TestFormBuySellToolStripMenuItem.Text = "Test Form Buy Sell"
        Me.TestFormBuySellToolStripMenuItem.Visible = False
        '
        'TestFormBuySellToolStripMenuItem1
        '
        Me.TestFormBuySellToolStripMenuItem1.Name = "TestFormBuySellToolStripMenuItem1"
        Me.TestFormBuySellToolStripMenuItem1.Size = New System.Drawing.Size(188, 22)
        Me.TestFormBuySellToolStripMenuItem1.Text = "Test Form Set Buy Sell"
        Me.TestFormBuySellToolStripMenuItem1.Visible = False
        '
        'PriceMenu
        '
        Me.PriceMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PriceListToolStripMenuItem, Me.ToolStripSeparator16, Me.TickerToolStripMenuItem, Me.ToolStripSeparator17, Me.BidOfferToolStripMenuItem, Me.AnalysisToolStripMenuItem2, Me.BetaViewToolStripMenuItem1})
        Me.PriceMenu.Enabled = False
        Me.PriceMenu.Image = CType(resources.GetObject("PriceMenu.Image"), System.Drawing.Image)
        Me.PriceMenu.Name = "PriceMenu"
        Me.PriceMenu.Size = New System.Drawing.Size(65, 24)
        Me.PriceMenu.Text = "&Price"
        '
        'PriceListToolStripMenuItem
        '
        Me.PriceListToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SETToolStripMenuItem2, Me.TFEXToolStripMenuItem1, Me.WarrantToolStripMenuItem1})
        Me.PriceListToolStripMenuItem.Name = "PriceListToolStripMenuItem"
        Me.PriceListToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.PriceListToolStripMenuItem.Text = "Price List"
        '
        'SETToolStripMenuItem2
        '
        Me.SETToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormalToolStripMenuItem1, Me.AdvanceToolStripMenuItem1, Me.HighLowToolStripMenuItem, Me.ToolStripSectorMenuItem, Me.PriceMai, Me.PriceSET50, Me.SET50FFToolStripMenuItem, Me.PriceSET100, Me.SET100FFToolStripMenuItem, Me.SSETToolStripMenuItem, Me.SETCLMVToolStripMenuItem, Me.SETHDToolStripMenuItem, Me.SETTHSIToolStripMenuItem, Me.SETWBToolStripMenuItem, Me.WarrantToolStripMenuItem, Me.DRToolStripMenuItem, Me.ETFToolStripMenuItem, Me.LIETFToolStripMenuItem})
        Me.SETToolStripMenuItem2.Name = "SETToolStripMenuItem2"
        Me.SETToolStripMenuItem2.Size = New System.Drawing.Size(116, 22)
        Me.SETToolStripMenuItem2.Text = "SET"
        '
        'NormalToolStripMenuItem1
        '
        Me.NormalToolStripMenuItem1.Name = "NormalToolStripMenuItem1"
        Me.NormalToolStripMenuItem1.Size = New System.Drawing.Size(127, 22)
        Me.NormalToolStripMenuItem1.Tag = "207"
        Me.NormalToolStripMenuItem1.Text = "Normal"
        '
        'AdvanceToolStripMenuItem1
        '
        Me.AdvanceToolStripMenuItem1.Name = "AdvanceToolStripMenuItem1"
        Me.AdvanceToolStripMenuItem1.Size = New System.Drawing.Size(127, 22)
        Me.AdvanceToolStripMenuItem1.Tag = "312"
        Me.AdvanceToolStripMenuItem1.Text = "Advance"
        '
        'HighLowToolStripMenuItem
        '
        Me.HighLowToolStripMenuItem.Name = "HighLowToolStripMenuItem"
        Me.HighLowToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.HighLowToolStripMenuItem.Tag = "208"
        Me.HighLowToolStripMenuItem.Text = "High-Low"
        '
        'ToolStripSectorMenuItem
        '
        Me.ToolStripSectorMenuItem.Name = "ToolStripSectorMenuItem"
        Me.ToolStripSectorMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.ToolStripSectorMenuItem.Tag = "209"
        Me.ToolStripSectorMenuItem.Text = "Sector"
        '
        'PriceMai
        '
        Me.PriceMai.Name = "PriceMai"
        Me.PriceMai.Size = New System.Drawing.Size(127, 22)
        Me.PriceMai.Tag = "212"
        Me.PriceMai.Text = "mai"
        '
        'PriceSET50
        '
        Me.PriceSET50.Name = "PriceSET50"
        Me.PriceSET50.Size = New System.Drawing.Size(127, 22)
        Me.PriceSET50.Tag = "210"
        Me.PriceSET50.Text = "SET50"
        '
        'SET50FFToolStripMenuItem
        '
        Me.SET50FFToolStripMenuItem.Name = "SET50FFToolStripMenuItem"
        Me.SET50FFToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.SET50FFToolStripMenuItem.Tag = "1015"
        Me.SET50FFToolStripMenuItem.Text = "SET50FF"
        '
        'PriceSET100
        '
        Me.PriceSET100.Name = "PriceSET100"
        Me.PriceSET100.Size = New System.Drawing.Size(127, 22)
        Me.PriceSET100.Tag = "211"
        Me.PriceSET100.Text = "SET100"
        '
        'SET100FFToolStripMenuItem
        '
        Me.SET100FFToolStripMenuItem.Name = "SET100FFToolStripMenuItem"
        Me.SET100FFToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.SET100FFToolStripMenuItem.Tag = "1016"
        Me.SET100FFToolStripMenuItem.Text = "SET100FF"
        '
        'SSETToolStripMenuItem
        '
        Me.SSETToolStripMenuItem.Name = "SSETToolStripMenuItem"
        Me.SSETToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.SSETToolStripMenuItem.Tag = "459"
        Me.SSETToolStripMenuItem.Text = "sSET"
        '
        'SETCLMVToolStripMenuItem
        '
        Me.SETCLMVToolStripMenuItem.Name = "SETCLMVToolStripMenuItem"
        Me.SETCLMVToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.SETCLMVToolStripMenuItem.Tag = "460"
        Me.SETCLMVToolStripMenuItem.Text = "SETCLMV"
        '
        'SETHDToolStripMenuItem
        '
        Me.SETHDToolStripMenuItem.Name = "SETHDToolStripMenuItem"
        Me.SETHDToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.SETHDToolStripMenuItem.Tag = "319"
        Me.SETHDToolStripMenuItem.Text = "SETHD"
        '
        'SETTHSIToolStripMenuItem
        '
        Me.SETTHSIToolStripMenuItem.Name = "SETTHSIToolStripMenuItem"
        Me.SETTHSIToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.SETTHSIToolStripMenuItem.Tag = "461"
        Me.SETTHSIToolStripMenuItem.Text = "SETTHSI"
        '
        'SETWBToolStripMenuItem
        '
        Me.SETWBToolStripMenuItem.Name = "SETWBToolStripMenuItem"
        Me.SETWBToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.SETWBToolStripMenuItem.Tag = "463"
        Me.SETWBToolStripMenuItem.Text = "SETWB"
        '
        'WarrantToolStripMenuItem
        '
        Me.WarrantToolStripMenuItem.Name = "WarrantToolStripMenuItem"
        Me.WarrantToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.WarrantToolStripMenuItem.Tag = "423"
        Me.WarrantToolStripMenuItem.Text = "Warrant"
        '
        'DRToolStripMenuItem
        '
        Me.DRToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.DRToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DRToolStripMenuItem.Name = "DRToolStripMenuItem"
        Me.DRToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.DRToolStripMenuItem.Tag = "207"
        Me.DRToolStripMenuItem.Text = "DR"
        '
        'ETFToolStripMenuItem
        '
        Me.ETFToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.ETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ETFToolStripMenuItem.Name = "ETFToolStripMenuItem"
        Me.ETFToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.ETFToolStripMenuItem.Tag = "207"
        Me.ETFToolStripMenuItem.Text = "ETF"
        '
        'LIETFToolStripMenuItem
        '
        Me.LIETFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeverageETFToolStripMenuItem, Me.InverseETFToolStripMenuItem, Me.LeveragedInverseETFToolStripMenuItem})
        Me.LIETFToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.LIETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LIETFToolStripMenuItem.Name = "LIETFToolStripMenuItem"
        Me.LIETFToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.LIETFToolStripMenuItem.Text = "L&&I ETF"
        '
        'LeverageETFToolStripMenuItem
        '
        Me.LeverageETFToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.LeverageETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LeverageETFToolStripMenuItem.Name = "LeverageETFToolStripMenuItem"
        Me.LeverageETFToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.LeverageETFToolStripMenuItem.Tag = "207"
        Me.LeverageETFToolStripMenuItem.Text = "Leveraged ETF"
        '
        'InverseETFToolStripMenuItem
        '
        Me.InverseETFToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.InverseETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.InverseETFToolStripMenuItem.Name = "InverseETFToolStripMenuItem"
        Me.InverseETFToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.InverseETFToolStripMenuItem.Tag = "207"
        Me.InverseETFToolStripMenuItem.Text = "Inverse ETF"
        '
        'LeveragedInverseETFToolStripMenuItem
        '
        Me.LeveragedInverseETFToolStripMenuItem.Image = My.Resources.Resources.Ellipse5
        Me.LeveragedInverseETFToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LeveragedInverseETFToolStripMenuItem.Name = "LeveragedInverseETFToolStripMenuItem"
        Me.LeveragedInverseETFToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.LeveragedInverseETFToolStripMenuItem.Tag = "207"
        Me.LeveragedInverseETFToolStripMenuItem.Text = "Leveraged Inverse ETF"
        '
        'TFEXToolStripMenuItem1
        '
        Me.TFEXToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PriceTFEXNormalToolStripMenuItem1, Me.AdvanceTFEXToolStripMenuItem, Me.OptionToolStripMenuItem})
        Me.TFEXToolStripMenuItem1.Name = "TFEXToolStripMenuItem1"
        Me.TFEXToolStripMenuItem1.Size = New System.Drawing.Size(116, 22)
        Me.TFEXToolStripMenuItem1.Text = "TFEX"
        '
        'PriceTFEXNormalToolStripMenuItem1
        '
        Me.PriceTFEXNormalToolStripMenuItem1.Name = "PriceTFEXNormalToolStripMenuItem1"
        Me.PriceTFEXNormalToolStripMenuItem1.Size = New System.Drawing.Size(120, 22)
        Me.PriceTFEXNormalToolStripMenuItem1.Tag = "253"
        Me.PriceTFEXNormalToolStripMenuItem1.Text = "Normal"
        '
        'AdvanceTFEXToolStripMenuItem
        '
        Me.AdvanceTFEXToolStripMenuItem.Name = "AdvanceTFEXToolStripMenuItem"
        Me.AdvanceTFEXToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.AdvanceTFEXToolStripMenuItem.Tag = "353"
        Me.AdvanceTFEXToolStripMenuItem.Text = "Advance"
        '
        'OptionToolStripMenuItem
        '
        Me.OptionToolStripMenuItem.Name = "OptionToolStripMenuItem"
        Me.OptionToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.OptionToolStripMenuItem.Tag = "254"
        Me.OptionToolStripMenuItem.Text = "Option"
        '
        'WarrantToolStripMenuItem1
        '
        Me.WarrantToolStripMenuItem1.Name = "WarrantToolStripMenuItem1"
        Me.WarrantToolStripMenuItem1.Size = New System.Drawing.Size(116, 22)
        Me.WarrantToolStripMenuItem1.Tag = "215"
        Me.WarrantToolStripMenuItem1.Text = "Warrant"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(122, 6)
        '
        'TickerToolStripMenuItem
        '
        Me.TickerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SETToolStripMenuItem3, Me.TFEXToolStripMenuItem2})
        Me.TickerToolStripMenuItem.Name = "TickerToolStripMenuItem"
        Me.TickerToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.TickerToolStripMenuItem.Text = "Ticker"
        '
        'SETToolStripMenuItem3
        '
        Me.SETToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormalToolStripMenuItem2, Me.ExpandToolStripMenuItem1, Me.TickerBiglotBSSet})
        Me.SETToolStripMenuItem3.Name = "SETToolStripMenuItem3"
        Me.SETToolStripMenuItem3.Size = New System.Drawing.Size(99, 22)
        Me.SETToolStripMenuItem3.Text = "SET"
        '
        'NormalToolStripMenuItem2
        '
        Me.NormalToolStripMenuItem2.Name = "NormalToolStripMenuItem2"
        Me.NormalToolStripMenuItem2.Size = New System.Drawing.Size(132, 22)
        Me.NormalToolStripMenuItem2.Tag = "205"
        Me.NormalToolStripMenuItem2.Text = "Normal"
        '
        'ExpandToolStripMenuItem1
        '
        Me.ExpandToolStripMenuItem1.Name = "ExpandToolStripMenuItem1"
        Me.ExpandToolStripMenuItem1.Size = New System.Drawing.Size(132, 22)
        Me.ExpandToolStripMenuItem1.Tag = "206"
        Me.ExpandToolStripMenuItem1.Text = "Expand"
        '
        'TickerBiglotBSSet
        '
        Me.TickerBiglotBSSet.Name = "TickerBiglotBSSet"
        Me.TickerBiglotBSSet.Size = New System.Drawing.Size(132, 22)
        Me.TickerBiglotBSSet.Tag = "1010"
        Me.TickerBiglotBSSet.Text = "Big Lot B/S"
        '
        'TFEXToolStripMenuItem2
        '
        Me.TFEXToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormalToolStripMenuItem, Me.ExpandToolStripMenuItem, Me.TickerBigLotBSTfex})
        Me.TFEXToolStripMenuItem2.Name = "TFEXToolStripMenuItem2"
        Me.TFEXToolStripMenuItem2.Size = New System.Drawing.Size(99, 22)
        Me.TFEXToolStripMenuItem2.Text = "TFEX"
        '
        'NormalToolStripMenuItem
        '
        Me.NormalToolStripMenuItem.Name = "NormalToolStripMenuItem"
        Me.NormalToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.NormalToolStripMenuItem.Tag = "251"
        Me.NormalToolStripMenuItem.Text = "Normal"
        '
        'ExpandToolStripMenuItem
        '
        Me.ExpandToolStripMenuItem.Name = "ExpandToolStripMenuItem"
        Me.ExpandToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.ExpandToolStripMenuItem.Tag = "289"
        Me.ExpandToolStripMenuItem.Text = "Expand"
        '
        'TickerBigLotBSTfex
        '
        Me.TickerBigLotBSTfex.Name = "TickerBigLotBSTfex"
        Me.TickerBigLotBSTfex.Size = New System.Drawing.Size(132, 22)
        Me.TickerBigLotBSTfex.Tag = "1011"
        Me.TickerBigLotBSTfex.Text = "Big Lot B/S"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(122, 6)
        '
        'BidOfferToolStripMenuItem
        '
        Me.BidOfferToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SETToolStripMenuItem4, Me.TFEXToolStripMenuItem3})
        Me.BidOfferToolStripMenuItem.Name = "BidOfferToolStripMenuItem"
        Me.BidOfferToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.BidOfferToolStripMenuItem.Text = "Bid Offer"
        '
        'SETToolStripMenuItem4
        '
        Me.SETToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BestBidOfferToolStripMenuItem, Me.VolToolStripMenuItem, Me.Best10BidOfferToolStripMenuItem, Me.Vol10SpreadToolStripMenuItem})
        Me.SETToolStripMenuItem4.Name = "SETToolStripMenuItem4"
        Me.SETToolStripMenuItem4.Size = New System.Drawing.Size(99, 22)
        Me.SETToolStripMenuItem4.Text = "SET"
        '
        'BestBidOfferToolStripMenuItem
        '
        Me.BestBidOfferToolStripMenuItem.Name = "BestBidOfferToolStripMenuItem"
        Me.BestBidOfferToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.BestBidOfferToolStripMenuItem.Tag = "213"
        Me.BestBidOfferToolStripMenuItem.Text = "Best Bid Offer"
        '
        'VolToolStripMenuItem
        '
        Me.VolToolStripMenuItem.Name = "VolToolStripMenuItem"
        Me.VolToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.VolToolStripMenuItem.Tag = "214"
        Me.VolToolStripMenuItem.Text = "%Vol"
        '
        'Best10BidOfferToolStripMenuItem
        '
        Me.Best10BidOfferToolStripMenuItem.Name = "Best10BidOfferToolStripMenuItem"
        Me.Best10BidOfferToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.Best10BidOfferToolStripMenuItem.Tag = "1013"
        Me.Best10BidOfferToolStripMenuItem.Text = "Best 10 Bid Offer"
        '
        'Vol10SpreadToolStripMenuItem
        '
        Me.Vol10SpreadToolStripMenuItem.Name = "Vol10SpreadToolStripMenuItem"
        Me.Vol10SpreadToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.Vol10SpreadToolStripMenuItem.Tag = "1012"
        Me.Vol10SpreadToolStripMenuItem.Text = "%Vol (10 Spread)"
        '
        'TFEXToolStripMenuItem3
        '
        Me.TFEXToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BestBidOfferToolStripMenuItem1, Me.VolToolStripMenuItem1, Me.CombinationSeriesToolStripMenuItem1})
        Me.TFEXToolStripMenuItem3.Name = "TFEXToolStripMenuItem3"
        Me.TFEXToolStripMenuItem3.Size = New System.Drawing.Size(99, 22)
        Me.TFEXToolStripMenuItem3.Text = "TFEX"
        '
        'BestBidOfferToolStripMenuItem1
        '
        Me.BestBidOfferToolStripMenuItem1.Name = "BestBidOfferToolStripMenuItem1"
        Me.BestBidOfferToolStripMenuItem1.Size = New System.Drawing.Size(177, 22)
        Me.BestBidOfferToolStripMenuItem1.Tag = "253"
        Me.BestBidOfferToolStripMenuItem1.Text = "Best Bid Offer"
        '
        'VolToolStripMenuItem1
        '
        Me.VolToolStripMenuItem1.Name = "VolToolStripMenuItem1"
        Me.VolToolStripMenuItem1.Size = New System.Drawing.Size(177, 22)
        Me.VolToolStripMenuItem1.Tag = "299"
        Me.VolToolStripMenuItem1.Text = "%Vol"
        '
        'CombinationSeriesToolStripMenuItem1
        '
        Me.CombinationSeriesToolStripMenuItem1.Name = "CombinationSeriesToolStripMenuItem1"
        Me.CombinationSeriesToolStripMenuItem1.Size = New System.Drawing.Size(177, 22)
        Me.CombinationSeriesToolStripMenuItem1.Tag = "308"
        Me.CombinationSeriesToolStripMenuItem1.Text = "Combination Series"
        '
        'AnalysisToolStripMenuItem2
        '
        Me.AnalysisToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SETToolStripMenuItem5, Me.TFEXToolStripMenuItem4})
        Me.AnalysisToolStripMenuItem2.Name = "AnalysisToolStripMenuItem2"
        Me.AnalysisToolStripMenuItem2.Size = New System.Drawing.Size(125, 22)
        Me.AnalysisToolStripMenuItem2.Text = "Analysis"
        '
        'SETToolStripMenuItem5
        '
        Me.SETToolStripMenuItem5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TradeLogAnalysisToolStripMenuItem1, Me.VolumeAnalysisToolStripMenuItem1, Me.SpreadPriceAnalysisToolStripMenuItem, Me.ReturnAnalysisToolStripMenuItem1, Me.NVDRCostAverageToolStripMenuItem1})
        Me.SETToolStripMenuItem5.Name = "SETToolStripMenuItem5"
        Me.SETToolStripMenuItem5.Size = New System.Drawing.Size(99, 22)
        Me.SETToolStripMenuItem5.Text = "SET"
        '
        'TradeLogAnalysisToolStripMenuItem1
        '
        Me.TradeLogAnalysisToolStripMenuItem1.Name = "TradeLogAnalysisToolStripMenuItem1"
        Me.TradeLogAnalysisToolStripMenuItem1.Size = New System.Drawing.Size(185, 22)
        Me.TradeLogAnalysisToolStripMenuItem1.Tag = "204"
        Me.TradeLogAnalysisToolStripMenuItem1.Text = "Trade Log Analysis"
        '
        'VolumeAnalysisToolStripMenuItem1
        '
        Me.VolumeAnalysisToolStripMenuItem1.Name = "VolumeAnalysisToolStripMenuItem1"
        Me.VolumeAnalysisToolStripMenuItem1.Size = New System.Drawing.Size(185, 22)
        Me.VolumeAnalysisToolStripMenuItem1.Tag = "238"
        Me.VolumeAnalysisToolStripMenuItem1.Text = "Volume Analysis"
        '
        'SpreadPriceAnalysisToolStripMenuItem
        '
        Me.SpreadPriceAnalysisToolStripMenuItem.Name = "SpreadPriceAnalysisToolStripMenuItem"
        Me.SpreadPriceAnalysisToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.SpreadPriceAnalysisToolStripMenuItem.Tag = "236"
        Me.SpreadPriceAnalysisToolStripMenuItem.Text = "Spread Price Analysis"
        '
        'ReturnAnalysisToolStripMenuItem1
        '
        Me.ReturnAnalysisToolStripMenuItem1.Name = "ReturnAnalysisToolStripMenuItem1"
        Me.ReturnAnalysisToolStripMenuItem1.Size = New System.Drawing.Size(185, 22)
        Me.ReturnAnalysisToolStripMenuItem1.Tag = "240"
        Me.ReturnAnalysisToolStripMenuItem1.Text = "Return Analysis"
        '
        'NVDRCostAverageToolStripMenuItem1
        '
        Me.NVDRCostAverageToolStripMenuItem1.Name = "NVDRCostAverageToolStripMenuItem1"
        Me.NVDRCostAverageToolStripMenuItem1.Size = New System.Drawing.Size(185, 22)
        Me.NVDRCostAverageToolStripMenuItem1.Tag = "447"
        Me.NVDRCostAverageToolStripMenuItem1.Text = "NVDR Cost Average"
    End Sub

End Class
