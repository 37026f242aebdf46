<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProbabilityAnalysis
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProbabilityAnalysis))
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip()
        Me.tslblDayAvg = New System.Windows.Forms.ToolStripLabel()
        Me.tscmbDayAvg = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnOptions = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnGo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblStartDate = New System.Windows.Forms.ToolStripLabel()
        Me.tslblTo = New System.Windows.Forms.ToolStripLabel()
        Me.tslblEndDate = New System.Windows.Forms.ToolStripLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tsTopMenu.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsTopMenu
        '
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslblDayAvg, Me.tscmbDayAvg, Me.ToolStripSeparator2, Me.tsbtnOptions, Me.ToolStripSeparator3, Me.tsbtnGo, Me.ToolStripSeparator1, Me.tslblStartDate, Me.tslblTo, Me.tslblEndDate})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.Size = New System.Drawing.Size(1113, 25)
        Me.tsTopMenu.TabIndex = 0
        Me.tsTopMenu.Text = "Probability Analysis"
        '
        'tslblDayAvg
        '
        Me.tslblDayAvg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblDayAvg.Name = "tslblDayAvg"
        Me.tslblDayAvg.Size = New System.Drawing.Size(61, 22)
        Me.tslblDayAvg.Text = "Day AVG :"
        '
        'tscmbDayAvg
        '
        Me.tscmbDayAvg.AutoSize = False
        Me.tscmbDayAvg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbDayAvg.Name = "tscmbDayAvg"
        Me.tscmbDayAvg.Size = New System.Drawing.Size(38, 21)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnOptions
        '
        Me.tsbtnOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbtnOptions.Image = CType(resources.GetObject("tsbtnOptions.Image"), System.Drawing.Image)
        Me.tsbtnOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnOptions.Name = "tsbtnOptions"
        Me.tsbtnOptions.Size = New System.Drawing.Size(63, 22)
        Me.tsbtnOptions.Text = "Options..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tslblStartDate
        '
        Me.tslblStartDate.AutoSize = True
        Me.tslblStartDate.Name = "tslblStartDate"
        Me.tslblStartDate.Size = New System.Drawing.Size(63, 22)
        Me.tslblStartDate.Text = "Loading..."
        '
        'tslblTo
        '
        Me.tslblTo.Name = "tslblTo"
        Me.tslblTo.Size = New System.Drawing.Size(11, 22)
        Me.tslblTo.Text = "-"
        '
        'tslblEndDate
        '
        Me.tslblEndDate.AutoSize = True
        Me.tslblEndDate.Name = "tslblEndDate"
        Me.tslblEndDate.Size = New System.Drawing.Size(63, 22)
        Me.tslblEndDate.Text = "Loading..."
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 25)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1113, 655)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'ProbabilityAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.tsTopMenu)
        Me.Name = "ProbabilityAnalysis"
        Me.Size = New System.Drawing.Size(1113, 680)
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tslblDayAvg As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tscmbDayAvg As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsbtnGo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblStartDate As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tslblTo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tslblEndDate As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnOptions As System.Windows.Forms.ToolStripButton
End Class
