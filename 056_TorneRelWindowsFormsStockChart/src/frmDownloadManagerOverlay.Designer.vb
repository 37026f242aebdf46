<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDownloadManagerOverlay
    Inherits System.Windows.Forms.Form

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
        Me.DataProcessWorker = New System.ComponentModel.BackgroundWorker()
        Me.bgWorker = New System.ComponentModel.BackgroundWorker()
        Me.txtParam = New System.Windows.Forms.TextBox()
        Me.txtReturn = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'DataProcessWorker
        '
        Me.DataProcessWorker.WorkerReportsProgress = True
        Me.DataProcessWorker.WorkerSupportsCancellation = True
        '
        'bgWorker
        '
        Me.bgWorker.WorkerReportsProgress = True
        Me.bgWorker.WorkerSupportsCancellation = True
        '
        'txtParam
        '
        Me.txtParam.Location = New System.Drawing.Point(12, 12)
        Me.txtParam.Name = "txtParam"
        Me.txtParam.Size = New System.Drawing.Size(518, 20)
        Me.txtParam.TabIndex = 0
        '
        'txtReturn
        '
        Me.txtReturn.Location = New System.Drawing.Point(12, 38)
        Me.txtReturn.Multiline = True
        Me.txtReturn.Name = "txtReturn"
        Me.txtReturn.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReturn.Size = New System.Drawing.Size(518, 305)
        Me.txtReturn.TabIndex = 1
        '
        'frmDownloadManagerOverlay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(542, 387)
        Me.Controls.Add(Me.txtReturn)
        Me.Controls.Add(Me.txtParam)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDownloadManager"
        Me.Text = "Download Manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataProcessWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents txtParam As System.Windows.Forms.TextBox
    Friend WithEvents txtReturn As System.Windows.Forms.TextBox
End Class
