Partial Class frmViewStockAnalysisPackageF
	Inherits SmartPortal.frmMainModule

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents pnlWidthHeight As System.Windows.Forms.Panel
	Friend WithEvents lblDisplayHeight As System.Windows.Forms.Label
	Friend WithEvents lblDisplayWidth As System.Windows.Forms.Label
	Friend WithEvents lblWebSiteUrl As System.Windows.Forms.Label
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents pnlControls As System.Windows.Forms.Panel

	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.pnlControls = New System.Windows.Forms.Panel()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.lblWebSiteUrl = New System.Windows.Forms.Label()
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
		Me.pnlControls.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.pnlControls.Controls.Add(Me.Button1)
		Me.pnlControls.Controls.Add(Me.lblWebSiteUrl)
		Me.pnlControls.Controls.Add(Me.pnlWidthHeight)
		Me.pnlControls.Location = New System.Drawing.Point(4, 19)
		Me.pnlControls.Name = "pnlControls"
		Me.pnlControls.Size = New System.Drawing.Size(692, 426)
		Me.pnlControls.TabIndex = 1
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(199, 335)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(227, 34)
		Me.Button1.TabIndex = 8
		Me.Button1.Text = "Button1"
		Me.Button1.UseVisualStyleBackColor = True
		Me.Button1.Visible = False
		'
		'lblWebSiteUrl
		'
		Me.lblWebSiteUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblWebSiteUrl.BackColor = System.Drawing.Color.Black
		Me.lblWebSiteUrl.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblWebSiteUrl.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
		Me.lblWebSiteUrl.ForeColor = System.Drawing.Color.Gray
		Me.lblWebSiteUrl.Location = New System.Drawing.Point(3, 409)
		Me.lblWebSiteUrl.Name = "lblWebSiteUrl"
		Me.lblWebSiteUrl.Size = New System.Drawing.Size(555, 13)
		Me.lblWebSiteUrl.TabIndex = 4
		Me.lblWebSiteUrl.Text = "[www.stockportal.example]"
		Me.lblWebSiteUrl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.lblWebSiteUrl.Visible = False
		'
		'pnlWidthHeight
		'
		Me.pnlWidthHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlWidthHeight.BackColor = System.Drawing.Color.Black
		Me.pnlWidthHeight.Controls.Add(Me.lblDisplayHeight)
		Me.pnlWidthHeight.Controls.Add(Me.lblDisplayWidth)
		Me.pnlWidthHeight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.pnlWidthHeight.ForeColor = System.Drawing.Color.Gray
		Me.pnlWidthHeight.Location = New System.Drawing.Point(561, 393)
		Me.pnlWidthHeight.Name = "pnlWidthHeight"
		Me.pnlWidthHeight.Size = New System.Drawing.Size(120, 30)
		Me.pnlWidthHeight.TabIndex = 3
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
		'frmViewStockAnalysisPackageF
		'
		Me.ClientSize = New System.Drawing.Size(700, 450)
		Me.Controls.Add(Me.pnlControls)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MaximumSize = New System.Drawing.Size(1300, 900)
		Me.MinimumSize = New System.Drawing.Size(700, 450)
		Me.Name = "frmViewStockAnalysisPackageF"
		Me.Text = "[98-xxx] - Upgrade Package"
		Me.TopMost = True
		Me.Controls.SetChildIndex(Me.pnlControls, 0)
		Me.pnlControls.ResumeLayout(False)
		Me.pnlWidthHeight.ResumeLayout(False)
		Me.pnlWidthHeight.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents oWebBrowser As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 = Nothing
End Class
