<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmToolPropertiesDialog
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
            Me.btnSave = New System.Windows.Forms.Button
            Me.btnDefault = New System.Windows.Forms.Button
            Me.Button1 = New System.Windows.Forms.Button
            Me.TabControl1 = New System.Windows.Forms.TabControl
            Me.tpGeneral = New System.Windows.Forms.TabPage
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.PanelFontColor = New System.Windows.Forms.Button
            Me.Label2 = New System.Windows.Forms.Label
            Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
            Me.Label1 = New System.Windows.Forms.Label
            Me.chkDisplayAlignRight = New System.Windows.Forms.CheckBox
            Me.chkDisplayPLValue = New System.Windows.Forms.CheckBox
            Me.txtstrText = New System.Windows.Forms.TextBox
            Me.lbstrText = New System.Windows.Forms.Label
            Me.PanelValue = New System.Windows.Forms.Panel
            Me.txtEndValue2 = New System.Windows.Forms.TextBox
            Me.lblEndValue2 = New System.Windows.Forms.Label
            Me.lblStartValue = New System.Windows.Forms.Label
            Me.lblEndValue = New System.Windows.Forms.Label
            Me.txtStartValue = New System.Windows.Forms.TextBox
            Me.txtEndValue = New System.Windows.Forms.TextBox
            Me.chkDisplayStartValue = New System.Windows.Forms.CheckBox
            Me.cmbStyle = New System.Windows.Forms.ComboBox
            Me.Label11 = New System.Windows.Forms.Label
            Me.btnColor = New System.Windows.Forms.Button
            Me.cmbSize = New System.Windows.Forms.ComboBox
            Me.Label6 = New System.Windows.Forms.Label
            Me.Label5 = New System.Windows.Forms.Label
            Me.grpSnapPrice = New System.Windows.Forms.GroupBox
            Me.grpSnapCustom = New System.Windows.Forms.GroupBox
            Me.lblStartValueSnap = New System.Windows.Forms.Label
            Me.txtEndValueSnap = New System.Windows.Forms.TextBox
            Me.lblEndValueSnap = New System.Windows.Forms.Label
            Me.txtStartValueSnap = New System.Windows.Forms.TextBox
            Me.cmbSnapType = New System.Windows.Forms.ComboBox
            Me.Label7 = New System.Windows.Forms.Label
            Me.chkRightExtension = New System.Windows.Forms.CheckBox
            Me.chkLeftExtension = New System.Windows.Forms.CheckBox
            Me.dtEndDate = New System.Windows.Forms.DateTimePicker
            Me.dtStartDate = New System.Windows.Forms.DateTimePicker
            Me.lblEndDate = New System.Windows.Forms.Label
            Me.lblStartDate = New System.Windows.Forms.Label
            Me.tpOptions = New System.Windows.Forms.TabPage
            Me.lblNoOptions = New System.Windows.Forms.Label
            Me.pnlParam = New System.Windows.Forms.Panel
            Me.lbParam = New System.Windows.Forms.ListBox
            Me.btnRemove = New System.Windows.Forms.Button
            Me.btnAdd = New System.Windows.Forms.Button
            Me.txtParam = New System.Windows.Forms.TextBox
            Me.Label10 = New System.Windows.Forms.Label
            Me.cmbMethod = New System.Windows.Forms.ComboBox
            Me.lblMethod = New System.Windows.Forms.Label
            Me.btnApply = New System.Windows.Forms.Button
            Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
            Me.Panel1.SuspendLayout()
            Me.TabControl1.SuspendLayout()
            Me.tpGeneral.SuspendLayout()
            Me.GroupBox1.SuspendLayout()
            CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.PanelValue.SuspendLayout()
            Me.grpSnapPrice.SuspendLayout()
            Me.grpSnapCustom.SuspendLayout()
            Me.tpOptions.SuspendLayout()
            Me.pnlParam.SuspendLayout()
            Me.SuspendLayout()
            '
            'frmResize
            '
            Me.FormResize.Location = New System.Drawing.Point(715, 405)
            '
            'Panel1
            '
            Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
            Me.Panel1.Controls.Add(Me.btnSave)
            Me.Panel1.Controls.Add(Me.btnDefault)
            Me.Panel1.Controls.Add(Me.Button1)
            Me.Panel1.Controls.Add(Me.TabControl1)
            Me.Panel1.Controls.Add(Me.btnApply)
            Me.Panel1.Location = New System.Drawing.Point(3, 19)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(427, 380)
            Me.Panel1.TabIndex = 0
            '
            'btnSave
            '
            Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btnSave.Location = New System.Drawing.Point(118, 349)
            Me.btnSave.Name = "btnSave"
            Me.btnSave.Size = New System.Drawing.Size(115, 23)
            Me.btnSave.TabIndex = 27
            Me.btnSave.Text = "Save as default"
            Me.btnSave.UseVisualStyleBackColor = True
            '
            'btnDefault
            '
            Me.btnDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btnDefault.Location = New System.Drawing.Point(10, 349)
            Me.btnDefault.Name = "btnDefault"
            Me.btnDefault.Size = New System.Drawing.Size(102, 23)
            Me.btnDefault.TabIndex = 26
            Me.btnDefault.Text = "Restore default"
            Me.btnDefault.UseVisualStyleBackColor = True
            '
            'Button1
            '
            Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Button1.Location = New System.Drawing.Point(331, 349)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(75, 23)
            Me.Button1.TabIndex = 25
            Me.Button1.Text = "Cancel"
            Me.Button1.UseVisualStyleBackColor = True
            '
            'TabControl1
            '
            Me.TabControl1.Controls.Add(Me.tpGeneral)
            Me.TabControl1.Controls.Add(Me.tpOptions)
            Me.TabControl1.Location = New System.Drawing.Point(4, 4)
            Me.TabControl1.Name = "TabControl1"
            Me.TabControl1.SelectedIndex = 0
            Me.TabControl1.Size = New System.Drawing.Size(420, 339)
            Me.TabControl1.TabIndex = 0
            '
            'tpGeneral
            '
            Me.tpGeneral.Controls.Add(Me.GroupBox1)
            Me.tpGeneral.Controls.Add(Me.chkDisplayAlignRight)
            Me.tpGeneral.Controls.Add(Me.chkDisplayPLValue)
            Me.tpGeneral.Controls.Add(Me.txtstrText)
            Me.tpGeneral.Controls.Add(Me.lbstrText)
            Me.tpGeneral.Controls.Add(Me.PanelValue)
            Me.tpGeneral.Controls.Add(Me.chkDisplayStartValue)
            Me.tpGeneral.Controls.Add(Me.cmbStyle)
            Me.tpGeneral.Controls.Add(Me.Label11)
            Me.tpGeneral.Controls.Add(Me.btnColor)
            Me.tpGeneral.Controls.Add(Me.cmbSize)
            Me.tpGeneral.Controls.Add(Me.Label6)
            Me.tpGeneral.Controls.Add(Me.Label5)
            Me.tpGeneral.Controls.Add(Me.grpSnapPrice)
            Me.tpGeneral.Controls.Add(Me.chkRightExtension)
            Me.tpGeneral.Controls.Add(Me.chkLeftExtension)
            Me.tpGeneral.Controls.Add(Me.dtEndDate)
            Me.tpGeneral.Controls.Add(Me.dtStartDate)
            Me.tpGeneral.Controls.Add(Me.lblEndDate)
            Me.tpGeneral.Controls.Add(Me.lblStartDate)
            Me.tpGeneral.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.tpGeneral.ForeColor = System.Drawing.Color.Black
            Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
            Me.tpGeneral.Name = "tpGeneral"
            Me.tpGeneral.Padding = New System.Windows.Forms.Padding(3)
            Me.tpGeneral.Size = New System.Drawing.Size(412, 313)
            Me.tpGeneral.TabIndex = 0
            Me.tpGeneral.Text = "General"
            Me.tpGeneral.UseVisualStyleBackColor = True
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.PanelFontColor)
            Me.GroupBox1.Controls.Add(Me.Label2)
            Me.GroupBox1.Controls.Add(Me.NumericUpDown1)
            Me.GroupBox1.Controls.Add(Me.Label1)
            Me.GroupBox1.Location = New System.Drawing.Point(213, 227)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(187, 77)
            Me.GroupBox1.TabIndex = 32
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = "Font"
            '
            'PanelFontColor
            '
            Me.PanelFontColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.PanelFontColor.Font = New System.Drawing.Font("Tahoma", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
            Me.PanelFontColor.ForeColor = System.Drawing.Color.Black
            Me.PanelFontColor.Location = New System.Drawing.Point(88, 47)
            Me.PanelFontColor.Margin = New System.Windows.Forms.Padding(4)
            Me.PanelFontColor.Name = "PanelFontColor"
            Me.PanelFontColor.Size = New System.Drawing.Size(53, 21)
            Me.PanelFontColor.TabIndex = 33
            Me.PanelFontColor.TabStop = False
            Me.PanelFontColor.TextAlign = System.Drawing.ContentAlignment.TopCenter
            Me.PanelFontColor.UseVisualStyleBackColor = True
            '
            'Label2
            '
            Me.Label2.AutoSize = True
            Me.Label2.Location = New System.Drawing.Point(22, 52)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(64, 13)
            Me.Label2.TabIndex = 2
            Me.Label2.Text = "Font Color :"
            '
            'NumericUpDown1
            '
            Me.NumericUpDown1.Location = New System.Drawing.Point(88, 19)
            Me.NumericUpDown1.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
            Me.NumericUpDown1.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
            Me.NumericUpDown1.Name = "NumericUpDown1"
            Me.NumericUpDown1.Size = New System.Drawing.Size(53, 21)
            Me.NumericUpDown1.TabIndex = 1
            Me.NumericUpDown1.Value = New Decimal(New Integer() {10, 0, 0, 0})
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(22, 22)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(54, 13)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Fontsize :"
            '
            'chkDisplayAlignRight
            '
            Me.chkDisplayAlignRight.AutoSize = True
            Me.chkDisplayAlignRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.chkDisplayAlignRight.Location = New System.Drawing.Point(227, 201)
            Me.chkDisplayAlignRight.Name = "chkDisplayAlignRight"
            Me.chkDisplayAlignRight.Size = New System.Drawing.Size(136, 17)
            Me.chkDisplayAlignRight.TabIndex = 31
            Me.chkDisplayAlignRight.Text = "Display value align right"
            Me.chkDisplayAlignRight.UseVisualStyleBackColor = True
            '
            'chkDisplayPLValue
            '
            Me.chkDisplayPLValue.AutoSize = True
            Me.chkDisplayPLValue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.chkDisplayPLValue.Location = New System.Drawing.Point(227, 180)
            Me.chkDisplayPLValue.Name = "chkDisplayPLValue"
            Me.chkDisplayPLValue.Size = New System.Drawing.Size(142, 17)
            Me.chkDisplayPLValue.TabIndex = 30
            Me.chkDisplayPLValue.Text = "Display value at pointline"
            Me.chkDisplayPLValue.UseVisualStyleBackColor = True
            '
            'txtstrText
            '
            Me.txtstrText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtstrText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtstrText.Location = New System.Drawing.Point(68, 108)
            Me.txtstrText.Name = "txtstrText"
            Me.txtstrText.Size = New System.Drawing.Size(104, 21)
            Me.txtstrText.TabIndex = 29
            Me.txtstrText.Visible = False
            '
            'lbstrText
            '
            Me.lbstrText.AutoSize = True
            Me.lbstrText.Location = New System.Drawing.Point(11, 110)
            Me.lbstrText.Name = "lbstrText"
            Me.lbstrText.Size = New System.Drawing.Size(29, 13)
            Me.lbstrText.TabIndex = 28
            Me.lbstrText.Text = "Text"
            Me.lbstrText.Visible = False
            '
            'PanelValue
            '
            Me.PanelValue.Controls.Add(Me.txtEndValue2)
            Me.PanelValue.Controls.Add(Me.lblEndValue2)
            Me.PanelValue.Controls.Add(Me.lblStartValue)
            Me.PanelValue.Controls.Add(Me.lblEndValue)
            Me.PanelValue.Controls.Add(Me.txtStartValue)
            Me.PanelValue.Controls.Add(Me.txtEndValue)
            Me.PanelValue.Location = New System.Drawing.Point(202, 12)
            Me.PanelValue.Name = "PanelValue"
            Me.PanelValue.Size = New System.Drawing.Size(198, 89)
            Me.PanelValue.TabIndex = 27
            '
            'txtEndValue2
            '
            Me.txtEndValue2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtEndValue2.Location = New System.Drawing.Point(73, 62)
            Me.txtEndValue2.Name = "txtEndValue2"
            Me.txtEndValue2.Size = New System.Drawing.Size(115, 21)
            Me.txtEndValue2.TabIndex = 9
            Me.txtEndValue2.Visible = False
            '
            'lblEndValue2
            '
            Me.lblEndValue2.AutoSize = True
            Me.lblEndValue2.Location = New System.Drawing.Point(8, 66)
            Me.lblEndValue2.Name = "lblEndValue2"
            Me.lblEndValue2.Size = New System.Drawing.Size(63, 13)
            Me.lblEndValue2.TabIndex = 8
            Me.lblEndValue2.Text = "End value 2"
            Me.lblEndValue2.Visible = False
            '
            'lblStartValue
            '
            Me.lblStartValue.AutoSize = True
            Me.lblStartValue.Location = New System.Drawing.Point(7, 9)
            Me.lblStartValue.Name = "lblStartValue"
            Me.lblStartValue.Size = New System.Drawing.Size(60, 13)
            Me.lblStartValue.TabIndex = 2
            Me.lblStartValue.Text = "Start value"
            '
            'lblEndValue
            '
            Me.lblEndValue.AutoSize = True
            Me.lblEndValue.Location = New System.Drawing.Point(8, 38)
            Me.lblEndValue.Name = "lblEndValue"
            Me.lblEndValue.Size = New System.Drawing.Size(54, 13)
            Me.lblEndValue.TabIndex = 3
            Me.lblEndValue.Text = "End value"
            '
            'txtStartValue
            '
            Me.txtStartValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtStartValue.Location = New System.Drawing.Point(73, 5)
            Me.txtStartValue.Name = "txtStartValue"
            Me.txtStartValue.Size = New System.Drawing.Size(115, 21)
            Me.txtStartValue.TabIndex = 5
            '
            'txtEndValue
            '
            Me.txtEndValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtEndValue.Location = New System.Drawing.Point(73, 34)
            Me.txtEndValue.Name = "txtEndValue"
            Me.txtEndValue.Size = New System.Drawing.Size(115, 21)
            Me.txtEndValue.TabIndex = 7
            '
            'chkDisplayStartValue
            '
            Me.chkDisplayStartValue.AutoSize = True
            Me.chkDisplayStartValue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.chkDisplayStartValue.Location = New System.Drawing.Point(227, 159)
            Me.chkDisplayStartValue.Name = "chkDisplayStartValue"
            Me.chkDisplayStartValue.Size = New System.Drawing.Size(86, 17)
            Me.chkDisplayStartValue.TabIndex = 26
            Me.chkDisplayStartValue.Text = "Display value"
            Me.chkDisplayStartValue.UseVisualStyleBackColor = True
            '
            'cmbStyle
            '
            Me.cmbStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbStyle.FormattingEnabled = True
            Me.cmbStyle.Items.AddRange(New Object() {"Solid", "Dash", "Dot", "DashDot", "DashDotDot"})
            Me.cmbStyle.Location = New System.Drawing.Point(68, 139)
            Me.cmbStyle.Name = "cmbStyle"
            Me.cmbStyle.Size = New System.Drawing.Size(87, 21)
            Me.cmbStyle.TabIndex = 25
            '
            'Label11
            '
            Me.Label11.AutoSize = True
            Me.Label11.Location = New System.Drawing.Point(10, 141)
            Me.Label11.Name = "Label11"
            Me.Label11.Size = New System.Drawing.Size(31, 13)
            Me.Label11.TabIndex = 24
            Me.Label11.Text = "Style"
            '
            'btnColor
            '
            Me.btnColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnColor.Font = New System.Drawing.Font("Tahoma", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
            Me.btnColor.ForeColor = System.Drawing.Color.Black
            Me.btnColor.Location = New System.Drawing.Point(68, 78)
            Me.btnColor.Margin = New System.Windows.Forms.Padding(4)
            Me.btnColor.Name = "btnColor"
            Me.btnColor.Size = New System.Drawing.Size(87, 21)
            Me.btnColor.TabIndex = 23
            Me.btnColor.TabStop = False
            Me.btnColor.TextAlign = System.Drawing.ContentAlignment.TopCenter
            Me.btnColor.UseVisualStyleBackColor = True
            '
            'cmbSize
            '
            Me.cmbSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbSize.FormattingEnabled = True
            Me.cmbSize.Items.AddRange(New Object() {"Thin", "Medium", "Thick", "VeryThick"})
            Me.cmbSize.Location = New System.Drawing.Point(68, 108)
            Me.cmbSize.Name = "cmbSize"
            Me.cmbSize.Size = New System.Drawing.Size(87, 21)
            Me.cmbSize.TabIndex = 14
            '
            'Label6
            '
            Me.Label6.AutoSize = True
            Me.Label6.Location = New System.Drawing.Point(10, 110)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(26, 13)
            Me.Label6.TabIndex = 13
            Me.Label6.Text = "Size"
            '
            'Label5
            '
            Me.Label5.AutoSize = True
            Me.Label5.Location = New System.Drawing.Point(10, 80)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(32, 13)
            Me.Label5.TabIndex = 12
            Me.Label5.Text = "Color"
            '
            'grpSnapPrice
            '
            Me.grpSnapPrice.Controls.Add(Me.grpSnapCustom)
            Me.grpSnapPrice.Controls.Add(Me.cmbSnapType)
            Me.grpSnapPrice.Controls.Add(Me.Label7)
            Me.grpSnapPrice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.grpSnapPrice.Location = New System.Drawing.Point(6, 177)
            Me.grpSnapPrice.Name = "grpSnapPrice"
            Me.grpSnapPrice.Size = New System.Drawing.Size(200, 127)
            Me.grpSnapPrice.TabIndex = 11
            Me.grpSnapPrice.TabStop = False
            Me.grpSnapPrice.Text = "Snap Price"
            '
            'grpSnapCustom
            '
            Me.grpSnapCustom.Controls.Add(Me.lblStartValueSnap)
            Me.grpSnapCustom.Controls.Add(Me.txtEndValueSnap)
            Me.grpSnapCustom.Controls.Add(Me.lblEndValueSnap)
            Me.grpSnapCustom.Controls.Add(Me.txtStartValueSnap)
            Me.grpSnapCustom.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.grpSnapCustom.Location = New System.Drawing.Point(10, 50)
            Me.grpSnapCustom.Name = "grpSnapCustom"
            Me.grpSnapCustom.Size = New System.Drawing.Size(172, 68)
            Me.grpSnapCustom.TabIndex = 21
            Me.grpSnapCustom.TabStop = False
            Me.grpSnapCustom.Text = "Custom"
            '
            'lblStartValueSnap
            '
            Me.lblStartValueSnap.AutoSize = True
            Me.lblStartValueSnap.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblStartValueSnap.Location = New System.Drawing.Point(6, 17)
            Me.lblStartValueSnap.Name = "lblStartValueSnap"
            Me.lblStartValueSnap.Size = New System.Drawing.Size(60, 13)
            Me.lblStartValueSnap.TabIndex = 17
            Me.lblStartValueSnap.Text = "Start value"
            '
            'txtEndValueSnap
            '
            Me.txtEndValueSnap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtEndValueSnap.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtEndValueSnap.Location = New System.Drawing.Point(72, 37)
            Me.txtEndValueSnap.Name = "txtEndValueSnap"
            Me.txtEndValueSnap.Size = New System.Drawing.Size(78, 21)
            Me.txtEndValueSnap.TabIndex = 20
            '
            'lblEndValueSnap
            '
            Me.lblEndValueSnap.AutoSize = True
            Me.lblEndValueSnap.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblEndValueSnap.Location = New System.Drawing.Point(6, 40)
            Me.lblEndValueSnap.Name = "lblEndValueSnap"
            Me.lblEndValueSnap.Size = New System.Drawing.Size(54, 13)
            Me.lblEndValueSnap.TabIndex = 18
            Me.lblEndValueSnap.Text = "End value"
            '
            'txtStartValueSnap
            '
            Me.txtStartValueSnap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtStartValueSnap.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtStartValueSnap.Location = New System.Drawing.Point(72, 14)
            Me.txtStartValueSnap.Name = "txtStartValueSnap"
            Me.txtStartValueSnap.Size = New System.Drawing.Size(78, 21)
            Me.txtStartValueSnap.TabIndex = 19
            '
            'cmbSnapType
            '
            Me.cmbSnapType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbSnapType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmbSnapType.FormattingEnabled = True
            Me.cmbSnapType.Items.AddRange(New Object() {"None", "Shadow", "Body", "Custom"})
            Me.cmbSnapType.Location = New System.Drawing.Point(62, 22)
            Me.cmbSnapType.Name = "cmbSnapType"
            Me.cmbSnapType.Size = New System.Drawing.Size(87, 21)
            Me.cmbSnapType.TabIndex = 16
            '
            'Label7
            '
            Me.Label7.AutoSize = True
            Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label7.Location = New System.Drawing.Point(13, 26)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(31, 13)
            Me.Label7.TabIndex = 15
            Me.Label7.Text = "Type"
            '
            'chkRightExtension
            '
            Me.chkRightExtension.AutoSize = True
            Me.chkRightExtension.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.chkRightExtension.Location = New System.Drawing.Point(204, 132)
            Me.chkRightExtension.Name = "chkRightExtension"
            Me.chkRightExtension.Size = New System.Drawing.Size(98, 17)
            Me.chkRightExtension.TabIndex = 9
            Me.chkRightExtension.Text = "Right extension"
            Me.chkRightExtension.UseVisualStyleBackColor = True
            '
            'chkLeftExtension
            '
            Me.chkLeftExtension.AutoSize = True
            Me.chkLeftExtension.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.chkLeftExtension.Location = New System.Drawing.Point(204, 111)
            Me.chkLeftExtension.Name = "chkLeftExtension"
            Me.chkLeftExtension.Size = New System.Drawing.Size(92, 17)
            Me.chkLeftExtension.TabIndex = 8
            Me.chkLeftExtension.Text = "Left extension"
            Me.chkLeftExtension.UseVisualStyleBackColor = True
            '
            'dtEndDate
            '
            Me.dtEndDate.CustomFormat = "dd/MM/yy"
            Me.dtEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
            Me.dtEndDate.Location = New System.Drawing.Point(68, 47)
            Me.dtEndDate.Name = "dtEndDate"
            Me.dtEndDate.Size = New System.Drawing.Size(104, 21)
            Me.dtEndDate.TabIndex = 6
            '
            'dtStartDate
            '
            Me.dtStartDate.CustomFormat = "dd/MM/yy"
            Me.dtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
            Me.dtStartDate.Location = New System.Drawing.Point(68, 16)
            Me.dtStartDate.Name = "dtStartDate"
            Me.dtStartDate.Size = New System.Drawing.Size(104, 21)
            Me.dtStartDate.TabIndex = 4
            '
            'lblEndDate
            '
            Me.lblEndDate.AutoSize = True
            Me.lblEndDate.Location = New System.Drawing.Point(10, 49)
            Me.lblEndDate.Name = "lblEndDate"
            Me.lblEndDate.Size = New System.Drawing.Size(50, 13)
            Me.lblEndDate.TabIndex = 1
            Me.lblEndDate.Text = "End date"
            '
            'lblStartDate
            '
            Me.lblStartDate.AutoSize = True
            Me.lblStartDate.Location = New System.Drawing.Point(10, 18)
            Me.lblStartDate.Name = "lblStartDate"
            Me.lblStartDate.Size = New System.Drawing.Size(56, 13)
            Me.lblStartDate.TabIndex = 0
            Me.lblStartDate.Text = "Start date"
            '
            'tpOptions
            '
            Me.tpOptions.Controls.Add(Me.lblNoOptions)
            Me.tpOptions.Controls.Add(Me.pnlParam)
            Me.tpOptions.Controls.Add(Me.cmbMethod)
            Me.tpOptions.Controls.Add(Me.lblMethod)
            Me.tpOptions.Location = New System.Drawing.Point(4, 22)
            Me.tpOptions.Name = "tpOptions"
            Me.tpOptions.Padding = New System.Windows.Forms.Padding(3)
            Me.tpOptions.Size = New System.Drawing.Size(412, 313)
            Me.tpOptions.TabIndex = 1
            Me.tpOptions.Text = "Options"
            Me.tpOptions.UseVisualStyleBackColor = True
            '
            'lblNoOptions
            '
            Me.lblNoOptions.AutoSize = True
            Me.lblNoOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblNoOptions.ForeColor = System.Drawing.Color.Gray
            Me.lblNoOptions.Location = New System.Drawing.Point(9, 10)
            Me.lblNoOptions.Name = "lblNoOptions"
            Me.lblNoOptions.Size = New System.Drawing.Size(58, 13)
            Me.lblNoOptions.TabIndex = 36
            Me.lblNoOptions.Text = "No options"
            '
            'pnlParam
            '
            Me.pnlParam.BackColor = System.Drawing.Color.Transparent
            Me.pnlParam.Controls.Add(Me.lbParam)
            Me.pnlParam.Controls.Add(Me.btnRemove)
            Me.pnlParam.Controls.Add(Me.btnAdd)
            Me.pnlParam.Controls.Add(Me.txtParam)
            Me.pnlParam.Controls.Add(Me.Label10)
            Me.pnlParam.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
            Me.pnlParam.Location = New System.Drawing.Point(0, 2)
            Me.pnlParam.Name = "pnlParam"
            Me.pnlParam.Size = New System.Drawing.Size(317, 200)
            Me.pnlParam.TabIndex = 35
            '
            'lbParam
            '
            Me.lbParam.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.lbParam.FormattingEnabled = True
            Me.lbParam.Location = New System.Drawing.Point(4, 44)
            Me.lbParam.Name = "lbParam"
            Me.lbParam.Size = New System.Drawing.Size(104, 119)
            Me.lbParam.TabIndex = 5
            '
            'btnRemove
            '
            Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btnRemove.Location = New System.Drawing.Point(109, 47)
            Me.btnRemove.Name = "btnRemove"
            Me.btnRemove.Size = New System.Drawing.Size(75, 23)
            Me.btnRemove.TabIndex = 3
            Me.btnRemove.Text = "Remove"
            Me.btnRemove.UseVisualStyleBackColor = True
            '
            'btnAdd
            '
            Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btnAdd.Location = New System.Drawing.Point(110, 21)
            Me.btnAdd.Name = "btnAdd"
            Me.btnAdd.Size = New System.Drawing.Size(75, 23)
            Me.btnAdd.TabIndex = 2
            Me.btnAdd.Text = "Add"
            Me.btnAdd.UseVisualStyleBackColor = True
            '
            'txtParam
            '
            Me.txtParam.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtParam.Location = New System.Drawing.Point(3, 21)
            Me.txtParam.Name = "txtParam"
            Me.txtParam.Size = New System.Drawing.Size(104, 21)
            Me.txtParam.TabIndex = 1
            '
            'Label10
            '
            Me.Label10.AutoSize = True
            Me.Label10.BackColor = System.Drawing.Color.Transparent
            Me.Label10.ForeColor = System.Drawing.Color.Black
            Me.Label10.Location = New System.Drawing.Point(3, 5)
            Me.Label10.Name = "Label10"
            Me.Label10.Size = New System.Drawing.Size(129, 13)
            Me.Label10.TabIndex = 0
            Me.Label10.Text = "Enter a percentage value"
            '
            'cmbMethod
            '
            Me.cmbMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbMethod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmbMethod.FormattingEnabled = True
            Me.cmbMethod.Items.AddRange(New Object() {"Midpoint", "Mean"})
            Me.cmbMethod.Location = New System.Drawing.Point(66, 6)
            Me.cmbMethod.Name = "cmbMethod"
            Me.cmbMethod.Size = New System.Drawing.Size(87, 21)
            Me.cmbMethod.TabIndex = 27
            '
            'lblMethod
            '
            Me.lblMethod.AutoSize = True
            Me.lblMethod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblMethod.ForeColor = System.Drawing.Color.Black
            Me.lblMethod.Location = New System.Drawing.Point(9, 9)
            Me.lblMethod.Name = "lblMethod"
            Me.lblMethod.Size = New System.Drawing.Size(43, 13)
            Me.lblMethod.TabIndex = 26
            Me.lblMethod.Text = "Method"
            '
            'btnApply
            '
            Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btnApply.Location = New System.Drawing.Point(251, 349)
            Me.btnApply.Name = "btnApply"
            Me.btnApply.Size = New System.Drawing.Size(75, 23)
            Me.btnApply.TabIndex = 24
            Me.btnApply.Text = "Apply"
            Me.btnApply.UseVisualStyleBackColor = True
            '
            'frmToolPropertiesDialog
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(434, 401)
            Me.Controls.Add(Me.Panel1)
            Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
            Me.Name = "frmToolPropertiesDialog"
            Me.Text = "Properties..."
            Me.Panel1.ResumeLayout(False)
            Me.TabControl1.ResumeLayout(False)
            Me.tpGeneral.ResumeLayout(False)
            Me.tpGeneral.PerformLayout()
            Me.GroupBox1.ResumeLayout(False)
            Me.GroupBox1.PerformLayout()
            CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.PanelValue.ResumeLayout(False)
            Me.PanelValue.PerformLayout()
            Me.grpSnapPrice.ResumeLayout(False)
            Me.grpSnapPrice.PerformLayout()
            Me.grpSnapCustom.ResumeLayout(False)
            Me.grpSnapCustom.PerformLayout()
            Me.tpOptions.ResumeLayout(False)
            Me.tpOptions.PerformLayout()
            Me.pnlParam.ResumeLayout(False)
            Me.pnlParam.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
        Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
        Friend WithEvents tpOptions As System.Windows.Forms.TabPage
        Friend WithEvents dtStartDate As System.Windows.Forms.DateTimePicker
        Friend WithEvents lblEndValue As System.Windows.Forms.Label
        Friend WithEvents lblStartValue As System.Windows.Forms.Label
        Friend WithEvents lblEndDate As System.Windows.Forms.Label
        Friend WithEvents lblStartDate As System.Windows.Forms.Label
        Friend WithEvents txtEndValue As System.Windows.Forms.TextBox
        Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
        Friend WithEvents txtStartValue As System.Windows.Forms.TextBox
        Friend WithEvents grpSnapPrice As System.Windows.Forms.GroupBox
        Friend WithEvents chkRightExtension As System.Windows.Forms.CheckBox
        Friend WithEvents chkLeftExtension As System.Windows.Forms.CheckBox
        Friend WithEvents cmbSize As System.Windows.Forms.ComboBox
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents btnColor As System.Windows.Forms.Button
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents btnApply As System.Windows.Forms.Button
        Friend WithEvents txtEndValueSnap As System.Windows.Forms.TextBox
        Friend WithEvents txtStartValueSnap As System.Windows.Forms.TextBox
        Friend WithEvents lblEndValueSnap As System.Windows.Forms.Label
        Friend WithEvents lblStartValueSnap As System.Windows.Forms.Label
        Friend WithEvents cmbSnapType As System.Windows.Forms.ComboBox
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents grpSnapCustom As System.Windows.Forms.GroupBox
        Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
        Friend WithEvents cmbMethod As System.Windows.Forms.ComboBox
        Friend WithEvents lblMethod As System.Windows.Forms.Label
        Friend WithEvents pnlParam As System.Windows.Forms.Panel
        Friend WithEvents lbParam As System.Windows.Forms.ListBox
        Friend WithEvents btnRemove As System.Windows.Forms.Button
        Friend WithEvents btnAdd As System.Windows.Forms.Button
        Friend WithEvents txtParam As System.Windows.Forms.TextBox
        Friend WithEvents Label10 As System.Windows.Forms.Label
        Friend WithEvents cmbStyle As System.Windows.Forms.ComboBox
        Friend WithEvents Label11 As System.Windows.Forms.Label
        Friend WithEvents lblNoOptions As System.Windows.Forms.Label
        Friend WithEvents btnDefault As System.Windows.Forms.Button
        Friend WithEvents btnSave As System.Windows.Forms.Button
        Friend WithEvents chkDisplayStartValue As System.Windows.Forms.CheckBox
        Friend WithEvents PanelValue As System.Windows.Forms.Panel
        Friend WithEvents txtEndValue2 As System.Windows.Forms.TextBox
        Friend WithEvents lblEndValue2 As System.Windows.Forms.Label
        Friend WithEvents txtstrText As System.Windows.Forms.TextBox
        Friend WithEvents lbstrText As System.Windows.Forms.Label
        Friend WithEvents chkDisplayPLValue As System.Windows.Forms.CheckBox
        Friend WithEvents chkDisplayAlignRight As System.Windows.Forms.CheckBox
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents PanelFontColor As System.Windows.Forms.Button
    End Class
