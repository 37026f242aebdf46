Partial Class mdiPortal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPortal))
        Me.txtSearchTemplate.Size = New System.Drawing.Size(116, 20)
        Me.txtSearchTemplate.TabIndex = 2
        Me.btAZ.BackColor = System.Drawing.Color.Black
        Me.btAZ.Dock = System.Windows.Forms.DockStyle.Right
        Me.btAZ.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btAZ.ForeColor = System.Drawing.Color.White
        Me.btAZ.Location = New System.Drawing.Point(116, 0)
        Me.btAZ.Name = "btAZ"
        Me.btAZ.Size = New System.Drawing.Size(45, 23)
        Me.btAZ.TabIndex = 0
        Me.btAZ.Text = "A-Z"
        Me.btAZ.UseVisualStyleBackColor = False
        'btZA
        Me.btZA.BackColor = System.Drawing.Color.Black
        Me.btZA.Dock = System.Windows.Forms.DockStyle.Right
        Me.btZA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btZA.ForeColor = System.Drawing.Color.White
        Me.btZA.Location = New System.Drawing.Point(161, 0)
        Me.btZA.Name = "btZA"
        Me.btZA.Size = New System.Drawing.Size(45, 23)
        Me.btZA.TabIndex = 1
        Me.btZA.Text = "Z-A"
        Me.btZA.UseVisualStyleBackColor = False
        'PanelTop
        Me.PanelTop.BackColor = System.Drawing.SystemColors.Control
        Me.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTop.Controls.Add(Me.Splitter1)
        Me.PanelTop.Controls.Add(Me.ToolStripGraph1)
        Me.PanelTop.Controls.Add(Me.Panel1)
        Me.PanelTop.Controls.Add(Me.btCloseToolbarGraph)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 76)
        Me.PanelTop.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(1863, 24)
        Me.PanelTop.TabIndex = 45
        Me.PanelTop.Visible = False
        'Splitter1
        Me.Splitter1.BackColor = System.Drawing.Color.White
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(1364, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 22)
        Me.Splitter1.TabIndex = 60
        Me.Splitter1.TabStop = False
        'Panel1
        Me.Panel1.Controls.Add(Me.ButtonRemoveXMLGraph)
        Me.Panel1.Controls.Add(Me.ButtonAddXMLGraph)
        Me.Panel1.Controls.Add(Me.ComboBoxChart)
        Me.Panel1.Controls.Add(Me.btFolderTemplateGraph)
        Me.Panel1.Controls.Add(Me.LabelHideDate)
        Me.Panel1.Controls.Add(Me.PaneldtGraph)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(1369, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(468, 22)
        Me.Panel1.TabIndex = 59
        'ButtonRemoveXMLGraph
        Me.ButtonRemoveXMLGraph.BackColor = System.Drawing.Color.White
        Me.ButtonRemoveXMLGraph.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonRemoveXMLGraph.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRemoveXMLGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ButtonRemoveXMLGraph.Location = New System.Drawing.Point(404, 0)
        Me.ButtonRemoveXMLGraph.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ButtonRemoveXMLGraph.Name = "ButtonRemoveXMLGraph"
        Me.ButtonRemoveXMLGraph.Size = New System.Drawing.Size(62, 22)
        Me.ButtonRemoveXMLGraph.TabIndex = 62
        Me.ButtonRemoveXMLGraph.Text = "Remove"
        Me.ttDescription.SetToolTip(Me.ButtonRemoveXMLGraph, "Remove Template")
        Me.ButtonRemoveXMLGraph.UseVisualStyleBackColor = False
        'ButtonAddXMLGraph
        Me.ButtonAddXMLGraph.BackColor = System.Drawing.Color.White
        Me.ButtonAddXMLGraph.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonAddXMLGraph.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAddXMLGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ButtonAddXMLGraph.Location = New System.Drawing.Point(358, 0)
        Me.ButtonAddXMLGraph.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ButtonAddXMLGraph.Name = "ButtonAddXMLGraph"
        Me.ButtonAddXMLGraph.Size = New System.Drawing.Size(46, 22)
        Me.ButtonAddXMLGraph.TabIndex = 61
        Me.ButtonAddXMLGraph.Text = "Add"
        Me.ttDescription.SetToolTip(Me.ButtonAddXMLGraph, "Add Template")
        Me.ButtonAddXMLGraph.UseVisualStyleBackColor = False
        'ComboBoxChart
        Me.ComboBoxChart.Dock = System.Windows.Forms.DockStyle.Left
        Me.ComboBoxChart.FormattingEnabled = True
        Me.ComboBoxChart.Location = New System.Drawing.Point(263, 0)
        Me.ComboBoxChart.Name = "ComboBoxChart"
        Me.ComboBoxChart.Size = New System.Drawing.Size(95, 21)
        Me.ComboBoxChart.Sorted = True
        Me.ComboBoxChart.TabIndex = 60
        'btFolderTemplateGraph
        Me.btFolderTemplateGraph.BackColor = System.Drawing.SystemColors.Control
        Me.btFolderTemplateGraph.BackgroundImage = CType(resources.GetObject("btFolderTemplateGraph.BackgroundImage"), System.Drawing.Image)
        Me.btFolderTemplateGraph.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btFolderTemplateGraph.Dock = System.Windows.Forms.DockStyle.Left
        Me.btFolderTemplateGraph.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btFolderTemplateGraph.Location = New System.Drawing.Point(239, 0)
        Me.btFolderTemplateGraph.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btFolderTemplateGraph.Name = "btFolderTemplateGraph"
        Me.btFolderTemplateGraph.Size = New System.Drawing.Size(24, 22)
        Me.btFolderTemplateGraph.TabIndex = 64
        Me.ttDescription.SetToolTip(Me.btFolderTemplateGraph, "Add Template")
        Me.btFolderTemplateGraph.UseVisualStyleBackColor = False
        'LabelHideDate
        Me.LabelHideDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelHideDate.Image = CType(resources.GetObject("LabelHideDate.Image"), System.Drawing.Image)
        Me.LabelHideDate.Location = New System.Drawing.Point(212, 0)
        Me.LabelHideDate.Name = "LabelHideDate"
        Me.LabelHideDate.Size = New System.Drawing.Size(27, 22)
        Me.LabelHideDate.TabIndex = 63
        Me.LabelHideDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelHideDate.Visible = False
        'PaneldtGraph
        Me.PaneldtGraph.Controls.Add(Me.btGo)
        Me.PaneldtGraph.Controls.Add(Me.dtEndDate)
        Me.PaneldtGraph.Controls.Add(Me.dtStartDate)
        Me.PaneldtGraph.Dock = System.Windows.Forms.DockStyle.Left
        Me.PaneldtGraph.Location = New System.Drawing.Point(0, 0)
        Me.PaneldtGraph.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PaneldtGraph.Name = "PaneldtGraph"
        Me.PaneldtGraph.Size = New System.Drawing.Size(212, 22)
        Me.PaneldtGraph.TabIndex = 55
        'btGo
        Me.btGo.BackColor = System.Drawing.Color.White
        Me.btGo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btGo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btGo.Location = New System.Drawing.Point(180, 0)
        Me.btGo.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btGo.Name = "btGo"
        Me.btGo.Size = New System.Drawing.Size(32, 22)
        Me.btGo.TabIndex = 0
        Me.btGo.Text = "Go"
        Me.ttDescription.SetToolTip(Me.btGo, "Select Data")
        Me.btGo.UseVisualStyleBackColor = False
        'dtEndDate
        Me.dtEndDate.CustomFormat = "dd/MM/yy"
        Me.dtEndDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.dtEndDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.dtEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtEndDate.Location = New System.Drawing.Point(90, 0)
        Me.dtEndDate.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.dtEndDate.Name = "dtEndDate"
        Me.dtEndDate.Size = New System.Drawing.Size(90, 23)
        Me.dtEndDate.TabIndex = 2
        'dtStartDate
        Me.dtStartDate.CustomFormat = "dd/MM/yy"
        Me.dtStartDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.dtStartDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.dtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStartDate.Location = New System.Drawing.Point(0, 0)
        Me.dtStartDate.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.dtStartDate.Name = "dtStartDate"
        Me.dtStartDate.Size = New System.Drawing.Size(90, 23)
        Me.dtStartDate.TabIndex = 1
        'btCloseToolbarGraph
        Me.btCloseToolbarGraph.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btCloseToolbarGraph.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btCloseToolbarGraph.Dock = System.Windows.Forms.DockStyle.Right
        Me.btCloseToolbarGraph.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btCloseToolbarGraph.ForeColor = System.Drawing.Color.Maroon
        Me.btCloseToolbarGraph.Image = CType(resources.GetObject("btCloseToolbarGraph.Image"), System.Drawing.Image)
        Me.btCloseToolbarGraph.Location = New System.Drawing.Point(1837, 0)
        Me.btCloseToolbarGraph.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btCloseToolbarGraph.Name = "btCloseToolbarGraph"
        Me.btCloseToolbarGraph.Size = New System.Drawing.Size(24, 22)
        Me.btCloseToolbarGraph.TabIndex = 58
        Me.btCloseToolbarGraph.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ttDescription.SetToolTip(Me.btCloseToolbarGraph, "Close")
        Me.btCloseToolbarGraph.UseVisualStyleBackColor = False
        'PanelLeft
        Me.PanelLeft.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PanelLeft.Controls.Add(Me.QuickBarMenu)
        Me.PanelLeft.Controls.Add(Me.ToolStripMenuSmall)
        Me.PanelLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelLeft.Location = New System.Drawing.Point(0, 100)
        Me.PanelLeft.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelLeft.Name = "PanelLeft"
        Me.PanelLeft.Size = New System.Drawing.Size(22, 520)
        Me.PanelLeft.TabIndex = 46
        Me.PanelLeft.Visible = False
        'QuickBarMenu
        Me.QuickBarMenu.BackColor = System.Drawing.SystemColors.Control
        Me.QuickBarMenu.bgColor = System.Drawing.SystemColors.Control
        Me.QuickBarMenu.BorderColor = System.Drawing.Color.Gray
        Me.QuickBarMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QuickBarMenu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.QuickBarMenu.FontColor = System.Drawing.Color.DarkBlue
        Me.QuickBarMenu.HoverColor = System.Drawing.Color.Orange
        Me.QuickBarMenu.Location = New System.Drawing.Point(0, 0)
        Me.QuickBarMenu.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.QuickBarMenu.Name = "QuickBarMenu"
        Me.QuickBarMenu.Size = New System.Drawing.Size(22, 426)
        Me.QuickBarMenu.TabIndex = 32
        Me.QuickBarMenu.Visible = False
        'ToolStripMenuSmall
        Me.ToolStripMenuSmall.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripMenuSmall.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripMenuSmall.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMenuSmall.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripMenuSmall.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuickButtonNewTemplate, Me.QuickSave, Me.QuickSaveAs, Me.QuickButtonDelete})
        Me.ToolStripMenuSmall.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStripMenuSmall.Location = New System.Drawing.Point(0, 426)
        Me.ToolStripMenuSmall.Name = "ToolStripMenuSmall"
        Me.ToolStripMenuSmall.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripMenuSmall.Size = New System.Drawing.Size(22, 94)
        Me.ToolStripMenuSmall.TabIndex = 47
        Me.ToolStripMenuSmall.Text = "ToolStrip3"
        'QuickButtonNewTemplate
        Me.QuickButtonNewTemplate.AutoSize = False
        Me.QuickButtonNewTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.QuickButtonNewTemplate.Image = My.Resources.Resources.Final_New_Temp
        Me.QuickButtonNewTemplate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.QuickButtonNewTemplate.Name = "QuickButtonNewTemplate"
        Me.QuickButtonNewTemplate.Size = New System.Drawing.Size(20, 20)
        Me.QuickButtonNewTemplate.Text = "&New"
        Me.QuickButtonNewTemplate.ToolTipText = "New Template"
        'QuickSave
        Me.QuickSave.AutoSize = False
        Me.QuickSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.QuickSave.Image = My.Resources.Resources.Final_Save_Temp
        Me.QuickSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.QuickSave.Name = "QuickSave"
        Me.QuickSave.Size = New System.Drawing.Size(20, 20)
        Me.QuickSave.Text = "&Save"
        Me.QuickSave.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.QuickSave.ToolTipText = "Save Template"
        'QuickSaveAs
        Me.QuickSaveAs.AutoSize = False
        Me.QuickSaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.QuickSaveAs.Image = My.Resources.Resources.Final_Save_As
        Me.QuickSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.QuickSaveAs.Name = "QuickSaveAs"
        Me.QuickSaveAs.Size = New System.Drawing.Size(20, 20)
        Me.QuickSaveAs.Text = "&Save"
        Me.QuickSaveAs.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.QuickSaveAs.ToolTipText = "Save as Template..."
        'QuickButtonDelete
        Me.QuickButtonDelete.AutoSize = False
        Me.QuickButtonDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.QuickButtonDelete.Image = My.Resources.Resources.Final_Delete__1_
        Me.QuickButtonDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.QuickButtonDelete.Name = "QuickButtonDelete"
        Me.QuickButtonDelete.Size = New System.Drawing.Size(20, 20)
        Me.QuickButtonDelete.Text = "&Delete"
        Me.QuickButtonDelete.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.QuickButtonDelete.ToolTipText = "Delete Template"
        'ToolStripGraphRight
        Me.ToolStripGraphRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripGraphRight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripGraphRight.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripGraphRight.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripGraphRight.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator38, Me.BTShowData, Me.ShowIndicatorDialogButton, Me.ShowChartPropertiesDialogButton, Me.btAddIndicator, Me.btRemoveIndicator, Me.ToolStripSeparator25, Me.ToolStripPS, Me.btZoomIn, Me.btZoomOut, Me.ResetZoomButton, Me.ToolStripSeparator8, Me.ToolStripButton5, Me.ToolStripSeparator34, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButtonVa, Me.ToolStripButton1, Me.tsCmp, Me.tsGraphFormular, Me.ToolStripSeparator42, Me.btFN, Me.ToolStripSeparator22, Me.HelpB})
        Me.ToolStripGraphRight.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStripGraphRight.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripGraphRight.Name = "ToolStripGraphRight"
        Me.ToolStripGraphRight.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripGraphRight.Size = New System.Drawing.Size(22, 518)
        Me.ToolStripGraphRight.TabIndex = 49
        Me.ToolStripGraphRight.Text = "ToolStrip3"
        'ToolStripSeparator38
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        Me.ToolStripSeparator38.Size = New System.Drawing.Size(20, 6)
        'BTShowData
        Me.BTShowData.AutoSize = False
        Me.BTShowData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BTShowData.Image = CType(resources.GetObject("BTShowData.Image"), System.Drawing.Image)
        Me.BTShowData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BTShowData.Name = "BTShowData"
        Me.BTShowData.Size = New System.Drawing.Size(20, 20)
        Me.BTShowData.ToolTipText = "Show Data"
        'ShowIndicatorDialogButton
        Me.ShowIndicatorDialogButton.AutoSize = False
        Me.ShowIndicatorDialogButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShowIndicatorDialogButton.Image = CType(resources.GetObject("ShowIndicatorDialogButton.Image"), System.Drawing.Image)
        Me.ShowIndicatorDialogButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ShowIndicatorDialogButton.Name = "ShowIndicatorDialogButton"
        Me.ShowIndicatorDialogButton.Size = New System.Drawing.Size(20, 20)
        Me.ShowIndicatorDialogButton.ToolTipText = "Indicator Properties"
        'ShowChartPropertiesDialogButton
        Me.ShowChartPropertiesDialogButton.AutoSize = False
        Me.ShowChartPropertiesDialogButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShowChartPropertiesDialogButton.Image = CType(resources.GetObject("ShowChartPropertiesDialogButton.Image"), System.Drawing.Image)
        Me.ShowChartPropertiesDialogButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ShowChartPropertiesDialogButton.Name = "ShowChartPropertiesDialogButton"
        Me.ShowChartPropertiesDialogButton.Size = New System.Drawing.Size(20, 20)
        Me.ShowChartPropertiesDialogButton.ToolTipText = "Chart Properties"
        'btAddIndicator
        Me.btAddIndicator.AutoSize = False
        Me.btAddIndicator.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btAddIndicator.Image = CType(resources.GetObject("btAddIndicator.Image"), System.Drawing.Image)
        Me.btAddIndicator.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btAddIndicator.Name = "btAddIndicator"
        Me.btAddIndicator.Size = New System.Drawing.Size(20, 20)
        Me.btAddIndicator.ToolTipText = "Add Indicator"
        'btRemoveIndicator
        Me.btRemoveIndicator.AutoSize = False
        Me.btRemoveIndicator.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btRemoveIndicator.Image = CType(resources.GetObject("btRemoveIndicator.Image"), System.Drawing.Image)
        Me.btRemoveIndicator.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btRemoveIndicator.Name = "btRemoveIndicator"
        Me.btRemoveIndicator.Size = New System.Drawing.Size(20, 20)
        Me.btRemoveIndicator.ToolTipText = "Remove Indicator"
        'ToolStripSeparator25
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(20, 6)
        'ToolStripPS
        Me.ToolStripPS.AutoSize = False
        Me.ToolStripPS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem126, Me.RenkoMenuItem, Me.KagiMenuItem, Me.ThreeLineBreakMenuItem, Me.CandleVolumeMenuItem, Me.EQVolumeMenuItem, Me.EQVolumeShadowMenuItem, Me.PointFigureMenuItem})
        Me.ToolStripPS.Image = CType(resources.GetObject("ToolStripPS.Image"), System.Drawing.Image)
        Me.ToolStripPS.ImageTransparentColor = System.Drawing.Color.BlueViolet
        Me.ToolStripPS.Name = "ToolStripPS"
        Me.ToolStripPS.Size = New System.Drawing.Size(20, 20)
        Me.ToolStripPS.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.ToolStripPS.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        'ToolStripMenuItem126
        Me.ToolStripMenuItem126.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CandlePsMenuItem, Me.LinePSMenuItem, Me.BarPSMenuItem, Me.OpenClosePSMenuItem, Me.HeikinashiToolStripMenuItem, Me.BreakStrongTrendToolStripMenuItem})
        Me.ToolStripMenuItem126.Image = CType(resources.GetObject("ToolStripMenuItem126.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem126.Name = "ToolStripMenuItem126"
        Me.ToolStripMenuItem126.Size = New System.Drawing.Size(170, 26)
        Me.ToolStripMenuItem126.Text = "Standard"
        'CandlePsMenuItem
        Me.CandlePsMenuItem.Image = CType(resources.GetObject("CandlePsMenuItem.Image"), System.Drawing.Image)
        Me.CandlePsMenuItem.Name = "CandlePsMenuItem"
        Me.CandlePsMenuItem.Size = New System.Drawing.Size(202, 26)
        Me.CandlePsMenuItem.Text = "Candle"
        Me.CandlePsMenuItem.ToolTipText = "Candle"
        'LinePSMenuItem
        Me.LinePSMenuItem.Image = CType(resources.GetObject("LinePSMenuItem.Image"), System.Drawing.Image)
        Me.LinePSMenuItem.Name = "LinePSMenuItem"
        Me.LinePSMenuItem.Size = New System.Drawing.Size(202, 26)
        Me.LinePSMenuItem.Text = "Line"
        Me.LinePSMenuItem.ToolTipText = "Line"
        'BarPSMenuItem
        Me.BarPSMenuItem.Image = CType(resources.GetObject("BarPSMenuItem.Image"), System.Drawing.Image)
        Me.BarPSMenuItem.Name = "BarPSMenuItem"
        Me.BarPSMenuItem.Size = New System.Drawing.Size(202, 26)
        Me.BarPSMenuItem.Text = "Bar"
        Me.BarPSMenuItem.ToolTipText = "Bar"
        'OpenClosePSMenuItem
        Me.OpenClosePSMenuItem.Image = CType(resources.GetObject("OpenClosePSMenuItem.Image"), System.Drawing.Image)
        Me.OpenClosePSMenuItem.Name = "OpenClosePSMenuItem"
        Me.OpenClosePSMenuItem.Size = New System.Drawing.Size(202, 26)
        Me.OpenClosePSMenuItem.Text = "Open-Close"
        Me.OpenClosePSMenuItem.ToolTipText = "OpenClose"
        'HeikinashiToolStripMenuItem
        Me.HeikinashiToolStripMenuItem.Image = CType(resources.GetObject("HeikinashiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.HeikinashiToolStripMenuItem.Name = "HeikinashiToolStripMenuItem"
        Me.HeikinashiToolStripMenuItem.Size = New System.Drawing.Size(202, 26)
        Me.HeikinashiToolStripMenuItem.Text = "Heikin-Ashi"
        'BreakStrongTrendToolStripMenuItem
        Me.BreakStrongTrendToolStripMenuItem.Image = CType(resources.GetObject("BreakStrongTrendToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BreakStrongTrendToolStripMenuItem.Name = "BreakStrongTrendToolStripMenuItem"
        Me.BreakStrongTrendToolStripMenuItem.Size = New System.Drawing.Size(202, 26)
        Me.BreakStrongTrendToolStripMenuItem.Text = "Break Strong Trend (tordaNo)"
        'RenkoMenuItem
        Me.RenkoMenuItem.Image = CType(resources.GetObject("RenkoMenuItem.Image"), System.Drawing.Image)
        Me.RenkoMenuItem.Name = "RenkoMenuItem"
        Me.RenkoMenuItem.Size = New System.Drawing.Size(170, 26)
        Me.RenkoMenuItem.Text = "Renko"
        Me.RenkoMenuItem.ToolTipText = "Renko"
        'KagiMenuItem
        Me.KagiMenuItem.Image = CType(resources.GetObject("KagiMenuItem.Image"), System.Drawing.Image)
        Me.KagiMenuItem.Name = "KagiMenuItem"
        Me.KagiMenuItem.Size = New System.Drawing.Size(170, 26)
        Me.KagiMenuItem.Text = "Kagi"
        Me.KagiMenuItem.ToolTipText = "Kagi"
        'ThreeLineBreakMenuItem
        Me.ThreeLineBreakMenuItem.Image = CType(resources.GetObject("ThreeLineBreakMenuItem.Image"), System.Drawing.Image)
        Me.ThreeLineBreakMenuItem.Name = "ThreeLineBreakMenuItem"
        Me.ThreeLineBreakMenuItem.Size = New System.Drawing.Size(170, 26)
        Me.ThreeLineBreakMenuItem.Text = "Three Line Break"
        Me.ThreeLineBreakMenuItem.ToolTipText = "ThreeLineBreak"
        'CandleVolumeMenuItem
        Me.CandleVolumeMenuItem.Image = CType(resources.GetObject("CandleVolumeMenuItem.Image"), System.Drawing.Image)
        Me.CandleVolumeMenuItem.Name = "CandleVolumeMenuItem"
        Me.CandleVolumeMenuItem.Size = New System.Drawing.Size(170, 26)
        Me.CandleVolumeMenuItem.Text = "Candle Volume"
        Me.CandleVolumeMenuItem.ToolTipText = "CandleVolume"
        'EQVolumeMenuItem
        Me.EQVolumeMenuItem.Image = CType(resources.GetObject("EQVolumeMenuItem.Image"), System.Drawing.Image)
        Me.EQVolumeMenuItem.Name = "EQVolumeMenuItem"
        Me.EQVolumeMenuItem.Size = New System.Drawing.Size(170, 26)
        Me.EQVolumeMenuItem.Text = "EQ Volume"
        Me.EQVolumeMenuItem.ToolTipText = "EQVolume"
        'EQVolumeShadowMenuItem
        Me.EQVolumeShadowMenuItem.Image = CType(resources.GetObject("EQVolumeShadowMenuItem.Image"), System.Drawing.Image)
        Me.EQVolumeShadowMenuItem.Name = "EQVolumeShadowMenuItem"
        Me.EQVolumeShadowMenuItem.Size = New System.Drawing.Size(170, 26)
        Me.EQVolumeShadowMenuItem.Text = "EQ Volume Shadow"
        Me.EQVolumeShadowMenuItem.ToolTipText = "EQVolumeShadow"
        'PointFigureMenuItem
        Me.PointFigureMenuItem.Image = CType(resources.GetObject("PointFigureMenuItem.Image"), System.Drawing.Image)
        Me.PointFigureMenuItem.Name = "PointFigureMenuItem"
        Me.PointFigureMenuItem.Size = New System.Drawing.Size(170, 26)
        Me.PointFigureMenuItem.Text = "Point Figure"
        Me.PointFigureMenuItem.ToolTipText = "PointFigure"
        'btZoomIn
        Me.btZoomIn.AutoSize = False
        Me.btZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btZoomIn.Image = CType(resources.GetObject("btZoomIn.Image"), System.Drawing.Image)
        Me.btZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btZoomIn.Name = "btZoomIn"
        Me.btZoomIn.Size = New System.Drawing.Size(20, 20)
        Me.btZoomIn.Text = "ToolStripButton1"
        Me.btZoomIn.ToolTipText = "Zoom In"
        'btZoomOut
        Me.btZoomOut.AutoSize = False
        Me.btZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btZoomOut.Image = CType(resources.GetObject("btZoomOut.Image"), System.Drawing.Image)
        Me.btZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btZoomOut.Name = "btZoomOut"
        Me.btZoomOut.Size = New System.Drawing.Size(20, 20)
        Me.btZoomOut.Text = "ToolStripButton3"
        Me.btZoomOut.ToolTipText = "Zoom Out"
        'ResetZoomButton
        Me.ResetZoomButton.AutoSize = False
        Me.ResetZoomButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResetZoomButton.Image = CType(resources.GetObject("ResetZoomButton.Image"), System.Drawing.Image)
        Me.ResetZoomButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ResetZoomButton.Name = "ResetZoomButton"
        Me.ResetZoomButton.Size = New System.Drawing.Size(20, 20)
        Me.ResetZoomButton.ToolTipText = "Reset Zoom"
        'ToolStripSeparator8
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(20, 6)
        'ToolStripButton5
        Me.ToolStripButton5.AutoSize = False
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(20, 20)
        Me.ToolStripButton5.Text = "ToolStripButton5"
        Me.ToolStripButton5.ToolTipText = "Show List Symbol"
        'ToolStripSeparator34
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(20, 6)
        'ToolStripButton6
        Me.ToolStripButton6.AutoSize = False
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.SystemColors.Control
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(20, 20)
        Me.ToolStripButton6.Text = "ToolStripButton6"
        Me.ToolStripButton6.ToolTipText = "Beta View"
        'ToolStripButton7
        Me.ToolStripButton7.AutoSize = False
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(20, 17)
        Me.ToolStripButton7.Text = "RA"
        Me.ToolStripButton7.ToolTipText = "Return Analysis"
        'ToolStripButtonVa
        Me.ToolStripButtonVa.AutoSize = False
        Me.ToolStripButtonVa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonVa.Image = CType(resources.GetObject("ToolStripButtonVa.Image"), System.Drawing.Image)
        Me.ToolStripButtonVa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonVa.Name = "ToolStripButtonVa"
        Me.ToolStripButtonVa.Size = New System.Drawing.Size(20, 17)
        Me.ToolStripButtonVa.Text = "VA"
        Me.ToolStripButtonVa.ToolTipText = "Volume Analysis"
        'ToolStripButton1
        Me.ToolStripButton1.AutoSize = False
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(20, 17)
        Me.ToolStripButton1.Text = "%P"
        'tsCmp
        Me.tsCmp.AutoSize = False
        Me.tsCmp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsCmp.Image = CType(resources.GetObject("tsCmp.Image"), System.Drawing.Image)
        Me.tsCmp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCmp.Name = "tsCmp"
        Me.tsCmp.Size = New System.Drawing.Size(20, 17)
        Me.tsCmp.Text = "CP"
        Me.tsCmp.ToolTipText = "Compare Symbol"
        'tsGraphFormular
        Me.tsGraphFormular.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsGraphFormular.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsGraphFormular.ForeColor = System.Drawing.Color.RoyalBlue
        Me.tsGraphFormular.Image = CType(resources.GetObject("tsGraphFormular.Image"), System.Drawing.Image)
        Me.tsGraphFormular.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsGraphFormular.Name = "tsGraphFormular"
        Me.tsGraphFormular.Size = New System.Drawing.Size(20, 17)
        Me.tsGraphFormular.Text = "CF"
        Me.tsGraphFormular.ToolTipText = " Chart Formular"
        'ToolStripSeparator42
        Me.ToolStripSeparator42.Name = "ToolStripSeparator42"
        Me.ToolStripSeparator42.Size = New System.Drawing.Size(20, 6)
        'btFN
        Me.btFN.AutoSize = False
        Me.btFN.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btFN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btFN.Image = CType(resources.GetObject("btFN.Image"), System.Drawing.Image)
        Me.btFN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btFN.Name = "btFN"
        Me.btFN.Size = New System.Drawing.Size(20, 17)
        Me.btFN.Text = "UF"
        Me.btFN.ToolTipText = "Utility Function"
        'ToolStripSeparator22
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(20, 6)
        'HelpB
        Me.HelpB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpB.Image = CType(resources.GetObject("HelpB.Image"), System.Drawing.Image)
        Me.HelpB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpB.Name = "HelpB"
        Me.HelpB.Size = New System.Drawing.Size(20, 24)
        Me.HelpB.Text = "Help Online"
        'PanelBottom
        Me.PanelBottom.BackColor = System.Drawing.SystemColors.Control
        Me.PanelBottom.Controls.Add(Me.PanelTabCustomControl)
        Me.PanelBottom.Controls.Add(Me.PanelBrowser)
        Me.PanelBottom.Controls.Add(Me.PanelButtonBrowser)
        Me.PanelBottom.Controls.Add(Me.ToolStripToolBar)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.ForeColor = System.Drawing.Color.Black
        Me.PanelBottom.Location = New System.Drawing.Point(0, 732)
        Me.PanelBottom.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(1863, 24)
        Me.PanelBottom.TabIndex = 48
        Me.PanelBottom.Visible = False
        'PanelTabCustomControl
        Me.PanelTabCustomControl.BackColor = System.Drawing.Color.Lavender
        Me.PanelTabCustomControl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelTabCustomControl.Controls.Add(Me.TabControlTemplate)
        Me.PanelTabCustomControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTabCustomControl.Location = New System.Drawing.Point(245, 0)
        Me.PanelTabCustomControl.Name = "PanelTabCustomControl"
        Me.PanelTabCustomControl.Size = New System.Drawing.Size(1556, 24)
        Me.PanelTabCustomControl.TabIndex = 56
        'TabControlTemplate
        Me.TabControlTemplate.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControlTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlTemplate.ImageList = Me.ImageList1
        Me.TabControlTemplate.ItemSize = New System.Drawing.Size(0, 15)
        Me.TabControlTemplate.Location = New System.Drawing.Point(0, 0)
        Me.TabControlTemplate.Name = "TabControlTemplate"
        Me.TabControlTemplate.Padding = New System.Drawing.Point(9, 0)
        Me.TabControlTemplate.SelectedIndex = 0
        Me.TabControlTemplate.Size = New System.Drawing.Size(1552, 20)
        Me.TabControlTemplate.TabIndex = 0
        'PanelBrowser
        Me.PanelBrowser.Controls.Add(Me.ToolStripGroupBrowser)
        Me.PanelBrowser.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelBrowser.Location = New System.Drawing.Point(131, 0)
        Me.PanelBrowser.Name = "PanelBrowser"
        Me.PanelBrowser.Size = New System.Drawing.Size(114, 24)
        Me.PanelBrowser.TabIndex = 56
        Me.PanelBrowser.Visible = False
        'ToolStripGroupBrowser
        Me.ToolStripGroupBrowser.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripGroupBrowser.CanOverflow = False
        Me.ToolStripGroupBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripGroupBrowser.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripGroupBrowser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator28, Me.ToolStripBrowser})
        Me.ToolStripGroupBrowser.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripGroupBrowser.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripGroupBrowser.Name = "ToolStripGroupBrowser"
        Me.ToolStripGroupBrowser.Size = New System.Drawing.Size(114, 24)
        Me.ToolStripGroupBrowser.TabIndex = 0
        Me.ToolStripGroupBrowser.Text = "ToolStrip1"
        'ToolStripSeparator28
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(6, 24)
        'ToolStripBrowser
        Me.ToolStripBrowser.AutoToolTip = False
        Me.ToolStripBrowser.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripBrowser.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripBrowser.ForeColor = System.Drawing.Color.Black
        Me.ToolStripBrowser.Image = CType(resources.GetObject("ToolStripBrowser.Image"), System.Drawing.Image)
        Me.ToolStripBrowser.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBrowser.Name = "ToolStripBrowser"
        Me.ToolStripBrowser.Size = New System.Drawing.Size(90, 21)
        Me.ToolStripBrowser.Text = "(0)  Browsers"
        'PanelButtonBrowser
        Me.PanelButtonBrowser.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.PanelButtonBrowser.Controls.Add(Me.ToolStripButtonBrowser)
        Me.PanelButtonBrowser.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelButtonBrowser.Location = New System.Drawing.Point(0, 0)
        Me.PanelButtonBrowser.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelButtonBrowser.Name = "PanelButtonBrowser"
        Me.PanelButtonBrowser.Size = New System.Drawing.Size(131, 24)
        Me.PanelButtonBrowser.TabIndex = 52
        'ToolStripButtonBrowser
        Me.ToolStripButtonBrowser.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripButtonBrowser.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ToolStripButtonBrowser.CanOverflow = False
        Me.ToolStripButtonBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripButtonBrowser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButtonBrowser.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripButtonBrowser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator33, Me.ButtonWebBrowser, Me.ToolStripSeparator39, Me.SmartProgressbar})
        Me.ToolStripButtonBrowser.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripButtonBrowser.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripButtonBrowser.Name = "ToolStripButtonBrowser"
        Me.ToolStripButtonBrowser.Size = New System.Drawing.Size(131, 24)
        Me.ToolStripButtonBrowser.TabIndex = 49
        Me.ToolStripButtonBrowser.Text = "ToolStrip1"
        'ToolStripSeparator33
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        Me.ToolStripSeparator33.Size = New System.Drawing.Size(6, 24)
        'ButtonWebBrowser
        Me.ButtonWebBrowser.AutoToolTip = False
        Me.ButtonWebBrowser.BackColor = System.Drawing.Color.Transparent
        Me.ButtonWebBrowser.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewWebBrowserToolStripMenuItem, Me.ToolStripSeparator14, Me.ToolStripFavorites})
        Me.ButtonWebBrowser.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ButtonWebBrowser.ForeColor = System.Drawing.Color.Black
        Me.ButtonWebBrowser.ImageTransparentColor = System.Drawing.Color.Black
        Me.ButtonWebBrowser.Name = "ButtonWebBrowser"
        Me.ButtonWebBrowser.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ButtonWebBrowser.RightToLeftAutoMirrorImage = True
        Me.ButtonWebBrowser.Size = New System.Drawing.Size(93, 21)
        Me.ButtonWebBrowser.Text = "Smart Browser"
        Me.ButtonWebBrowser.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        'NewWebBrowserToolStripMenuItem
        Me.NewWebBrowserToolStripMenuItem.Name = "NewWebBrowserToolStripMenuItem"
        Me.NewWebBrowserToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.NewWebBrowserToolStripMenuItem.Text = "New Web Browser"
        'ToolStripSeparator14
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(159, 6)
        'ToolStripFavorites
        Me.ToolStripFavorites.Name = "ToolStripFavorites"
        Me.ToolStripFavorites.Size = New System.Drawing.Size(162, 22)
        Me.ToolStripFavorites.Text = "Favorites"
        'ToolStripSeparator39
        Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
        Me.ToolStripSeparator39.Size = New System.Drawing.Size(6, 24)
        'SmartProgressbar
        Me.SmartProgressbar.Name = "SmartProgressbar"
        Me.SmartProgressbar.Size = New System.Drawing.Size(100, 21)
        Me.SmartProgressbar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.SmartProgressbar.Visible = False
        'ToolStripToolBar
        Me.ToolStripToolBar.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripToolBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStripToolBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripToolBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator43, Me.btdisplayVolume, Me.ToolStripSeparator35, Me.ToolStripButtonNews})
        Me.ToolStripToolBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripToolBar.Location = New System.Drawing.Point(1801, 0)
        Me.ToolStripToolBar.Name = "ToolStripToolBar"
        Me.ToolStripToolBar.Size = New System.Drawing.Size(62, 24)
        Me.ToolStripToolBar.TabIndex = 49
        'ToolStripSeparator43
        Me.ToolStripSeparator43.Name = "ToolStripSeparator43"
        Me.ToolStripSeparator43.Size = New System.Drawing.Size(6, 24)
        'btdisplayVolume
        Me.btdisplayVolume.AutoToolTip = False
        Me.btdisplayVolume.BackColor = System.Drawing.Color.Transparent
        Me.btdisplayVolume.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btdisplayVolume.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btdisplayVolume.Image = CType(resources.GetObject("btdisplayVolume.Image"), System.Drawing.Image)
        Me.btdisplayVolume.ImageTransparentColor = System.Drawing.Color.White
        Me.btdisplayVolume.Name = "btdisplayVolume"
        Me.btdisplayVolume.Size = New System.Drawing.Size(23, 21)
        'ToolStripSeparator35
        Me.ToolStripSeparator35.Name = "ToolStripSeparator35"
        Me.ToolStripSeparator35.Size = New System.Drawing.Size(6, 24)
        'ToolStripButtonNews
        Me.ToolStripButtonNews.AutoToolTip = False
        Me.ToolStripButtonNews.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripButtonNews.Image = CType(resources.GetObject("ToolStripButtonNews.Image"), System.Drawing.Image)
        Me.ToolStripButtonNews.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonNews.Name = "ToolStripButtonNews"
        Me.ToolStripButtonNews.Size = New System.Drawing.Size(24, 21)
        Me.ToolStripButtonNews.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        'PanelTemplate
        Me.PanelTemplate.Controls.Add(Me.TabControlQBTemplate)
        Me.PanelTemplate.Controls.Add(Me.PanelQBTemplate)
        Me.PanelTemplate.Controls.Add(Me.SplitterQuickBar)
        Me.PanelTemplate.Location = New System.Drawing.Point(32, 107)
        Me.PanelTemplate.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelTemplate.Name = "PanelTemplate"
        Me.PanelTemplate.Size = New System.Drawing.Size(220, 342)
        Me.PanelTemplate.TabIndex = 52
        Me.PanelTemplate.Visible = False
        'PanelQBTemplate
        Me.PanelQBTemplate.AutoSize = True
        Me.PanelQBTemplate.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.PanelQBTemplate.Controls.Add(Me.ToolStripQBTOP)
        Me.PanelQBTemplate.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelQBTemplate.Location = New System.Drawing.Point(0, 0)
        Me.PanelQBTemplate.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PanelQBTemplate.Name = "PanelQBTemplate"
        Me.PanelQBTemplate.Size = New System.Drawing.Size(218, 27)
        Me.PanelQBTemplate.TabIndex = 1
        'ToolStripQBTOP
        Me.ToolStripQBTOP.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ToolStripQBTOP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripQBTOP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripQBTOP.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripQBTOP.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripQBTOP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabelQBTOP, Me.ButtonCloseTemplate, Me.PinQuickBar})
        Me.ToolStripQBTOP.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripQBTOP.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripQBTOP.Name = "ToolStripQBTOP"
        Me.ToolStripQBTOP.Size = New System.Drawing.Size(218, 27)
        Me.ToolStripQBTOP.TabIndex = 4
        Me.ToolStripQBTOP.Text = "ToolStrip1"
        'ToolStripLabelQBTOP
        Me.ToolStripLabelQBTOP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLabelQBTOP.ForeColor = System.Drawing.Color.White
        Me.ToolStripLabelQBTOP.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripLabelQBTOP.Name = "ToolStripLabelQBTOP"
        Me.ToolStripLabelQBTOP.Size = New System.Drawing.Size(99, 24)
        Me.ToolStripLabelQBTOP.Text = "Select Template"
        'ButtonCloseTemplate
        Me.ButtonCloseTemplate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonCloseTemplate.BackColor = System.Drawing.Color.Transparent
        Me.ButtonCloseTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ButtonCloseTemplate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonCloseTemplate.ForeColor = System.Drawing.Color.White
        Me.ButtonCloseTemplate.Name = "ButtonCloseTemplate"
        Me.ButtonCloseTemplate.Size = New System.Drawing.Size(23, 24)
        Me.ButtonCloseTemplate.Text = "X"
        'PinQuickBar
        Me.PinQuickBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.PinQuickBar.BackColor = System.Drawing.Color.Transparent
        Me.PinQuickBar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PinQuickBar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PinQuickBar.Image = CType(resources.GetObject("PinQuickBar.Image"), System.Drawing.Image)
        Me.PinQuickBar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PinQuickBar.Name = "PinQuickBar"
        Me.PinQuickBar.Size = New System.Drawing.Size(24, 24)
        'SplitterQuickBar
        Me.SplitterQuickBar.BackColor = System.Drawing.SystemColors.Control
        Me.SplitterQuickBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitterQuickBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.SplitterQuickBar.Location = New System.Drawing.Point(218, 0)
        Me.SplitterQuickBar.Name = "SplitterQuickBar"
        Me.SplitterQuickBar.Size = New System.Drawing.Size(2, 342)
        Me.SplitterQuickBar.TabIndex = 2
        Me.SplitterQuickBar.TabStop = False
        'ContextMenutemplateBar
        Me.ContextMenutemplateBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenutemplateBar.Name = "ContextMenutemplateBar"
        Me.ContextMenutemplateBar.Size = New System.Drawing.Size(61, 4)
        'ToolStripMostActiveTFEX
        Me.ToolStripMostActiveTFEX.AutoSize = False
        Me.ToolStripMostActiveTFEX.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripMostActiveTFEX.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonFuture, Me.ToolStripSeparator7, Me.ToolStripButtonOption, Me.ToolStripSeparator24, Me.ToolStripButtonSingleStk, Me.ToolStripSeparator48})
        Me.ToolStripMostActiveTFEX.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripMostActiveTFEX.Name = "ToolStripMostActiveTFEX"
        Me.ToolStripMostActiveTFEX.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripMostActiveTFEX.Size = New System.Drawing.Size(1863, 25)
        Me.ToolStripMostActiveTFEX.TabIndex = 54
        Me.ToolStripMostActiveTFEX.Text = "ToolStrip1"
        Me.ToolStripMostActiveTFEX.Visible = False
        'ToolStripButtonFuture
        Me.ToolStripButtonFuture.Checked = True
    End Sub

End Class
