<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetailNewsOLD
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
        Me.components = New System.ComponentModel.Container()
        Me.Https1 = New nsoftware.IPWorksSSL.Https(Me.components)
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.WebBrowserTopNews = New System.Windows.Forms.WebBrowser()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btZoomOut = New System.Windows.Forms.Button()
        Me.btZoomIn = New System.Windows.Forms.Button()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.btRestore = New System.Windows.Forms.Button()
        Me.LabelLoading = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btFontColor = New System.Windows.Forms.Button()
        Me.cbFontName = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btbgColor = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WebBrowserNews = New System.Windows.Forms.WebBrowser()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.webBrowserPrinting = New System.Windows.Forms.WebBrowser()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Https1
        '
        Me.Https1.About = ""
        Me.Https1.FirewallPort = 1080
        Me.Https1.InvokeThrough = Nothing
        Me.Https1.SSLCertStore = "MY"
        Me.Https1.SSLCertStoreB = New Byte() {77, 89}
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(601, 2)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 22)
        Me.ButtonClose.TabIndex = 2
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'WebBrowserTopNews
        '
        Me.WebBrowserTopNews.Dock = System.Windows.Forms.DockStyle.Top
        Me.WebBrowserTopNews.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowserTopNews.Name = "WebBrowserTopNews"
        Me.WebBrowserTopNews.ScrollBarsEnabled = False
        Me.WebBrowserTopNews.Size = New System.Drawing.Size(1088, 78)
        Me.WebBrowserTopNews.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.btZoomOut)
        Me.Panel1.Controls.Add(Me.btZoomIn)
        Me.Panel1.Controls.Add(Me.btPrint)
        Me.Panel1.Controls.Add(Me.btRestore)
        Me.Panel1.Controls.Add(Me.LabelLoading)
        Me.Panel1.Controls.Add(Me.ProgressBar1)
        Me.Panel1.Controls.Add(Me.btFontColor)
        Me.Panel1.Controls.Add(Me.cbFontName)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.btbgColor)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ButtonClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 697)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1088, 27)
        Me.Panel1.TabIndex = 8
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.White
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(295, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(31, 23)
        Me.Button1.TabIndex = 21
        Me.Button1.Text = "A"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseCompatibleTextRendering = True
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'btZoomOut
        '
        Me.btZoomOut.BackColor = System.Drawing.Color.White
        Me.btZoomOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btZoomOut.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btZoomOut.Location = New System.Drawing.Point(224, 1)
        Me.btZoomOut.Name = "btZoomOut"
        Me.btZoomOut.Size = New System.Drawing.Size(31, 23)
        Me.btZoomOut.TabIndex = 20
        Me.btZoomOut.Text = "A"
        Me.btZoomOut.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btZoomOut.UseCompatibleTextRendering = True
        Me.btZoomOut.UseVisualStyleBackColor = False
        Me.btZoomOut.Visible = False
        '
        'btZoomIn
        '
        Me.btZoomIn.BackColor = System.Drawing.Color.White
        Me.btZoomIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btZoomIn.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btZoomIn.Location = New System.Drawing.Point(260, 1)
        Me.btZoomIn.Name = "btZoomIn"
        Me.btZoomIn.Size = New System.Drawing.Size(31, 23)
        Me.btZoomIn.TabIndex = 19
        Me.btZoomIn.Text = "A"
        Me.btZoomIn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btZoomIn.UseCompatibleTextRendering = True
        Me.btZoomIn.UseVisualStyleBackColor = False
        Me.btZoomIn.Visible = False
        '
        'btPrint
        '
        Me.btPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btPrint.Image = My.Resources.Resources.Print
        Me.btPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btPrint.Location = New System.Drawing.Point(433, 2)
        Me.btPrint.Name = "btPrint"
        Me.btPrint.Size = New System.Drawing.Size(64, 22)
        Me.btPrint.TabIndex = 18
        Me.btPrint.Text = "Print"
        Me.btPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btPrint.UseVisualStyleBackColor = True
        Me.btPrint.Visible = False
        '
        'btRestore
        '
        Me.btRestore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btRestore.Location = New System.Drawing.Point(366, 2)
        Me.btRestore.Name = "btRestore"
        Me.btRestore.Size = New System.Drawing.Size(64, 22)
        Me.btRestore.TabIndex = 14
        Me.btRestore.Text = "Restore"
        Me.btRestore.UseVisualStyleBackColor = True
        Me.btRestore.Visible = False
        '
        'LabelLoading
        '
        Me.LabelLoading.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLoading.AutoSize = True
        Me.LabelLoading.Location = New System.Drawing.Point(926, 7)
        Me.LabelLoading.Name = "LabelLoading"
        Me.LabelLoading.Size = New System.Drawing.Size(57, 13)
        Me.LabelLoading.TabIndex = 10
        Me.LabelLoading.Text = "Loading . ."
        Me.LabelLoading.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.ProgressBar1.Location = New System.Drawing.Point(986, 0)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 25)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 13
        Me.ProgressBar1.Visible = False
        '
        'btFontColor
        '
        Me.btFontColor.BackColor = System.Drawing.Color.Black
        Me.btFontColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btFontColor.Location = New System.Drawing.Point(340, 3)
        Me.btFontColor.Name = "btFontColor"
        Me.btFontColor.Size = New System.Drawing.Size(20, 20)
        Me.btFontColor.TabIndex = 9
        Me.btFontColor.UseVisualStyleBackColor = False
        Me.btFontColor.Visible = False
        '
        'cbFontName
        '
        Me.cbFontName.BackColor = System.Drawing.Color.LightGreen
        Me.cbFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFontName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbFontName.FormattingEnabled = True
        Me.cbFontName.Location = New System.Drawing.Point(96, 3)
        Me.cbFontName.Name = "cbFontName"
        Me.cbFontName.Size = New System.Drawing.Size(121, 21)
        Me.cbFontName.TabIndex = 7
        Me.cbFontName.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label2.Location = New System.Drawing.Point(56, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Font :"
        Me.Label2.Visible = False
        '
        'btbgColor
        '
        Me.btbgColor.BackColor = System.Drawing.Color.White
        Me.btbgColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btbgColor.Location = New System.Drawing.Point(36, 3)
        Me.btbgColor.Name = "btbgColor"
        Me.btbgColor.Size = New System.Drawing.Size(20, 20)
        Me.btbgColor.TabIndex = 4
        Me.btbgColor.UseVisualStyleBackColor = False
        Me.btbgColor.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.Location = New System.Drawing.Point(2, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Bg :"
        Me.Label1.Visible = False
        '
        'WebBrowserNews
        '
        Me.WebBrowserNews.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowserNews.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowserNews.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowserNews.Name = "WebBrowserNews"
        Me.WebBrowserNews.Size = New System.Drawing.Size(1088, 619)
        Me.WebBrowserNews.TabIndex = 9
        Me.WebBrowserNews.Url = New System.Uri("", System.UriKind.Relative)
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 78)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1088, 619)
        Me.Panel3.TabIndex = 12
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.webBrowserPrinting)
        Me.Panel4.Controls.Add(Me.WebBrowserNews)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1088, 619)
        Me.Panel4.TabIndex = 13
        '
        'webBrowserPrinting
        '
        Me.webBrowserPrinting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webBrowserPrinting.Location = New System.Drawing.Point(0, 0)
        Me.webBrowserPrinting.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webBrowserPrinting.Name = "webBrowserPrinting"
        Me.webBrowserPrinting.Size = New System.Drawing.Size(1088, 619)
        Me.webBrowserPrinting.TabIndex = 12
        Me.webBrowserPrinting.Url = New System.Uri("", System.UriKind.Relative)
        Me.webBrowserPrinting.Visible = False
        '
        'frmDetailNewsOLD
        '
        Me.AcceptButton = Me.ButtonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1088, 724)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.WebBrowserTopNews)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmDetailNewsOLD"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " www.news-portal.example"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Https1 As nsoftware.IPWorksSSL.Https
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents WebBrowserTopNews As System.Windows.Forms.WebBrowser
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents WebBrowserNews As System.Windows.Forms.WebBrowser
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btbgColor As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btFontColor As System.Windows.Forms.Button
    Friend WithEvents cbFontName As System.Windows.Forms.ComboBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelLoading As System.Windows.Forms.Label
    Friend WithEvents btRestore As System.Windows.Forms.Button
    Friend WithEvents btPrint As System.Windows.Forms.Button
    Friend WithEvents webBrowserPrinting As System.Windows.Forms.WebBrowser
    Friend WithEvents btZoomIn As System.Windows.Forms.Button
    Friend WithEvents btZoomOut As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
End Class
