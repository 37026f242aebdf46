<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetting
    Inherits TorneRel.Windows.Forms.PortfolioTFEX.MasterForm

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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.TabSetting = New System.Windows.Forms.TabControl()
        Me.tapFuture = New System.Windows.Forms.TabPage()
        Me.lbCashBalance = New System.Windows.Forms.Label()
        Me.txtCashBalance = New System.Windows.Forms.TextBox()
        Me.txtMM = New System.Windows.Forms.TextBox()
        Me.txtVat = New System.Windows.Forms.TextBox()
        Me.lbVat = New System.Windows.Forms.Label()
        Me.txtIM = New System.Windows.Forms.TextBox()
        Me.lbMM = New System.Windows.Forms.Label()
        Me.lbIM = New System.Windows.Forms.Label()
        Me.gbCommission = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbSetZero2 = New System.Windows.Forms.Label()
        Me.lbSetZero1 = New System.Windows.Forms.Label()
        Me.lvContract = New System.Windows.Forms.ListView()
        Me.colContract = New System.Windows.Forms.ColumnHeader()
        Me.colCommission = New System.Windows.Forms.ColumnHeader()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.lbBathContract = New System.Windows.Forms.Label()
        Me.txtCommission = New System.Windows.Forms.TextBox()
        Me.lbCommission = New System.Windows.Forms.Label()
        Me.NumEnd = New System.Windows.Forms.NumericUpDown()
        Me.NumStart = New System.Windows.Forms.NumericUpDown()
        Me.lbEndContract = New System.Windows.Forms.Label()
        Me.lbStartContract = New System.Windows.Forms.Label()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.TabSetting.SuspendLayout()
        Me.tapFuture.SuspendLayout()
        Me.gbCommission.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.NumEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(297, 456)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 25)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TabSetting
        '
        Me.TabSetting.Controls.Add(Me.tapFuture)
        Me.TabSetting.Location = New System.Drawing.Point(7, 22)
        Me.TabSetting.Name = "TabSetting"
        Me.TabSetting.SelectedIndex = 0
        Me.TabSetting.Size = New System.Drawing.Size(374, 428)
        Me.TabSetting.TabIndex = 16
        '
        'tapFuture
        '
        Me.tapFuture.Controls.Add(Me.lbCashBalance)
        Me.tapFuture.Controls.Add(Me.txtCashBalance)
        Me.tapFuture.Controls.Add(Me.txtMM)
        Me.tapFuture.Controls.Add(Me.txtVat)
        Me.tapFuture.Controls.Add(Me.lbVat)
        Me.tapFuture.Controls.Add(Me.txtIM)
        Me.tapFuture.Controls.Add(Me.lbMM)
        Me.tapFuture.Controls.Add(Me.lbIM)
        Me.tapFuture.Controls.Add(Me.gbCommission)
        Me.tapFuture.Location = New System.Drawing.Point(4, 23)
        Me.tapFuture.Name = "tapFuture"
        Me.tapFuture.Padding = New System.Windows.Forms.Padding(3)
        Me.tapFuture.Size = New System.Drawing.Size(366, 401)
        Me.tapFuture.TabIndex = 0
        Me.tapFuture.Text = "Futures"
        Me.tapFuture.UseVisualStyleBackColor = True
        '
        'lbCashBalance
        '
        Me.lbCashBalance.AutoSize = True
        Me.lbCashBalance.Location = New System.Drawing.Point(15, 373)
        Me.lbCashBalance.Name = "lbCashBalance"
        Me.lbCashBalance.Size = New System.Drawing.Size(80, 14)
        Me.lbCashBalance.TabIndex = 6
        Me.lbCashBalance.Text = "Cash Balance"
        '
        'txtCashBalance
        '
        Me.txtCashBalance.Location = New System.Drawing.Point(140, 369)
        Me.txtCashBalance.Name = "txtCashBalance"
        Me.txtCashBalance.Size = New System.Drawing.Size(81, 20)
        Me.txtCashBalance.TabIndex = 5
        Me.txtCashBalance.Text = "500000"
        '
        'txtMM
        '
        Me.txtMM.Location = New System.Drawing.Point(140, 341)
        Me.txtMM.Name = "txtMM"
        Me.txtMM.Size = New System.Drawing.Size(81, 20)
        Me.txtMM.TabIndex = 4
        Me.txtMM.Text = "35000"
        '
        'txtVat
        '
        Me.txtVat.Location = New System.Drawing.Point(283, 369)
        Me.txtVat.Name = "txtVat"
        Me.txtVat.Size = New System.Drawing.Size(59, 20)
        Me.txtVat.TabIndex = 8
        Me.txtVat.Text = "7.00"
        '
        'lbVat
        '
        Me.lbVat.AutoSize = True
        Me.lbVat.Location = New System.Drawing.Point(230, 373)
        Me.lbVat.Name = "lbVat"
        Me.lbVat.Size = New System.Drawing.Size(47, 14)
        Me.lbVat.TabIndex = 7
        Me.lbVat.Text = "VAT(%)"
        '
        'txtIM
        '
        Me.txtIM.Location = New System.Drawing.Point(140, 314)
        Me.txtIM.Name = "txtIM"
        Me.txtIM.Size = New System.Drawing.Size(81, 20)
        Me.txtIM.TabIndex = 3
        Me.txtIM.Text = "50000"
        '
        'lbMM
        '
        Me.lbMM.AutoSize = True
        Me.lbMM.Location = New System.Drawing.Point(16, 344)
        Me.lbMM.Name = "lbMM"
        Me.lbMM.Size = New System.Drawing.Size(118, 14)
        Me.lbMM.TabIndex = 2
        Me.lbMM.Text = "Maintenance Margin"
        '
        'lbIM
        '
        Me.lbIM.AutoSize = True
        Me.lbIM.Location = New System.Drawing.Point(15, 317)
        Me.lbIM.Name = "lbIM"
        Me.lbIM.Size = New System.Drawing.Size(77, 14)
        Me.lbIM.TabIndex = 1
        Me.lbIM.Text = "Initial Margin"
        '
        'gbCommission
        '
        Me.gbCommission.Controls.Add(Me.Panel1)
        Me.gbCommission.Controls.Add(Me.lvContract)
        Me.gbCommission.Controls.Add(Me.btnSave)
        Me.gbCommission.Controls.Add(Me.btnRemove)
        Me.gbCommission.Controls.Add(Me.btnReset)
        Me.gbCommission.Controls.Add(Me.btnAdd)
        Me.gbCommission.Controls.Add(Me.lbBathContract)
        Me.gbCommission.Controls.Add(Me.txtCommission)
        Me.gbCommission.Controls.Add(Me.lbCommission)
        Me.gbCommission.Controls.Add(Me.NumEnd)
        Me.gbCommission.Controls.Add(Me.NumStart)
        Me.gbCommission.Controls.Add(Me.lbEndContract)
        Me.gbCommission.Controls.Add(Me.lbStartContract)
        Me.gbCommission.Location = New System.Drawing.Point(12, 4)
        Me.gbCommission.Name = "gbCommission"
        Me.gbCommission.Size = New System.Drawing.Size(342, 306)
        Me.gbCommission.TabIndex = 0
        Me.gbCommission.TabStop = False
        Me.gbCommission.Text = "Commission"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbSetZero2)
        Me.Panel1.Controls.Add(Me.lbSetZero1)
        Me.Panel1.Location = New System.Drawing.Point(178, 41)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(153, 34)
        Me.Panel1.TabIndex = 12
        '
        'lbSetZero2
        '
        Me.lbSetZero2.AutoSize = True
        Me.lbSetZero2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbSetZero2.Location = New System.Drawing.Point(7, 18)
        Me.lbSetZero2.Name = "lbSetZero2"
        Me.lbSetZero2.Size = New System.Drawing.Size(39, 13)
        Me.lbSetZero2.TabIndex = 1
        Me.lbSetZero2.Text = "no limit"
        '
        'lbSetZero1
        '
        Me.lbSetZero1.AutoSize = True
        Me.lbSetZero1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbSetZero1.Location = New System.Drawing.Point(5, 3)
        Me.lbSetZero1.Name = "lbSetZero1"
        Me.lbSetZero1.Size = New System.Drawing.Size(122, 13)
        Me.lbSetZero1.TabIndex = 0
        Me.lbSetZero1.Text = "Set 0 to end contract for"
        '
        'lvContract
        '
        Me.lvContract.CheckBoxes = True
        Me.lvContract.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colContract, Me.colCommission})
        Me.lvContract.FullRowSelect = True
        Me.lvContract.GridLines = True
        Me.lvContract.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvContract.Location = New System.Drawing.Point(8, 114)
        Me.lvContract.Name = "lvContract"
        Me.lvContract.Size = New System.Drawing.Size(324, 188)
        Me.lvContract.TabIndex = 11
        Me.lvContract.UseCompatibleStateImageBehavior = False
        Me.lvContract.View = System.Windows.Forms.View.Details
        '
        'colContract
        '
        Me.colContract.Text = "Contract/Day"
        Me.colContract.Width = 125
        '
        'colCommission
        '
        Me.colCommission.Text = "Commission"
        Me.colCommission.Width = 159
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(66, 86)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(52, 25)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(126, 86)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(64, 25)
        Me.btnRemove.TabIndex = 9
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(261, 86)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(73, 25)
        Me.btnReset.TabIndex = 8
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Enabled = False
        Me.btnAdd.Location = New System.Drawing.Point(7, 86)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(52, 25)
        Me.btnAdd.TabIndex = 7
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'lbBathContract
        '
        Me.lbBathContract.AutoSize = True
        Me.lbBathContract.Location = New System.Drawing.Point(7, 64)
        Me.lbBathContract.Name = "lbBathContract"
        Me.lbBathContract.Size = New System.Drawing.Size(89, 14)
        Me.lbBathContract.TabIndex = 6
        Me.lbBathContract.Text = "(Bath/Contract)"
        '
        'txtCommission
        '
        Me.txtCommission.Location = New System.Drawing.Point(107, 45)
        Me.txtCommission.Name = "txtCommission"
        Me.txtCommission.Size = New System.Drawing.Size(56, 20)
        Me.txtCommission.TabIndex = 5
        Me.txtCommission.Text = "450"
        '
        'lbCommission
        '
        Me.lbCommission.AutoSize = True
        Me.lbCommission.Location = New System.Drawing.Point(7, 47)
        Me.lbCommission.Name = "lbCommission"
        Me.lbCommission.Size = New System.Drawing.Size(78, 14)
        Me.lbCommission.TabIndex = 4
        Me.lbCommission.Text = "Commission"
        '
        'NumEnd
        '
        Me.NumEnd.Location = New System.Drawing.Point(274, 19)
        Me.NumEnd.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.NumEnd.Name = "NumEnd"
        Me.NumEnd.Size = New System.Drawing.Size(56, 20)
        Me.NumEnd.TabIndex = 3
        Me.NumEnd.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumStart
        '
        Me.NumStart.Location = New System.Drawing.Point(107, 19)
        Me.NumStart.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.NumStart.Name = "NumStart"
        Me.NumStart.Size = New System.Drawing.Size(56, 20)
        Me.NumStart.TabIndex = 2
        Me.NumStart.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbEndContract
        '
        Me.lbEndContract.AutoSize = True
        Me.lbEndContract.Location = New System.Drawing.Point(176, 23)
        Me.lbEndContract.Name = "lbEndContract"
        Me.lbEndContract.Size = New System.Drawing.Size(78, 14)
        Me.lbEndContract.TabIndex = 1
        Me.lbEndContract.Text = "End  contract"
        '
        'lbStartContract
        '
        Me.lbStartContract.AutoSize = True
        Me.lbStartContract.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbStartContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbStartContract.Location = New System.Drawing.Point(7, 23)
        Me.lbStartContract.Name = "lbStartContract"
        Me.lbStartContract.Size = New System.Drawing.Size(74, 13)
        Me.lbStartContract.TabIndex = 0
        Me.lbStartContract.Text = "Start  contract"
        '
        'btnApply
        '
        Me.btnApply.Enabled = False
        Me.btnApply.Location = New System.Drawing.Point(205, 456)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(87, 25)
        Me.btnApply.TabIndex = 18
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(113, 456)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(87, 25)
        Me.btnOk.TabIndex = 17
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(388, 488)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.TabSetting)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Name = "frmSetting"
        Me.Text = "Setting..."
        Me.TabSetting.ResumeLayout(False)
        Me.tapFuture.ResumeLayout(False)
        Me.tapFuture.PerformLayout()
        Me.gbCommission.ResumeLayout(False)
        Me.gbCommission.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.NumEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TabSetting As System.Windows.Forms.TabControl
    Friend WithEvents tapFuture As System.Windows.Forms.TabPage
    Friend WithEvents lbCashBalance As System.Windows.Forms.Label
    Friend WithEvents txtCashBalance As System.Windows.Forms.TextBox
    Friend WithEvents txtMM As System.Windows.Forms.TextBox
    Friend WithEvents txtVat As System.Windows.Forms.TextBox
    Friend WithEvents lbVat As System.Windows.Forms.Label
    Friend WithEvents txtIM As System.Windows.Forms.TextBox
    Friend WithEvents lbMM As System.Windows.Forms.Label
    Friend WithEvents lbIM As System.Windows.Forms.Label
    Friend WithEvents gbCommission As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbSetZero2 As System.Windows.Forms.Label
    Friend WithEvents lbSetZero1 As System.Windows.Forms.Label
    Friend WithEvents lvContract As System.Windows.Forms.ListView
    Friend WithEvents colContract As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCommission As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lbBathContract As System.Windows.Forms.Label
    Friend WithEvents txtCommission As System.Windows.Forms.TextBox
    Friend WithEvents lbCommission As System.Windows.Forms.Label
    Friend WithEvents NumEnd As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbEndContract As System.Windows.Forms.Label
    Friend WithEvents lbStartContract As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
