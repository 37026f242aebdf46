<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcXDRanking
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wcXDRanking))
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tslblFilter = New System.Windows.Forms.ToolStripLabel()
        Me.tssAftertslblFilter = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblAvgVal5 = New System.Windows.Forms.ToolStripLabel()
        Me.tstxtAvgVal5 = New System.Windows.Forms.ToolStripTextBox()
        Me.tssAftertstxtAvgVal5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnGo = New System.Windows.Forms.ToolStripButton()
        Me.tssAftertsbtnGo = New System.Windows.Forms.ToolStripSeparator()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tsMain.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.BackColor = System.Drawing.SystemColors.Control
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslblFilter, Me.tssAftertslblFilter, Me.tslblAvgVal5, Me.tstxtAvgVal5, Me.tssAftertstxtAvgVal5, Me.tsbtnGo, Me.tssAftertsbtnGo})
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(781, 25)
        Me.tsMain.TabIndex = 0
        Me.tsMain.Text = "ToolStrip1"
        '
        'tslblFilter
        '
        Me.tslblFilter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblFilter.Name = "tslblFilter"
        Me.tslblFilter.Size = New System.Drawing.Size(45, 22)
        Me.tslblFilter.Text = "Filter : "
        '
        'tssAftertslblFilter
        '
        Me.tssAftertslblFilter.Name = "tssAftertslblFilter"
        Me.tssAftertslblFilter.Size = New System.Drawing.Size(6, 25)
        '
        'tslblAvgVal5
        '
        Me.tslblAvgVal5.Name = "tslblAvgVal5"
        Me.tslblAvgVal5.Size = New System.Drawing.Size(87, 22)
        Me.tslblAvgVal5.Text = "AvgVal5(M฿) >="
        '
        'tstxtAvgVal5
        '
        Me.tstxtAvgVal5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tstxtAvgVal5.MaxLength = 8
        Me.tstxtAvgVal5.Name = "tstxtAvgVal5"
        Me.tstxtAvgVal5.Size = New System.Drawing.Size(100, 25)
        ' Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
        Me.tstxtAvgVal5.TextBox.MinimumSize = Me.tstxtAvgVal5.Size
        Me.tstxtAvgVal5.ToolTipText = "AvgVal5(M฿) is integer only and must more than 0 or Blank."
        '
        'tssAftertstxtAvgVal5
        '
        Me.tssAftertstxtAvgVal5.Name = "tssAftertstxtAvgVal5"
        Me.tssAftertstxtAvgVal5.Size = New System.Drawing.Size(6, 25)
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
        'tssAftertsbtnGo
        '
        Me.tssAftertsbtnGo.Name = "tssAftertsbtnGo"
        Me.tssAftertsbtnGo.Size = New System.Drawing.Size(6, 25)
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 25)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(781, 481)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'wcXDRanking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.tsMain)
        Me.Name = "wcXDRanking"
        Me.Size = New System.Drawing.Size(781, 506)
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tslblFilter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tssAftertslblFilter As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tstxtAvgVal5 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tssAftertstxtAvgVal5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnGo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssAftertsbtnGo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblAvgVal5 As System.Windows.Forms.ToolStripLabel

End Class
