<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDialogHotkey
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
        Me.ListViewHotkey = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Assing_Button = New System.Windows.Forms.Button()
        Me.Reset_Button = New System.Windows.Forms.Button()
        Me.Clear_Button = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelHotkeyTitle = New System.Windows.Forms.Label()
        Me.pnlDetailInfo = New System.Windows.Forms.Panel()
        Me.pnlHotKeyInfo = New System.Windows.Forms.Panel()
        Me.LabelHotkey = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlTemplateInfo = New System.Windows.Forms.Panel()
        Me.LabelTemplateName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.pnlButtom = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDetailInfo.SuspendLayout()
        Me.pnlHotKeyInfo.SuspendLayout()
        Me.pnlTemplateInfo.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListViewHotkey
        '
        Me.ListViewHotkey.AutoArrange = False
        Me.ListViewHotkey.BackColor = System.Drawing.Color.Silver
        Me.ListViewHotkey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListViewHotkey.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewHotkey.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewHotkey.FullRowSelect = True
        Me.ListViewHotkey.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewHotkey.Location = New System.Drawing.Point(0, 0)
        Me.ListViewHotkey.MultiSelect = False
        Me.ListViewHotkey.Name = "ListViewHotkey"
        Me.ListViewHotkey.ShowGroups = False
        Me.ListViewHotkey.Size = New System.Drawing.Size(421, 191)
        Me.ListViewHotkey.TabIndex = 6
        Me.ListViewHotkey.UseCompatibleStateImageBehavior = False
        Me.ListViewHotkey.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Template"
        Me.ColumnHeader1.Width = 315
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Hotkey"
        Me.ColumnHeader2.Width = 80
        '
        'Assing_Button
        '
        Me.Assing_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Assing_Button.BackColor = System.Drawing.Color.White
        Me.Assing_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Assing_Button.Location = New System.Drawing.Point(452, 6)
        Me.Assing_Button.Name = "Assing_Button"
        Me.Assing_Button.Size = New System.Drawing.Size(135, 28)
        Me.Assing_Button.TabIndex = 0
        Me.Assing_Button.Text = "Assign"
        Me.Assing_Button.UseVisualStyleBackColor = False
        '
        'Reset_Button
        '
        Me.Reset_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Reset_Button.BackColor = System.Drawing.Color.White
        Me.Reset_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Reset_Button.Location = New System.Drawing.Point(735, 6)
        Me.Reset_Button.Name = "Reset_Button"
        Me.Reset_Button.Size = New System.Drawing.Size(135, 28)
        Me.Reset_Button.TabIndex = 2
        Me.Reset_Button.Text = "Reset"
        Me.Reset_Button.UseVisualStyleBackColor = False
        '
        'Clear_Button
        '
        Me.Clear_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Clear_Button.BackColor = System.Drawing.Color.White
        Me.Clear_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Clear_Button.Location = New System.Drawing.Point(594, 6)
        Me.Clear_Button.Name = "Clear_Button"
        Me.Clear_Button.Size = New System.Drawing.Size(135, 28)
        Me.Clear_Button.TabIndex = 8
        Me.Clear_Button.Text = "Clear"
        Me.Clear_Button.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.PictureBox1.Location = New System.Drawing.Point(9, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(437, 155)
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'LabelHotkeyTitle
        '
        Me.LabelHotkeyTitle.AutoSize = True
        Me.LabelHotkeyTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelHotkeyTitle.ForeColor = System.Drawing.Color.White
        Me.LabelHotkeyTitle.Location = New System.Drawing.Point(5, 6)
        Me.LabelHotkeyTitle.Name = "LabelHotkeyTitle"
        Me.LabelHotkeyTitle.Size = New System.Drawing.Size(25, 16)
        Me.LabelHotkeyTitle.TabIndex = 11
        Me.LabelHotkeyTitle.Text = "{-}"
        '
        'pnlDetailInfo
        '
        Me.pnlDetailInfo.Controls.Add(Me.pnlHotKeyInfo)
        Me.pnlDetailInfo.Controls.Add(Me.pnlTemplateInfo)
        Me.pnlDetailInfo.Location = New System.Drawing.Point(9, 189)
        Me.pnlDetailInfo.Name = "pnlDetailInfo"
        Me.pnlDetailInfo.Size = New System.Drawing.Size(437, 42)
        Me.pnlDetailInfo.TabIndex = 14
        '
        'pnlHotKeyInfo
        '
        Me.pnlHotKeyInfo.Controls.Add(Me.LabelHotkey)
        Me.pnlHotKeyInfo.Controls.Add(Me.Label1)
        Me.pnlHotKeyInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHotKeyInfo.Location = New System.Drawing.Point(0, 20)
        Me.pnlHotKeyInfo.Name = "pnlHotKeyInfo"
        Me.pnlHotKeyInfo.Size = New System.Drawing.Size(437, 20)
        Me.pnlHotKeyInfo.TabIndex = 22
        '
        'LabelHotkey
        '
        Me.LabelHotkey.AutoSize = True
        Me.LabelHotkey.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelHotkey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelHotkey.ForeColor = System.Drawing.Color.White
        Me.LabelHotkey.Location = New System.Drawing.Point(65, 0)
        Me.LabelHotkey.Name = "LabelHotkey"
        Me.LabelHotkey.Size = New System.Drawing.Size(13, 16)
        Me.LabelHotkey.TabIndex = 13
        Me.LabelHotkey.Text = "-"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Yellow
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 16)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Hotkey :"
        '
        'pnlTemplateInfo
        '
        Me.pnlTemplateInfo.Controls.Add(Me.LabelTemplateName)
        Me.pnlTemplateInfo.Controls.Add(Me.Label2)
        Me.pnlTemplateInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTemplateInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlTemplateInfo.Name = "pnlTemplateInfo"
        Me.pnlTemplateInfo.Size = New System.Drawing.Size(437, 20)
        Me.pnlTemplateInfo.TabIndex = 21
        '
        'LabelTemplateName
        '
        Me.LabelTemplateName.AutoSize = True
        Me.LabelTemplateName.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelTemplateName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelTemplateName.ForeColor = System.Drawing.Color.White
        Me.LabelTemplateName.Location = New System.Drawing.Point(82, 0)
        Me.LabelTemplateName.Name = "LabelTemplateName"
        Me.LabelTemplateName.Size = New System.Drawing.Size(13, 16)
        Me.LabelTemplateName.TabIndex = 15
        Me.LabelTemplateName.Text = "-"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Yellow
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Template :"
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.Color.Silver
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 1)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(1, 234)
        Me.pnlLeft.TabIndex = 16
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.Color.Silver
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(877, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(1, 235)
        Me.pnlRight.TabIndex = 17
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.Silver
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(877, 1)
        Me.pnlTop.TabIndex = 18
        '
        'pnlButtom
        '
        Me.pnlButtom.BackColor = System.Drawing.Color.Silver
        Me.pnlButtom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtom.Location = New System.Drawing.Point(1, 234)
        Me.pnlButtom.Name = "pnlButtom"
        Me.pnlButtom.Size = New System.Drawing.Size(876, 1)
        Me.pnlButtom.TabIndex = 19
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.ListViewHotkey)
        Me.Panel2.Location = New System.Drawing.Point(452, 37)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(421, 191)
        Me.Panel2.TabIndex = 20
        '
        'frmDialogHotkey
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnlButtom)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.Reset_Button)
        Me.Controls.Add(Me.Assing_Button)
        Me.Controls.Add(Me.Clear_Button)
        Me.Controls.Add(Me.pnlDetailInfo)
        Me.Controls.Add(Me.LabelHotkeyTitle)
        Me.Name = "frmDialogHotkey"
        Me.Size = New System.Drawing.Size(878, 235)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDetailInfo.ResumeLayout(False)
        Me.pnlHotKeyInfo.ResumeLayout(False)
        Me.pnlHotKeyInfo.PerformLayout()
        Me.pnlTemplateInfo.ResumeLayout(False)
        Me.pnlTemplateInfo.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListViewHotkey As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Assing_Button As System.Windows.Forms.Button
    Friend WithEvents Reset_Button As System.Windows.Forms.Button
    Friend WithEvents Clear_Button As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelHotkeyTitle As System.Windows.Forms.Label
    Friend WithEvents pnlDetailInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlButtom As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlTemplateInfo As System.Windows.Forms.Panel
    Friend WithEvents LabelTemplateName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlHotKeyInfo As System.Windows.Forms.Panel
    Friend WithEvents LabelHotkey As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
