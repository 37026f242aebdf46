Partial Class MostActiveByPeriod
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcMostActiveByPreiod1 As prjMostActiveByPeriod.wcMostActiveByPeriod
    Friend WithEvents ToolStripSeparator1MostActiveByPeriod As System.Windows.Forms.ToolStripSeparator
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripSeparator2MostActiveByPeriod As System.Windows.Forms.ToolStripSeparator

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MostActiveByPeriod))
        Me.ToolStripMostActivePeriod = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator1MostActiveByPeriod = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonTrade = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2MostActiveByPeriod = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonVolume = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonValue = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbReset = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMostActivePeriod.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripMostActivePeriod
        '
        Me.ToolStripMostActivePeriod.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripMostActivePeriod.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMostActivePeriod.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1MostActiveByPeriod, Me.ToolStripButtonTrade, Me.ToolStripSeparator2MostActiveByPeriod, Me.ToolStripButtonVolume, Me.ToolStripSeparator3, Me.ToolStripButtonValue, Me.ToolStripSeparator4, Me.ToolStripButton1, Me.tsbReset, Me.ToolStripButton2})
        Me.ToolStripMostActivePeriod.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripMostActivePeriod.Name = "ToolStripMostActivePeriod"
        Me.ToolStripMostActivePeriod.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripMostActivePeriod.Size = New System.Drawing.Size(283, 25)
        Me.ToolStripMostActivePeriod.TabIndex = 0
        Me.ToolStripMostActivePeriod.Text = "ToolStrip1"
        '
        'ToolStripSeparator1MostActiveByPeriod
        '
        Me.ToolStripSeparator1MostActiveByPeriod.Name = "ToolStripSeparator1MostActiveByPeriod"
        Me.ToolStripSeparator1MostActiveByPeriod.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonTrade
        '
        Me.ToolStripButtonTrade.CheckOnClick = True
        Me.ToolStripButtonTrade.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonTrade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripButtonTrade.Image = CType(resources.GetObject("ToolStripButtonTrade.Image"), System.Drawing.Image)
        Me.ToolStripButtonTrade.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonTrade.Name = "ToolStripButtonTrade"
        Me.ToolStripButtonTrade.Size = New System.Drawing.Size(44, 22)
        Me.ToolStripButtonTrade.Text = "Trade"
        '
        'ToolStripSeparator2MostActiveByPeriod
        '
        Me.ToolStripSeparator2MostActiveByPeriod.Name = "ToolStripSeparator2MostActiveByPeriod"
        Me.ToolStripSeparator2MostActiveByPeriod.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonVolume
        '
        Me.ToolStripButtonVolume.CheckOnClick = True
        Me.ToolStripButtonVolume.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripButtonVolume.Image = CType(resources.GetObject("ToolStripButtonVolume.Image"), System.Drawing.Image)
        Me.ToolStripButtonVolume.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonVolume.Name = "ToolStripButtonVolume"
        Me.ToolStripButtonVolume.Size = New System.Drawing.Size(53, 22)
        Me.ToolStripButtonVolume.Text = "Volume"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonValue
        '
        Me.ToolStripButtonValue.CheckOnClick = True
        Me.ToolStripButtonValue.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonValue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripButtonValue.Image = CType(resources.GetObject("ToolStripButtonValue.Image"), System.Drawing.Image)
        Me.ToolStripButtonValue.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonValue.Name = "ToolStripButtonValue"
        Me.ToolStripButtonValue.Size = New System.Drawing.Size(42, 22)
        Me.ToolStripButtonValue.Text = "Value"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbReset
        '
        Me.tsbReset.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbReset.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbReset.Name = "tsbReset"
        Me.tsbReset.Size = New System.Drawing.Size(40, 22)
        Me.tsbReset.Text = "Reset"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(6, 25)
        '
        'MostActiveByPeriod
        '
        Me.pnlControl.Controls.Add(Me.ToolStripMostActivePeriod)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(291, 266)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "MostActiveByPeriod"
        Me.ToolStripMostActivePeriod.ResumeLayout(False)
        Me.ToolStripMostActivePeriod.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonTrade As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonVolume As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonValue As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbReset As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMostActivePeriod As System.Windows.Forms.ToolStrip
End Class
