<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcTFEXOptionQuote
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
        Me.Panel_data = New System.Windows.Forms.Panel()
        Me.PictureBox_data = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Header = New System.Windows.Forms.PictureBox()
        Me.lb_PutInfo = New System.Windows.Forms.Label()
        Me.lb_CallInfo = New System.Windows.Forms.Label()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.GroupBox_title = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Panel_data.SuspendLayout()
        CType(Me.PictureBox_data, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Header, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_title.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_data
        '
        Me.Panel_data.Controls.Add(Me.PictureBox_data)
        Me.Panel_data.Location = New System.Drawing.Point(0, 50)
        Me.Panel_data.Name = "Panel_data"
        Me.Panel_data.Size = New System.Drawing.Size(906, 352)
        Me.Panel_data.TabIndex = 0
        '
        'PictureBox_data
        '
        Me.PictureBox_data.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox_data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox_data.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_data.Name = "PictureBox_data"
        Me.PictureBox_data.Size = New System.Drawing.Size(906, 352)
        Me.PictureBox_data.TabIndex = 0
        Me.PictureBox_data.TabStop = False
        '
        'PictureBox_Header
        '
        Me.PictureBox_Header.Location = New System.Drawing.Point(0, 30)
        Me.PictureBox_Header.Name = "PictureBox_Header"
        Me.PictureBox_Header.Size = New System.Drawing.Size(906, 20)
        Me.PictureBox_Header.TabIndex = 3
        Me.PictureBox_Header.TabStop = False
        '
        'lb_PutInfo
        '
        Me.lb_PutInfo.AutoSize = True
        Me.lb_PutInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_PutInfo.ForeColor = System.Drawing.Color.Black
        Me.lb_PutInfo.Location = New System.Drawing.Point(172, 13)
        Me.lb_PutInfo.Name = "lb_PutInfo"
        Me.lb_PutInfo.Size = New System.Drawing.Size(0, 16)
        Me.lb_PutInfo.TabIndex = 2
        '
        'lb_CallInfo
        '
        Me.lb_CallInfo.AutoSize = True
        Me.lb_CallInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_CallInfo.ForeColor = System.Drawing.Color.Black
        Me.lb_CallInfo.Location = New System.Drawing.Point(84, 13)
        Me.lb_CallInfo.Name = "lb_CallInfo"
        Me.lb_CallInfo.Size = New System.Drawing.Size(0, 16)
        Me.lb_CallInfo.TabIndex = 1
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(887, 30)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(20, 50)
        Me.VScrollBar1.TabIndex = 7
        '
        'GroupBox_title
        '
        Me.GroupBox_title.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox_title.Controls.Add(Me.Button1)
        Me.GroupBox_title.Controls.Add(Me.ComboBox1)
        Me.GroupBox_title.Controls.Add(Me.lb_PutInfo)
        Me.GroupBox_title.Controls.Add(Me.lb_CallInfo)
        Me.GroupBox_title.Enabled = False
        Me.GroupBox_title.Location = New System.Drawing.Point(0, -5)
        Me.GroupBox_title.Name = "GroupBox_title"
        Me.GroupBox_title.Size = New System.Drawing.Size(906, 35)
        Me.GroupBox_title.TabIndex = 8
        Me.GroupBox_title.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(796, 9)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(6, 10)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'wcTFEXOptionQuote
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox_title)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.PictureBox_Header)
        Me.Controls.Add(Me.Panel_data)
        Me.Name = "wcTFEXOptionQuote"
        Me.Size = New System.Drawing.Size(906, 410)
        Me.Panel_data.ResumeLayout(False)
        CType(Me.PictureBox_data, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Header, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_title.ResumeLayout(False)
        Me.GroupBox_title.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_data As System.Windows.Forms.Panel
    Friend WithEvents PictureBox_data As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox_Header As System.Windows.Forms.PictureBox
    Friend WithEvents lb_PutInfo As System.Windows.Forms.Label
    Friend WithEvents lb_CallInfo As System.Windows.Forms.Label
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents GroupBox_title As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
