Partial Class Warrant
    Friend WithEvents ToolStripOption As System.Windows.Forms.ToolStrip
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripWarrant As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2Warrant As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator22 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbClear As System.Windows.Forms.ToolStripButton

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Warrant))
        Me.ToolStripOption = New System.Windows.Forms.ToolStrip()
        Me.AddButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2Warrant = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbClear = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolStripWarrant = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripOption.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStripWarrant.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripOption
        '
        Me.ToolStripOption.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStripOption.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddButton, Me.ToolStripSeparator2Warrant, Me.RemoveButton, Me.ToolStripSeparator4, Me.tsbClear})
        Me.ToolStripOption.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripOption.Location = New System.Drawing.Point(279, 0)
        Me.ToolStripOption.Name = "ToolStripOption"
        Me.ToolStripOption.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripOption.Size = New System.Drawing.Size(187, 25)
        Me.ToolStripOption.TabIndex = 0
        Me.ToolStripOption.Text = "ToolStrip1"
        '
        'AddButton
        '
        Me.AddButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.AddButton.Image = My.Resources.Resources.Add
        Me.AddButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(49, 22)
        Me.AddButton.Text = "Add"
        '
        'ToolStripSeparator2Warrant
        '
        Me.ToolStripSeparator2Warrant.Name = "ToolStripSeparator2Warrant"
        Me.ToolStripSeparator2Warrant.Size = New System.Drawing.Size(6, 25)
        '
        'RemoveButton
        '
        Me.RemoveButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RemoveButton.Image = My.Resources.Resources.DeleteHS
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(74, 22)
        Me.RemoveButton.Text = "Remove"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbClear
        '
        Me.tsbClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbClear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbClear.Image = CType(resources.GetObject("tsbClear.Image"), System.Drawing.Image)
        Me.tsbClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClear.Name = "tsbClear"
        Me.tsbClear.Size = New System.Drawing.Size(40, 22)
        Me.tsbClear.Text = "Clear"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ToolStripWarrant)
        Me.Panel1.Controls.Add(Me.ToolStripOption)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(466, 25)
        Me.Panel1.TabIndex = 1
        '
        'ToolStripWarrant
        '
        Me.ToolStripWarrant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripWarrant.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparator3})
        Me.ToolStripWarrant.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripWarrant.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripWarrant.Name = "ToolStripWarrant"
        Me.ToolStripWarrant.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripWarrant.Size = New System.Drawing.Size(279, 25)
        Me.ToolStripWarrant.TabIndex = 2
        Me.ToolStripWarrant.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(41, 22)
        Me.ToolStripLabel1.Text = "Page :"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'Warrant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(466, 362)
        Me.AddControl(Me.Panel1)
        Me.Panel1.BackColor = System.Drawing.Color.LightGray
        Me.Name = "Warrant"
        Me.ToolStripOption.ResumeLayout(False)
        Me.ToolStripOption.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStripWarrant.ResumeLayout(False)
        Me.ToolStripWarrant.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
        Me.Panel1.Visible = Me.Authorize
        Me.ToolStripOption.Visible = Me.Authorize

    End Sub
End Class
