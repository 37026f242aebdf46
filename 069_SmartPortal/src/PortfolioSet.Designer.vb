Partial Class PortfolioSet
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcPortfolioSet1 As prjPortfolioSet.wcPortfolioSet
    Friend WithEvents ToolStripPortSET As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSell As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripClear As System.Windows.Forms.ToolStripButton

    Private Sub InitializeComponent()
        Me.ToolStripPortSET = New System.Windows.Forms.ToolStrip
        Me.ToolStripLast = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSell = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripClear = New System.Windows.Forms.ToolStripButton
        Me.ToolStripPortSET.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripPortSET
        '
        Me.ToolStripPortSET.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStripPortSET.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPortSET.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLast, Me.ToolStripSell, Me.ToolStripSeparator1, Me.ToolStripClear})
        Me.ToolStripPortSET.Name = "ToolStripPortSET"
        Me.ToolStripPortSET.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripPortSET.Size = New System.Drawing.Size(552, 25)
        Me.ToolStripPortSET.TabIndex = 8
        '
        'ToolStripLast
        '
        Me.ToolStripLast.Checked = True
        Me.ToolStripLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripLast.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLast.Name = "ToolStripLast"
        Me.ToolStripLast.Text = "Last"
        '
        'ToolStripSell
        '
        Me.ToolStripSell.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSell.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripSell.Name = "ToolStripSell"
        Me.ToolStripSell.Text = "Sell"
        '
        'ToolStripClear
        '
        Me.ToolStripClear.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripClear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripClear.Name = "ToolStripClear"
        Me.ToolStripClear.Text = "Clear"
        '
        'PortfolioSet
        '
        Me.AddControl(Me.ToolStripPortSET)
        Me.Name = "PortfolioSet"
        Me.ToolStripPortSET.ResumeLayout(False)
        Me.ToolStripPortSET.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
