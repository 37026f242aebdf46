Partial Class wcFundInfoF
    Inherits SmartPortal.frmMainModule

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents lblWebSiteUrl As System.Windows.Forms.Label
    Friend WithEvents pnlForFocusFixBug As System.Windows.Forms.Panel
    Friend WithEvents wcWebBrowserWebView2 As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 = Nothing
    Friend WithEvents pnlWidthHeight As System.Windows.Forms.Panel
    Friend WithEvents lblDisplayHeight As System.Windows.Forms.Label
    Friend WithEvents lblDisplayWidth As System.Windows.Forms.Label
    Public bDisplayRefreshButton As Boolean = False
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblCloseLink As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlControls = New System.Windows.Forms.Panel
        Me.lblCloseLink = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.pnlForFocusFixBug = New System.Windows.Forms.Panel
        Me.lblWebSiteUrl = New System.Windows.Forms.Label
        Me.pnlWidthHeight = New System.Windows.Forms.Panel
        Me.lblDisplayHeight = New System.Windows.Forms.Label
        Me.lblDisplayWidth = New System.Windows.Forms.Label
        Me.pnlControls.SuspendLayout()
        Me.pnlWidthHeight.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlControls
        '
        Me.pnlControls.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlControls.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlControls.Controls.Add(Me.lblCloseLink)
        Me.pnlControls.Controls.Add(Me.Button1)
        Me.pnlControls.Controls.Add(Me.pnlForFocusFixBug)
        Me.pnlControls.Controls.Add(Me.lblWebSiteUrl)
        Me.pnlControls.Controls.Add(Me.pnlWidthHeight)
        Me.pnlControls.Location = New System.Drawing.Point(6, 17)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(751, 524)
        Me.pnlControls.TabIndex = 4
        '
        'lblCloseLink
        '
        Me.lblCloseLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCloseLink.AutoSize = True
        Me.lblCloseLink.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCloseLink.ForeColor = System.Drawing.Color.Gray
        Me.lblCloseLink.Location = New System.Drawing.Point(572, 501)
        Me.lblCloseLink.Name = "lblCloseLink"
        Me.lblCloseLink.Size = New System.Drawing.Size(21, 13)
        Me.lblCloseLink.TabIndex = 8
        Me.lblCloseLink.Text = "ปิด"
        Me.lblCloseLink.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(412, 388)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(227, 34)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'pnlForFocusFixBug
        '
        Me.pnlForFocusFixBug.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlForFocusFixBug.BackColor = System.Drawing.Color.Red
        Me.pnlForFocusFixBug.Location = New System.Drawing.Point(0, 498)
        Me.pnlForFocusFixBug.Name = "pnlForFocusFixBug"
        Me.pnlForFocusFixBug.Size = New System.Drawing.Size(36, 30)
        Me.pnlForFocusFixBug.TabIndex = 2
        '
        'lblWebSiteUrl
        '
        Me.lblWebSiteUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWebSiteUrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.lblWebSiteUrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblWebSiteUrl.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblWebSiteUrl.ForeColor = System.Drawing.Color.Gray
        Me.lblWebSiteUrl.Location = New System.Drawing.Point(2, 492)
        Me.lblWebSiteUrl.Name = "lblWebSiteUrl"
        Me.lblWebSiteUrl.Size = New System.Drawing.Size(596, 30)
        Me.lblWebSiteUrl.TabIndex = 4
        Me.lblWebSiteUrl.Text = "[www.obvinex.com]" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[www.obvinex.com]"
        Me.lblWebSiteUrl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWebSiteUrl.Visible = False
        '
        'pnlWidthHeight
        '
        Me.pnlWidthHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWidthHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlWidthHeight.Controls.Add(Me.lblDisplayHeight)
        Me.pnlWidthHeight.Controls.Add(Me.lblDisplayWidth)
        Me.pnlWidthHeight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlWidthHeight.ForeColor = System.Drawing.Color.Gray
        Me.pnlWidthHeight.Location = New System.Drawing.Point(597, 492)
        Me.pnlWidthHeight.Name = "pnlWidthHeight"
        Me.pnlWidthHeight.Size = New System.Drawing.Size(129, 30)
        Me.pnlWidthHeight.TabIndex = 6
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
        'wcFundInfoF
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Controls.Add(Me.pnlControls)
        Me.Name = "wcFundInfoF"
        Me.Text = "Fund Info"
        Me.Controls.SetChildIndex(Me.pnlControls, 0)
        Me.pnlControls.ResumeLayout(False)
        Me.pnlControls.PerformLayout()
        Me.pnlWidthHeight.ResumeLayout(False)
        Me.pnlWidthHeight.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
