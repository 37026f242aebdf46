Partial Class Foreign
    Inherits SmartPortal.frmMainModule

    Friend WithEvents ToolStripButtonForeign3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonForeign2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2Foreign As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1Foreign As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonForeign1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripForeign As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents wcForeign1 As prjForeign.wcForeign

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Foreign))
        Me.ToolStripForeign = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator2Foreign = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonForeign1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonForeign2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonForeign3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1Foreign = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripForeign.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripForeign
        '
        Me.ToolStripForeign.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripForeign.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripForeign.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripForeign.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2Foreign, Me.ToolStripButtonForeign1, Me.ToolStripSeparator10, Me.ToolStripButtonForeign2, Me.ToolStripSeparator11, Me.ToolStripButtonForeign3, Me.ToolStripSeparator1Foreign})
        Me.ToolStripForeign.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripForeign.Name = "ToolStripForeign"
        Me.ToolStripForeign.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripForeign.Size = New System.Drawing.Size(291, 25)
        Me.ToolStripForeign.TabIndex = 5
        Me.ToolStripForeign.Text = "ToolStrip2"
        '
        'ToolStripSeparator2Foreign
        '
        Me.ToolStripSeparator2Foreign.Name = "ToolStripSeparator2Foreign"
        Me.ToolStripSeparator2Foreign.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonForeign1
        '
        Me.ToolStripButtonForeign1.CheckOnClick = True
        Me.ToolStripButtonForeign1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonForeign1.Image = CType(resources.GetObject("ToolStripButtonForeign1.Image"), System.Drawing.Image)
        Me.ToolStripButtonForeign1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonForeign1.Name = "ToolStripButtonForeign1"
        Me.ToolStripButtonForeign1.Size = New System.Drawing.Size(30, 22)
        Me.ToolStripButtonForeign1.Text = "Index"
        Me.ToolStripButtonForeign1.ToolTipText = "Foreign Index"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonForeign2
        '
        Me.ToolStripButtonForeign2.CheckOnClick = True
        Me.ToolStripButtonForeign2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonForeign2.Image = CType(resources.GetObject("ToolStripButtonForeign2.Image"), System.Drawing.Image)
        Me.ToolStripButtonForeign2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonForeign2.Name = "ToolStripButtonForeign2"
        Me.ToolStripButtonForeign2.Size = New System.Drawing.Size(30, 22)
        Me.ToolStripButtonForeign2.Text = "Exchange"
        Me.ToolStripButtonForeign2.ToolTipText = "Foreign Exchange"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonForeign3
        '
        Me.ToolStripButtonForeign3.CheckOnClick = True
        Me.ToolStripButtonForeign3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonForeign3.Image = CType(resources.GetObject("ToolStripButtonForeign3.Image"), System.Drawing.Image)
        Me.ToolStripButtonForeign3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonForeign3.Name = "ToolStripButtonForeign3"
        Me.ToolStripButtonForeign3.Size = New System.Drawing.Size(47, 22)
        Me.ToolStripButtonForeign3.Text = "Commodities"
        Me.ToolStripButtonForeign3.ToolTipText = "Commodities"
        '
        'ToolStripSeparator1Foreign
        '
        Me.ToolStripSeparator1Foreign.Name = "ToolStripSeparator1Foreign"
        Me.ToolStripSeparator1Foreign.Size = New System.Drawing.Size(6, 25)
        '
        'Foreign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(291, 266)
        Me.AddControl(Me.ToolStripForeign)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "Foreign"
        Me.ToolStripForeign.ResumeLayout(False)
        Me.ToolStripForeign.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
