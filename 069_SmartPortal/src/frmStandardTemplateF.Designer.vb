<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStandardTemplateF
    Inherits SmartPortal.MasterForm

    'Form overrides dispose to clean up the component list.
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
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.pnlWidthHeight = New System.Windows.Forms.Panel()
        Me.lblDisplayHeight = New System.Windows.Forms.Label()
        Me.lblDisplayWidth = New System.Windows.Forms.Label()
        Me.pnlControls.SuspendLayout()
        Me.pnlWidthHeight.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlControls
        '
        Me.pnlControls.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlControls.Controls.Add(Me.pnlWidthHeight)
        Me.pnlControls.Location = New System.Drawing.Point(4, 19)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(1218, 569)
        Me.pnlControls.TabIndex = 0
        '
        'pnlWidthHeight
        '
        Me.pnlWidthHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWidthHeight.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlWidthHeight.Controls.Add(Me.lblDisplayHeight)
        Me.pnlWidthHeight.Controls.Add(Me.lblDisplayWidth)
        Me.pnlWidthHeight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlWidthHeight.ForeColor = System.Drawing.Color.Gray
        Me.pnlWidthHeight.Location = New System.Drawing.Point(1082, 531)
        Me.pnlWidthHeight.Name = "pnlWidthHeight"
        Me.pnlWidthHeight.Size = New System.Drawing.Size(129, 30)
        Me.pnlWidthHeight.TabIndex = 0
        Me.pnlWidthHeight.Visible = False
        '
        'lblDisplayHeight
        '
        Me.lblDisplayHeight.AutoSize = True
        Me.lblDisplayHeight.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDisplayHeight.Location = New System.Drawing.Point(0, 13)
        Me.lblDisplayHeight.Name = "lblDisplayHeight"
        Me.lblDisplayHeight.Size = New System.Drawing.Size(125, 13)
        Me.lblDisplayHeight.TabIndex = 1
        Me.lblDisplayHeight.Text = "Form Height : 0 (0.00%)"
        '
        'lblDisplayWidth
        '
        Me.lblDisplayWidth.AutoSize = True
        Me.lblDisplayWidth.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDisplayWidth.Location = New System.Drawing.Point(0, 0)
        Me.lblDisplayWidth.Name = "lblDisplayWidth"
        Me.lblDisplayWidth.Size = New System.Drawing.Size(122, 13)
        Me.lblDisplayWidth.TabIndex = 0
        Me.lblDisplayWidth.Text = "Form Width : 0 (0.00%)"
        '
        'frmStandardTemplateF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1227, 592)
        Me.Controls.Add(Me.pnlControls)
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1221, 592)
        Me.Name = "frmStandardTemplateF"
        Me.ShowInTaskbar = False
        Me.Text = "Templates"
        Me.pnlControls.ResumeLayout(False)
        Me.pnlWidthHeight.ResumeLayout(False)
        Me.pnlWidthHeight.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents pnlWidthHeight As System.Windows.Forms.Panel
    Friend WithEvents lblDisplayHeight As System.Windows.Forms.Label
    Friend WithEvents lblDisplayWidth As System.Windows.Forms.Label
End Class
