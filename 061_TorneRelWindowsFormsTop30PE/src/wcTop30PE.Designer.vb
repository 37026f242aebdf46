<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcTop30PE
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wcTop30PE))
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip()
        Me.tslblDescription = New System.Windows.Forms.ToolStripLabel()
        Me.tsSeparatorAftertslblDescription = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblSelect = New System.Windows.Forms.ToolStripLabel()
        Me.tscmbSymbolType = New System.Windows.Forms.ToolStripComboBox()
        Me.tsSeparatorAfterCmbSymbolType = New System.Windows.Forms.ToolStripSeparator()
        Me.tscmbIndustry = New System.Windows.Forms.ToolStripComboBox()
        Me.tsSeparatorAfterCmbIndustry = New System.Windows.Forms.ToolStripSeparator()
        Me.tscmbSector = New System.Windows.Forms.ToolStripComboBox()
        Me.tsSeparatorAfterCmbSector = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblSortType = New System.Windows.Forms.ToolStripLabel()
        Me.tscmbSortType = New System.Windows.Forms.ToolStripComboBox()
        Me.tsSeparatorAfterCmbSortType = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblAvgVal5 = New System.Windows.Forms.ToolStripLabel()
        Me.tstxtAvgVal5 = New System.Windows.Forms.ToolStripTextBox()
        Me.tsSeparatorAfterTxtAvgVal5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnGo = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparatorAfterBtnGo = New System.Windows.Forms.ToolStripSeparator()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tsTopMenu.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsTopMenu
        '
        Me.tsTopMenu.BackColor = System.Drawing.SystemColors.Control
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslblDescription, Me.tsSeparatorAftertslblDescription, Me.tslblSelect, Me.tscmbSymbolType, Me.tsSeparatorAfterCmbSymbolType, Me.tscmbIndustry, Me.tsSeparatorAfterCmbIndustry, Me.tscmbSector, Me.tsSeparatorAfterCmbSector, Me.tslblSortType, Me.tscmbSortType, Me.tsSeparatorAfterCmbSortType, Me.tslblAvgVal5, Me.tstxtAvgVal5, Me.tsSeparatorAfterTxtAvgVal5, Me.tsbtnGo, Me.tsSeparatorAfterBtnGo})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsTopMenu.Size = New System.Drawing.Size(869, 25)
        Me.tsTopMenu.TabIndex = 0
        '
        'tslblDescription
        '
        Me.tslblDescription.AutoSize = False
        Me.tslblDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblDescription.Name = "tslblDescription"
        Me.tslblDescription.Size = New System.Drawing.Size(75, 22)
        Me.tslblDescription.Text = "[dd/MM/yy]"
        '
        'tsSeparatorAftertslblDescription
        '
        Me.tsSeparatorAftertslblDescription.Name = "tsSeparatorAftertslblDescription"
        Me.tsSeparatorAftertslblDescription.Size = New System.Drawing.Size(6, 25)
        '
        'tslblSelect
        '
        Me.tslblSelect.BackColor = System.Drawing.Color.Transparent
        Me.tslblSelect.Name = "tslblSelect"
        Me.tslblSelect.Size = New System.Drawing.Size(43, 22)
        Me.tslblSelect.Text = "Select :"
        '
        'tscmbSymbolType
        '
        Me.tscmbSymbolType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbSymbolType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tscmbSymbolType.Name = "tscmbSymbolType"
        Me.tscmbSymbolType.Size = New System.Drawing.Size(85, 25)
        Me.tscmbSymbolType.Sorted = True
        '
        'tsSeparatorAfterCmbSymbolType
        '
        Me.tsSeparatorAfterCmbSymbolType.Name = "tsSeparatorAfterCmbSymbolType"
        Me.tsSeparatorAfterCmbSymbolType.Size = New System.Drawing.Size(6, 25)
        '
        'tscmbIndustry
        '
        Me.tscmbIndustry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbIndustry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tscmbIndustry.Name = "tscmbIndustry"
        Me.tscmbIndustry.Size = New System.Drawing.Size(85, 25)
        Me.tscmbIndustry.Sorted = True
        '
        'tsSeparatorAfterCmbIndustry
        '
        Me.tsSeparatorAfterCmbIndustry.Name = "tsSeparatorAfterCmbIndustry"
        Me.tsSeparatorAfterCmbIndustry.Size = New System.Drawing.Size(6, 25)
        '
        'tscmbSector
        '
        Me.tscmbSector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbSector.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tscmbSector.Name = "tscmbSector"
        Me.tscmbSector.Size = New System.Drawing.Size(85, 25)
        Me.tscmbSector.Sorted = True
        '
        'tsSeparatorAfterCmbSector
        '
        Me.tsSeparatorAfterCmbSector.Name = "tsSeparatorAfterCmbSector"
        Me.tsSeparatorAfterCmbSector.Size = New System.Drawing.Size(6, 25)
        '
        'tslblSortType
        '
        Me.tslblSortType.BackColor = System.Drawing.Color.Transparent
        Me.tslblSortType.Name = "tslblSortType"
        Me.tslblSortType.Size = New System.Drawing.Size(59, 22)
        Me.tslblSortType.Text = "Sort type :"
        '
        'tscmbSortType
        '
        Me.tscmbSortType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbSortType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tscmbSortType.Name = "tscmbSortType"
        Me.tscmbSortType.Size = New System.Drawing.Size(85, 25)
        Me.tscmbSortType.Sorted = True
        '
        'tsSeparatorAfterCmbSortType
        '
        Me.tsSeparatorAfterCmbSortType.Name = "tsSeparatorAfterCmbSortType"
        Me.tsSeparatorAfterCmbSortType.Size = New System.Drawing.Size(6, 25)
        '
        'tslblAvgVal5
        '
        Me.tslblAvgVal5.BackColor = System.Drawing.Color.Transparent
        Me.tslblAvgVal5.Name = "tslblAvgVal5"
        Me.tslblAvgVal5.Size = New System.Drawing.Size(87, 22)
        Me.tslblAvgVal5.Text = "AvgVal5(M฿) >="
        '
        'tstxtAvgVal5
        '
        Me.tstxtAvgVal5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tstxtAvgVal5.MaxLength = 10
        Me.tstxtAvgVal5.Name = "tstxtAvgVal5"
        Me.tstxtAvgVal5.Size = New System.Drawing.Size(80, 25)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.tstxtAvgVal5.TextBox.MinimumSize = Me.tstxtAvgVal5.Size
        Me.tstxtAvgVal5.ToolTipText = "(n x 1,000,000)"
        '
        'tsSeparatorAfterTxtAvgVal5
        '
        Me.tsSeparatorAfterTxtAvgVal5.Name = "tsSeparatorAfterTxtAvgVal5"
        Me.tsSeparatorAfterTxtAvgVal5.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnGo
        '
        Me.tsbtnGo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbtnGo.Image = CType(resources.GetObject("tsbtnGo.Image"), System.Drawing.Image)
        Me.tsbtnGo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnGo.Name = "tsbtnGo"
        Me.tsbtnGo.Size = New System.Drawing.Size(43, 22)
        Me.tsbtnGo.Text = "GO"
        '
        'tsSeparatorAfterBtnGo
        '
        Me.tsSeparatorAfterBtnGo.Name = "tsSeparatorAfterBtnGo"
        Me.tsSeparatorAfterBtnGo.Size = New System.Drawing.Size(6, 25)
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 25)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(869, 667)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'wcTop30PE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.tsTopMenu)
        Me.Name = "wcTop30PE"
        Me.Size = New System.Drawing.Size(869, 692)
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tslblSelect As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tscmbSymbolType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatorAfterCmbSymbolType As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscmbIndustry As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatorAfterCmbIndustry As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscmbSector As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatorAfterCmbSector As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblSortType As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tscmbSortType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatorAfterCmbSortType As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblAvgVal5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tstxtAvgVal5 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsSeparatorAfterTxtAvgVal5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnGo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparatorAfterBtnGo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblDescription As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsSeparatorAftertslblDescription As System.Windows.Forms.ToolStripSeparator

End Class
