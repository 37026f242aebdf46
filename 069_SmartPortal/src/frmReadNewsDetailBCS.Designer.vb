<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReadNewsDetailBCS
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
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblNewsUrl = New System.Windows.Forms.Label
        Me.pnlLoading = New System.Windows.Forms.Panel
        Me.LabelLoading = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Https1 = New nsoftware.IPWorksSSL.Https(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.btZoomOut = New System.Windows.Forms.Button
        Me.btZoomIn = New System.Windows.Forms.Button
        Me.btPrint = New System.Windows.Forms.Button
        Me.btRestore = New System.Windows.Forms.Button
        Me.btFontColor = New System.Windows.Forms.Button
        Me.cbFontName = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btbgColor = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.pnlLoading.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1088, 724)
        Me.Panel1.TabIndex = 0
        '
        'lblNewsUrl
        '
        Me.lblNewsUrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNewsUrl.AutoSize = True
        Me.lblNewsUrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblNewsUrl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblNewsUrl.ForeColor = System.Drawing.Color.DarkGray
        Me.lblNewsUrl.Location = New System.Drawing.Point(3, 681)
        Me.lblNewsUrl.Name = "lblNewsUrl"
        Me.lblNewsUrl.Size = New System.Drawing.Size(63, 13)
        Me.lblNewsUrl.TabIndex = 0
        Me.lblNewsUrl.Text = "[lblNewsUrl]"
        '
        'pnlLoading
        '
        Me.pnlLoading.Controls.Add(Me.LabelLoading)
        Me.pnlLoading.Controls.Add(Me.ProgressBar1)
        Me.pnlLoading.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlLoading.Location = New System.Drawing.Point(899, 0)
        Me.pnlLoading.Name = "pnlLoading"
        Me.pnlLoading.Size = New System.Drawing.Size(187, 25)
        Me.pnlLoading.TabIndex = 0
        '
        'LabelLoading
        '
        Me.LabelLoading.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelLoading.AutoSize = True
        Me.LabelLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelLoading.Location = New System.Drawing.Point(10, 6)
        Me.LabelLoading.Name = "LabelLoading"
        Me.LabelLoading.Size = New System.Drawing.Size(68, 13)
        Me.LabelLoading.TabIndex = 0
        Me.LabelLoading.Text = "Loading ..."
        Me.LabelLoading.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.ProgressBar1.Location = New System.Drawing.Point(104, 0)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(83, 25)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 15
        Me.ProgressBar1.Visible = False
        '
        'Https1
        '
        Me.Https1.About = ""
        Me.Https1.FirewallPort = 1080
        Me.Https1.InvokeThrough = Nothing
        Me.Https1.SSLCertStore = "MY"
        Me.Https1.SSLCertStoreB = New Byte() {77, 89}
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.pnlLoading)
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Controls.Add(Me.btZoomOut)
        Me.Panel2.Controls.Add(Me.btZoomIn)
        Me.Panel2.Controls.Add(Me.btPrint)
        Me.Panel2.Controls.Add(Me.btRestore)
        Me.Panel2.Controls.Add(Me.btFontColor)
        Me.Panel2.Controls.Add(Me.cbFontName)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.btbgColor)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.ButtonClose)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 697)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1088, 27)
        Me.Panel2.TabIndex = 9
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
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(601, 2)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 22)
        Me.ButtonClose.TabIndex = 2
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'frmReadNewsDetailBCS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1088, 724)
        Me.Controls.Add(Me.lblNewsUrl)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmReadNewsDetailBCS"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " www.obvinex.com"
        Me.pnlLoading.ResumeLayout(False)
        Me.pnlLoading.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Https1 As nsoftware.IPWorksSSL.Https
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btZoomOut As System.Windows.Forms.Button
    Friend WithEvents btZoomIn As System.Windows.Forms.Button
    Friend WithEvents btPrint As System.Windows.Forms.Button
    Friend WithEvents btRestore As System.Windows.Forms.Button
    Friend WithEvents btFontColor As System.Windows.Forms.Button
    Friend WithEvents cbFontName As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btbgColor As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button

    Friend WithEvents pnlLoading As System.Windows.Forms.Panel
    Friend WithEvents LabelLoading As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblNewsUrl As System.Windows.Forms.Label

End Class
