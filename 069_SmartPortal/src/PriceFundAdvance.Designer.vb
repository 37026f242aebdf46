Partial Class PriceFundAdvance
    Inherits frmMainModule

    Friend WithEvents ToolStripComboBox As System.Windows.Forms.ToolStripComboBox = Nothing
    Friend WithEvents ToolStripSeparator4AfterComboBox As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents Panel1 As System.Windows.Forms.Panel = Nothing
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents ToolStripPrice As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents AddButton As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripLabel1Page As System.Windows.Forms.ToolStripLabel = Nothing
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripSeparator3AfterAddButton As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripButton3AfterRemoveButton As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ClearButton As System.Windows.Forms.ToolStripButton = Nothing
    Private components As System.ComponentModel.IContainer = Nothing
    Friend WithEvents ToolStripCustomize As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripSeparatorLastPriceA As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripSeparator1AfterClearButton As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents pnlMenuPriceAdvance As System.Windows.Forms.Panel = Nothing
    Friend WithEvents ToolStripSeparator111 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton = Nothing

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlMenuPriceAdvance = New System.Windows.Forms.Panel()
        Me.ToolStripPrice = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1Page = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSearch = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4AfterComboBox = New System.Windows.Forms.ToolStripSeparator()
        Me.AddButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3AfterAddButton = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3AfterRemoveButton = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1AfterClearButton = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripCustomize = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparatorLastPriceA = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Panel1.SuspendLayout()
        Me.pnlMenuPriceAdvance.SuspendLayout()
        Me.ToolStripPrice.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.pnlMenuPriceAdvance)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(818, 25)
        Me.Panel1.TabIndex = 7
        '
        'pnlMenuPriceAdvance
        '
        Me.pnlMenuPriceAdvance.Controls.Add(Me.ToolStripPrice)
        Me.pnlMenuPriceAdvance.Controls.Add(Me.ToolStrip2)
        Me.pnlMenuPriceAdvance.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMenuPriceAdvance.Location = New System.Drawing.Point(0, 0)
        Me.pnlMenuPriceAdvance.Name = "pnlMenuPriceAdvance"
        Me.pnlMenuPriceAdvance.Size = New System.Drawing.Size(818, 25)
        Me.pnlMenuPriceAdvance.TabIndex = 61
        '
        'ToolStripPrice
        '
        Me.ToolStripPrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripPrice.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPrice.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1Page, Me.ToolStripSeparator11})
        Me.ToolStripPrice.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripPrice.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPrice.Name = "ToolStripPrice"
        Me.ToolStripPrice.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripPrice.Size = New System.Drawing.Size(0, 25)
        Me.ToolStripPrice.Stretch = True
        Me.ToolStripPrice.TabIndex = 60
        Me.ToolStripPrice.Text = "ToolStrip1"
        '
        'ToolStripLabel1Page
        '
        Me.ToolStripLabel1Page.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLabel1Page.Name = "ToolStripLabel1Page"
        Me.ToolStripLabel1Page.Size = New System.Drawing.Size(63, 21)
        Me.ToolStripLabel1Page.Text = "Page :"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox1, Me.ToolStripSeparator_1, Me.ToolStripComboBox, Me.ToolStripSeparator2, Me.ToolStripSearch, Me.ToolStripSeparator1, Me.ToolStripSeparator4AfterComboBox, Me.AddButton, Me.ToolStripSeparator3AfterAddButton, Me.RemoveButton, Me.ToolStripButton3AfterRemoveButton, Me.ClearButton, Me.ToolStripSeparator1AfterClearButton, Me.ToolStripCustomize, Me.ToolStripSeparatorLastPriceA})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(-316, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip2.Size = New System.Drawing.Size(1134, 25)
        Me.ToolStrip2.Stretch = True
        Me.ToolStrip2.TabIndex = 50
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(300, 25)
        '
        'ToolStripSeparator_1
        '
        Me.ToolStripSeparator_1.Name = "ToolStripSeparator_1"
        Me.ToolStripSeparator_1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripComboBox
        '
        Me.ToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox.Name = "ToolStripComboBox"
        Me.ToolStripComboBox.Size = New System.Drawing.Size(330, 25)
        '
        'ToolStripSearch
        '
        Me.ToolStripSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripSearch.Image = Global.SmartPortal.My.Resources.Resources.search
        Me.ToolStripSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSearch.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.ToolStripSearch.Name = "ToolStripSearch"
        Me.ToolStripSearch.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSearch.Text = "Search"
        '
        'ToolStripSeparator4AfterComboBox
        '
        Me.ToolStripSeparator4AfterComboBox.Name = "ToolStripSeparator4AfterComboBox"
        Me.ToolStripSeparator4AfterComboBox.Size = New System.Drawing.Size(6, 25)
        '
        'AddButton
        '
        Me.AddButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.AddButton.Image = Global.SmartPortal.My.Resources.Resources.Add
        Me.AddButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(68, 22)
        Me.AddButton.Text = "Add"
        '
        'ToolStripSeparator3AfterAddButton
        '
        Me.ToolStripSeparator3AfterAddButton.Name = "ToolStripSeparator3AfterAddButton"
        Me.ToolStripSeparator3AfterAddButton.Size = New System.Drawing.Size(6, 25)
        '
        'RemoveButton
        '
        Me.RemoveButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RemoveButton.Image = Global.SmartPortal.My.Resources.Resources.DeleteHS
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(103, 22)
        Me.RemoveButton.Text = "Remove"
        '
        'ToolStripButton3AfterRemoveButton
        '
        Me.ToolStripButton3AfterRemoveButton.Name = "ToolStripButton3AfterRemoveButton"
        Me.ToolStripButton3AfterRemoveButton.Size = New System.Drawing.Size(6, 25)
        '
        'ClearButton
        '
        Me.ClearButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ClearButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ClearButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(57, 22)
        Me.ClearButton.Text = "Clear"
        '
        'ToolStripSeparator1AfterClearButton
        '
        Me.ToolStripSeparator1AfterClearButton.Name = "ToolStripSeparator1AfterClearButton"
        Me.ToolStripSeparator1AfterClearButton.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripCustomize
        '
        Me.ToolStripCustomize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripCustomize.Image = Global.SmartPortal.My.Resources.Resources.Toolbox
        Me.ToolStripCustomize.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripCustomize.Name = "ToolStripCustomize"
        Me.ToolStripCustomize.Size = New System.Drawing.Size(193, 22)
        Me.ToolStripCustomize.Text = "Customize Column"
        '
        'ToolStripSeparatorLastPriceA
        '
        Me.ToolStripSeparatorLastPriceA.Name = "ToolStripSeparatorLastPriceA"
        Me.ToolStripSeparatorLastPriceA.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'PriceFundAdvance
        '
        Me.ClientSize = New System.Drawing.Size(828, 568)
        Me.Margin = New System.Windows.Forms.Padding(4)
        AddControl(Me.Panel1)
        Me.Name = "wcPriceFundAdvance"
        Me.Panel1.ResumeLayout(False)
        Me.pnlMenuPriceAdvance.ResumeLayout(False)
        Me.pnlMenuPriceAdvance.PerformLayout()
        Me.ToolStripPrice.ResumeLayout(False)
        Me.ToolStripPrice.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
