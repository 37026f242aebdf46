Partial Public Class OffensiveStrength
    Inherits frmMainModule

    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents lblWebSiteUrl As System.Windows.Forms.Label
    Friend WithEvents pnlForFocusFixBug As System.Windows.Forms.Panel
    Friend WithEvents wcWebBrowserWebView2 As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 = Nothing
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents pnlWidthHeight As System.Windows.Forms.Panel
    Friend WithEvents lblDisplayHeight As System.Windows.Forms.Label
    Friend WithEvents lblDisplayWidth As System.Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.pnlWidthHeight = New System.Windows.Forms.Panel()
        Me.lblDisplayHeight = New System.Windows.Forms.Label()
        Me.lblDisplayWidth = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.lblWebSiteUrl = New System.Windows.Forms.Label()
        Me.pnlForFocusFixBug = New System.Windows.Forms.Panel()
        Me.pnlControls.SuspendLayout()
        Me.pnlWidthHeight.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlControls
        '
        Me.pnlControls.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlControls.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlControls.Controls.Add(Me.pnlWidthHeight)
        Me.pnlControls.Controls.Add(Me.btnRefresh)
        Me.pnlControls.Controls.Add(Me.lblWebSiteUrl)
        Me.pnlControls.Controls.Add(Me.pnlForFocusFixBug)
        Me.pnlControls.Location = New System.Drawing.Point(6, 17)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(751, 524)
        Me.pnlControls.TabIndex = 4
        '
        'pnlWidthHeight
        '
        Me.pnlWidthHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWidthHeight.BackColor = System.Drawing.Color.Black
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
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.BackColor = System.Drawing.Color.Black
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.Silver
        Me.btnRefresh.Location = New System.Drawing.Point(1, 492)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(95, 30)
        Me.btnRefresh.TabIndex = 5
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = False
        Me.btnRefresh.Visible = False
        '
        'lblWebSiteUrl
        '
        Me.lblWebSiteUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWebSiteUrl.BackColor = System.Drawing.Color.Black
        Me.lblWebSiteUrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblWebSiteUrl.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblWebSiteUrl.ForeColor = System.Drawing.Color.Gray
        Me.lblWebSiteUrl.Location = New System.Drawing.Point(102, 492)
        Me.lblWebSiteUrl.Name = "lblWebSiteUrl"
        Me.lblWebSiteUrl.Size = New System.Drawing.Size(509, 30)
        Me.lblWebSiteUrl.TabIndex = 4
        Me.lblWebSiteUrl.Text = "[www.portal.example]" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[www.portal.example]"
        Me.lblWebSiteUrl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWebSiteUrl.Visible = False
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
        'OffensiveStrength
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Controls.Add(Me.pnlControls)
        Me.Name = "OffensiveStrength"
        Me.Text = "Offensive Strength"
        Me.Controls.SetChildIndex(Me.pnlControls, 0)
        Me.pnlControls.ResumeLayout(False)
        Me.pnlWidthHeight.ResumeLayout(False)
        Me.pnlWidthHeight.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
