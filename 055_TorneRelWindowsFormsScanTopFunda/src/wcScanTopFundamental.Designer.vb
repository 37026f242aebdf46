<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcScanTopFundamental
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
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip()
        Me.tsbtnCondition = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblFilter = New System.Windows.Forms.ToolStripLabel()
        Me.tslblSymbolDesc = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tscmbProfile = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnLoad = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblPage = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.pnlTopMenu = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tsTopMenu.SuspendLayout()
        Me.pnlTopMenu.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsTopMenu
        '
        Me.tsTopMenu.BackColor = System.Drawing.SystemColors.Control
        Me.tsTopMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnCondition, Me.ToolStripSeparator1, Me.tslblFilter, Me.tslblSymbolDesc, Me.ToolStripSeparator3, Me.tscmbProfile, Me.ToolStripSeparator4, Me.tsbtnLoad, Me.tsSeparator, Me.tslblPage, Me.ToolStripSeparator5})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.Size = New System.Drawing.Size(1094, 25)
        Me.tsTopMenu.TabIndex = 1
        Me.tsTopMenu.Text = "Scan Top Fundamental"
        '
        'tsbtnCondition
        '
        Me.tsbtnCondition.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbtnCondition.Image = My.Resources.Resources.Extract1
        Me.tsbtnCondition.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnCondition.Name = "tsbtnCondition"
        Me.tsbtnCondition.Size = New System.Drawing.Size(89, 22)
        Me.tsbtnCondition.Text = "Condition..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tslblFilter
        '
        Me.tslblFilter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblFilter.Name = "tslblFilter"
        Me.tslblFilter.Size = New System.Drawing.Size(42, 22)
        Me.tslblFilter.Text = "Filter :"
        '
        'tslblSymbolDesc
        '
        Me.tslblSymbolDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tslblSymbolDesc.Name = "tslblSymbolDesc"
        Me.tslblSymbolDesc.Size = New System.Drawing.Size(18, 22)
        Me.tslblSymbolDesc.Text = "All"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tscmbProfile
        '
        Me.tscmbProfile.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tscmbProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbProfile.MaxLength = 30
        Me.tscmbProfile.Name = "tscmbProfile"
        Me.tscmbProfile.Size = New System.Drawing.Size(140, 25)
        Me.tscmbProfile.ToolTipText = "Enter profile name for save profile."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnLoad
        '
        Me.tsbtnLoad.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbtnLoad.Image = My.Resources.Resources.ZoomHS
        Me.tsbtnLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnLoad.Name = "tsbtnLoad"
        Me.tsbtnLoad.Size = New System.Drawing.Size(54, 22)
        Me.tsbtnLoad.Text = "Scan"
        '
        'tsSeparator
        '
        Me.tsSeparator.Name = "tsSeparator"
        Me.tsSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'tslblPage
        '
        Me.tslblPage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblPage.Name = "tslblPage"
        Me.tslblPage.Size = New System.Drawing.Size(41, 22)
        Me.tslblPage.Text = "Page :"
        Me.tslblPage.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator5.Visible = False
        '
        'pnlTopMenu
        '
        Me.pnlTopMenu.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTopMenu.Controls.Add(Me.tsTopMenu)
        Me.pnlTopMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopMenu.Name = "pnlTopMenu"
        Me.pnlTopMenu.Size = New System.Drawing.Size(1094, 25)
        Me.pnlTopMenu.TabIndex = 2
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 25)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1094, 683)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'wcScanTopFundamental
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.pnlTopMenu)
        Me.Name = "wcScanTopFundamental"
        Me.Size = New System.Drawing.Size(1094, 708)
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        Me.pnlTopMenu.ResumeLayout(False)
        Me.pnlTopMenu.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents pnlTopMenu As System.Windows.Forms.Panel
    Friend WithEvents tslblPage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblFilter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblSymbolDesc As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbtnLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents tscmbProfile As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnCondition As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator

End Class
