<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHotkeySetting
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
        Me.FrmDialogHotkey1 = New TorneRel.Windows.Forms.Hotkey.frmDialogHotkey()
        Me.SuspendLayout()
        '
        'FrmDialogHotkey1
        '
        Me.FrmDialogHotkey1.BackColor = System.Drawing.Color.Black
        Me.FrmDialogHotkey1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmDialogHotkey1.Location = New System.Drawing.Point(0, 0)
        Me.FrmDialogHotkey1.Name = "FrmDialogHotkey1"
        Me.FrmDialogHotkey1.Size = New System.Drawing.Size(877, 233)
        Me.FrmDialogHotkey1.TabIndex = 0
        '
        'frmHotkeySetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(877, 233)
        Me.Controls.Add(Me.FrmDialogHotkey1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHotkeySetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " Hotkey Setting"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmDialogHotkey1 As TorneRel.Windows.Forms.Hotkey.frmDialogHotkey
End Class
