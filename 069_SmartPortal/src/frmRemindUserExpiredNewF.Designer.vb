<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemindUserExpiredNewF
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlMainCenter = New System.Windows.Forms.Panel()
        Me.lblUrlInfo = New System.Windows.Forms.Label()
        Me.pnlMainCenter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMainCenter
        '
        Me.pnlMainCenter.BackColor = System.Drawing.Color.Transparent
        Me.pnlMainCenter.Controls.Add(Me.lblUrlInfo)
        Me.pnlMainCenter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMainCenter.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainCenter.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlMainCenter.Name = "pnlMainCenter"
        Me.pnlMainCenter.Size = New System.Drawing.Size(540, 465)
        Me.pnlMainCenter.TabIndex = 9
        '
        'lblUrlInfo
        '
        Me.lblUrlInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUrlInfo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblUrlInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblUrlInfo.ForeColor = System.Drawing.Color.Gray
        Me.lblUrlInfo.Location = New System.Drawing.Point(261, 446)
        Me.lblUrlInfo.Name = "lblUrlInfo"
        Me.lblUrlInfo.Size = New System.Drawing.Size(275, 15)
        Me.lblUrlInfo.TabIndex = 0
        Me.lblUrlInfo.Text = "[lblUrlInfo]"
        Me.lblUrlInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmRemindUserExpiredNewF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(540, 465)
        Me.Controls.Add(Me.pnlMainCenter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmRemindUserExpiredNewF"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmRemindExpiredF"
        Me.pnlMainCenter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMainCenter As System.Windows.Forms.Panel
    Friend WithEvents lblUrlInfo As System.Windows.Forms.Label
    Friend WithEvents oWebBrowser As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 = Nothing
End Class
