<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMAWizard
    Inherits MasterForm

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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnColor5 = New System.Windows.Forms.Button
        Me.txtShifts5 = New System.Windows.Forms.TextBox
        Me.txtPeriod5 = New System.Windows.Forms.TextBox
        Me.cmbMAType5 = New System.Windows.Forms.ComboBox
        Me.btnColor4 = New System.Windows.Forms.Button
        Me.txtShifts4 = New System.Windows.Forms.TextBox
        Me.txtPeriod4 = New System.Windows.Forms.TextBox
        Me.cmbMAType4 = New System.Windows.Forms.ComboBox
        Me.btnColor3 = New System.Windows.Forms.Button
        Me.txtShifts3 = New System.Windows.Forms.TextBox
        Me.txtPeriod3 = New System.Windows.Forms.TextBox
        Me.cmbMAType3 = New System.Windows.Forms.ComboBox
        Me.btnColor2 = New System.Windows.Forms.Button
        Me.txtShifts2 = New System.Windows.Forms.TextBox
        Me.txtPeriod2 = New System.Windows.Forms.TextBox
        Me.cmbMAType2 = New System.Windows.Forms.ComboBox
        Me.lblColor = New System.Windows.Forms.Label
        Me.btnColor1 = New System.Windows.Forms.Button
        Me.txtShifts1 = New System.Windows.Forms.TextBox
        Me.txtPeriod1 = New System.Windows.Forms.TextBox
        Me.lblShifts = New System.Windows.Forms.Label
        Me.cmbMAType1 = New System.Windows.Forms.ComboBox
        Me.lblPeriod = New System.Windows.Forms.Label
        Me.lblMoving = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnAdd)
        Me.Panel1.Controls.Add(Me.btnColor5)
        Me.Panel1.Controls.Add(Me.txtShifts5)
        Me.Panel1.Controls.Add(Me.txtPeriod5)
        Me.Panel1.Controls.Add(Me.cmbMAType5)
        Me.Panel1.Controls.Add(Me.btnColor4)
        Me.Panel1.Controls.Add(Me.txtShifts4)
        Me.Panel1.Controls.Add(Me.txtPeriod4)
        Me.Panel1.Controls.Add(Me.cmbMAType4)
        Me.Panel1.Controls.Add(Me.btnColor3)
        Me.Panel1.Controls.Add(Me.txtShifts3)
        Me.Panel1.Controls.Add(Me.txtPeriod3)
        Me.Panel1.Controls.Add(Me.cmbMAType3)
        Me.Panel1.Controls.Add(Me.btnColor2)
        Me.Panel1.Controls.Add(Me.txtShifts2)
        Me.Panel1.Controls.Add(Me.txtPeriod2)
        Me.Panel1.Controls.Add(Me.cmbMAType2)
        Me.Panel1.Controls.Add(Me.lblColor)
        Me.Panel1.Controls.Add(Me.btnColor1)
        Me.Panel1.Controls.Add(Me.txtShifts1)
        Me.Panel1.Controls.Add(Me.txtPeriod1)
        Me.Panel1.Controls.Add(Me.lblShifts)
        Me.Panel1.Controls.Add(Me.cmbMAType1)
        Me.Panel1.Controls.Add(Me.lblPeriod)
        Me.Panel1.Controls.Add(Me.lblMoving)
        Me.Panel1.Location = New System.Drawing.Point(2, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(378, 185)
        Me.Panel1.TabIndex = 0
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.Color.Silver
        Me.btnAdd.Enabled = False
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAdd.ForeColor = System.Drawing.Color.Black
        Me.btnAdd.Location = New System.Drawing.Point(155, 152)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(70, 22)
        Me.btnAdd.TabIndex = 92
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = False
        Me.btnAdd.Visible = False
        '
        'btnColor5
        '
        Me.btnColor5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor5.ForeColor = System.Drawing.Color.Black
        Me.btnColor5.Location = New System.Drawing.Point(188, 126)
        Me.btnColor5.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor5.Name = "btnColor5"
        Me.btnColor5.Size = New System.Drawing.Size(37, 21)
        Me.btnColor5.TabIndex = 91
        Me.btnColor5.TabStop = False
        Me.btnColor5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor5.UseVisualStyleBackColor = False
        '
        'txtShifts5
        '
        Me.txtShifts5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShifts5.Location = New System.Drawing.Point(144, 126)
        Me.txtShifts5.Margin = New System.Windows.Forms.Padding(4)
        Me.txtShifts5.Name = "txtShifts5"
        Me.txtShifts5.Size = New System.Drawing.Size(41, 20)
        Me.txtShifts5.TabIndex = 90
        Me.txtShifts5.Text = "0"
        '
        'txtPeriod5
        '
        Me.txtPeriod5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPeriod5.Location = New System.Drawing.Point(99, 126)
        Me.txtPeriod5.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPeriod5.Name = "txtPeriod5"
        Me.txtPeriod5.Size = New System.Drawing.Size(41, 20)
        Me.txtPeriod5.TabIndex = 89
        Me.txtPeriod5.Text = "200"
        '
        'cmbMAType5
        '
        Me.cmbMAType5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMAType5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbMAType5.FormattingEnabled = True
        Me.cmbMAType5.Location = New System.Drawing.Point(11, 126)
        Me.cmbMAType5.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMAType5.Name = "cmbMAType5"
        Me.cmbMAType5.Size = New System.Drawing.Size(85, 21)
        Me.cmbMAType5.TabIndex = 88
        '
        'btnColor4
        '
        Me.btnColor4.BackColor = System.Drawing.Color.Blue
        Me.btnColor4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor4.ForeColor = System.Drawing.Color.Black
        Me.btnColor4.Location = New System.Drawing.Point(188, 102)
        Me.btnColor4.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor4.Name = "btnColor4"
        Me.btnColor4.Size = New System.Drawing.Size(37, 21)
        Me.btnColor4.TabIndex = 87
        Me.btnColor4.TabStop = False
        Me.btnColor4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor4.UseVisualStyleBackColor = False
        '
        'txtShifts4
        '
        Me.txtShifts4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShifts4.Location = New System.Drawing.Point(144, 102)
        Me.txtShifts4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtShifts4.Name = "txtShifts4"
        Me.txtShifts4.Size = New System.Drawing.Size(41, 20)
        Me.txtShifts4.TabIndex = 86
        Me.txtShifts4.Text = "0"
        '
        'txtPeriod4
        '
        Me.txtPeriod4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPeriod4.Location = New System.Drawing.Point(99, 102)
        Me.txtPeriod4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPeriod4.Name = "txtPeriod4"
        Me.txtPeriod4.Size = New System.Drawing.Size(41, 20)
        Me.txtPeriod4.TabIndex = 85
        Me.txtPeriod4.Text = "75"
        '
        'cmbMAType4
        '
        Me.cmbMAType4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMAType4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbMAType4.FormattingEnabled = True
        Me.cmbMAType4.Location = New System.Drawing.Point(11, 102)
        Me.cmbMAType4.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMAType4.Name = "cmbMAType4"
        Me.cmbMAType4.Size = New System.Drawing.Size(85, 21)
        Me.cmbMAType4.TabIndex = 84
        '
        'btnColor3
        '
        Me.btnColor3.BackColor = System.Drawing.Color.Cyan
        Me.btnColor3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor3.ForeColor = System.Drawing.Color.Black
        Me.btnColor3.Location = New System.Drawing.Point(188, 78)
        Me.btnColor3.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor3.Name = "btnColor3"
        Me.btnColor3.Size = New System.Drawing.Size(37, 21)
        Me.btnColor3.TabIndex = 83
        Me.btnColor3.TabStop = False
        Me.btnColor3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor3.UseVisualStyleBackColor = False
        '
        'txtShifts3
        '
        Me.txtShifts3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShifts3.Location = New System.Drawing.Point(144, 78)
        Me.txtShifts3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtShifts3.Name = "txtShifts3"
        Me.txtShifts3.Size = New System.Drawing.Size(41, 20)
        Me.txtShifts3.TabIndex = 82
        Me.txtShifts3.Text = "0"
        '
        'txtPeriod3
        '
        Me.txtPeriod3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPeriod3.Location = New System.Drawing.Point(99, 78)
        Me.txtPeriod3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPeriod3.Name = "txtPeriod3"
        Me.txtPeriod3.Size = New System.Drawing.Size(41, 20)
        Me.txtPeriod3.TabIndex = 81
        Me.txtPeriod3.Text = "25"
        '
        'cmbMAType3
        '
        Me.cmbMAType3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMAType3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbMAType3.FormattingEnabled = True
        Me.cmbMAType3.Location = New System.Drawing.Point(11, 78)
        Me.cmbMAType3.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMAType3.Name = "cmbMAType3"
        Me.cmbMAType3.Size = New System.Drawing.Size(85, 21)
        Me.cmbMAType3.TabIndex = 80
        '
        'btnColor2
        '
        Me.btnColor2.BackColor = System.Drawing.Color.Yellow
        Me.btnColor2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor2.ForeColor = System.Drawing.Color.Black
        Me.btnColor2.Location = New System.Drawing.Point(188, 53)
        Me.btnColor2.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor2.Name = "btnColor2"
        Me.btnColor2.Size = New System.Drawing.Size(37, 21)
        Me.btnColor2.TabIndex = 79
        Me.btnColor2.TabStop = False
        Me.btnColor2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor2.UseVisualStyleBackColor = False
        '
        'txtShifts2
        '
        Me.txtShifts2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShifts2.Location = New System.Drawing.Point(144, 53)
        Me.txtShifts2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtShifts2.Name = "txtShifts2"
        Me.txtShifts2.Size = New System.Drawing.Size(41, 20)
        Me.txtShifts2.TabIndex = 78
        Me.txtShifts2.Text = "0"
        '
        'txtPeriod2
        '
        Me.txtPeriod2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPeriod2.Location = New System.Drawing.Point(99, 53)
        Me.txtPeriod2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPeriod2.Name = "txtPeriod2"
        Me.txtPeriod2.Size = New System.Drawing.Size(41, 20)
        Me.txtPeriod2.TabIndex = 77
        Me.txtPeriod2.Text = "10"
        '
        'cmbMAType2
        '
        Me.cmbMAType2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMAType2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbMAType2.FormattingEnabled = True
        Me.cmbMAType2.Location = New System.Drawing.Point(11, 53)
        Me.cmbMAType2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMAType2.Name = "cmbMAType2"
        Me.cmbMAType2.Size = New System.Drawing.Size(85, 21)
        Me.cmbMAType2.TabIndex = 76
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(199, 12)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(31, 13)
        Me.lblColor.TabIndex = 75
        Me.lblColor.Text = "Color"
        '
        'btnColor1
        '
        Me.btnColor1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor1.ForeColor = System.Drawing.Color.Black
        Me.btnColor1.Location = New System.Drawing.Point(188, 29)
        Me.btnColor1.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor1.Name = "btnColor1"
        Me.btnColor1.Size = New System.Drawing.Size(37, 21)
        Me.btnColor1.TabIndex = 74
        Me.btnColor1.TabStop = False
        Me.btnColor1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor1.UseVisualStyleBackColor = False
        '
        'txtShifts1
        '
        Me.txtShifts1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShifts1.Location = New System.Drawing.Point(144, 29)
        Me.txtShifts1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtShifts1.Name = "txtShifts1"
        Me.txtShifts1.Size = New System.Drawing.Size(41, 20)
        Me.txtShifts1.TabIndex = 73
        Me.txtShifts1.Text = "0"
        '
        'txtPeriod1
        '
        Me.txtPeriod1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPeriod1.Location = New System.Drawing.Point(99, 29)
        Me.txtPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPeriod1.Name = "txtPeriod1"
        Me.txtPeriod1.Size = New System.Drawing.Size(41, 20)
        Me.txtPeriod1.TabIndex = 72
        Me.txtPeriod1.Text = "5"
        '
        'lblShifts
        '
        Me.lblShifts.AutoSize = True
        Me.lblShifts.Location = New System.Drawing.Point(149, 12)
        Me.lblShifts.Name = "lblShifts"
        Me.lblShifts.Size = New System.Drawing.Size(33, 13)
        Me.lblShifts.TabIndex = 71
        Me.lblShifts.Text = "Shifts"
        '
        'cmbMAType1
        '
        Me.cmbMAType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMAType1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbMAType1.FormattingEnabled = True
        Me.cmbMAType1.Location = New System.Drawing.Point(11, 29)
        Me.cmbMAType1.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMAType1.Name = "cmbMAType1"
        Me.cmbMAType1.Size = New System.Drawing.Size(85, 21)
        Me.cmbMAType1.TabIndex = 70
        '
        'lblPeriod
        '
        Me.lblPeriod.AutoSize = True
        Me.lblPeriod.Location = New System.Drawing.Point(105, 12)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(37, 13)
        Me.lblPeriod.TabIndex = 69
        Me.lblPeriod.Text = "Period"
        '
        'lblMoving
        '
        Me.lblMoving.AutoSize = True
        Me.lblMoving.Location = New System.Drawing.Point(8, 12)
        Me.lblMoving.Name = "lblMoving"
        Me.lblMoving.Size = New System.Drawing.Size(42, 13)
        Me.lblMoving.TabIndex = 68
        Me.lblMoving.Text = "Moving"
        '
        'frmMAWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 207)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Name = "frmMAWizard"
        Me.Text = "Create Moving Average"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnColor5 As System.Windows.Forms.Button
    Friend WithEvents txtShifts5 As System.Windows.Forms.TextBox
    Friend WithEvents txtPeriod5 As System.Windows.Forms.TextBox
    Friend WithEvents cmbMAType5 As System.Windows.Forms.ComboBox
    Friend WithEvents btnColor4 As System.Windows.Forms.Button
    Friend WithEvents txtShifts4 As System.Windows.Forms.TextBox
    Friend WithEvents txtPeriod4 As System.Windows.Forms.TextBox
    Friend WithEvents cmbMAType4 As System.Windows.Forms.ComboBox
    Friend WithEvents btnColor3 As System.Windows.Forms.Button
    Friend WithEvents txtShifts3 As System.Windows.Forms.TextBox
    Friend WithEvents txtPeriod3 As System.Windows.Forms.TextBox
    Friend WithEvents cmbMAType3 As System.Windows.Forms.ComboBox
    Friend WithEvents btnColor2 As System.Windows.Forms.Button
    Friend WithEvents txtShifts2 As System.Windows.Forms.TextBox
    Friend WithEvents txtPeriod2 As System.Windows.Forms.TextBox
    Friend WithEvents cmbMAType2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents btnColor1 As System.Windows.Forms.Button
    Friend WithEvents txtShifts1 As System.Windows.Forms.TextBox
    Friend WithEvents txtPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents lblShifts As System.Windows.Forms.Label
    Friend WithEvents cmbMAType1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblPeriod As System.Windows.Forms.Label
    Friend WithEvents lblMoving As System.Windows.Forms.Label
End Class
