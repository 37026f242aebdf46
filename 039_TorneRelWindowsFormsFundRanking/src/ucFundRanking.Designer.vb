<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFundRanking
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
        Me.components = New System.ComponentModel.Container()
        Me.pnlTopMenu = New System.Windows.Forms.Panel()
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip()
        Me.tsbtnSetCondition = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblFilter = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tscmbProfile = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmbAssetMenagement = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tscmbFund = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tscmbIndicator = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnScreener = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tslbshowrow = New System.Windows.Forms.ToolStripLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlTopMenu.SuspendLayout()
        Me.tsTopMenu.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTopMenu
        '
        Me.pnlTopMenu.Controls.Add(Me.tsTopMenu)
        Me.pnlTopMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopMenu.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.pnlTopMenu.Name = "pnlTopMenu"
        Me.pnlTopMenu.Size = New System.Drawing.Size(2188, 39)
        Me.pnlTopMenu.TabIndex = 2
        '
        'tsTopMenu
        '
        Me.tsTopMenu.AutoSize = False
        Me.tsTopMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsTopMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnSetCondition, Me.ToolStripSeparator1, Me.tslblFilter, Me.ToolStripSeparator2, Me.tscmbProfile, Me.ToolStripSeparator3, Me.cmbAssetMenagement, Me.ToolStripSeparator4, Me.tscmbFund, Me.ToolStripSeparator6, Me.tscmbIndicator, Me.ToolStripSeparator7, Me.tsbtnScreener, Me.ToolStripSeparator8, Me.ToolStripLabel1, Me.tslbshowrow})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.Size = New System.Drawing.Size(2188, 39)
        Me.tsTopMenu.TabIndex = 1
        Me.tsTopMenu.Text = "Fund Ranking"
        '
        'tsbtnSetCondition
        '
        Me.tsbtnSetCondition.AutoSize = False
        Me.tsbtnSetCondition.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbtnSetCondition.Image = My.Resources.Resources.Extract1
        Me.tsbtnSetCondition.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnSetCondition.Name = "tsbtnSetCondition"
        Me.tsbtnSetCondition.Size = New System.Drawing.Size(111, 31)
        Me.tsbtnSetCondition.Text = "Condition..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'tslblFilter
        '
        Me.tslblFilter.AutoSize = False
        Me.tslblFilter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tslblFilter.Name = "tslblFilter"
        Me.tslblFilter.Size = New System.Drawing.Size(51, 31)
        Me.tslblFilter.Text = "Filter :"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'tscmbProfile
        '
        Me.tscmbProfile.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tscmbProfile.AutoSize = False
        Me.tscmbProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbProfile.Name = "tscmbProfile"
        Me.tscmbProfile.Size = New System.Drawing.Size(191, 33)
        Me.tscmbProfile.ToolTipText = "Enter profile name for save profile."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'cmbAssetMenagement
        '
        Me.cmbAssetMenagement.AutoSize = False
        Me.cmbAssetMenagement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAssetMenagement.Name = "cmbAssetMenagement"
        Me.cmbAssetMenagement.Size = New System.Drawing.Size(350, 33)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'tscmbFund
        '
        Me.tscmbFund.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tscmbFund.AutoSize = False
        Me.tscmbFund.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbFund.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tscmbFund.MaxLength = 30
        Me.tscmbFund.Name = "tscmbFund"
        Me.tscmbFund.Size = New System.Drawing.Size(500, 33)
        Me.tscmbFund.ToolTipText = "Please select fund type.."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 39)
        '
        'tscmbIndicator
        '
        Me.tscmbIndicator.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tscmbIndicator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbIndicator.Items.AddRange(New Object() {"1 Day", "1 Week", "1 Month", "3 Months", "6 Months", "Year to Date", "1 Year", "3 Years", "5 Years", "10 Years", "15 Years", "20 Years"})
        Me.tscmbIndicator.Name = "tscmbIndicator"
        Me.tscmbIndicator.Size = New System.Drawing.Size(200, 39)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 39)
        '
        'tsbtnScreener
        '
        Me.tsbtnScreener.AutoSize = False
        Me.tsbtnScreener.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbtnScreener.Image = My.Resources.Resources.ZoomHS
        Me.tsbtnScreener.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnScreener.Name = "tsbtnScreener"
        Me.tsbtnScreener.Size = New System.Drawing.Size(90, 31)
        Me.tsbtnScreener.Text = "Screener"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.AutoSize = False
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(20, 22)
        '
        'tslbshowrow
        '
        Me.tslbshowrow.Name = "tslbshowrow"
        Me.tslbshowrow.Size = New System.Drawing.Size(154, 36)
        Me.tslbshowrow.Text = "[lblDisplayRecord]"
        Me.tslbshowrow.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 39)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(2188, 1301)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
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
        'ucFundRanking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.pnlTopMenu)
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Name = "ucFundRanking"
        Me.Size = New System.Drawing.Size(2188, 1340)
        Me.pnlTopMenu.ResumeLayout(False)
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTopMenu As System.Windows.Forms.Panel
    Friend WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbtnSetCondition As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscmbFund As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnScreener As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscmbIndicator As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tslblFilter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tscmbProfile As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslbshowrow As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbAssetMenagement As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
