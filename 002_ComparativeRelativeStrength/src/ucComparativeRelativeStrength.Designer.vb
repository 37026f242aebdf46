<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucComparativeRelativeStrength
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucComparativeRelativeStrength))
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.SplitCon = New System.Windows.Forms.SplitContainer()
        Me.PictureBoxRanking = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PanelChange = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Value = New System.Windows.Forms.Label()
        Me.LabelSETChange = New System.Windows.Forms.Label()
        Me.labelMarket = New System.Windows.Forms.ToolStripLabel()
        Me.comboBoxMarket = New System.Windows.Forms.ToolStripComboBox()
        Me.labelSort = New System.Windows.Forms.ToolStripLabel()
        Me.comboBoxSort = New System.Windows.Forms.ToolStripComboBox()
        Me.labelPeriod = New System.Windows.Forms.ToolStripLabel()
        Me.comboBoxPeriod = New System.Windows.Forms.ToolStripComboBox()
        Me.labelInfographic = New System.Windows.Forms.ToolStripLabel()
        Me.buttonInfographic = New System.Windows.Forms.ToolStripButton()
        Me.buttonGo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        CType(Me.SplitCon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitCon.Panel1.SuspendLayout()
        Me.SplitCon.Panel2.SuspendLayout()
        Me.SplitCon.SuspendLayout()
        CType(Me.PictureBoxRanking, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChange.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitCon
        '
        Me.SplitCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitCon.Location = New System.Drawing.Point(0, 25)
        Me.SplitCon.Name = "SplitCon"
        Me.SplitCon.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitCon.Panel1
        '
        Me.SplitCon.Panel1.Controls.Add(Me.PictureBoxRanking)
        Me.SplitCon.Panel1.Controls.Add(Me.PictureBox1)
        Me.SplitCon.Panel1.Controls.Add(Me.Chart1)
        '
        'SplitCon.Panel2
        '
        Me.SplitCon.Panel2.Controls.Add(Me.PictureBox)
        Me.SplitCon.Panel2.Controls.Add(Me.PictureBox2)
        Me.SplitCon.Panel2.Controls.Add(Me.PanelChange)
        Me.SplitCon.Size = New System.Drawing.Size(911, 575)
        Me.SplitCon.SplitterDistance = 321
        Me.SplitCon.SplitterWidth = 3
        Me.SplitCon.TabIndex = 1
        '
        'PictureBoxRanking
        '
        Me.PictureBoxRanking.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxRanking.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxRanking.Name = "PictureBoxRanking"
        Me.PictureBoxRanking.Size = New System.Drawing.Size(911, 321)
        Me.PictureBoxRanking.TabIndex = 1
        Me.PictureBoxRanking.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Red
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(911, 321)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'Chart1
        '
        ChartArea1.AxisX.Interval = 1.0R
        ChartArea1.AxisX.ScrollBar.BackColor = System.Drawing.Color.Red
        ChartArea1.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisX2.InterlacedColor = System.Drawing.Color.Black
        ChartArea1.AxisX2.IsLabelAutoFit = False
        ChartArea1.AxisY.IsLabelAutoFit = False
        ChartArea1.AxisY.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisY2.IsLabelAutoFit = False
        ChartArea1.AxisY2.MajorTickMark.LineColor = System.Drawing.Color.Peru
        ChartArea1.AxisY2.MinorGrid.LineColor = System.Drawing.Color.Red
        ChartArea1.AxisY2.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.BackColor = System.Drawing.Color.White
        ChartArea1.IsSameFontSizeForAllAxes = True
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart1.Location = New System.Drawing.Point(0, 0)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Bar
        Series1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series1.IsValueShownAsLabel = True
        Series1.IsVisibleInLegend = False
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(911, 321)
        Me.Chart1.TabIndex = 0
        Me.Chart1.Text = "Chart1"
        Me.Chart1.Visible = False
        '
        'PictureBox
        '
        Me.PictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox.Location = New System.Drawing.Point(0, 40)
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.Size = New System.Drawing.Size(911, 211)
        Me.PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox.TabIndex = 0
        Me.PictureBox.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.OrangeRed
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Location = New System.Drawing.Point(0, 40)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(911, 211)
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'PanelChange
        '
        Me.PanelChange.BackColor = System.Drawing.Color.DimGray
        Me.PanelChange.Controls.Add(Me.Panel1)
        Me.PanelChange.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelChange.Location = New System.Drawing.Point(0, 0)
        Me.PanelChange.Margin = New System.Windows.Forms.Padding(5)
        Me.PanelChange.Name = "PanelChange"
        Me.PanelChange.Size = New System.Drawing.Size(911, 40)
        Me.PanelChange.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.Value)
        Me.Panel1.Controls.Add(Me.LabelSETChange)
        Me.Panel1.Location = New System.Drawing.Point(305, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(300, 40)
        Me.Panel1.TabIndex = 2
        '
        'Value
        '
        Me.Value.BackColor = System.Drawing.Color.Transparent
        Me.Value.Dock = System.Windows.Forms.DockStyle.Right
        Me.Value.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Value.Location = New System.Drawing.Point(150, 0)
        Me.Value.Name = "Value"
        Me.Value.Size = New System.Drawing.Size(150, 40)
        Me.Value.TabIndex = 2
        Me.Value.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSETChange
        '
        Me.LabelSETChange.BackColor = System.Drawing.Color.Transparent
        Me.LabelSETChange.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelSETChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelSETChange.Location = New System.Drawing.Point(0, 0)
        Me.LabelSETChange.Name = "LabelSETChange"
        Me.LabelSETChange.Size = New System.Drawing.Size(150, 40)
        Me.LabelSETChange.TabIndex = 1
        Me.LabelSETChange.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelMarket
        '
        Me.labelMarket.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelMarket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMarket.Name = "labelMarket"
        Me.labelMarket.Size = New System.Drawing.Size(54, 22)
        Me.labelMarket.Text = "Market :"
        '
        'comboBoxMarket
        '
        Me.comboBoxMarket.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxMarket.Name = "comboBoxMarket"
        Me.comboBoxMarket.Size = New System.Drawing.Size(121, 25)
        '
        'labelSort
        '
        Me.labelSort.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelSort.Name = "labelSort"
        Me.labelSort.Size = New System.Drawing.Size(37, 22)
        Me.labelSort.Text = "Sort :"
        '
        'comboBoxSort
        '
        Me.comboBoxSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxSort.Items.AddRange(New Object() {"Outperform", "Underperform"})
        Me.comboBoxSort.Name = "comboBoxSort"
        Me.comboBoxSort.Size = New System.Drawing.Size(121, 25)
        '
        'labelPeriod
        '
        Me.labelPeriod.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelPeriod.Name = "labelPeriod"
        Me.labelPeriod.Size = New System.Drawing.Size(49, 22)
        Me.labelPeriod.Text = "Period :"
        '
        'comboBoxPeriod
        '
        Me.comboBoxPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxPeriod.Name = "comboBoxPeriod"
        Me.comboBoxPeriod.Size = New System.Drawing.Size(121, 25)
        '
        'labelInfographic
        '
        Me.labelInfographic.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelInfographic.Name = "labelInfographic"
        Me.labelInfographic.Size = New System.Drawing.Size(77, 22)
        Me.labelInfographic.Text = "Infographic :"
        '
        'buttonInfographic
        '
        Me.buttonInfographic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.buttonInfographic.ForeColor = System.Drawing.Color.ForestGreen
        Me.buttonInfographic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.buttonInfographic.Name = "buttonInfographic"
        Me.buttonInfographic.Size = New System.Drawing.Size(27, 22)
        Me.buttonInfographic.Text = "On"
        '
        'buttonGo
        '
        Me.buttonGo.Image = My.Resources.Resources.forward
        Me.buttonGo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.buttonGo.Name = "buttonGo"
        Me.buttonGo.Size = New System.Drawing.Size(42, 22)
        Me.buttonGo.Text = "Go"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.labelMarket, Me.comboBoxMarket, Me.ToolStripSeparator1, Me.labelSort, Me.comboBoxSort, Me.ToolStripSeparator2, Me.labelPeriod, Me.comboBoxPeriod, Me.ToolStripSeparator3, Me.labelInfographic, Me.buttonInfographic, Me.ToolStripSeparator4, Me.buttonGo, Me.ToolStripSeparator5, Me.ToolStripButton1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(911, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        '
        'ucComparativeRelativeStrength
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitCon)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ucComparativeRelativeStrength"
        Me.Size = New System.Drawing.Size(911, 600)
        Me.SplitCon.Panel1.ResumeLayout(False)
        Me.SplitCon.Panel2.ResumeLayout(False)
        Me.SplitCon.Panel2.PerformLayout()
        CType(Me.SplitCon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitCon.ResumeLayout(False)
        CType(Me.PictureBoxRanking, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChange.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitCon As System.Windows.Forms.SplitContainer
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents labelMarket As System.Windows.Forms.ToolStripLabel
    Friend WithEvents labelSort As System.Windows.Forms.ToolStripLabel
    Friend WithEvents labelPeriod As System.Windows.Forms.ToolStripLabel
    Friend WithEvents labelInfographic As System.Windows.Forms.ToolStripLabel
    Friend WithEvents buttonInfographic As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents PanelChange As System.Windows.Forms.Panel
    Friend WithEvents buttonGo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents comboBoxMarket As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents comboBoxSort As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents comboBoxPeriod As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents PictureBoxRanking As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Value As System.Windows.Forms.Label
    Friend WithEvents LabelSETChange As System.Windows.Forms.Label
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
End Class
