<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcScanBuySellTrend
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wcScanBuySellTrend))
        Me.rdbSell = New System.Windows.Forms.RadioButton
        Me.rdbBuy = New System.Windows.Forms.RadioButton
        Me.tsSeparatorBeforGo = New System.Windows.Forms.ToolStripSeparator
        Me.tsSeparatorAfterGo = New System.Windows.Forms.ToolStripSeparator
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.btnGo = New System.Windows.Forms.ToolStripButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lbRadioCondition = New System.Windows.Forms.Label
        Me.lbAvgVal5 = New System.Windows.Forms.ToolStripLabel
        Me.txtAccVal = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.lbAccVal = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.txtAvgVal5 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ComboBox_SymbolType = New System.Windows.Forms.ToolStripComboBox
        Me.tsSeparatorSymbol = New System.Windows.Forms.ToolStripSeparator
        Me.ComboBox_Industry = New System.Windows.Forms.ToolStripComboBox
        Me.tsSeparatorIndustry = New System.Windows.Forms.ToolStripSeparator
        Me.ComboBox_Sector = New System.Windows.Forms.ToolStripComboBox
        Me.tsSeparatorSector = New System.Windows.Forms.ToolStripSeparator
        Me.lbAccVol = New System.Windows.Forms.ToolStripLabel
        Me.txtAccVol = New System.Windows.Forms.ToolStripTextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rdbSell
        '
        Me.rdbSell.Dock = System.Windows.Forms.DockStyle.Left
        Me.rdbSell.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbSell.Location = New System.Drawing.Point(77, 0)
        Me.rdbSell.Name = "rdbSell"
        Me.rdbSell.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.rdbSell.Size = New System.Drawing.Size(62, 21)
        Me.rdbSell.TabIndex = 5
        Me.rdbSell.TabStop = True
        Me.rdbSell.Text = "%Sell"
        Me.rdbSell.UseVisualStyleBackColor = True
        '
        'rdbBuy
        '
        Me.rdbBuy.BackColor = System.Drawing.SystemColors.Control
        Me.rdbBuy.Dock = System.Windows.Forms.DockStyle.Left
        Me.rdbBuy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbBuy.Location = New System.Drawing.Point(0, 0)
        Me.rdbBuy.Name = "rdbBuy"
        Me.rdbBuy.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.rdbBuy.Size = New System.Drawing.Size(58, 21)
        Me.rdbBuy.TabIndex = 0
        Me.rdbBuy.Text = "%Buy"
        Me.rdbBuy.UseVisualStyleBackColor = False
        '
        'tsSeparatorBeforGo
        '
        Me.tsSeparatorBeforGo.Name = "tsSeparatorBeforGo"
        Me.tsSeparatorBeforGo.Size = New System.Drawing.Size(6, 27)
        '
        'tsSeparatorAfterGo
        '
        Me.tsSeparatorAfterGo.Name = "tsSeparatorAfterGo"
        Me.tsSeparatorAfterGo.Size = New System.Drawing.Size(6, 27)
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PictureBox1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 27)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1086, 336)
        Me.Panel3.TabIndex = 12
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1086, 336)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'btnGo
        '
        Me.btnGo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGo.Image = CType(resources.GetObject("btnGo.Image"), System.Drawing.Image)
        Me.btnGo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(42, 24)
        Me.btnGo.Text = "Go"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.rdbSell)
        Me.Panel2.Controls.Add(Me.lbRadioCondition)
        Me.Panel2.Controls.Add(Me.rdbBuy)
        Me.Panel2.Location = New System.Drawing.Point(1, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(135, 21)
        Me.Panel2.TabIndex = 11
        '
        'lbRadioCondition
        '
        Me.lbRadioCondition.AutoSize = True
        Me.lbRadioCondition.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbRadioCondition.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbRadioCondition.Location = New System.Drawing.Point(58, 0)
        Me.lbRadioCondition.Name = "lbRadioCondition"
        Me.lbRadioCondition.Size = New System.Drawing.Size(19, 16)
        Me.lbRadioCondition.TabIndex = 9
        Me.lbRadioCondition.Text = ">"
        Me.lbRadioCondition.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbAvgVal5
        '
        Me.lbAvgVal5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAvgVal5.Name = "lbAvgVal5"
        Me.lbAvgVal5.Size = New System.Drawing.Size(82, 24)
        Me.lbAvgVal5.Text = "AvgVal5 (M฿) >"
        '
        'txtAccVal
        '
        Me.txtAccVal.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtAccVal.MaxLength = 12
        Me.txtAccVal.Name = "txtAccVal"
        Me.txtAccVal.Size = New System.Drawing.Size(80, 27)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.txtAccVal.TextBox.MinimumSize = Me.txtAccVal.Size
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'lbAccVal
        '
        Me.lbAccVal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAccVal.Name = "lbAccVal"
        Me.lbAccVal.Size = New System.Drawing.Size(72, 24)
        Me.lbAccVal.Text = "AccVal (K฿) >"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        ' The blank label keeps room for the %Buy/%Sell panel drawn over it (Mono measures its spaces narrower).
        Me.ToolStripLabel1.AutoSize = False
        Me.ToolStripLabel1.Size = New System.Drawing.Size(139, 24)
        Me.ToolStripLabel1.Text = "                                            "
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(49, 24)
        Me.ToolStripLabel2.Text = "  Scan : "
        '
        'txtAvgVal5
        '
        Me.txtAvgVal5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtAvgVal5.MaxLength = 12
        Me.txtAvgVal5.Name = "txtAvgVal5"
        Me.txtAvgVal5.Size = New System.Drawing.Size(80, 27)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.txtAvgVal5.TextBox.MinimumSize = Me.txtAvgVal5.Size
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparator1, Me.ToolStripLabel2, Me.ToolStripSeparator2, Me.ComboBox_SymbolType, Me.tsSeparatorSymbol, Me.ComboBox_Industry, Me.tsSeparatorIndustry, Me.ComboBox_Sector, Me.tsSeparatorSector, Me.lbAccVol, Me.txtAccVol, Me.lbAccVal, Me.txtAccVal, Me.lbAvgVal5, Me.txtAvgVal5, Me.tsSeparatorBeforGo, Me.btnGo, Me.tsSeparatorAfterGo})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(1086, 27)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip2"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 27)
        '
        'ComboBox_SymbolType
        '
        Me.ComboBox_SymbolType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_SymbolType.Name = "ComboBox_SymbolType"
        Me.ComboBox_SymbolType.Size = New System.Drawing.Size(85, 27)
        '
        'tsSeparatorSymbol
        '
        Me.tsSeparatorSymbol.Name = "tsSeparatorSymbol"
        Me.tsSeparatorSymbol.Size = New System.Drawing.Size(6, 27)
        '
        'ComboBox_Industry
        '
        Me.ComboBox_Industry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Industry.Name = "ComboBox_Industry"
        Me.ComboBox_Industry.Size = New System.Drawing.Size(85, 27)
        '
        'tsSeparatorIndustry
        '
        Me.tsSeparatorIndustry.Name = "tsSeparatorIndustry"
        Me.tsSeparatorIndustry.Size = New System.Drawing.Size(6, 27)
        '
        'ComboBox_Sector
        '
        Me.ComboBox_Sector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Sector.Name = "ComboBox_Sector"
        Me.ComboBox_Sector.Size = New System.Drawing.Size(85, 27)
        '
        'tsSeparatorSector
        '
        Me.tsSeparatorSector.Name = "tsSeparatorSector"
        Me.tsSeparatorSector.Size = New System.Drawing.Size(6, 27)
        '
        'lbAccVol
        '
        Me.lbAccVol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAccVol.Name = "lbAccVol"
        Me.lbAccVol.Size = New System.Drawing.Size(66, 24)
        Me.lbAccVol.Text = "AccVol (K) >"
        '
        'txtAccVol
        '
        Me.txtAccVol.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtAccVol.MaxLength = 12
        Me.txtAccVol.Name = "txtAccVol"
        Me.txtAccVol.Size = New System.Drawing.Size(80, 27)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.txtAccVol.TextBox.MinimumSize = Me.txtAccVol.Size
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ToolStrip1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1086, 27)
        Me.Panel1.TabIndex = 10
        '
        'wcScanBuySellTrend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "wcScanBuySellTrend"
        Me.Size = New System.Drawing.Size(1086, 363)
        Me.Panel3.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rdbSell As System.Windows.Forms.RadioButton
    Friend WithEvents rdbBuy As System.Windows.Forms.RadioButton
    Friend WithEvents tsSeparatorBeforGo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsSeparatorAfterGo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnGo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbAvgVal5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtAccVal As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lbAccVal As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtAvgVal5 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ComboBox_SymbolType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatorSymbol As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ComboBox_Industry As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatorIndustry As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ComboBox_Sector As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatorSector As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lbAccVol As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtAccVol As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbRadioCondition As System.Windows.Forms.Label

End Class
