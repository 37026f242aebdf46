Partial Class frmStandardTemplateNewF
    Inherits frmMainModule

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.lblClose = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblWebSiteUrl = New System.Windows.Forms.Label()
        Me.pnlForFocusFixBug = New System.Windows.Forms.Panel()
        Me.pnlWidthHeight = New System.Windows.Forms.Panel()
        Me.lblDisplayHeight = New System.Windows.Forms.Label()
        Me.lblDisplayWidth = New System.Windows.Forms.Label()
        Me.pnlControls.SuspendLayout
        Me.pnlWidthHeight.SuspendLayout
        Me.SuspendLayout
        '
        'pnlControls
        '
        Me.pnlControls.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.pnlControls.BackColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
        Me.pnlControls.Controls.Add(Me.lblClose)
        Me.pnlControls.Controls.Add(Me.Button2)
        Me.pnlControls.Controls.Add(Me.Button1)
        Me.pnlControls.Controls.Add(Me.lblWebSiteUrl)
        Me.pnlControls.Controls.Add(Me.pnlForFocusFixBug)
        Me.pnlControls.Controls.Add(Me.pnlWidthHeight)
        Me.pnlControls.Location = New System.Drawing.Point(4, 4)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(891, 591)
        Me.pnlControls.TabIndex = 1
        '
        'lblClose
        '
        Me.lblClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblClose.AutoSize = true
        Me.lblClose.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblClose.ForeColor = System.Drawing.Color.Gray
        Me.lblClose.Location = New System.Drawing.Point(732, 571)
        Me.lblClose.Name = "lblClose"
        Me.lblClose.Size = New System.Drawing.Size(21, 13)
        Me.lblClose.TabIndex = 8
        Me.lblClose.Text = "ปิด"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(514, 278)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(200, 49)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "Test Refresh"
        Me.Button2.UseVisualStyleBackColor = true
        Me.Button2.Visible = false
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(636, 528)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(248, 24)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "ทดสอบ ซื้อ Package สำเร็จ"
        Me.Button1.UseVisualStyleBackColor = true
        Me.Button1.Visible = false
        '
        'lblWebSiteUrl
        '
        Me.lblWebSiteUrl.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblWebSiteUrl.AutoSize = true
        Me.lblWebSiteUrl.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblWebSiteUrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblWebSiteUrl.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(222,Byte))
        Me.lblWebSiteUrl.ForeColor = System.Drawing.Color.Gray
        Me.lblWebSiteUrl.Location = New System.Drawing.Point(42, 546)
        Me.lblWebSiteUrl.Name = "lblWebSiteUrl"
        Me.lblWebSiteUrl.Size = New System.Drawing.Size(125, 13)
        Me.lblWebSiteUrl.TabIndex = 2
        Me.lblWebSiteUrl.Text = "[www.portal.example]"
        Me.lblWebSiteUrl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWebSiteUrl.Visible = false
        '
        'pnlForFocusFixBug
        '
        Me.pnlForFocusFixBug.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.pnlForFocusFixBug.BackColor = System.Drawing.Color.Red
        Me.pnlForFocusFixBug.Location = New System.Drawing.Point(0, 562)
        Me.pnlForFocusFixBug.Name = "pnlForFocusFixBug"
        Me.pnlForFocusFixBug.Size = New System.Drawing.Size(36, 30)
        Me.pnlForFocusFixBug.TabIndex = 1
        '
        'pnlWidthHeight
        '
        Me.pnlWidthHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.pnlWidthHeight.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlWidthHeight.Controls.Add(Me.lblDisplayHeight)
        Me.pnlWidthHeight.Controls.Add(Me.lblDisplayWidth)
        Me.pnlWidthHeight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.pnlWidthHeight.ForeColor = System.Drawing.Color.Gray
        Me.pnlWidthHeight.Location = New System.Drawing.Point(759, 558)
        Me.pnlWidthHeight.Name = "pnlWidthHeight"
        Me.pnlWidthHeight.Size = New System.Drawing.Size(129, 30)
        Me.pnlWidthHeight.TabIndex = 0
        Me.pnlWidthHeight.Visible = false
        '
        'lblDisplayHeight
        '
        Me.lblDisplayHeight.AutoSize = true
        Me.lblDisplayHeight.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDisplayHeight.Location = New System.Drawing.Point(0, 13)
        Me.lblDisplayHeight.Name = "lblDisplayHeight"
        Me.lblDisplayHeight.Size = New System.Drawing.Size(125, 13)
        Me.lblDisplayHeight.TabIndex = 1
        Me.lblDisplayHeight.Text = "Form Height : 0 (0.00%)"
        '
        'lblDisplayWidth
        '
        Me.lblDisplayWidth.AutoSize = true
        Me.lblDisplayWidth.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDisplayWidth.Location = New System.Drawing.Point(0, 0)
        Me.lblDisplayWidth.Name = "lblDisplayWidth"
        Me.lblDisplayWidth.Size = New System.Drawing.Size(122, 13)
        Me.lblDisplayWidth.TabIndex = 0
        Me.lblDisplayWidth.Text = "Form Width : 0 (0.00%)"
        '
        'frmStandardTemplateNewF
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.pnlControls)
        Me.KeyPreview = true
        Me.MaximizeBox = false
        Me.MaximumSize = New System.Drawing.Size(1300, 900)
        Me.MinimumSize = New System.Drawing.Size(900, 600)
        Me.Name = "frmStandardTemplateNewF"
        Me.Text = "Templates"
        Me.TopMost = true
        Me.Controls.SetChildIndex(Me.pnlControls, 0)
        Me.pnlControls.ResumeLayout(false)
        Me.pnlControls.PerformLayout
        Me.pnlWidthHeight.ResumeLayout(false)
        Me.pnlWidthHeight.PerformLayout
        Me.ResumeLayout(false)

    End Sub

    Friend WithEvents lblDisplayWidth As System.Windows.Forms.Label
    Friend WithEvents lblDisplayHeight As System.Windows.Forms.Label
    Friend WithEvents pnlWidthHeight As System.Windows.Forms.Panel
    Friend WithEvents pnlForFocusFixBug As System.Windows.Forms.Panel
    Friend WithEvents lblWebSiteUrl As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lblClose As System.Windows.Forms.Label
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
End Class
