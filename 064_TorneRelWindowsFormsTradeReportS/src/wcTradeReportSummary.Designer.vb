<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcTradeReportSummary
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip()
        Me.lblRankingMode = New System.Windows.Forms.ToolStripLabel()
        Me.cmbReportType = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparatorPeriod = New System.Windows.Forms.ToolStripSeparator()
        Me.lblPeriod = New System.Windows.Forms.ToolStripLabel()
        Me.cmbPeriod = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.tsTopMenu.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tsTopMenu)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(933, 31)
        Me.Panel1.TabIndex = 0
        '
        'tsTopMenu
        '
        Me.tsTopMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblRankingMode, Me.cmbReportType, Me.ToolStripSeparatorPeriod, Me.lblPeriod, Me.cmbPeriod, Me.ToolStripSeparator2, Me.ToolStripButton1, Me.ToolStripSeparator4})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.Size = New System.Drawing.Size(933, 28)
        Me.tsTopMenu.TabIndex = 8
        Me.tsTopMenu.Text = "ToolStrip1"
        '
        'lblRankingMode
        '
        Me.lblRankingMode.Name = "lblRankingMode"
        Me.lblRankingMode.Size = New System.Drawing.Size(137, 25)
        Me.lblRankingMode.Text = "Trade Report Type :"
        '
        'cmbReportType
        '
        Me.cmbReportType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReportType.Name = "cmbReportType"
        Me.cmbReportType.Size = New System.Drawing.Size(130, 28)
        '
        'ToolStripSeparatorPeriod
        '
        Me.ToolStripSeparatorPeriod.Name = "ToolStripSeparatorPeriod"
        Me.ToolStripSeparatorPeriod.Size = New System.Drawing.Size(6, 28)
        '
        'lblPeriod
        '
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(64, 25)
        Me.lblPeriod.Text = "Periods :"
        '
        'cmbPeriod
        '
        Me.cmbPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriod.Name = "cmbPeriod"
        Me.cmbPeriod.Size = New System.Drawing.Size(150, 28)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 28)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.AutoSize = False
        Me.ToolStripButton1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ToolStripButton1.Image = Global.TorneRel.Windows.Forms.TradeReportSummary.My.Resources.Resources.forward
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(45, 22)
        Me.ToolStripButton1.Text = "Go"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 28)
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 31)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(933, 584)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(115, 508)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(183, 52)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "PD"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(304, 508)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(183, 52)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "DC"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'wcTradeReportSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "wcTradeReportSummary"
        Me.Size = New System.Drawing.Size(933, 615)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents lblRankingMode As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbReportType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparatorPeriod As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblPeriod As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbPeriod As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

End Class
