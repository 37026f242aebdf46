Partial Class mdiPortal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPortal))
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripSplitButton2
        '
        Me.ToolStripSplitButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BuyHorLineMenuItem2, Me.OrderLineToolStripMenuItem})
        Me.ToolStripSplitButton2.Enabled = False
        Me.ToolStripSplitButton2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripSplitButton2.Image = CType(resources.GetObject("ToolStripSplitButton2.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripSplitButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton2.Name = "ToolStripSplitButton2"
        Me.ToolStripSplitButton2.Size = New System.Drawing.Size(32, 19)
        Me.ToolStripSplitButton2.ToolTipText = "Buy Sell "
        Me.ToolStripSplitButton2.Visible = False
        '
        'BuyHorLineMenuItem2
        '
        Me.BuyHorLineMenuItem2.CheckOnClick = True
        Me.BuyHorLineMenuItem2.Enabled = False
        Me.BuyHorLineMenuItem2.Image = CType(resources.GetObject("BuyHorLineMenuItem2.Image"), System.Drawing.Image)
        Me.BuyHorLineMenuItem2.Name = "BuyHorLineMenuItem2"
        Me.BuyHorLineMenuItem2.Size = New System.Drawing.Size(133, 22)
        Me.BuyHorLineMenuItem2.Tag = "trade_line"
        Me.BuyHorLineMenuItem2.Text = "Trade Line"
        '
        'OrderLineToolStripMenuItem
        '
        Me.OrderLineToolStripMenuItem.Enabled = False
        Me.OrderLineToolStripMenuItem.Image = CType(resources.GetObject("OrderLineToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OrderLineToolStripMenuItem.Name = "OrderLineToolStripMenuItem"
        Me.OrderLineToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.OrderLineToolStripMenuItem.Tag = "order_line"
        Me.OrderLineToolStripMenuItem.Text = "Order Line"
        '
        'ToolStripSeparator45
        '
        Me.ToolStripSeparator45.Name = "ToolStripSeparator45"
        Me.ToolStripSeparator45.Size = New System.Drawing.Size(6, 22)
        Me.ToolStripSeparator45.Visible = False
        '
        'btAnnoText
        '
        Me.btAnnoText.AutoSize = False
        Me.btAnnoText.CheckOnClick = True
        Me.btAnnoText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btAnnoText.Image = CType(resources.GetObject("btAnnoText.Image"), System.Drawing.Image)
        Me.btAnnoText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btAnnoText.Name = "btAnnoText"
        Me.btAnnoText.Size = New System.Drawing.Size(21, 19)
        Me.btAnnoText.ToolTipText = "Note"
        '
        'TextButton
        '
        Me.TextButton.AutoSize = False
        Me.TextButton.CheckOnClick = True
        Me.TextButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TextButton.Image = CType(resources.GetObject("TextButton.Image"), System.Drawing.Image)
        Me.TextButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TextButton.Name = "TextButton"
        Me.TextButton.Size = New System.Drawing.Size(21, 19)
        Me.TextButton.ToolTipText = "Text"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripGroupTool1
        '
        Me.ToolStripGroupTool1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripGroupTool1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ErrorChannelButton, Me.QuadrantButton, Me.TironLevelsButton, Me.RaffRegressButton, Me.SpeedLineButton})
        Me.ToolStripGroupTool1.Image = CType(resources.GetObject("ToolStripGroupTool1.Image"), System.Drawing.Image)
        Me.ToolStripGroupTool1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGroupTool1.Name = "ToolStripGroupTool1"
        Me.ToolStripGroupTool1.Size = New System.Drawing.Size(36, 19)
        Me.ToolStripGroupTool1.Text = "ErrorChannel"
        '
        'ErrorChannelButton
        '
        Me.ErrorChannelButton.CheckOnClick = True
        Me.ErrorChannelButton.Image = CType(resources.GetObject("ErrorChannelButton.Image"), System.Drawing.Image)
        Me.ErrorChannelButton.Name = "ErrorChannelButton"
        Me.ErrorChannelButton.Size = New System.Drawing.Size(152, 22)
        Me.ErrorChannelButton.Text = "ErrorChannel"
        '
        'QuadrantButton
        '
        Me.QuadrantButton.CheckOnClick = True
        Me.QuadrantButton.Image = CType(resources.GetObject("QuadrantButton.Image"), System.Drawing.Image)
        Me.QuadrantButton.Name = "QuadrantButton"
        Me.QuadrantButton.Size = New System.Drawing.Size(152, 22)
        Me.QuadrantButton.Text = "Quadrant Line "
        '
        'TironLevelsButton
        '
        Me.TironLevelsButton.CheckOnClick = True
        Me.TironLevelsButton.Image = CType(resources.GetObject("TironLevelsButton.Image"), System.Drawing.Image)
        Me.TironLevelsButton.Name = "TironLevelsButton"
        Me.TironLevelsButton.Size = New System.Drawing.Size(152, 22)
        Me.TironLevelsButton.Text = "Tiron Levels"
        '
        'RaffRegressButton
        '
        Me.RaffRegressButton.CheckOnClick = True
        Me.RaffRegressButton.Image = CType(resources.GetObject("RaffRegressButton.Image"), System.Drawing.Image)
        Me.RaffRegressButton.Name = "RaffRegressButton"
        Me.RaffRegressButton.Size = New System.Drawing.Size(152, 22)
        Me.RaffRegressButton.Text = "Raff Regress"
        '
        'SpeedLineButton
        '
        Me.SpeedLineButton.CheckOnClick = True
        Me.SpeedLineButton.Image = CType(resources.GetObject("SpeedLineButton.Image"), System.Drawing.Image)
        Me.SpeedLineButton.Name = "SpeedLineButton"
        Me.SpeedLineButton.Size = New System.Drawing.Size(152, 22)
        Me.SpeedLineButton.Text = "Speed Line"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FiboRetButton, Me.FiboProButton, Me.FiboArcButton, Me.FiboFanButton, Me.FiboTimeButton, Me.FiboTimeRetButton, Me.FiboTimeProButton})
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(36, 19)
        Me.ToolStripSplitButton1.Text = "ToolStripGroupToolFibo"
        Me.ToolStripSplitButton1.ToolTipText = "Fibonacci Group"
        '
        'FiboRetButton
        '
        Me.FiboRetButton.CheckOnClick = True
        Me.FiboRetButton.Image = CType(resources.GetObject("FiboRetButton.Image"), System.Drawing.Image)
        Me.FiboRetButton.Name = "FiboRetButton"
        Me.FiboRetButton.Size = New System.Drawing.Size(219, 24)
        Me.FiboRetButton.Text = "Fibonacci Retracement"
        '
        'FiboProButton
        '
        Me.FiboProButton.CheckOnClick = True
        Me.FiboProButton.Enabled = False
        Me.FiboProButton.Image = CType(resources.GetObject("FiboProButton.Image"), System.Drawing.Image)
        Me.FiboProButton.Name = "FiboProButton"
        Me.FiboProButton.Size = New System.Drawing.Size(219, 24)
        Me.FiboProButton.Text = "Fibonacci Projections"
        '
        'FiboArcButton
        '
        Me.FiboArcButton.CheckOnClick = True
        Me.FiboArcButton.Image = CType(resources.GetObject("FiboArcButton.Image"), System.Drawing.Image)
        Me.FiboArcButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FiboArcButton.Name = "FiboArcButton"
        Me.FiboArcButton.Size = New System.Drawing.Size(219, 24)
        Me.FiboArcButton.Text = "Fibonacci Arcs"
        '
        'FiboFanButton
        '
        Me.FiboFanButton.CheckOnClick = True
        Me.FiboFanButton.Image = CType(resources.GetObject("FiboFanButton.Image"), System.Drawing.Image)
        Me.FiboFanButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FiboFanButton.Name = "FiboFanButton"
        Me.FiboFanButton.Size = New System.Drawing.Size(219, 24)
        Me.FiboFanButton.Text = "Fibonacci Fan"
        '
        'FiboTimeButton
        '
        Me.FiboTimeButton.CheckOnClick = True
        Me.FiboTimeButton.Image = CType(resources.GetObject("FiboTimeButton.Image"), System.Drawing.Image)
        Me.FiboTimeButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FiboTimeButton.Name = "FiboTimeButton"
        Me.FiboTimeButton.Size = New System.Drawing.Size(219, 24)
        Me.FiboTimeButton.Text = "Fibonacci Time Zone"
        '
        'FiboTimeRetButton
        '
        Me.FiboTimeRetButton.CheckOnClick = True
        Me.FiboTimeRetButton.Enabled = False
        Me.FiboTimeRetButton.Image = CType(resources.GetObject("FiboTimeRetButton.Image"), System.Drawing.Image)
        Me.FiboTimeRetButton.Name = "FiboTimeRetButton"
        Me.FiboTimeRetButton.Size = New System.Drawing.Size(219, 24)
        Me.FiboTimeRetButton.Text = "Fibonacci Time"
        '
        'FiboTimeProButton
        '
        Me.FiboTimeProButton.CheckOnClick = True
        Me.FiboTimeProButton.Enabled = False
        Me.FiboTimeProButton.Image = CType(resources.GetObject("FiboTimeProButton.Image"), System.Drawing.Image)
        Me.FiboTimeProButton.Name = "FiboTimeProButton"
        Me.FiboTimeProButton.Size = New System.Drawing.Size(219, 24)
        Me.FiboTimeProButton.Text = "Fibonacci Time Projections"
        '
        'ToolStripSeparator56
        '
        Me.ToolStripSeparator56.Name = "ToolStripSeparator56"
        Me.ToolStripSeparator56.Size = New System.Drawing.Size(6, 22)
        '
        'GannFanButton
        '
        Me.GannFanButton.AutoSize = False
        Me.GannFanButton.CheckOnClick = True
        Me.GannFanButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GannFanButton.Image = CType(resources.GetObject("GannFanButton.Image"), System.Drawing.Image)
        Me.GannFanButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GannFanButton.Name = "GannFanButton"
        Me.GannFanButton.Size = New System.Drawing.Size(21, 19)
        Me.GannFanButton.ToolTipText = "Gann Fan"
        '
        'ToolStripSeparator49
        '
        Me.ToolStripSeparator49.Name = "ToolStripSeparator49"
        Me.ToolStripSeparator49.Size = New System.Drawing.Size(6, 22)
        '
        'AndrewPitchForg
        '
        Me.AndrewPitchForg.AutoSize = False
        Me.AndrewPitchForg.CheckOnClick = True
        Me.AndrewPitchForg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AndrewPitchForg.Enabled = False
        Me.AndrewPitchForg.Image = CType(resources.GetObject("AndrewPitchForg.Image"), System.Drawing.Image)
        Me.AndrewPitchForg.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AndrewPitchForg.Name = "AndrewPitchForg"
        Me.AndrewPitchForg.Size = New System.Drawing.Size(21, 19)
        Me.AndrewPitchForg.ToolTipText = "Andrews Pitchfork"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripGroupTool2
        '
        Me.ToolStripGroupTool2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripGroupTool2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolWave15, Me.toolWaveAB})
        Me.ToolStripGroupTool2.Image = CType(resources.GetObject("ToolStripGroupTool2.Image"), System.Drawing.Image)
        Me.ToolStripGroupTool2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGroupTool2.Name = "ToolStripGroupTool2"
        Me.ToolStripGroupTool2.Size = New System.Drawing.Size(36, 19)
        Me.ToolStripGroupTool2.Text = "ToolStripSplitButton1"
        '
        'toolWave15
        '
        Me.toolWave15.CheckOnClick = True
        Me.toolWave15.Image = CType(resources.GetObject("toolWave15.Image"), System.Drawing.Image)
        Me.toolWave15.Name = "toolWave15"
        Me.toolWave15.Size = New System.Drawing.Size(127, 22)
        Me.toolWave15.Text = "Wave 1-5"
        '
        'toolWaveAB
        '
        Me.toolWaveAB.CheckOnClick = True
        Me.toolWaveAB.Image = CType(resources.GetObject("toolWaveAB.Image"), System.Drawing.Image)
        Me.toolWaveAB.Name = "toolWaveAB"
        Me.toolWaveAB.Size = New System.Drawing.Size(127, 22)
        Me.toolWaveAB.Text = "Wave A-C"
        '
        'ToolStripSeparator51
        '
        Me.ToolStripSeparator51.Name = "ToolStripSeparator51"
        Me.ToolStripSeparator51.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.AutoSize = False
        Me.ToolStripDropDownButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveToolSelectedToolStripMenuItem1, Me.RemoveToolAllToolStripMenuItem1})
        Me.ToolStripDropDownButton2.Image = CType(resources.GetObject("ToolStripDropDownButton2.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Size = New System.Drawing.Size(29, 19)
        Me.ToolStripDropDownButton2.Text = "Remove"
        '
        'RemoveToolSelectedToolStripMenuItem1
        '
        Me.RemoveToolSelectedToolStripMenuItem1.Name = "RemoveToolSelectedToolStripMenuItem1"
        Me.RemoveToolSelectedToolStripMenuItem1.Size = New System.Drawing.Size(189, 22)
        Me.RemoveToolSelectedToolStripMenuItem1.Text = "Remove Tool Selected"
        '
        'RemoveToolAllToolStripMenuItem1
        '
        Me.RemoveToolAllToolStripMenuItem1.Image = CType(resources.GetObject("RemoveToolAllToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.RemoveToolAllToolStripMenuItem1.Name = "RemoveToolAllToolStripMenuItem1"
        Me.RemoveToolAllToolStripMenuItem1.Size = New System.Drawing.Size(189, 22)
        Me.RemoveToolAllToolStripMenuItem1.Text = "Remove All Tool"
        '
        'ToolStripSeparator37
        '
        Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
        Me.ToolStripSeparator37.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripDrawMode
        '
        Me.ToolStripDrawMode.AutoSize = False
        Me.ToolStripDrawMode.CheckOnClick = True
        Me.ToolStripDrawMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDrawMode.Image = CType(resources.GetObject("ToolStripDrawMode.Image"), System.Drawing.Image)
        Me.ToolStripDrawMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDrawMode.Name = "ToolStripDrawMode"
        Me.ToolStripDrawMode.Size = New System.Drawing.Size(26, 19)
        Me.ToolStripDrawMode.Text = "Draw Mode"
        '
        'MagentBT
        '
        Me.MagentBT.AutoSize = False
        Me.MagentBT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MagentBT.Enabled = False
        Me.MagentBT.Image = CType(resources.GetObject("MagentBT.Image"), System.Drawing.Image)
        Me.MagentBT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MagentBT.Name = "MagentBT"
        Me.MagentBT.Size = New System.Drawing.Size(26, 19)
        Me.MagentBT.Text = "Auto Snap"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.AutoSize = False
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 19)
        Me.ToolStripDropDownButton1.Text = "Period"
        '
        'ToolStripSeparator50
        '
        Me.ToolStripSeparator50.Name = "ToolStripSeparator50"
        Me.ToolStripSeparator50.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.AutoSize = False
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(21, 19)
        Me.ToolStripButton3.Text = "Theme"
        '
        'ToolStripSeparator52
        '
        Me.ToolStripSeparator52.Name = "ToolStripSeparator52"
        Me.ToolStripSeparator52.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripRefresh
        '
        Me.ToolStripRefresh.AutoSize = False
        Me.ToolStripRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripRefresh.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripRefresh.Image = CType(resources.GetObject("ToolStripRefresh.Image"), System.Drawing.Image)
        Me.ToolStripRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripRefresh.Name = "ToolStripRefresh"
        Me.ToolStripRefresh.Size = New System.Drawing.Size(21, 19)
        Me.ToolStripRefresh.Text = "Refresh"
        Me.ToolStripRefresh.ToolTipText = "Refresh Active Data"
        '
        'ToolStripSeparator54
        '
        Me.ToolStripSeparator54.Name = "ToolStripSeparator54"
        Me.ToolStripSeparator54.Size = New System.Drawing.Size(6, 22)
        '
        'btFN2
        '
        Me.btFN2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btFN2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btFN2.Image = CType(resources.GetObject("btFN2.Image"), System.Drawing.Image)
        Me.btFN2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btFN2.Name = "btFN2"
        Me.btFN2.Size = New System.Drawing.Size(25, 19)
        Me.btFN2.Text = "UF"
        Me.btFN2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btFN2.ToolTipText = "Utility Function"
        '
        'ts_maker
        '
        Me.ts_maker.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_maker.Enabled = False
        Me.ts_maker.Image = CType(resources.GetObject("ts_maker.Image"), System.Drawing.Image)
        Me.ts_maker.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_maker.Name = "ts_maker"
        Me.ts_maker.Size = New System.Drawing.Size(24, 19)
        Me.ts_maker.Text = "ToolStripButton4"
        Me.ts_maker.ToolTipText = "Indicator Maker"
        '
        'ts_Expert
        '
        Me.ts_Expert.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Expert.Enabled = False
        Me.ts_Expert.Image = CType(resources.GetObject("ts_Expert.Image"), System.Drawing.Image)
        Me.ts_Expert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Expert.Name = "ts_Expert"
        Me.ts_Expert.Size = New System.Drawing.Size(24, 19)
        Me.ts_Expert.Text = "ts_expert"
        Me.ts_Expert.ToolTipText = "Expert Consult"
        '
        'ToolStripSeparator46
        '
        Me.ToolStripSeparator46.Name = "ToolStripSeparator46"
        Me.ToolStripSeparator46.Size = New System.Drawing.Size(6, 22)
        '
        'defaultView
        '
        Me.defaultView.AutoSize = False
        Me.defaultView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.defaultView.Image = CType(resources.GetObject("defaultView.Image"), System.Drawing.Image)
        Me.defaultView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.defaultView.Name = "defaultView"
        Me.defaultView.Size = New System.Drawing.Size(21, 19)
        Me.defaultView.Text = "Default View"
        '
        'ToolStripSeparator58
        '
        Me.ToolStripSeparator58.Name = "ToolStripSeparator58"
        Me.ToolStripSeparator58.Size = New System.Drawing.Size(6, 22)
        '
        'MoveLeftChart
        '
        Me.MoveLeftChart.BackColor = System.Drawing.SystemColors.Control
        Me.MoveLeftChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MoveLeftChart.Image = CType(resources.GetObject("MoveLeftChart.Image"), System.Drawing.Image)
        Me.MoveLeftChart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MoveLeftChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MoveLeftChart.Name = "MoveLeftChart"
        Me.MoveLeftChart.Size = New System.Drawing.Size(23, 19)
        Me.MoveLeftChart.Text = "ToolStripButton11"
        Me.MoveLeftChart.ToolTipText = "Move Left"
        '
        'MoveRightChart
        '
        Me.MoveRightChart.BackColor = System.Drawing.SystemColors.Control
        Me.MoveRightChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MoveRightChart.Image = CType(resources.GetObject("MoveRightChart.Image"), System.Drawing.Image)
        Me.MoveRightChart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MoveRightChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MoveRightChart.Name = "MoveRightChart"
        Me.MoveRightChart.Size = New System.Drawing.Size(23, 19)
        Me.MoveRightChart.Text = "ToolStripButton12"
        Me.MoveRightChart.ToolTipText = "Move Right"
        '
        'ExpandChart
        '
        Me.ExpandChart.BackColor = System.Drawing.SystemColors.Control
        Me.ExpandChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpandChart.Image = CType(resources.GetObject("ExpandChart.Image"), System.Drawing.Image)
        Me.ExpandChart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ExpandChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExpandChart.Name = "ExpandChart"
        Me.ExpandChart.Size = New System.Drawing.Size(25, 19)
        Me.ExpandChart.Text = "ToolStripButton4"
        Me.ExpandChart.ToolTipText = "Expand"
        '
        'CompressChart
        '
        Me.CompressChart.AutoSize = False
        Me.CompressChart.BackColor = System.Drawing.SystemColors.Control
        Me.CompressChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CompressChart.Image = CType(resources.GetObject("CompressChart.Image"), System.Drawing.Image)
        Me.CompressChart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CompressChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CompressChart.Name = "CompressChart"
        Me.CompressChart.Size = New System.Drawing.Size(24, 19)
        Me.CompressChart.Text = "ToolStripButton8"
        Me.CompressChart.ToolTipText = "Compress"
        '
        'ExpandYScaleChart
        '
        Me.ExpandYScaleChart.BackColor = System.Drawing.SystemColors.Control
        Me.ExpandYScaleChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpandYScaleChart.Image = CType(resources.GetObject("ExpandYScaleChart.Image"), System.Drawing.Image)
        Me.ExpandYScaleChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExpandYScaleChart.Name = "ExpandYScaleChart"
        Me.ExpandYScaleChart.Size = New System.Drawing.Size(24, 19)
        Me.ExpandYScaleChart.Text = "ToolStripButton9"
        Me.ExpandYScaleChart.Visible = False
        '
        'CompressYScaleChart
        '
        Me.CompressYScaleChart.BackColor = System.Drawing.SystemColors.Control
        Me.CompressYScaleChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CompressYScaleChart.Image = CType(resources.GetObject("CompressYScaleChart.Image"), System.Drawing.Image)
        Me.CompressYScaleChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CompressYScaleChart.Name = "CompressYScaleChart"
        Me.CompressYScaleChart.Size = New System.Drawing.Size(24, 19)
        Me.CompressYScaleChart.Text = "ToolStripButton10"
        Me.CompressYScaleChart.Visible = False
        '
        'ToolStripSeparator57
        '
        Me.ToolStripSeparator57.Name = "ToolStripSeparator57"
        Me.ToolStripSeparator57.Size = New System.Drawing.Size(6, 22)
        '
        'lblTimeOutReadyDrawingTradeLine
        '
        Me.lblTimeOutReadyDrawingTradeLine.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblTimeOutReadyDrawingTradeLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTimeOutReadyDrawingTradeLine.Name = "lblTimeOutReadyDrawingTradeLine"
        Me.lblTimeOutReadyDrawingTradeLine.Size = New System.Drawing.Size(200, 19)
        Me.lblTimeOutReadyDrawingTradeLine.Text = "[lblTimeOutReadyDrawingTradeLine]"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem38, Me.ToolStripMenuItem39, Me.ToolStripMenuItem40, Me.ToolStripMenuItem41})
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItem32.Text = "Impact"
        '
        'ToolStripMenuItem38
        '
        Me.ToolStripMenuItem38.Name = "ToolStripMenuItem38"
        Me.ToolStripMenuItem38.Size = New System.Drawing.Size(108, 22)
        Me.ToolStripMenuItem38.Text = "Stock"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(108, 22)
        Me.ToolStripMenuItem39.Text = "Sector"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Size = New System.Drawing.Size(108, 22)
        Me.ToolStripMenuItem40.Text = "Gainer"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Size = New System.Drawing.Size(108, 22)
        Me.ToolStripMenuItem41.Text = "Loser"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem42, Me.ToolStripMenuItem43, Me.ToolStripMenuItem44, Me.ToolStripMenuItem45})
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItem33.Text = "Most Active (Main)"
        '
        'ToolStripMenuItem42
        '
        Me.ToolStripMenuItem42.Name = "ToolStripMenuItem42"
        Me.ToolStripMenuItem42.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem42.Text = "Volume"
        '
        'ToolStripMenuItem43
        '
        Me.ToolStripMenuItem43.Name = "ToolStripMenuItem43"
        Me.ToolStripMenuItem43.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem43.Text = "Value"
        '
        'ToolStripMenuItem44
        '
        Me.ToolStripMenuItem44.Name = "ToolStripMenuItem44"
        Me.ToolStripMenuItem44.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem44.Text = "Gainer"
        '
        'ToolStripMenuItem45
        '
        Me.ToolStripMenuItem45.Name = "ToolStripMenuItem45"
        Me.ToolStripMenuItem45.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem45.Text = "Loser"
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem46, Me.ToolStripMenuItem47, Me.ToolStripMenuItem48, Me.ToolStripMenuItem49})
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItem34.Text = "Most Active (Foreign)"
        '
        'ToolStripMenuItem46
        '
        Me.ToolStripMenuItem46.Name = "ToolStripMenuItem46"
        Me.ToolStripMenuItem46.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem46.Text = "Volume"
        '
        'ToolStripMenuItem47
        '
        Me.ToolStripMenuItem47.Name = "ToolStripMenuItem47"
        Me.ToolStripMenuItem47.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem47.Text = "Value"
        '
        'ToolStripMenuItem48
        '
        Me.ToolStripMenuItem48.Name = "ToolStripMenuItem48"
        Me.ToolStripMenuItem48.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem48.Text = "Gainer"
        '
        'ToolStripMenuItem49
        '
        Me.ToolStripMenuItem49.Name = "ToolStripMenuItem49"
        Me.ToolStripMenuItem49.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem49.Text = "Loser"
        '
        'ToolStripMenuItem35
        '
        Me.ToolStripMenuItem35.Name = "ToolStripMenuItem35"
        Me.ToolStripMenuItem35.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItem35.Text = "Top 30 Active"
        '
        'ToolStripMenuItem36
        '
        Me.ToolStripMenuItem36.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem50, Me.ToolStripMenuItem51, Me.ToolStripMenuItem52})
        Me.ToolStripMenuItem36.Name = "ToolStripMenuItem36"
        Me.ToolStripMenuItem36.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItem36.Text = "Most Active By Period"
        '
        'ToolStripMenuItem50
        '
        Me.ToolStripMenuItem50.Name = "ToolStripMenuItem50"
        Me.ToolStripMenuItem50.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem50.Text = "Trade"
        '
        'ToolStripMenuItem51
        '
        Me.ToolStripMenuItem51.Name = "ToolStripMenuItem51"
        Me.ToolStripMenuItem51.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem51.Text = "Volume"
        '
        'ToolStripMenuItem52
        '
        Me.ToolStripMenuItem52.Name = "ToolStripMenuItem52"
        Me.ToolStripMenuItem52.Size = New System.Drawing.Size(114, 22)
        Me.ToolStripMenuItem52.Text = "Value"
        '
        'ToolStripMenuItem37
        '
        Me.ToolStripMenuItem37.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem53, Me.ToolStripMenuItem54})
        Me.ToolStripMenuItem37.Name = "ToolStripMenuItem37"
        Me.ToolStripMenuItem37.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItem37.Text = "Project Open"
        '
        'ToolStripMenuItem53
        '
        Me.ToolStripMenuItem53.Name = "ToolStripMenuItem53"
        Me.ToolStripMenuItem53.Size = New System.Drawing.Size(108, 22)
        Me.ToolStripMenuItem53.Text = "Gainer"
        '
        'ToolStripMenuItem54
        '
        Me.ToolStripMenuItem54.Name = "ToolStripMenuItem54"
        Me.ToolStripMenuItem54.Size = New System.Drawing.Size(108, 22)
        Me.ToolStripMenuItem54.Text = "Loser"
        '
        'TimerStampCookies
        '
        Me.TimerStampCookies.Interval = 600000
        '
        'TimerPanelTemplate
        '
        Me.TimerPanelTemplate.Interval = 1000
        '
        'PanelNews
        '
        Me.PanelNews.BackColor = System.Drawing.SystemColors.Control
        Me.PanelNews.Controls.Add(Me.SplitContainer1)
        Me.PanelNews.Controls.Add(Me.PanelBtNewsBars)
        Me.PanelNews.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNews.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PanelNews.Location = New System.Drawing.Point(0, 622)
        Me.PanelNews.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelNews.Name = "PanelNews"
        Me.PanelNews.Size = New System.Drawing.Size(1863, 110)
        Me.PanelNews.TabIndex = 12
        Me.PanelNews.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Black
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.ForeColor = System.Drawing.Color.White
        Me.SplitContainer1.Location = New System.Drawing.Point(118, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelNewsDetail)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btHideTreeView)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtHideBCS)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Paneli2TradeWindow)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelNewsBroker)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(1745, 110)
        Me.SplitContainer1.SplitterDistance = 656
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 0
        '
        'PanelNewsDetail
        '
        Me.PanelNewsDetail.BackColor = System.Drawing.Color.Black
        Me.PanelNewsDetail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelNewsDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNewsDetail.Location = New System.Drawing.Point(15, 0)
        Me.PanelNewsDetail.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelNewsDetail.Name = "PanelNewsDetail"
        Me.PanelNewsDetail.Size = New System.Drawing.Size(1722, 110)
        Me.PanelNewsDetail.TabIndex = 54
        '
        'btHideTreeView
        '
        Me.btHideTreeView.BackColor = System.Drawing.Color.Black
        Me.btHideTreeView.BackgroundImage = Global.SmartPortal.My.Resources.Resources.Left_1
        Me.btHideTreeView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btHideTreeView.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btHideTreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.btHideTreeView.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btHideTreeView.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.btHideTreeView.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.btHideTreeView.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btHideTreeView.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btHideTreeView.ForeColor = System.Drawing.SystemColors.InfoText
        Me.btHideTreeView.Location = New System.Drawing.Point(0, 0)
        Me.btHideTreeView.Name = "btHideTreeView"
        Me.btHideTreeView.Size = New System.Drawing.Size(15, 110)
        Me.btHideTreeView.TabIndex = 2
        Me.ttDescription.SetToolTip(Me.btHideTreeView, "click here swap to tordano News")
        Me.btHideTreeView.UseVisualStyleBackColor = False
        Me.btHideTreeView.Visible = False
        '
        'BtHideBCS
        '
        Me.BtHideBCS.BackColor = System.Drawing.Color.Black
        Me.BtHideBCS.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtHideBCS.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtHideBCS.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtHideBCS.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.BtHideBCS.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.BtHideBCS.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.BtHideBCS.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtHideBCS.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.BtHideBCS.ForeColor = System.Drawing.SystemColors.InfoText
        Me.BtHideBCS.Location = New System.Drawing.Point(1737, 0)
        Me.BtHideBCS.Name = "BtHideBCS"
        Me.BtHideBCS.Size = New System.Drawing.Size(8, 110)
        Me.BtHideBCS.TabIndex = 57
        Me.ttDescription.SetToolTip(Me.BtHideBCS, "click here swap to BCS")
        Me.BtHideBCS.UseVisualStyleBackColor = False
        '
        'Paneli2TradeWindow
        '
        Me.Paneli2TradeWindow.BackColor = System.Drawing.Color.Black
        Me.Paneli2TradeWindow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Paneli2TradeWindow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Paneli2TradeWindow.Location = New System.Drawing.Point(0, 0)
        Me.Paneli2TradeWindow.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Paneli2TradeWindow.Name = "Paneli2TradeWindow"
        Me.Paneli2TradeWindow.Size = New System.Drawing.Size(1745, 110)
        Me.Paneli2TradeWindow.TabIndex = 58
        '
        'PanelNewsBroker
        '
        Me.PanelNewsBroker.BackColor = System.Drawing.Color.Black
        Me.PanelNewsBroker.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelNewsBroker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNewsBroker.Location = New System.Drawing.Point(0, 0)
        Me.PanelNewsBroker.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelNewsBroker.Name = "PanelNewsBroker"
        Me.PanelNewsBroker.Size = New System.Drawing.Size(96, 100)
        Me.PanelNewsBroker.TabIndex = 55
        '
        'PanelBtNewsBars
        '
        Me.PanelBtNewsBars.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelBtNewsBars.Controls.Add(Me.TreeViewNewBars)
        Me.PanelBtNewsBars.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelBtNewsBars.Location = New System.Drawing.Point(0, 0)
        Me.PanelBtNewsBars.Name = "PanelBtNewsBars"
        Me.PanelBtNewsBars.Size = New System.Drawing.Size(118, 110)
        Me.PanelBtNewsBars.TabIndex = 3
        Me.PanelBtNewsBars.Visible = False
        '
        'TreeViewNewBars
        '
        Me.TreeViewNewBars.BackColor = System.Drawing.Color.Black
        Me.TreeViewNewBars.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeViewNewBars.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeViewNewBars.ForeColor = System.Drawing.Color.Yellow
        Me.TreeViewNewBars.ImageIndex = 0
        Me.TreeViewNewBars.ImageList = Me.ImageListTV
        Me.TreeViewNewBars.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewNewBars.Name = "TreeViewNewBars"
        Me.TreeViewNewBars.SelectedImageIndex = 0
        Me.TreeViewNewBars.ShowRootLines = False
        Me.TreeViewNewBars.Size = New System.Drawing.Size(114, 106)
        Me.TreeViewNewBars.TabIndex = 0
        '
        'ImageListTV
        '
        Me.ImageListTV.ImageStream = CType(resources.GetObject("ImageListTV.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTV.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTV.Images.SetKeyName(0, "")
        Me.ImageListTV.Images.SetKeyName(1, "")
        Me.ImageListTV.Images.SetKeyName(2, "")
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(156, 6)
        '
        'FavuritesBrowserNemu
        '
        Me.FavuritesBrowserNemu.Name = "FavuritesBrowserNemu"
        Me.FavuritesBrowserNemu.Size = New System.Drawing.Size(159, 22)
        Me.FavuritesBrowserNemu.Text = "Favorites"
        '
        'TimerClosePanelTemplate
        '
        Me.TimerClosePanelTemplate.Interval = 1500
        '
        'ToolStripMostActive
        '
        Me.ToolStripMostActive.AutoSize = False
        Me.ToolStripMostActive.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripMostActive.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MostActiveButton1, Me.ToolStripSeparator29, Me.MostActiveButton2, Me.ToolStripSeparator30, Me.MostActiveButton3, Me.ToolStripSeparator41, Me.MostActiveButton4, Me.ToolStripSeparator59, Me.MostActiveButtonDR, Me.ToolStripSeparatorMostActiveDR, Me.MostActiveButtonETF, Me.ToolStripSeparatorETF})
        Me.ToolStripMostActive.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripMostActive.Name = "ToolStripMostActive"
        Me.ToolStripMostActive.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripMostActive.Size = New System.Drawing.Size(1863, 25)
        Me.ToolStripMostActive.TabIndex = 36
        Me.ToolStripMostActive.Text = "ToolStrip1"
        Me.ToolStripMostActive.Visible = False
        '
        'MostActiveButton1
        '
        Me.MostActiveButton1.Checked = True
        Me.MostActiveButton1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MostActiveButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MostActiveButton1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MostActiveButton1.Image = CType(resources.GetObject("MostActiveButton1.Image"), System.Drawing.Image)
        Me.MostActiveButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MostActiveButton1.Name = "MostActiveButton1"
        Me.MostActiveButton1.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(6, 25)
        '
        'MostActiveButton2
        '
        Me.MostActiveButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MostActiveButton2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MostActiveButton2.Image = CType(resources.GetObject("MostActiveButton2.Image"), System.Drawing.Image)
        Me.MostActiveButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MostActiveButton2.Name = "MostActiveButton2"
        Me.MostActiveButton2.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(6, 25)
        '
        'MostActiveButton3
        '
        Me.MostActiveButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MostActiveButton3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MostActiveButton3.Image = CType(resources.GetObject("MostActiveButton3.Image"), System.Drawing.Image)
        Me.MostActiveButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MostActiveButton3.Name = "MostActiveButton3"
        Me.MostActiveButton3.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator41
        '
        Me.ToolStripSeparator41.Name = "ToolStripSeparator41"
        Me.ToolStripSeparator41.Size = New System.Drawing.Size(6, 25)
        '
        'MostActiveButton4
        '
        Me.MostActiveButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MostActiveButton4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MostActiveButton4.Image = CType(resources.GetObject("MostActiveButton4.Image"), System.Drawing.Image)
        Me.MostActiveButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MostActiveButton4.Name = "MostActiveButton4"
        Me.MostActiveButton4.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator59
        '
        Me.ToolStripSeparator59.Name = "ToolStripSeparator59"
        Me.ToolStripSeparator59.Size = New System.Drawing.Size(6, 25)
        '
        'MostActiveButtonDR
        '
        Me.MostActiveButtonDR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MostActiveButtonDR.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MostActiveButtonDR.Image = CType(resources.GetObject("MostActiveButtonDR.Image"), System.Drawing.Image)
        Me.MostActiveButtonDR.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MostActiveButtonDR.Name = "MostActiveButtonDR"
        Me.MostActiveButtonDR.Size = New System.Drawing.Size(64, 22)
        Me.MostActiveButtonDR.Text = "DR Board"
        '
        'ToolStripSeparatorMostActiveDR
        '
        Me.ToolStripSeparatorMostActiveDR.Name = "ToolStripSeparatorMostActiveDR"
        Me.ToolStripSeparatorMostActiveDR.Size = New System.Drawing.Size(6, 25)
        '
        'MostActiveButtonETF
        '
        Me.MostActiveButtonETF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MostActiveButtonETF.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MostActiveButtonETF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MostActiveButtonETF.Name = "MostActiveButtonETF"
        Me.MostActiveButtonETF.Size = New System.Drawing.Size(66, 22)
        Me.MostActiveButtonETF.Text = "ETF Board"
        '
        'ToolStripSeparatorETF
        '
        Me.ToolStripSeparatorETF.Name = "ToolStripSeparatorETF"
        Me.ToolStripSeparatorETF.Size = New System.Drawing.Size(6, 25)
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'ContentPanel
        '
        Me.ContentPanel.Size = New System.Drawing.Size(894, 426)
        '
        'TabControlQBTemplate
        '
        Me.TabControlQBTemplate.Controls.Add(Me.tpStandardTemplate)
        Me.TabControlQBTemplate.Controls.Add(Me.tpCustomizeTemplate)
        Me.TabControlQBTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlQBTemplate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TabControlQBTemplate.Location = New System.Drawing.Point(0, 27)
        Me.TabControlQBTemplate.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabControlQBTemplate.Multiline = True
        Me.TabControlQBTemplate.Name = "TabControlQBTemplate"
        Me.TabControlQBTemplate.SelectedIndex = 0
        Me.TabControlQBTemplate.Size = New System.Drawing.Size(218, 315)
        Me.TabControlQBTemplate.TabIndex = 0
        '
        'tpStandardTemplate
        '
        Me.tpStandardTemplate.Controls.Add(Me.PanelStandard)
        Me.tpStandardTemplate.Location = New System.Drawing.Point(4, 22)
        Me.tpStandardTemplate.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.tpStandardTemplate.Name = "tpStandardTemplate"
        Me.tpStandardTemplate.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.tpStandardTemplate.Size = New System.Drawing.Size(210, 289)
        Me.tpStandardTemplate.TabIndex = 1
        Me.tpStandardTemplate.Tag = ""
        Me.tpStandardTemplate.Text = "Standard"
        Me.tpStandardTemplate.UseVisualStyleBackColor = True
        '
        'PanelStandard
        '
        Me.PanelStandard.AutoScroll = True
        Me.PanelStandard.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.PanelStandard.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelStandard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelStandard.Location = New System.Drawing.Point(2, 3)
        Me.PanelStandard.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelStandard.Name = "PanelStandard"
        Me.PanelStandard.Size = New System.Drawing.Size(206, 283)
        Me.PanelStandard.TabIndex = 9
        '
        'tpCustomizeTemplate
        '
        Me.tpCustomizeTemplate.Controls.Add(Me.PanelCustomize)
        Me.tpCustomizeTemplate.Controls.Add(Me.Panel2)
        Me.tpCustomizeTemplate.Location = New System.Drawing.Point(4, 22)
        Me.tpCustomizeTemplate.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.tpCustomizeTemplate.Name = "tpCustomizeTemplate"
        Me.tpCustomizeTemplate.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.tpCustomizeTemplate.Size = New System.Drawing.Size(210, 289)
        Me.tpCustomizeTemplate.TabIndex = 0
        Me.tpCustomizeTemplate.Tag = ""
        Me.tpCustomizeTemplate.Text = "Customize"
        Me.tpCustomizeTemplate.UseVisualStyleBackColor = True
        '
        'PanelCustomize
        '
        Me.PanelCustomize.AutoScroll = True
        Me.PanelCustomize.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.PanelCustomize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCustomize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCustomize.Location = New System.Drawing.Point(2, 26)
        Me.PanelCustomize.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelCustomize.Name = "PanelCustomize"
        Me.PanelCustomize.Size = New System.Drawing.Size(206, 260)
        Me.PanelCustomize.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtSearchTemplate)
        Me.Panel2.Controls.Add(Me.btAZ)
        Me.Panel2.Controls.Add(Me.btZA)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(2, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(206, 23)
        Me.Panel2.TabIndex = 0
        '
        'txtSearchTemplate
        '
        Me.txtSearchTemplate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearchTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSearchTemplate.Location = New System.Drawing.Point(0, 0)
        Me.txtSearchTemplate.Name = "txtSearchTemplate"
    End Sub
End Class
