Partial Class PortfolioTFEX
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcPortTFEX1 As TorneRel.Windows.Forms.PortfolioTFEX.wcPortfolioTFEX
    Friend WithEvents ToolStripPortTFEX As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripWarrant As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripOption As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2PortfolioTFEX As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSetting As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripSeparator

    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolStripOption = New System.Windows.Forms.ToolStrip
        Me.ToolStripClear = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2PortfolioTFEX = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripRemove = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripAdd = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSetting = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripPortTFEX = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.Panel1.SuspendLayout()
        Me.ToolStripOption.SuspendLayout()
        Me.ToolStripPortTFEX.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.ToolStripOption)
        Me.Panel1.Controls.Add(Me.ToolStripPortTFEX)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(552, 25)
        Me.Panel1.TabIndex = 8
        '
        'ToolStripOption
        '
        Me.ToolStripOption.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStripOption.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripClear, Me.ToolStripSeparator2PortfolioTFEX, Me.ToolStripRemove, Me.ToolStripSeparator4, Me.ToolStripAdd, Me.ToolStripButton6, Me.ToolStripSetting, Me.ToolStripButton4})
        Me.ToolStripOption.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripOption.Location = New System.Drawing.Point(270, 0)
        Me.ToolStripOption.Name = "ToolStripOption"
        Me.ToolStripOption.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripOption.Size = New System.Drawing.Size(282, 25)
        Me.ToolStripOption.TabIndex = 1
        Me.ToolStripOption.Text = "ToolStrip1"
        '
        'ToolStripClear
        '
        Me.ToolStripClear.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripClear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripClear.Name = "ToolStripClear"
        Me.ToolStripClear.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripClear.Text = "Clear"
        '
        'ToolStripSeparator2PortfolioTFEX
        '
        Me.ToolStripSeparator2PortfolioTFEX.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2PortfolioTFEX.Name = "ToolStripSeparator2PortfolioTFEX"
        Me.ToolStripSeparator2PortfolioTFEX.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripRemove
        '
        Me.ToolStripRemove.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripRemove.Image = Global.SmartPortal.My.Resources.Resources.DeleteHS
        Me.ToolStripRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripRemove.Name = "ToolStripRemove"
        Me.ToolStripRemove.Size = New System.Drawing.Size(74, 22)
        Me.ToolStripRemove.Text = "Remove"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripAdd
        '
        Me.ToolStripAdd.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripAdd.Image = Global.SmartPortal.My.Resources.Resources.Add
        Me.ToolStripAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripAdd.Name = "ToolStripAdd"
        Me.ToolStripAdd.Size = New System.Drawing.Size(49, 22)
        Me.ToolStripAdd.Text = "Add"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSetting
        '
        Me.ToolStripSetting.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSetting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSetting.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripSetting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSetting.Name = "ToolStripSetting"
        Me.ToolStripSetting.Size = New System.Drawing.Size(52, 22)
        Me.ToolStripSetting.Text = "Setting"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripPortTFEX
        '
        Me.ToolStripPortTFEX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripPortTFEX.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparator11})
        Me.ToolStripPortTFEX.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripPortTFEX.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPortTFEX.Name = "ToolStripPortTFEX"
        Me.ToolStripPortTFEX.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripPortTFEX.Size = New System.Drawing.Size(552, 25)
        Me.ToolStripPortTFEX.TabIndex = 0
        Me.ToolStripPortTFEX.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(41, 22)
        Me.ToolStripLabel1.Text = "Page :"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'PortfolioTFEX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(552, 523)
        Me.AddControl(Me.Panel1)
        Me.Name = "PortfolioTFEX"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStripOption.ResumeLayout(False)
        Me.ToolStripOption.PerformLayout()
        Me.ToolStripPortTFEX.ResumeLayout(False)
        Me.ToolStripPortTFEX.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
