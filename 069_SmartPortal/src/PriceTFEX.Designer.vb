Partial Class PriceTFEX
    Inherits SmartPortal.frmMainModule

    Friend WithEvents ClearButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2PriceTFEX As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsPageNumber As System.Windows.Forms.ToolStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents wcPriceTfex1 As TorneRel.Windows.Forms.PriceTfexMultiPages.wcPriceTfexMultiPages
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tsPageNumber = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2PriceTFEX = New System.Windows.Forms.ToolStripSeparator()
        Me.AddButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparatorSplit = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearButton = New System.Windows.Forms.ToolStripButton()
        Me.Panel1.SuspendLayout()
        Me.tsPageNumber.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.tsPageNumber)
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(615, 25)
        Me.Panel1.TabIndex = 8
        '
        'tsPageNumber
        '
        Me.tsPageNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsPageNumber.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparator11})
        Me.tsPageNumber.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsPageNumber.Location = New System.Drawing.Point(0, 0)
        Me.tsPageNumber.Name = "tsPageNumber"
        Me.tsPageNumber.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsPageNumber.Size = New System.Drawing.Size(219, 25)
        Me.tsPageNumber.TabIndex = 0
        Me.tsPageNumber.Text = "ToolStrip1"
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
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox1, Me.ToolStripSeparator2PriceTFEX, Me.AddButton, Me.ToolStripSeparatorSplit, Me.RemoveButton, Me.ToolStripButton3, Me.ClearButton})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(219, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip2.Size = New System.Drawing.Size(396, 25)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(170, 25)
        '
        'ToolStripSeparator2PriceTFEX
        '
        Me.ToolStripSeparator2PriceTFEX.Name = "ToolStripSeparator2PriceTFEX"
        Me.ToolStripSeparator2PriceTFEX.Size = New System.Drawing.Size(6, 25)
        '
        'AddButton
        '
        Me.AddButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.AddButton.Image = Global.SmartPortal.My.Resources.Resources.Add
        Me.AddButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(49, 22)
        Me.AddButton.Text = "Add"
        '
        'ToolStripSeparatorSplit
        '
        Me.ToolStripSeparatorSplit.Name = "ToolStripSeparator3"
        Me.ToolStripSeparatorSplit.Size = New System.Drawing.Size(6, 25)
        '
        'RemoveButton
        '
        Me.RemoveButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RemoveButton.Image = Global.SmartPortal.My.Resources.Resources.DeleteHS
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(74, 22)
        Me.RemoveButton.Text = "Remove"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(6, 25)
        '
        'ClearButton
        '
        Me.ClearButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ClearButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ClearButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(40, 22)
        Me.ClearButton.Text = "Clear"
        '
        'PriceTFEX
        '
        Me.pnlControl.Controls.Add(Me.Panel1)
        Me.ClientSize = New System.Drawing.Size(625, 409)
        Me.Name = "PriceTFEX"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tsPageNumber.ResumeLayout(False)
        Me.tsPageNumber.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
