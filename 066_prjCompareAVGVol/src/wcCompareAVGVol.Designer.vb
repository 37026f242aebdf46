Partial Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wcCompareAVGVol))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pnlTopMenu = New System.Windows.Forms.Panel()
        Me.pnltsTopMenu = New System.Windows.Forms.Panel()
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip()
        Me.tslblFilter = New System.Windows.Forms.ToolStripLabel()
        Me.tsSeparatorAftertslblFilter = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblAvgVal5 = New System.Windows.Forms.ToolStripLabel()
        Me.tstxtAvgVal5 = New System.Windows.Forms.ToolStripTextBox()
        Me.tsSeparatorAftertstxtAvgVal5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblPCMPR = New System.Windows.Forms.ToolStripLabel()
        Me.tstxtPCMPR = New System.Windows.Forms.ToolStripTextBox()
        Me.tsSeparatorAftertstxtPCMPR = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblPBuyVol = New System.Windows.Forms.ToolStripLabel()
        Me.tstxtPBuyVol = New System.Windows.Forms.ToolStripTextBox()
        Me.tsSeparatorAftertstxtPBuyVol = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblPSellVol = New System.Windows.Forms.ToolStripLabel()
        Me.tstxtPSellVol = New System.Windows.Forms.ToolStripTextBox()
        Me.tsSeparatorAftertstxtPSellVol = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblPChg = New System.Windows.Forms.ToolStripLabel()
        Me.tscmbPChg = New System.Windows.Forms.ToolStripComboBox()
        Me.tstxtPChg = New System.Windows.Forms.ToolStripTextBox()
        Me.tsSeparatorAftertstxtPChg = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnGo = New System.Windows.Forms.ToolStripButton()
        Me.pnlFilterShareType = New System.Windows.Forms.Panel()
        Me.chkExcludeETF = New System.Windows.Forms.CheckBox()
        Me.chkExcludeW = New System.Windows.Forms.CheckBox()
        Me.chkExcludeDR = New System.Windows.Forms.CheckBox()
        Me.chkExcludeDW = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tsGeneral = New System.Windows.Forms.ToolStrip()
        Me.tsbtnPrev = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnNext = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblDescription = New System.Windows.Forms.ToolStripLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTopMenu.SuspendLayout()
        Me.pnltsTopMenu.SuspendLayout()
        Me.tsTopMenu.SuspendLayout()
        Me.pnlFilterShareType.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tsGeneral.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 25)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1303, 792)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'pnlTopMenu
        '
        Me.pnlTopMenu.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTopMenu.Controls.Add(Me.pnltsTopMenu)
        Me.pnlTopMenu.Controls.Add(Me.pnlFilterShareType)
        Me.pnlTopMenu.Controls.Add(Me.Panel1)
        Me.pnlTopMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopMenu.Name = "pnlTopMenu"
        Me.pnlTopMenu.Size = New System.Drawing.Size(1303, 25)
        Me.pnlTopMenu.TabIndex = 3
        '
        'pnltsTopMenu
        '
        Me.pnltsTopMenu.Controls.Add(Me.tsTopMenu)
        Me.pnltsTopMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnltsTopMenu.Location = New System.Drawing.Point(201, 0)
        Me.pnltsTopMenu.Name = "pnltsTopMenu"
        Me.pnltsTopMenu.Size = New System.Drawing.Size(672, 25)
        Me.pnltsTopMenu.TabIndex = 4
        '
        'tsTopMenu
        '
        Me.tsTopMenu.BackColor = System.Drawing.SystemColors.Control
        Me.tsTopMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsTopMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslblFilter, Me.tsSeparatorAftertslblFilter, Me.tslblAvgVal5, Me.tstxtAvgVal5, Me.tsSeparatorAftertstxtAvgVal5, Me.tslblPCMPR, Me.tstxtPCMPR, Me.tsSeparatorAftertstxtPCMPR, Me.tslblPBuyVol, Me.tstxtPBuyVol, Me.tsSeparatorAftertstxtPBuyVol, Me.tslblPSellVol, Me.tstxtPSellVol, Me.tsSeparatorAftertstxtPSellVol, Me.tslblPChg, Me.tscmbPChg, Me.tstxtPChg, Me.tsSeparatorAftertstxtPChg, Me.tsbtnGo})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsTopMenu.Size = New System.Drawing.Size(612, 25)
        Me.tsTopMenu.TabIndex = 0
        Me.tsTopMenu.Text = "ToolStrip1"
        Me.tsTopMenu.Visible = False
        '
        'tslblFilter
        '
        Me.tslblFilter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblFilter.Name = "tslblFilter"
        Me.tslblFilter.Size = New System.Drawing.Size(42, 22)
        Me.tslblFilter.Text = "Filter :"
        '
        'tsSeparatorAftertslblFilter
        '
        Me.tsSeparatorAftertslblFilter.Name = "tsSeparatorAftertslblFilter"
        Me.tsSeparatorAftertslblFilter.Size = New System.Drawing.Size(6, 25)
        '
        'tslblAvgVal5
        '
        Me.tslblAvgVal5.Name = "tslblAvgVal5"
        Me.tslblAvgVal5.Size = New System.Drawing.Size(93, 22)
        Me.tslblAvgVal5.Text = "AvgVal5(M฿) >="
        '
        'tstxtAvgVal5
        '
        Me.tstxtAvgVal5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tstxtAvgVal5.Name = "tstxtAvgVal5"
        Me.tstxtAvgVal5.Size = New System.Drawing.Size(80, 25)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.tstxtAvgVal5.TextBox.MinimumSize = Me.tstxtAvgVal5.Size
        '
        'tsSeparatorAftertstxtAvgVal5
        '
        Me.tsSeparatorAftertstxtAvgVal5.Name = "tsSeparatorAftertstxtAvgVal5"
        Me.tsSeparatorAftertstxtAvgVal5.Size = New System.Drawing.Size(6, 25)
        '
        'tslblPCMPR
        '
        Me.tslblPCMPR.Name = "tslblPCMPR"
        Me.tslblPCMPR.Size = New System.Drawing.Size(69, 22)
        Me.tslblPCMPR.Text = "%CMPR >="
        '
        'tstxtPCMPR
        '
        Me.tstxtPCMPR.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tstxtPCMPR.Name = "tstxtPCMPR"
        Me.tstxtPCMPR.Size = New System.Drawing.Size(50, 25)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.tstxtPCMPR.TextBox.MinimumSize = Me.tstxtPCMPR.Size
        '
        'tsSeparatorAftertstxtPCMPR
        '
        Me.tsSeparatorAftertstxtPCMPR.Name = "tsSeparatorAftertstxtPCMPR"
        Me.tsSeparatorAftertstxtPCMPR.Size = New System.Drawing.Size(6, 25)
        '
        'tslblPBuyVol
        '
        Me.tslblPBuyVol.Name = "tslblPBuyVol"
        Me.tslblPBuyVol.Size = New System.Drawing.Size(72, 22)
        Me.tslblPBuyVol.Text = "%BuyVol >="
        '
        'tstxtPBuyVol
        '
        Me.tstxtPBuyVol.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tstxtPBuyVol.MaxLength = 7
        Me.tstxtPBuyVol.Name = "tstxtPBuyVol"
        Me.tstxtPBuyVol.Size = New System.Drawing.Size(50, 25)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.tstxtPBuyVol.TextBox.MinimumSize = Me.tstxtPBuyVol.Size
        '
        'tsSeparatorAftertstxtPBuyVol
        '
        Me.tsSeparatorAftertstxtPBuyVol.Name = "tsSeparatorAftertstxtPBuyVol"
        Me.tsSeparatorAftertstxtPBuyVol.Size = New System.Drawing.Size(6, 25)
        '
        'tslblPSellVol
        '
        Me.tslblPSellVol.Name = "tslblPSellVol"
        Me.tslblPSellVol.Size = New System.Drawing.Size(70, 22)
        Me.tslblPSellVol.Text = "%SellVol >="
        '
        'tstxtPSellVol
        '
        Me.tstxtPSellVol.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tstxtPSellVol.MaxLength = 7
        Me.tstxtPSellVol.Name = "tstxtPSellVol"
        Me.tstxtPSellVol.Size = New System.Drawing.Size(38, 23)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.tstxtPSellVol.TextBox.MinimumSize = Me.tstxtPSellVol.Size
        '
        'tsSeparatorAftertstxtPSellVol
        '
        Me.tsSeparatorAftertstxtPSellVol.Name = "tsSeparatorAftertstxtPSellVol"
        Me.tsSeparatorAftertstxtPSellVol.Size = New System.Drawing.Size(6, 31)
        '
        'tslblPChg
        '
        Me.tslblPChg.Name = "tslblPChg"
        Me.tslblPChg.Size = New System.Drawing.Size(39, 15)
        Me.tslblPChg.Text = "%Chg"
        '
        'tscmbPChg
        '
        Me.tscmbPChg.AutoSize = False
        Me.tscmbPChg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbPChg.Items.AddRange(New Object() {">=", "<="})
        Me.tscmbPChg.Name = "tscmbPChg"
        Me.tscmbPChg.Size = New System.Drawing.Size(31, 23)
        '
        'tstxtPChg
        '
        Me.tstxtPChg.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tstxtPChg.MaxLength = 7
        Me.tstxtPChg.Name = "tstxtPChg"
        Me.tstxtPChg.Size = New System.Drawing.Size(50, 23)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.tstxtPChg.TextBox.MinimumSize = Me.tstxtPChg.Size
        '
        'tsSeparatorAftertstxtPChg
        '
        Me.tsSeparatorAftertstxtPChg.Name = "tsSeparatorAftertstxtPChg"
        Me.tsSeparatorAftertstxtPChg.Size = New System.Drawing.Size(6, 118)
        '
        'tsbtnGo
        '
        Me.tsbtnGo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbtnGo.Image = CType(resources.GetObject("tsbtnGo.Image"), System.Drawing.Image)
        Me.tsbtnGo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnGo.Name = "tsbtnGo"
        Me.tsbtnGo.Size = New System.Drawing.Size(46, 24)
        Me.tsbtnGo.Text = "Go"
        '
        'pnlFilterShareType
        '
        Me.pnlFilterShareType.Controls.Add(Me.chkExcludeETF)
        Me.pnlFilterShareType.Controls.Add(Me.chkExcludeW)
        Me.pnlFilterShareType.Controls.Add(Me.chkExcludeDR)
        Me.pnlFilterShareType.Controls.Add(Me.chkExcludeDW)
        Me.pnlFilterShareType.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlFilterShareType.Location = New System.Drawing.Point(873, 0)
        Me.pnlFilterShareType.Name = "pnlFilterShareType"
        Me.pnlFilterShareType.Size = New System.Drawing.Size(430, 25)
        Me.pnlFilterShareType.TabIndex = 5
        '
        'chkExcludeETF
        '
        Me.chkExcludeETF.AutoSize = True
        Me.chkExcludeETF.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkExcludeETF.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkExcludeETF.Location = New System.Drawing.Point(69, 0)
        Me.chkExcludeETF.Name = "chkExcludeETF"
        Me.chkExcludeETF.Size = New System.Drawing.Size(87, 25)
        Me.chkExcludeETF.TabIndex = 3
        Me.chkExcludeETF.Tag = "ETF"
        Me.chkExcludeETF.Text = "Exclude ETF"
        Me.chkExcludeETF.UseVisualStyleBackColor = True
        '
        'chkExcludeW
        '
        Me.chkExcludeW.AutoSize = True
        Me.chkExcludeW.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkExcludeW.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkExcludeW.Location = New System.Drawing.Point(156, 0)
        Me.chkExcludeW.Name = "chkExcludeW"
        Me.chkExcludeW.Size = New System.Drawing.Size(105, 25)
        Me.chkExcludeW.TabIndex = 2
        Me.chkExcludeW.Tag = "W"
        Me.chkExcludeW.Text = "Exclude Warrant"
        Me.chkExcludeW.UseVisualStyleBackColor = True
        '
        'chkExcludeDR
        '
        Me.chkExcludeDR.AutoSize = True
        Me.chkExcludeDR.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkExcludeDR.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkExcludeDR.Location = New System.Drawing.Point(261, 0)
        Me.chkExcludeDR.Name = "chkExcludeDR"
        Me.chkExcludeDR.Size = New System.Drawing.Size(83, 25)
        Me.chkExcludeDR.TabIndex = 1
        Me.chkExcludeDR.Tag = "DR"
        Me.chkExcludeDR.Text = "Exclude DR"
        Me.chkExcludeDR.UseVisualStyleBackColor = True
        '
        'chkExcludeDW
        '
        Me.chkExcludeDW.AutoSize = True
        Me.chkExcludeDW.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkExcludeDW.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkExcludeDW.Location = New System.Drawing.Point(344, 0)
        Me.chkExcludeDW.Name = "chkExcludeDW"
        Me.chkExcludeDW.Size = New System.Drawing.Size(86, 25)
        Me.chkExcludeDW.TabIndex = 0
        Me.chkExcludeDW.Tag = "DW"
        Me.chkExcludeDW.Text = "Exclude DW"
        Me.chkExcludeDW.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tsGeneral)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(201, 25)
        Me.Panel1.TabIndex = 4
        '
        'tsGeneral
        '
        Me.tsGeneral.BackColor = System.Drawing.SystemColors.Control
        Me.tsGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsGeneral.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsGeneral.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnPrev, Me.ToolStripSeparator1, Me.tsbtnNext, Me.ToolStripSeparator2, Me.tslblDescription})
        Me.tsGeneral.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsGeneral.Location = New System.Drawing.Point(0, 0)
        Me.tsGeneral.Name = "tsGeneral"
        Me.tsGeneral.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsGeneral.Size = New System.Drawing.Size(201, 25)
        Me.tsGeneral.TabIndex = 0
        Me.tsGeneral.Text = "ToolStrip1"
        '
        'tsbtnPrev
        '
        Me.tsbtnPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnPrev.Image = CType(resources.GetObject("tsbtnPrev.Image"), System.Drawing.Image)
        Me.tsbtnPrev.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbtnPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPrev.Name = "tsbtnPrev"
        Me.tsbtnPrev.Size = New System.Drawing.Size(52, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnNext
        '
        Me.tsbtnNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnNext.Image = CType(resources.GetObject("tsbtnNext.Image"), System.Drawing.Image)
        Me.tsbtnNext.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbtnNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnNext.Name = "tsbtnNext"
        Me.tsbtnNext.Size = New System.Drawing.Size(52, 22)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tslblDescription
        '
        Me.tslblDescription.AutoSize = False
        Me.tslblDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblDescription.Name = "tslblDescription"
        Me.tslblDescription.Size = New System.Drawing.Size(75, 22)
        Me.tslblDescription.Text = "Trading Day"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 300
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = False
        Me.ToolTip1.AutomaticDelay = 1000
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.BackColor = System.Drawing.Color.White
        Me.ToolTip1.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Info guide"
        Me.ToolTip1.UseAnimation = False
        Me.ToolTip1.UseFading = False
        '
        'wcCompareAVGVol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.pnlTopMenu)
        Me.Name = "wcCompareAVGVol"
        Me.Size = New System.Drawing.Size(1303, 817)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTopMenu.ResumeLayout(False)
        Me.pnltsTopMenu.ResumeLayout(False)
        Me.pnltsTopMenu.PerformLayout()
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        Me.pnlFilterShareType.ResumeLayout(False)
        Me.pnlFilterShareType.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tsGeneral.ResumeLayout(False)
        Me.tsGeneral.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTopMenu As System.Windows.Forms.Panel
    Friend WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents tslblFilter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsSeparatorAftertslblFilter As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblPCMPR As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tstxtPCMPR As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsSeparatorAftertstxtPCMPR As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblAvgVal5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tstxtAvgVal5 As System.Windows.Forms.ToolStripTextBox
End Class
