Partial Class PriceHighLow

    Friend WithEvents ClearButton As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripSeparator1PriceHL As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripSeparator53 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripSeparatorM3PriceHL As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents AddButton As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents ToolStripSeparator51 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel = Nothing
    Friend WithEvents ToolStripPriceHL As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents Panel1 As System.Windows.Forms.Panel = Nothing
    Private components As System.ComponentModel.IContainer
    Friend WithEvents wcPriceHL1 As prjPriceHL.wcPriceHL = Nothing

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriceHighLow))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolStripPriceHL = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator1PriceHL = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.AddButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparatorM3PriceHL = New System.Windows.Forms.ToolStripSeparator
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripSeparator
        Me.ClearButton = New System.Windows.Forms.ToolStripButton
        Me.Panel1.SuspendLayout()
        Me.ToolStripPriceHL.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.ToolStripPriceHL)
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(739, 25)
        Me.Panel1.TabIndex = 8
        '
        'ToolStripPriceHL
        '
        Me.ToolStripPriceHL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripPriceHL.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPriceHL.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparator1PriceHL})
        Me.ToolStripPriceHL.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripPriceHL.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPriceHL.Name = "ToolStripPriceHL"
        Me.ToolStripPriceHL.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripPriceHL.Size = New System.Drawing.Size(514, 25)
        Me.ToolStripPriceHL.TabIndex = 0
        Me.ToolStripPriceHL.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(51, 22)
        Me.ToolStripLabel1.Text = "Page :"
        '
        'ToolStripSeparator1PriceHL
        '
        Me.ToolStripSeparator1PriceHL.Name = "ToolStripSeparator1PriceHL"
        Me.ToolStripSeparator1PriceHL.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddButton, Me.ToolStripButton1, Me.ToolStripSeparatorM3PriceHL, Me.RemoveButton, Me.ToolStripButton3, Me.ClearButton})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(514, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip2.Size = New System.Drawing.Size(225, 25)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.Text = "ToolStrip2"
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
        'ToolStripButton1
        '
        Me.ToolStripButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparatorM3PriceHL
        '
        Me.ToolStripSeparatorM3PriceHL.Name = "ToolStripSeparatorM3PriceHL"
        Me.ToolStripSeparatorM3PriceHL.Size = New System.Drawing.Size(6, 25)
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
        'PriceHighLow
        '
        Me.ClientSize = New System.Drawing.Size(749, 521)
        Me.AddControl(Me.Panel1)
        Me.Name = "PriceHighLow"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStripPriceHL.ResumeLayout(False)
        Me.ToolStripPriceHL.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
