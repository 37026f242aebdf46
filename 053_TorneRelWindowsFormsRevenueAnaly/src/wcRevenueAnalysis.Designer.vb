<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcRevenueAnalysis
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cboValueType = New System.Windows.Forms.ComboBox()
        Me.cboMode3D = New System.Windows.Forms.ComboBox()
        Me.cboCompareBy = New System.Windows.Forms.ComboBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.chbShowFiscalYearEnd = New System.Windows.Forms.CheckBox()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cboModeColor = New System.Windows.Forms.ComboBox()
        Me.cboToYear = New System.Windows.Forms.ComboBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ComboBox_AutoComplete = New System.Windows.Forms.ComboBox()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.cboFromYear = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBox2,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel1.SuspendLayout
        Me.SuspendLayout
        '
        'cboValueType
        '
        Me.cboValueType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cboValueType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboValueType.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboValueType.FormattingEnabled = true
        Me.cboValueType.Location = New System.Drawing.Point(417, 2)
        Me.cboValueType.Name = "cboValueType"
        Me.cboValueType.Size = New System.Drawing.Size(85, 21)
        Me.cboValueType.TabIndex = 29
        '
        'cboMode3D
        '
        Me.cboMode3D.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cboMode3D.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMode3D.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboMode3D.FormattingEnabled = true
        Me.cboMode3D.Location = New System.Drawing.Point(513, 2)
        Me.cboMode3D.Name = "cboMode3D"
        Me.cboMode3D.Size = New System.Drawing.Size(82, 21)
        Me.cboMode3D.TabIndex = 29
        '
        'cboCompareBy
        '
        Me.cboCompareBy.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cboCompareBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCompareBy.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboCompareBy.FormattingEnabled = true
        Me.cboCompareBy.Location = New System.Drawing.Point(652, 2)
        Me.cboCompareBy.Name = "cboCompareBy"
        Me.cboCompareBy.Size = New System.Drawing.Size(60, 21)
        Me.cboCompareBy.TabIndex = 28
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Location = New System.Drawing.Point(0, 330)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(850, 220)
        Me.PictureBox2.TabIndex = 33
        Me.PictureBox2.TabStop = false
        '
        'chbShowFiscalYearEnd
        '
        Me.chbShowFiscalYearEnd.AutoSize = true
        Me.chbShowFiscalYearEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222,Byte))
        Me.chbShowFiscalYearEnd.Location = New System.Drawing.Point(105, 310)
        Me.chbShowFiscalYearEnd.Name = "chbShowFiscalYearEnd"
        Me.chbShowFiscalYearEnd.Size = New System.Drawing.Size(150, 17)
        Me.chbShowFiscalYearEnd.TabIndex = 32
        Me.chbShowFiscalYearEnd.Text = "Show Fiscal Year End"
        Me.chbShowFiscalYearEnd.UseVisualStyleBackColor = true
        Me.chbShowFiscalYearEnd.Visible = false
        '
        'btnGo
        '
        Me.btnGo.BackColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
        Me.btnGo.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btnGo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(0,Byte),Integer))
        Me.btnGo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer))
        Me.btnGo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGo.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnGo.Location = New System.Drawing.Point(606, 1)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(40, 23)
        Me.btnGo.TabIndex = 25
        Me.btnGo.Text = "Go"
        Me.btnGo.UseVisualStyleBackColor = false
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Location = New System.Drawing.Point(0, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(850, 303)
        Me.PictureBox1.TabIndex = 30
        Me.PictureBox1.TabStop = false
        '
        'cboModeColor
        '
        Me.cboModeColor.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cboModeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboModeColor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboModeColor.FormattingEnabled = true
        Me.cboModeColor.Location = New System.Drawing.Point(728, 2)
        Me.cboModeColor.Name = "cboModeColor"
        Me.cboModeColor.Size = New System.Drawing.Size(85, 21)
        Me.cboModeColor.TabIndex = 30
        Me.cboModeColor.Visible = false
        '
        'cboToYear
        '
        Me.cboToYear.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cboToYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboToYear.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboToYear.FormattingEnabled = true
        Me.cboToYear.Location = New System.Drawing.Point(341, 2)
        Me.cboToYear.Name = "cboToYear"
        Me.cboToYear.Size = New System.Drawing.Size(70, 21)
        Me.cboToYear.TabIndex = 3
        '
        'lblTo
        '
        Me.lblTo.AutoSize = true
        Me.lblTo.BackColor = System.Drawing.Color.Transparent
        Me.lblTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222,Byte))
        Me.lblTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTo.Location = New System.Drawing.Point(313, 4)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(30, 13)
        Me.lblTo.TabIndex = 7
        Me.lblTo.Text = "To :"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.cboModeColor)
        Me.Panel1.Controls.Add(Me.cboValueType)
        Me.Panel1.Controls.Add(Me.cboMode3D)
        Me.Panel1.Controls.Add(Me.cboCompareBy)
        Me.Panel1.Controls.Add(Me.btnGo)
        Me.Panel1.Controls.Add(Me.cboToYear)
        Me.Panel1.Controls.Add(Me.lblTo)
        Me.Panel1.Controls.Add(Me.ComboBox_AutoComplete)
        Me.Panel1.Controls.Add(Me.lblFrom)
        Me.Panel1.Controls.Add(Me.cboFromYear)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(850, 27)
        Me.Panel1.TabIndex = 31
        '
        'ComboBox_AutoComplete
        '
        Me.ComboBox_AutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_AutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ComboBox_AutoComplete.FormattingEnabled = true
        Me.ComboBox_AutoComplete.Location = New System.Drawing.Point(57, 2)
        Me.ComboBox_AutoComplete.Name = "ComboBox_AutoComplete"
        Me.ComboBox_AutoComplete.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox_AutoComplete.TabIndex = 1
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = true
        Me.lblFrom.BackColor = System.Drawing.Color.Transparent
        Me.lblFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222,Byte))
        Me.lblFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFrom.Location = New System.Drawing.Point(193, 4)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(42, 13)
        Me.lblFrom.TabIndex = 6
        Me.lblFrom.Text = "From :"
        '
        'cboFromYear
        '
        Me.cboFromYear.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cboFromYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFromYear.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboFromYear.FormattingEnabled = true
        Me.cboFromYear.Location = New System.Drawing.Point(236, 2)
        Me.cboFromYear.Name = "cboFromYear"
        Me.cboFromYear.Size = New System.Drawing.Size(70, 21)
        Me.cboFromYear.TabIndex = 2
        '
        'wcRevenueAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chbShowFiscalYearEnd)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "wcRevenueAnalysis"
        Me.Size = New System.Drawing.Size(850, 550)
        CType(Me.PictureBox2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents cboValueType As System.Windows.Forms.ComboBox
    Friend WithEvents cboMode3D As System.Windows.Forms.ComboBox
    Friend WithEvents cboCompareBy As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents chbShowFiscalYearEnd As System.Windows.Forms.CheckBox
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cboModeColor As System.Windows.Forms.ComboBox
    Friend WithEvents cboToYear As System.Windows.Forms.ComboBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents cboFromYear As System.Windows.Forms.ComboBox

End Class
