<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfirmTradeLineSignalMatchedF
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lblTagCondition = New System.Windows.Forms.Label()
        Me.lblTotalAmountInfo = New System.Windows.Forms.Label()
        Me.lblPriceInfo = New System.Windows.Forms.Label()
        Me.lblVolumeInfo = New System.Windows.Forms.Label()
        Me.lblSideInfo = New System.Windows.Forms.Label()
        Me.lblAccountInfo = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(469, 33)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(414, 33)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please confirm your order !"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(5, 33)
        Me.Panel6.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlButtons)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 203)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(469, 48)
        Me.Panel2.TabIndex = 1
        '
        'pnlButtons
        '
        Me.pnlButtons.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Location = New System.Drawing.Point(120, 3)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(230, 38)
        Me.pnlButtons.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(124, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 28)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnOK.Location = New System.Drawing.Point(29, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(87, 28)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK : 15 (s)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 33)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(5, 170)
        Me.Panel3.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(464, 33)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(5, 170)
        Me.Panel4.TabIndex = 3
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.Black
        Me.pnlMain.Controls.Add(Me.lblTagCondition)
        Me.pnlMain.Controls.Add(Me.lblTotalAmountInfo)
        Me.pnlMain.Controls.Add(Me.lblPriceInfo)
        Me.pnlMain.Controls.Add(Me.lblVolumeInfo)
        Me.pnlMain.Controls.Add(Me.lblSideInfo)
        Me.pnlMain.Controls.Add(Me.lblAccountInfo)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(5, 33)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(459, 170)
        Me.pnlMain.TabIndex = 4
        '
        'lblTagCondition
        '
        Me.lblTagCondition.AutoSize = True
        Me.lblTagCondition.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTagCondition.ForeColor = System.Drawing.Color.Lime
        Me.lblTagCondition.Location = New System.Drawing.Point(206, 97)
        Me.lblTagCondition.Name = "lblTagCondition"
        Me.lblTagCondition.Size = New System.Drawing.Size(72, 17)
        Me.lblTagCondition.TabIndex = 5
        Me.lblTagCondition.Text = "Cond : ML"
        '
        'lblTotalAmountInfo
        '
        Me.lblTotalAmountInfo.AutoSize = True
        Me.lblTotalAmountInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTotalAmountInfo.ForeColor = System.Drawing.Color.Lime
        Me.lblTotalAmountInfo.Location = New System.Drawing.Point(19, 127)
        Me.lblTotalAmountInfo.Name = "lblTotalAmountInfo"
        Me.lblTotalAmountInfo.Size = New System.Drawing.Size(369, 17)
        Me.lblTotalAmountInfo.TabIndex = 4
        Me.lblTotalAmountInfo.Text = "Total Amount : 0,000 (Commission and VAT not included)"
        '
        'lblPriceInfo
        '
        Me.lblPriceInfo.AutoSize = True
        Me.lblPriceInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPriceInfo.ForeColor = System.Drawing.Color.Lime
        Me.lblPriceInfo.Location = New System.Drawing.Point(19, 97)
        Me.lblPriceInfo.Name = "lblPriceInfo"
        Me.lblPriceInfo.Size = New System.Drawing.Size(80, 17)
        Me.lblPriceInfo.TabIndex = 3
        Me.lblPriceInfo.Text = "Price : 0.00"
        '
        'lblVolumeInfo
        '
        Me.lblVolumeInfo.AutoSize = True
        Me.lblVolumeInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblVolumeInfo.ForeColor = System.Drawing.Color.Lime
        Me.lblVolumeInfo.Location = New System.Drawing.Point(19, 70)
        Me.lblVolumeInfo.Name = "lblVolumeInfo"
        Me.lblVolumeInfo.Size = New System.Drawing.Size(75, 17)
        Me.lblVolumeInfo.TabIndex = 2
        Me.lblVolumeInfo.Text = "Volume : 0"
        '
        'lblSideInfo
        '
        Me.lblSideInfo.AutoSize = True
        Me.lblSideInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSideInfo.ForeColor = System.Drawing.Color.Lime
        Me.lblSideInfo.Location = New System.Drawing.Point(19, 43)
        Me.lblSideInfo.Name = "lblSideInfo"
        Me.lblSideInfo.Size = New System.Drawing.Size(80, 17)
        Me.lblSideInfo.TabIndex = 1
        Me.lblSideInfo.Text = "Buy : XXXX"
        '
        'lblAccountInfo
        '
        Me.lblAccountInfo.AutoSize = True
        Me.lblAccountInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAccountInfo.ForeColor = System.Drawing.Color.Lime
        Me.lblAccountInfo.Location = New System.Drawing.Point(19, 13)
        Me.lblAccountInfo.Name = "lblAccountInfo"
        Me.lblAccountInfo.Size = New System.Drawing.Size(138, 18)
        Me.lblAccountInfo.TabIndex = 0
        Me.lblAccountInfo.Text = "Account : 123456"
        '
        'frmConfirmTradeLineSignalMatchedF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(469, 251)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfirmTradeLineSignalMatchedF"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Order Confirmation"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblTotalAmountInfo As System.Windows.Forms.Label
    Friend WithEvents lblPriceInfo As System.Windows.Forms.Label
    Friend WithEvents lblVolumeInfo As System.Windows.Forms.Label
    Friend WithEvents lblSideInfo As System.Windows.Forms.Label
    Friend WithEvents lblAccountInfo As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents lblTagCondition As System.Windows.Forms.Label
End Class
