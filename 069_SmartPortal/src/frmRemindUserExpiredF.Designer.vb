<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemindUserExpiredF
    Inherits MasterForm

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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblCustomerName = New System.Windows.Forms.Label()
        Me.lblDear = New System.Windows.Forms.Label()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.lblContent1 = New System.Windows.Forms.Label()
        Me.chkNotDisplayAgian = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnClickHere = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.pnlContent)
        Me.Panel1.Controls.Add(Me.chkNotDisplayAgian)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(4, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(457, 346)
        Me.Panel1.TabIndex = 8
        '
        'Panel3
        '
        Me.Panel3.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Panel3.Controls.Add(Me.lblCustomerName)
        Me.Panel3.Controls.Add(Me.lblDear)
        Me.Panel3.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(72, 89)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(311, 21)
        Me.Panel3.TabIndex = 21
        '
        'lblCustomerName
        '
        Me.lblCustomerName.AutoSize = True
        Me.lblCustomerName.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCustomerName.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblCustomerName.ForeColor = System.Drawing.Color.Black
        Me.lblCustomerName.Location = New System.Drawing.Point(41, 0)
        Me.lblCustomerName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblCustomerName.Name = "lblCustomerName"
        Me.lblCustomerName.Size = New System.Drawing.Size(136, 18)
        Me.lblCustomerName.TabIndex = 12
        Me.lblCustomerName.Text = "คุณ xxxxxxxxxxx"
        '
        'lblDear
        '
        Me.lblDear.AutoSize = True
        Me.lblDear.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblDear.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblDear.ForeColor = System.Drawing.Color.Black
        Me.lblDear.Location = New System.Drawing.Point(0, 0)
        Me.lblDear.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDear.Name = "lblDear"
        Me.lblDear.Size = New System.Drawing.Size(41, 18)
        Me.lblDear.TabIndex = 11
        Me.lblDear.Text = "เรียน"
        '
        'pnlContent
        '
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.Controls.Add(Me.lblContent1)
        Me.pnlContent.Location = New System.Drawing.Point(54, 125)
        Me.pnlContent.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(347, 152)
        Me.pnlContent.TabIndex = 20
        '
        'lblContent1
        '
        Me.lblContent1.AutoSize = True
        Me.lblContent1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblContent1.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblContent1.ForeColor = System.Drawing.Color.Black
        Me.lblContent1.Location = New System.Drawing.Point(0, 0)
        Me.lblContent1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblContent1.Name = "lblContent1"
        Me.lblContent1.Size = New System.Drawing.Size(238, 17)
        Me.lblContent1.TabIndex = 14
        Me.lblContent1.Text = "รายละเอียด1 รายละเอียด1 รายละเอียด1"
        '
        'chkNotDisplayAgian
        '
        Me.chkNotDisplayAgian.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkNotDisplayAgian.AutoSize = True
        Me.chkNotDisplayAgian.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNotDisplayAgian.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkNotDisplayAgian.Location = New System.Drawing.Point(5, 316)
        Me.chkNotDisplayAgian.Margin = New System.Windows.Forms.Padding(2)
        Me.chkNotDisplayAgian.Name = "chkNotDisplayAgian"
        Me.chkNotDisplayAgian.Size = New System.Drawing.Size(154, 21)
        Me.chkNotDisplayAgian.TabIndex = 19
        Me.chkNotDisplayAgian.Text = "ไม่ต้องแจ้งเตือนฉันอีก"
        Me.chkNotDisplayAgian.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.btnClickHere)
        Me.Panel2.Location = New System.Drawing.Point(-1, 281)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(457, 41)
        Me.Panel2.TabIndex = 18
        '
        'btnClickHere
        '
        Me.btnClickHere.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnClickHere.BackColor = System.Drawing.Color.Black
        Me.btnClickHere.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnClickHere.FlatAppearance.CheckedBackColor = System.Drawing.Color.White
        Me.btnClickHere.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClickHere.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClickHere.ForeColor = System.Drawing.Color.White
        Me.btnClickHere.Location = New System.Drawing.Point(375, 6)
        Me.btnClickHere.Name = "btnClickHere"
        Me.btnClickHere.Size = New System.Drawing.Size(78, 31)
        Me.btnClickHere.TabIndex = 17
        Me.btnClickHere.Text = "คลิกที่นี่"
        Me.btnClickHere.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PictureBox1.BackgroundImage = Global.SmartPortal.My.Resources.Resources.stockpickuplogo
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(109, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(239, 81)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'frmRemindUserExpiredF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 369)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRemindUserExpiredF"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Information"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblDear As System.Windows.Forms.Label
    Friend WithEvents lblCustomerName As System.Windows.Forms.Label
    Friend WithEvents btnClickHere As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkNotDisplayAgian As System.Windows.Forms.CheckBox
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents lblContent1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
End Class
