Partial Class frmHotKeySettingNew
    Inherits MasterForm

    Private Sub InitializeComponent()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.FrmDialogHotkey1 = New TorneRel.Windows.Forms.Hotkey.frmDialogHotkey()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.FrmDialogHotkey1)
        Me.pnlMain.Location = New System.Drawing.Point(4, 19)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1021, 235)
        Me.pnlMain.TabIndex = 0
        '
        'FrmDialogHotkey1
        '
        Me.FrmDialogHotkey1.BackColor = System.Drawing.Color.Black
        Me.FrmDialogHotkey1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmDialogHotkey1.Location = New System.Drawing.Point(0, 0)
        Me.FrmDialogHotkey1.Name = "FrmDialogHotkey1"
        Me.FrmDialogHotkey1.Size = New System.Drawing.Size(1021, 235)
        Me.FrmDialogHotkey1.TabIndex = 1
        '
        'frmHotKeySettingNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1030, 258)
        Me.Controls.Add(Me.pnlMain)
        Me.Name = "frmHotKeySettingNew"
        Me.Text = "HotKey Settings"
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents FrmDialogHotkey1 As TorneRel.Windows.Forms.Hotkey.frmDialogHotkey
End Class
