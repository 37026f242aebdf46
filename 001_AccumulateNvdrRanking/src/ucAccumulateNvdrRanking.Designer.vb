<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucAccumulateNvdrRanking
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucAccumulateNvdrRanking))
        Me.pnlTopMenu = New System.Windows.Forms.Panel()
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip()
        Me.lblRankingMode = New System.Windows.Forms.ToolStripLabel()
        Me.cmbRankingMode = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbModeType = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblRankingPeriod = New System.Windows.Forms.ToolStripLabel()
        Me.cmbRankingPeriod = New System.Windows.Forms.ToolStripComboBox()
        Me.lblStart = New System.Windows.Forms.ToolStripLabel()
        Me.txtStartDate = New System.Windows.Forms.ToolStripTextBox()
        Me.lblEnd = New System.Windows.Forms.ToolStripLabel()
        Me.txtEndDate = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnGo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.imgEndDate = New System.Windows.Forms.ToolStripButton()
        Me.imgStartDate = New System.Windows.Forms.ToolStripButton()
        Me.mcStartDate = New System.Windows.Forms.MonthCalendar()
        Me.mcEndDate = New System.Windows.Forms.MonthCalendar()
        Me.pnlTopMenu.SuspendLayout()
        Me.tsTopMenu.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTopMenu
        '
        Me.pnlTopMenu.Controls.Add(Me.tsTopMenu)
        Me.pnlTopMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopMenu.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlTopMenu.Name = "pnlTopMenu"
        Me.pnlTopMenu.Size = New System.Drawing.Size(1417, 31)
        Me.pnlTopMenu.TabIndex = 0
        '
        'tsTopMenu
        '
        Me.tsTopMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblRankingMode, Me.cmbRankingMode, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.cmbModeType, Me.ToolStripSeparator3, Me.lblRankingPeriod, Me.cmbRankingPeriod, Me.lblStart, Me.txtStartDate, Me.imgStartDate, Me.lblEnd, Me.txtEndDate, Me.imgEndDate, Me.ToolStripSeparator2, Me.btnGo, Me.ToolStripSeparator4})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.Size = New System.Drawing.Size(1417, 28)
        Me.tsTopMenu.TabIndex = 0
        Me.tsTopMenu.Text = "ToolStrip1"
        '
        'lblRankingMode
        '
        Me.lblRankingMode.Name = "lblRankingMode"
        Me.lblRankingMode.Size = New System.Drawing.Size(88, 25)
        Me.lblRankingMode.Text = "Mode Side :"
        '
        'cmbRankingMode
        '
        Me.cmbRankingMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRankingMode.Name = "cmbRankingMode"
        Me.cmbRankingMode.Size = New System.Drawing.Size(105, 28)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 28)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(90, 25)
        Me.ToolStripLabel1.Text = "Mode Type :"
        '
        'cmbModeType
        '
        Me.cmbModeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModeType.Name = "cmbModeType"
        Me.cmbModeType.Size = New System.Drawing.Size(110, 28)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 28)
        '
        'lblRankingPeriod
        '
        Me.lblRankingPeriod.Name = "lblRankingPeriod"
        Me.lblRankingPeriod.Size = New System.Drawing.Size(64, 25)
        Me.lblRankingPeriod.Text = "Periods :"
        '
        'cmbRankingPeriod
        '
        Me.cmbRankingPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRankingPeriod.Name = "cmbRankingPeriod"
        Me.cmbRankingPeriod.Size = New System.Drawing.Size(150, 28)
        '
        'lblStart
        '
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(47, 25)
        Me.lblStart.Text = "Start :"
        '
        'txtStartDate
        '
        Me.txtStartDate.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtStartDate.ReadOnly = True
        Me.txtStartDate.Size = New System.Drawing.Size(79, 28)
        Me.txtStartDate.ToolTipText = "Start Date"
        '
        'lblEnd
        '
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.Size = New System.Drawing.Size(41, 25)
        Me.lblEnd.Text = "End :"
        '
        'txtEndDate
        '
        Me.txtEndDate.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtEndDate.Name = "txtEndDate"
        Me.txtEndDate.ReadOnly = True
        Me.txtEndDate.Size = New System.Drawing.Size(79, 28)
        Me.txtEndDate.ToolTipText = "End Date"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 28)
        '
        'btnGo
        '
        Me.btnGo.AutoSize = False
        Me.btnGo.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnGo.Image = My.Resources.Resources.forward
        Me.btnGo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(45, 22)
        Me.btnGo.Text = "Go"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 28)
        '
        'pnlContent
        '
        Me.pnlContent.Controls.Add(Me.mcEndDate)
        Me.pnlContent.Controls.Add(Me.mcStartDate)
        Me.pnlContent.Controls.Add(Me.PictureBox1)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 31)
        Me.pnlContent.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(1417, 673)
        Me.pnlContent.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1417, 673)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'imgEndDate
        '
        Me.imgEndDate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.imgEndDate.Image = CType(resources.GetObject("imgEndDate.Image"), System.Drawing.Image)
        Me.imgEndDate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.imgEndDate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.imgEndDate.Name = "imgEndDate"
        Me.imgEndDate.Size = New System.Drawing.Size(29, 25)
        Me.imgEndDate.Text = "..."
        Me.imgEndDate.ToolTipText = "Select Start Date..."
        '
        'imgStartDate
        '
        Me.imgStartDate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.imgStartDate.Image = CType(resources.GetObject("imgStartDate.Image"), System.Drawing.Image)
        Me.imgStartDate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.imgStartDate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.imgStartDate.Name = "imgStartDate"
        Me.imgStartDate.Size = New System.Drawing.Size(29, 25)
        Me.imgStartDate.Text = "..."
        Me.imgStartDate.ToolTipText = "Select Start Date..."
        '
        'mcStartDate
        '
        Me.mcStartDate.FirstDayOfWeek = System.Windows.Forms.Day.Sunday
        Me.mcStartDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.mcStartDate.Location = New System.Drawing.Point(360, 0)
        Me.mcStartDate.Margin = New System.Windows.Forms.Padding(12, 11, 12, 11)
        Me.mcStartDate.MaxSelectionCount = 1
        Me.mcStartDate.Name = "mcStartDate"
        Me.mcStartDate.TabIndex = 23
        Me.mcStartDate.Visible = False
        '
        'mcEndDate
        '
        Me.mcEndDate.FirstDayOfWeek = System.Windows.Forms.Day.Sunday
        Me.mcEndDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.mcEndDate.Location = New System.Drawing.Point(516, 0)
        Me.mcEndDate.Margin = New System.Windows.Forms.Padding(12, 11, 12, 11)
        Me.mcEndDate.MaxSelectionCount = 1
        Me.mcEndDate.Name = "mcEndDate"
        Me.mcEndDate.TabIndex = 24
        Me.mcEndDate.Visible = False
        '
        'ucAccumulateNvdrRanking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlTopMenu)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ucAccumulateNvdrRanking"
        Me.Size = New System.Drawing.Size(1417, 704)
        Me.pnlTopMenu.ResumeLayout(False)
        Me.pnlTopMenu.PerformLayout()
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        Me.pnlContent.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTopMenu As System.Windows.Forms.Panel
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents lblRankingMode As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbRankingMode As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblRankingPeriod As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbRankingPeriod As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnGo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbModeType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblStart As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblEnd As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtStartDate As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents txtEndDate As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents imgStartDate As System.Windows.Forms.ToolStripButton
    Friend WithEvents imgEndDate As System.Windows.Forms.ToolStripButton
    Friend WithEvents mcEndDate As System.Windows.Forms.MonthCalendar
    Friend WithEvents mcStartDate As System.Windows.Forms.MonthCalendar

End Class
