Partial Class PriceSET
    Inherits SmartPortal.frmMainModule

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents wcPriceSET1 As TorneRel.Windows.Forms.PriceSetMultiPage.wcPriceMultiPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripPrice As System.Windows.Forms.ToolStrip
    Friend WithEvents AddButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparatorPriceSET As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator51 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator52 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator53 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparatorPriceSetM3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClearButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriceSET))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolStripPrice = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparatorPriceSET = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.AddButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparatorPriceSetM3 = New System.Windows.Forms.ToolStripSeparator
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripSeparator
        Me.ClearButton = New System.Windows.Forms.ToolStripButton
        Me.Panel1.SuspendLayout()
        Me.ToolStripPrice.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.ToolStripPrice)
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(818, 25)
        Me.Panel1.TabIndex = 7
        '
        'ToolStripPrice
        '
        Me.ToolStripPrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripPrice.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPrice.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparatorPriceSET})
        Me.ToolStripPrice.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripPrice.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPrice.Name = "ToolStripPrice"
        Me.ToolStripPrice.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripPrice.Size = New System.Drawing.Size(456, 25)
        Me.ToolStripPrice.Stretch = True
        Me.ToolStripPrice.TabIndex = 60
        Me.ToolStripPrice.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(51, 22)
        Me.ToolStripLabel1.Text = "Page :"
        '
        'ToolStripSeparatorPriceSET
        '
        Me.ToolStripSeparatorPriceSET.Name = "ToolStripSeparatorPriceSET"
        Me.ToolStripSeparatorPriceSET.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox, Me.ToolStripSeparator4, Me.AddButton, Me.ToolStripSeparatorPriceSetM3, Me.RemoveButton, Me.ToolStripButton3, Me.ClearButton})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(456, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip2.Size = New System.Drawing.Size(362, 25)
        Me.ToolStrip2.Stretch = True
        Me.ToolStrip2.TabIndex = 50
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripComboBox
        '
        Me.ToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox.Name = "ToolStripComboBox"
        Me.ToolStripComboBox.Size = New System.Drawing.Size(180, 25)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'AddButton
        '
        Me.AddButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.AddButton.Image = My.Resources.Resources.Add
        Me.AddButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(60, 22)
        Me.AddButton.Text = "Add"
        '
        'ToolStripSeparatorPriceSetM3
        '
        Me.ToolStripSeparatorPriceSetM3.Name = "ToolStripSeparatorPriceSetM3"
        Me.ToolStripSeparatorPriceSetM3.Size = New System.Drawing.Size(6, 25)
        '
        'RemoveButton
        '
        Me.RemoveButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RemoveButton.Image = My.Resources.Resources.DeleteHS
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(88, 22)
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
        Me.ClearButton.Image = CType(resources.GetObject("ClearButton.Image"), System.Drawing.Image)
        Me.ClearButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(47, 22)
        Me.ClearButton.Text = "Clear"
        '
        'PriceSET
        '
        Me.ClientSize = New System.Drawing.Size(828, 568)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.AddControl(Me.Panel1)
        Me.Name = "PriceSET"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStripPrice.ResumeLayout(False)
        Me.ToolStripPrice.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
