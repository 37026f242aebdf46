Partial Class frmIndicatorDialog2
    Inherits MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TreeViewIndicator = New System.Windows.Forms.TreeView()
        Me.TextBoxDescription = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtParam6 = New System.Windows.Forms.TextBox()
        Me.txtParam5 = New System.Windows.Forms.TextBox()
        Me.txtParam4 = New System.Windows.Forms.TextBox()
        Me.txtParam3 = New System.Windows.Forms.TextBox()
        Me.txtParam2 = New System.Windows.Forms.TextBox()
        Me.txtParam1 = New System.Windows.Forms.TextBox()
        Me.lblParameter = New System.Windows.Forms.Label()
        Me.lblParam1 = New System.Windows.Forms.Label()
        Me.btnDec6 = New System.Windows.Forms.Button()
        Me.lblParam4 = New System.Windows.Forms.Label()
        Me.btnInc6 = New System.Windows.Forms.Button()
        Me.lblParam2 = New System.Windows.Forms.Label()
        Me.lblParam6 = New System.Windows.Forms.Label()
        Me.lblParam3 = New System.Windows.Forms.Label()
        Me.btnInc1 = New System.Windows.Forms.Button()
        Me.btnDec5 = New System.Windows.Forms.Button()
        Me.btnDec1 = New System.Windows.Forms.Button()
        Me.btnInc5 = New System.Windows.Forms.Button()
        Me.btnInc2 = New System.Windows.Forms.Button()
        Me.lblParam5 = New System.Windows.Forms.Label()
        Me.btnDec2 = New System.Windows.Forms.Button()
        Me.btnInc3 = New System.Windows.Forms.Button()
        Me.btnDec3 = New System.Windows.Forms.Button()
        Me.btnInc4 = New System.Windows.Forms.Button()
        Me.btnDec4 = New System.Windows.Forms.Button()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.lblAdjust = New System.Windows.Forms.Label()
        Me.lblMASource = New System.Windows.Forms.Label()
        Me.lblMaType = New System.Windows.Forms.Label()
        Me.cmbMAType2 = New System.Windows.Forms.ComboBox()
        Me.cmbMAType = New System.Windows.Forms.ComboBox()
        Me.lblMaType2 = New System.Windows.Forms.Label()
        Me.cmbSource2 = New System.Windows.Forms.ComboBox()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.lblSource2 = New System.Windows.Forms.Label()
        Me.cmbSource = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbLineSize7 = New System.Windows.Forms.ComboBox()
        Me.btnColor7 = New System.Windows.Forms.Button()
        Me.cmbLineType7 = New System.Windows.Forms.ComboBox()
        Me.cmbLineSize6 = New System.Windows.Forms.ComboBox()
        Me.cmbLineSize5 = New System.Windows.Forms.ComboBox()
        Me.cmbLineSize4 = New System.Windows.Forms.ComboBox()
        Me.cmbLineSize3 = New System.Windows.Forms.ComboBox()
        Me.cmbLineSize2 = New System.Windows.Forms.ComboBox()
        Me.btnColor6 = New System.Windows.Forms.Button()
        Me.cmbLineType6 = New System.Windows.Forms.ComboBox()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.cmbLineSize1 = New System.Windows.Forms.ComboBox()
        Me.btnColor1 = New System.Windows.Forms.Button()
        Me.lblLineSize = New System.Windows.Forms.Label()
        Me.btnColor2 = New System.Windows.Forms.Button()
        Me.btnColor3 = New System.Windows.Forms.Button()
        Me.btnColor4 = New System.Windows.Forms.Button()
        Me.lblDisplayType = New System.Windows.Forms.Label()
        Me.btnColor5 = New System.Windows.Forms.Button()
        Me.cmbLineType5 = New System.Windows.Forms.ComboBox()
        Me.cmbLineType1 = New System.Windows.Forms.ComboBox()
        Me.cmbLineType4 = New System.Windows.Forms.ComboBox()
        Me.cmbLineType2 = New System.Windows.Forms.ComboBox()
        Me.cmbLineType3 = New System.Windows.Forms.ComboBox()
        Me.cbUpDownStyle = New System.Windows.Forms.ComboBox()
        Me.cmbDecimal = New System.Windows.Forms.ComboBox()
        Me.lblDecimal = New System.Windows.Forms.Label()
        Me.LabelUpDownStyle = New System.Windows.Forms.Label()
        Me.chkRealtimePortal = New System.Windows.Forms.CheckBox()
        Me.GBSimulate = New System.Windows.Forms.GroupBox()
        Me.cbSimulate = New System.Windows.Forms.ComboBox()
        Me.chkSimulate = New System.Windows.Forms.CheckBox()
        Me.chkSignalPrice = New System.Windows.Forms.CheckBox()
        Me.chkTickVisibled = New System.Windows.Forms.CheckBox()
        Me.chkAlertBS = New System.Windows.Forms.CheckBox()
        Me.btnAddNew = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelEdit = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.lblParamDetail = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TabControl3 = New System.Windows.Forms.TabControl()
        Me.TPParameter = New System.Windows.Forms.TabPage()
        Me.TPDisplayType = New System.Windows.Forms.TabPage()
        Me.tpOther = New System.Windows.Forms.TabPage()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PanelListIndy = New System.Windows.Forms.Panel()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TreeViewOverlays = New System.Windows.Forms.TreeView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TreeViewSearch = New System.Windows.Forms.TreeView()
        Me.TextBoxSearch = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GBSimulate.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanelEdit.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabControl3.SuspendLayout()
        Me.TPParameter.SuspendLayout()
        Me.TPDisplayType.SuspendLayout()
        Me.tpOther.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.PanelListIndy.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'FormResize
        '
        Me.FormResize.Location = New System.Drawing.Point(715, 405)
        '
        'TreeViewIndicator
        '
        Me.TreeViewIndicator.BackColor = System.Drawing.Color.White
        Me.TreeViewIndicator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeViewIndicator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewIndicator.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TreeViewIndicator.FullRowSelect = True
        Me.TreeViewIndicator.HideSelection = False
        Me.TreeViewIndicator.Location = New System.Drawing.Point(3, 3)
        Me.TreeViewIndicator.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeViewIndicator.Name = "TreeViewIndicator"
        Me.TreeViewIndicator.Size = New System.Drawing.Size(211, 398)
        Me.TreeViewIndicator.TabIndex = 0
        '
        'TextBoxDescription
        '
        Me.TextBoxDescription.BackColor = System.Drawing.Color.White
        Me.TextBoxDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TextBoxDescription.Location = New System.Drawing.Point(1, 278)
        Me.TextBoxDescription.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxDescription.Multiline = True
        Me.TextBoxDescription.Name = "TextBoxDescription"
        Me.TextBoxDescription.ReadOnly = True
        Me.TextBoxDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxDescription.Size = New System.Drawing.Size(419, 45)
        Me.TextBoxDescription.TabIndex = 3
        Me.TextBoxDescription.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtParam6)
        Me.GroupBox3.Controls.Add(Me.txtParam5)
        Me.GroupBox3.Controls.Add(Me.txtParam4)
        Me.GroupBox3.Controls.Add(Me.txtParam3)
        Me.GroupBox3.Controls.Add(Me.txtParam2)
        Me.GroupBox3.Controls.Add(Me.txtParam1)
        Me.GroupBox3.Controls.Add(Me.lblParameter)
        Me.GroupBox3.Controls.Add(Me.lblParam1)
        Me.GroupBox3.Controls.Add(Me.btnDec6)
        Me.GroupBox3.Controls.Add(Me.lblParam4)
        Me.GroupBox3.Controls.Add(Me.btnInc6)
        Me.GroupBox3.Controls.Add(Me.lblParam2)
        Me.GroupBox3.Controls.Add(Me.lblParam6)
        Me.GroupBox3.Controls.Add(Me.lblParam3)
        Me.GroupBox3.Controls.Add(Me.btnInc1)
        Me.GroupBox3.Controls.Add(Me.btnDec5)
        Me.GroupBox3.Controls.Add(Me.btnDec1)
        Me.GroupBox3.Controls.Add(Me.btnInc5)
        Me.GroupBox3.Controls.Add(Me.btnInc2)
        Me.GroupBox3.Controls.Add(Me.lblParam5)
        Me.GroupBox3.Controls.Add(Me.btnDec2)
        Me.GroupBox3.Controls.Add(Me.btnInc3)
        Me.GroupBox3.Controls.Add(Me.btnDec3)
        Me.GroupBox3.Controls.Add(Me.btnInc4)
        Me.GroupBox3.Controls.Add(Me.btnDec4)
        Me.GroupBox3.Controls.Add(Me.lblValue)
        Me.GroupBox3.Controls.Add(Me.lblAdjust)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(206, 216)
        Me.GroupBox3.TabIndex = 65
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Parameters"
        Me.GroupBox3.Visible = False
        '
        'txtParam6
        '
        Me.txtParam6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtParam6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParam6.Location = New System.Drawing.Point(107, 193)
        Me.txtParam6.Margin = New System.Windows.Forms.Padding(4)
        Me.txtParam6.Name = "txtParam6"
        Me.txtParam6.Size = New System.Drawing.Size(41, 21)
        Me.txtParam6.TabIndex = 62
        Me.txtParam6.Visible = False
        '
        'txtParam5
        '
        Me.txtParam5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtParam5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParam5.Location = New System.Drawing.Point(107, 163)
        Me.txtParam5.Margin = New System.Windows.Forms.Padding(4)
        Me.txtParam5.Name = "txtParam5"
        Me.txtParam5.Size = New System.Drawing.Size(41, 21)
        Me.txtParam5.TabIndex = 58
        Me.txtParam5.Visible = False
        '
        'txtParam4
        '
        Me.txtParam4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtParam4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParam4.Location = New System.Drawing.Point(107, 133)
        Me.txtParam4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtParam4.Name = "txtParam4"
        Me.txtParam4.Size = New System.Drawing.Size(41, 21)
        Me.txtParam4.TabIndex = 19
        Me.txtParam4.Visible = False
        '
        'txtParam3
        '
        Me.txtParam3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtParam3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParam3.Location = New System.Drawing.Point(107, 103)
        Me.txtParam3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtParam3.Name = "txtParam3"
        Me.txtParam3.Size = New System.Drawing.Size(41, 21)
        Me.txtParam3.TabIndex = 16
        Me.txtParam3.Visible = False
        '
        'txtParam2
        '
        Me.txtParam2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtParam2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParam2.Location = New System.Drawing.Point(107, 73)
        Me.txtParam2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtParam2.Name = "txtParam2"
        Me.txtParam2.Size = New System.Drawing.Size(41, 21)
        Me.txtParam2.TabIndex = 13
        Me.txtParam2.Visible = False
        '
        'txtParam1
        '
        Me.txtParam1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtParam1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParam1.Location = New System.Drawing.Point(107, 43)
        Me.txtParam1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtParam1.Name = "txtParam1"
        Me.txtParam1.Size = New System.Drawing.Size(41, 21)
        Me.txtParam1.TabIndex = 10
        Me.txtParam1.Visible = False
        '
        'lblParameter
        '
        Me.lblParameter.AutoSize = True
        Me.lblParameter.Font = New System.Drawing.Font("Tahoma", 8.25!, CType(-1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblParameter.ForeColor = System.Drawing.Color.Black
        Me.lblParameter.Location = New System.Drawing.Point(3, 18)
        Me.lblParameter.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParameter.Name = "lblParameter"
        Me.lblParameter.Size = New System.Drawing.Size(68, 13)
        Me.lblParameter.TabIndex = 33
        Me.lblParameter.Text = "Parameter"
        Me.lblParameter.Visible = False
        '
        'lblParam1
        '
        Me.lblParam1.AutoSize = True
        Me.lblParam1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblParam1.ForeColor = System.Drawing.Color.Black
        Me.lblParam1.Location = New System.Drawing.Point(3, 47)
        Me.lblParam1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParam1.Name = "lblParam1"
        Me.lblParam1.Size = New System.Drawing.Size(40, 13)
        Me.lblParam1.TabIndex = 4
        Me.lblParam1.Text = "Source"
        Me.lblParam1.Visible = False
        '
        'btnDec6
        '
        Me.btnDec6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDec6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnDec6.ForeColor = System.Drawing.Color.Black
        Me.btnDec6.Location = New System.Drawing.Point(177, 193)
        Me.btnDec6.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDec6.Name = "btnDec6"
        Me.btnDec6.Size = New System.Drawing.Size(24, 20)
        Me.btnDec6.TabIndex = 64
        Me.btnDec6.TabStop = False
        Me.btnDec6.Text = "-"
        Me.btnDec6.UseVisualStyleBackColor = True
        Me.btnDec6.Visible = False
        '
        'lblParam4
        '
        Me.lblParam4.AutoSize = True
        Me.lblParam4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblParam4.ForeColor = System.Drawing.Color.Black
        Me.lblParam4.Location = New System.Drawing.Point(3, 137)
        Me.lblParam4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParam4.Name = "lblParam4"
        Me.lblParam4.Size = New System.Drawing.Size(40, 13)
        Me.lblParam4.TabIndex = 5
        Me.lblParam4.Text = "Source"
        Me.lblParam4.Visible = False
        '
        'btnInc6
        '
        Me.btnInc6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInc6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnInc6.ForeColor = System.Drawing.Color.Black
        Me.btnInc6.Location = New System.Drawing.Point(150, 193)
        Me.btnInc6.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInc6.Name = "btnInc6"
        Me.btnInc6.Size = New System.Drawing.Size(24, 20)
        Me.btnInc6.TabIndex = 63
        Me.btnInc6.TabStop = False
        Me.btnInc6.Text = "+"
        Me.btnInc6.UseVisualStyleBackColor = True
        Me.btnInc6.Visible = False
        '
        'lblParam2
        '
        Me.lblParam2.AutoSize = True
        Me.lblParam2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblParam2.ForeColor = System.Drawing.Color.Black
        Me.lblParam2.Location = New System.Drawing.Point(3, 77)
        Me.lblParam2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParam2.Name = "lblParam2"
        Me.lblParam2.Size = New System.Drawing.Size(40, 13)
        Me.lblParam2.TabIndex = 6
        Me.lblParam2.Text = "Source"
        Me.lblParam2.Visible = False
        '
        'lblParam6
        '
        Me.lblParam6.AutoSize = True
        Me.lblParam6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblParam6.ForeColor = System.Drawing.Color.Black
        Me.lblParam6.Location = New System.Drawing.Point(3, 197)
        Me.lblParam6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParam6.Name = "lblParam6"
        Me.lblParam6.Size = New System.Drawing.Size(40, 13)
        Me.lblParam6.TabIndex = 61
        Me.lblParam6.Text = "Source"
        Me.lblParam6.Visible = False
        '
        'lblParam3
        '
        Me.lblParam3.AutoSize = True
        Me.lblParam3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblParam3.ForeColor = System.Drawing.Color.Black
        Me.lblParam3.Location = New System.Drawing.Point(3, 107)
        Me.lblParam3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParam3.Name = "lblParam3"
        Me.lblParam3.Size = New System.Drawing.Size(40, 13)
        Me.lblParam3.TabIndex = 7
        Me.lblParam3.Text = "Source"
        Me.lblParam3.Visible = False
        '
        'btnInc1
        '
        Me.btnInc1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInc1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnInc1.ForeColor = System.Drawing.Color.Black
        Me.btnInc1.Location = New System.Drawing.Point(150, 43)
        Me.btnInc1.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInc1.Name = "btnInc1"
        Me.btnInc1.Size = New System.Drawing.Size(24, 20)
        Me.btnInc1.TabIndex = 11
        Me.btnInc1.TabStop = False
        Me.btnInc1.Text = "+"
        Me.btnInc1.UseVisualStyleBackColor = True
        Me.btnInc1.Visible = False
        '
        'btnDec5
        '
        Me.btnDec5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDec5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnDec5.ForeColor = System.Drawing.Color.Black
        Me.btnDec5.Location = New System.Drawing.Point(177, 163)
        Me.btnDec5.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDec5.Name = "btnDec5"
        Me.btnDec5.Size = New System.Drawing.Size(24, 20)
        Me.btnDec5.TabIndex = 60
        Me.btnDec5.TabStop = False
        Me.btnDec5.Text = "-"
        Me.btnDec5.UseVisualStyleBackColor = True
        Me.btnDec5.Visible = False
        '
        'btnDec1
        '
        Me.btnDec1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDec1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnDec1.ForeColor = System.Drawing.Color.Black
        Me.btnDec1.Location = New System.Drawing.Point(177, 43)
        Me.btnDec1.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDec1.Name = "btnDec1"
        Me.btnDec1.Size = New System.Drawing.Size(24, 20)
        Me.btnDec1.TabIndex = 12
        Me.btnDec1.TabStop = False
        Me.btnDec1.Text = "-"
        Me.btnDec1.UseVisualStyleBackColor = True
        Me.btnDec1.Visible = False
        '
        'btnInc5
        '
        Me.btnInc5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInc5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnInc5.ForeColor = System.Drawing.Color.Black
        Me.btnInc5.Location = New System.Drawing.Point(150, 163)
        Me.btnInc5.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInc5.Name = "btnInc5"
        Me.btnInc5.Size = New System.Drawing.Size(24, 20)
        Me.btnInc5.TabIndex = 59
        Me.btnInc5.TabStop = False
        Me.btnInc5.Text = "+"
        Me.btnInc5.UseVisualStyleBackColor = True
        Me.btnInc5.Visible = False
        '
        'btnInc2
        '
        Me.btnInc2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInc2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnInc2.ForeColor = System.Drawing.Color.Black
        Me.btnInc2.Location = New System.Drawing.Point(150, 73)
        Me.btnInc2.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInc2.Name = "btnInc2"
        Me.btnInc2.Size = New System.Drawing.Size(24, 20)
        Me.btnInc2.TabIndex = 14
        Me.btnInc2.TabStop = False
        Me.btnInc2.Text = "+"
        Me.btnInc2.UseVisualStyleBackColor = True
        Me.btnInc2.Visible = False
        '
        'lblParam5
        '
        Me.lblParam5.AutoSize = True
        Me.lblParam5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblParam5.ForeColor = System.Drawing.Color.Black
        Me.lblParam5.Location = New System.Drawing.Point(3, 167)
        Me.lblParam5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParam5.Name = "lblParam5"
        Me.lblParam5.Size = New System.Drawing.Size(40, 13)
        Me.lblParam5.TabIndex = 57
        Me.lblParam5.Text = "Source"
        Me.lblParam5.Visible = False
        '
        'btnDec2
        '
        Me.btnDec2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDec2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnDec2.ForeColor = System.Drawing.Color.Black
        Me.btnDec2.Location = New System.Drawing.Point(177, 73)
        Me.btnDec2.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDec2.Name = "btnDec2"
        Me.btnDec2.Size = New System.Drawing.Size(24, 20)
        Me.btnDec2.TabIndex = 15
        Me.btnDec2.TabStop = False
        Me.btnDec2.Text = "-"
        Me.btnDec2.UseVisualStyleBackColor = True
        Me.btnDec2.Visible = False
        '
        'btnInc3
        '
        Me.btnInc3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInc3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnInc3.ForeColor = System.Drawing.Color.Black
        Me.btnInc3.Location = New System.Drawing.Point(150, 103)
        Me.btnInc3.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInc3.Name = "btnInc3"
        Me.btnInc3.Size = New System.Drawing.Size(24, 20)
        Me.btnInc3.TabIndex = 17
        Me.btnInc3.TabStop = False
        Me.btnInc3.Text = "+"
        Me.btnInc3.UseVisualStyleBackColor = True
        Me.btnInc3.Visible = False
        '
        'btnDec3
        '
        Me.btnDec3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDec3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnDec3.ForeColor = System.Drawing.Color.Black
        Me.btnDec3.Location = New System.Drawing.Point(177, 103)
        Me.btnDec3.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDec3.Name = "btnDec3"
        Me.btnDec3.Size = New System.Drawing.Size(24, 20)
        Me.btnDec3.TabIndex = 18
        Me.btnDec3.TabStop = False
        Me.btnDec3.Text = "-"
        Me.btnDec3.UseVisualStyleBackColor = True
        Me.btnDec3.Visible = False
        '
        'btnInc4
        '
        Me.btnInc4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInc4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnInc4.ForeColor = System.Drawing.Color.Black
        Me.btnInc4.Location = New System.Drawing.Point(150, 133)
        Me.btnInc4.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInc4.Name = "btnInc4"
        Me.btnInc4.Size = New System.Drawing.Size(24, 20)
        Me.btnInc4.TabIndex = 20
        Me.btnInc4.TabStop = False
        Me.btnInc4.Text = "+"
        Me.btnInc4.UseVisualStyleBackColor = True
        Me.btnInc4.Visible = False
        '
        'btnDec4
        '
        Me.btnDec4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDec4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnDec4.ForeColor = System.Drawing.Color.Black
        Me.btnDec4.Location = New System.Drawing.Point(177, 133)
        Me.btnDec4.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDec4.Name = "btnDec4"
        Me.btnDec4.Size = New System.Drawing.Size(24, 20)
        Me.btnDec4.TabIndex = 21
        Me.btnDec4.TabStop = False
        Me.btnDec4.Text = "-"
        Me.btnDec4.UseVisualStyleBackColor = True
        Me.btnDec4.Visible = False
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.BackColor = System.Drawing.Color.Transparent
        Me.lblValue.Font = New System.Drawing.Font("Tahoma", 8.25!, CType(-1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblValue.ForeColor = System.Drawing.Color.Black
        Me.lblValue.Location = New System.Drawing.Point(108, 18)
        Me.lblValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(38, 13)
        Me.lblValue.TabIndex = 34
        Me.lblValue.Text = "Value"
        Me.lblValue.Visible = False
        '
        'lblAdjust
        '
        Me.lblAdjust.AutoSize = True
        Me.lblAdjust.Font = New System.Drawing.Font("Tahoma", 8.25!, CType(-1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblAdjust.ForeColor = System.Drawing.Color.Black
        Me.lblAdjust.Location = New System.Drawing.Point(154, 18)
        Me.lblAdjust.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAdjust.Name = "lblAdjust"
        Me.lblAdjust.Size = New System.Drawing.Size(44, 13)
        Me.lblAdjust.TabIndex = 35
        Me.lblAdjust.Text = "Adjust"
        Me.lblAdjust.Visible = False
        '
        'lblMASource
        '
        Me.lblMASource.AutoSize = True
        Me.lblMASource.Font = New System.Drawing.Font("Tahoma", 8.25!, CType(-1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblMASource.ForeColor = System.Drawing.Color.Black
        Me.lblMASource.Location = New System.Drawing.Point(7, 8)
        Me.lblMASource.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMASource.Name = "lblMASource"
        Me.lblMASource.Size = New System.Drawing.Size(101, 13)
        Me.lblMASource.TabIndex = 37
        Me.lblMASource.Text = "MA/Source Type"
        Me.lblMASource.Visible = False
        '
        'lblMaType
        '
        Me.lblMaType.AutoSize = True
        Me.lblMaType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblMaType.ForeColor = System.Drawing.Color.Black
        Me.lblMaType.Location = New System.Drawing.Point(7, 85)
        Me.lblMaType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMaType.Name = "lblMaType"
        Me.lblMaType.Size = New System.Drawing.Size(28, 13)
        Me.lblMaType.TabIndex = 0
        Me.lblMaType.Text = "MA1"
        Me.lblMaType.Visible = False
        '
        'cmbMAType2
        '
        Me.cmbMAType2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMAType2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbMAType2.FormattingEnabled = True
        Me.cmbMAType2.Location = New System.Drawing.Point(54, 107)
        Me.cmbMAType2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMAType2.Name = "cmbMAType2"
        Me.cmbMAType2.Size = New System.Drawing.Size(85, 21)
        Me.cmbMAType2.TabIndex = 29
        Me.cmbMAType2.Visible = False
        '
        'cmbMAType
        '
        Me.cmbMAType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMAType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbMAType.FormattingEnabled = True
        Me.cmbMAType.Location = New System.Drawing.Point(54, 81)
        Me.cmbMAType.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMAType.Name = "cmbMAType"
        Me.cmbMAType.Size = New System.Drawing.Size(85, 21)
        Me.cmbMAType.TabIndex = 1
        Me.cmbMAType.Visible = False
        '
        'lblMaType2
        '
        Me.lblMaType2.AutoSize = True
        Me.lblMaType2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblMaType2.ForeColor = System.Drawing.Color.Black
        Me.lblMaType2.Location = New System.Drawing.Point(7, 111)
        Me.lblMaType2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMaType2.Name = "lblMaType2"
        Me.lblMaType2.Size = New System.Drawing.Size(28, 13)
        Me.lblMaType2.TabIndex = 28
        Me.lblMaType2.Text = "MA2"
        Me.lblMaType2.Visible = False
        '
        'cmbSource2
        '
        Me.cmbSource2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSource2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbSource2.FormattingEnabled = True
        Me.cmbSource2.Location = New System.Drawing.Point(54, 55)
        Me.cmbSource2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbSource2.Name = "cmbSource2"
        Me.cmbSource2.Size = New System.Drawing.Size(85, 21)
        Me.cmbSource2.TabIndex = 27
        Me.cmbSource2.Visible = False
        '
        'lblSource
        '
        Me.lblSource.AutoSize = True
        Me.lblSource.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblSource.ForeColor = System.Drawing.Color.Black
        Me.lblSource.Location = New System.Drawing.Point(7, 34)
        Me.lblSource.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(46, 13)
        Me.lblSource.TabIndex = 2
        Me.lblSource.Text = "Source1"
        Me.lblSource.Visible = False
        '
        'lblSource2
        '
        Me.lblSource2.AutoSize = True
        Me.lblSource2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblSource2.ForeColor = System.Drawing.Color.Black
        Me.lblSource2.Location = New System.Drawing.Point(7, 59)
        Me.lblSource2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSource2.Name = "lblSource2"
        Me.lblSource2.Size = New System.Drawing.Size(46, 13)
        Me.lblSource2.TabIndex = 26
        Me.lblSource2.Text = "Source2"
        Me.lblSource2.Visible = False
        '
        'cmbSource
        '
        Me.cmbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSource.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbSource.FormattingEnabled = True
        Me.cmbSource.Location = New System.Drawing.Point(54, 30)
        Me.cmbSource.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbSource.Name = "cmbSource"
        Me.cmbSource.Size = New System.Drawing.Size(85, 21)
        Me.cmbSource.TabIndex = 3
        Me.cmbSource.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbLineSize7)
        Me.GroupBox2.Controls.Add(Me.btnColor7)
        Me.GroupBox2.Controls.Add(Me.cmbLineType7)
        Me.GroupBox2.Controls.Add(Me.cmbLineSize6)
        Me.GroupBox2.Controls.Add(Me.cmbLineSize5)
        Me.GroupBox2.Controls.Add(Me.cmbLineSize4)
        Me.GroupBox2.Controls.Add(Me.cmbLineSize3)
        Me.GroupBox2.Controls.Add(Me.cmbLineSize2)
        Me.GroupBox2.Controls.Add(Me.btnColor6)
        Me.GroupBox2.Controls.Add(Me.cmbLineType6)
        Me.GroupBox2.Controls.Add(Me.lblColor)
        Me.GroupBox2.Controls.Add(Me.cmbLineSize1)
        Me.GroupBox2.Controls.Add(Me.btnColor1)
        Me.GroupBox2.Controls.Add(Me.lblLineSize)
        Me.GroupBox2.Controls.Add(Me.btnColor2)
        Me.GroupBox2.Controls.Add(Me.btnColor3)
        Me.GroupBox2.Controls.Add(Me.btnColor4)
        Me.GroupBox2.Controls.Add(Me.lblDisplayType)
        Me.GroupBox2.Controls.Add(Me.btnColor5)
        Me.GroupBox2.Controls.Add(Me.cmbLineType5)
        Me.GroupBox2.Controls.Add(Me.cmbLineType1)
        Me.GroupBox2.Controls.Add(Me.cmbLineType4)
        Me.GroupBox2.Controls.Add(Me.cmbLineType2)
        Me.GroupBox2.Controls.Add(Me.cmbLineType3)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(209, 235)
        Me.GroupBox2.TabIndex = 56
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display"
        Me.GroupBox2.Visible = False
        '
        'cmbLineSize7
        '
        Me.cmbLineSize7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineSize7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineSize7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineSize7.FormattingEnabled = True
        Me.cmbLineSize7.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbLineSize7.Location = New System.Drawing.Point(156, 210)
        Me.cmbLineSize7.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineSize7.Name = "cmbLineSize7"
        Me.cmbLineSize7.Size = New System.Drawing.Size(42, 21)
        Me.cmbLineSize7.TabIndex = 68
        Me.cmbLineSize7.Visible = False
        '
        'btnColor7
        '
        Me.btnColor7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor7.ForeColor = System.Drawing.Color.Black
        Me.btnColor7.Location = New System.Drawing.Point(5, 210)
        Me.btnColor7.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor7.Name = "btnColor7"
        Me.btnColor7.Size = New System.Drawing.Size(72, 21)
        Me.btnColor7.TabIndex = 66
        Me.btnColor7.TabStop = False
        Me.btnColor7.Text = "-"
        Me.btnColor7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor7.UseVisualStyleBackColor = True
        Me.btnColor7.Visible = False
        '
        'cmbLineType7
        '
        Me.cmbLineType7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineType7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineType7.FormattingEnabled = True
        Me.cmbLineType7.Items.AddRange(New Object() {"Line", "Histogram", "Point", "Cloud", "Hide", "Stacked", "Stair Step", "UpDown"})
        Me.cmbLineType7.Location = New System.Drawing.Point(80, 210)
        Me.cmbLineType7.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineType7.Name = "cmbLineType7"
        Me.cmbLineType7.Size = New System.Drawing.Size(74, 21)
        Me.cmbLineType7.TabIndex = 67
        Me.cmbLineType7.Visible = False
        '
        'cmbLineSize6
        '
        Me.cmbLineSize6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineSize6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineSize6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineSize6.FormattingEnabled = True
        Me.cmbLineSize6.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbLineSize6.Location = New System.Drawing.Point(156, 181)
        Me.cmbLineSize6.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineSize6.Name = "cmbLineSize6"
        Me.cmbLineSize6.Size = New System.Drawing.Size(42, 21)
        Me.cmbLineSize6.TabIndex = 62
        Me.cmbLineSize6.Visible = False
        '
        'cmbLineSize5
        '
        Me.cmbLineSize5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineSize5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineSize5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineSize5.FormattingEnabled = True
        Me.cmbLineSize5.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbLineSize5.Location = New System.Drawing.Point(156, 152)
        Me.cmbLineSize5.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineSize5.Name = "cmbLineSize5"
        Me.cmbLineSize5.Size = New System.Drawing.Size(42, 21)
        Me.cmbLineSize5.TabIndex = 61
        Me.cmbLineSize5.Visible = False
        '
        'cmbLineSize4
        '
        Me.cmbLineSize4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineSize4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineSize4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineSize4.FormattingEnabled = True
        Me.cmbLineSize4.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbLineSize4.Location = New System.Drawing.Point(156, 123)
        Me.cmbLineSize4.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineSize4.Name = "cmbLineSize4"
        Me.cmbLineSize4.Size = New System.Drawing.Size(42, 21)
        Me.cmbLineSize4.TabIndex = 60
        Me.cmbLineSize4.Visible = False
        '
        'cmbLineSize3
        '
        Me.cmbLineSize3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineSize3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineSize3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineSize3.FormattingEnabled = True
        Me.cmbLineSize3.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbLineSize3.Location = New System.Drawing.Point(156, 94)
        Me.cmbLineSize3.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineSize3.Name = "cmbLineSize3"
        Me.cmbLineSize3.Size = New System.Drawing.Size(42, 21)
        Me.cmbLineSize3.TabIndex = 59
        Me.cmbLineSize3.Visible = False
        '
        'cmbLineSize2
        '
        Me.cmbLineSize2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineSize2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineSize2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineSize2.FormattingEnabled = True
        Me.cmbLineSize2.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbLineSize2.Location = New System.Drawing.Point(156, 65)
        Me.cmbLineSize2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineSize2.Name = "cmbLineSize2"
        Me.cmbLineSize2.Size = New System.Drawing.Size(42, 21)
        Me.cmbLineSize2.TabIndex = 58
        Me.cmbLineSize2.Visible = False
        '
        'btnColor6
        '
        Me.btnColor6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor6.ForeColor = System.Drawing.Color.Black
        Me.btnColor6.Location = New System.Drawing.Point(5, 181)
        Me.btnColor6.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor6.Name = "btnColor6"
        Me.btnColor6.Size = New System.Drawing.Size(72, 21)
        Me.btnColor6.TabIndex = 56
        Me.btnColor6.TabStop = False
        Me.btnColor6.Text = "-"
        Me.btnColor6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor6.UseVisualStyleBackColor = True
        Me.btnColor6.Visible = False
        '
        'cmbLineType6
        '
        Me.cmbLineType6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineType6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineType6.FormattingEnabled = True
        Me.cmbLineType6.Items.AddRange(New Object() {"Line", "Histogram", "Point", "Cloud", "Hide", "Stacked", "Stair Step", "UpDown"})
        Me.cmbLineType6.Location = New System.Drawing.Point(80, 181)
        Me.cmbLineType6.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineType6.Name = "cmbLineType6"
        Me.cmbLineType6.Size = New System.Drawing.Size(74, 21)
        Me.cmbLineType6.TabIndex = 57
        Me.cmbLineType6.Visible = False
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Font = New System.Drawing.Font("Tahoma", 8.25!, CType(-1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblColor.ForeColor = System.Drawing.Color.Black
        Me.lblColor.Location = New System.Drawing.Point(19, 13)
        Me.lblColor.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(36, 13)
        Me.lblColor.TabIndex = 36
        Me.lblColor.Text = "Color"
        Me.lblColor.Visible = False
        '
        'cmbLineSize1
        '
        Me.cmbLineSize1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineSize1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineSize1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineSize1.FormattingEnabled = True
        Me.cmbLineSize1.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbLineSize1.Location = New System.Drawing.Point(156, 36)
        Me.cmbLineSize1.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineSize1.Name = "cmbLineSize1"
        Me.cmbLineSize1.Size = New System.Drawing.Size(42, 21)
        Me.cmbLineSize1.TabIndex = 31
        Me.cmbLineSize1.Visible = False
        '
        'btnColor1
        '
        Me.btnColor1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor1.ForeColor = System.Drawing.Color.Black
        Me.btnColor1.Location = New System.Drawing.Point(5, 36)
        Me.btnColor1.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor1.Name = "btnColor1"
        Me.btnColor1.Size = New System.Drawing.Size(72, 21)
        Me.btnColor1.TabIndex = 22
        Me.btnColor1.TabStop = False
        Me.btnColor1.Text = "-"
        Me.btnColor1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor1.UseVisualStyleBackColor = True
        Me.btnColor1.Visible = False
        '
        'lblLineSize
        '
        Me.lblLineSize.AutoSize = True
        Me.lblLineSize.Font = New System.Drawing.Font("Tahoma", 8.25!, CType(-1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblLineSize.ForeColor = System.Drawing.Color.Black
        Me.lblLineSize.Location = New System.Drawing.Point(161, 13)
        Me.lblLineSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLineSize.Name = "lblLineSize"
        Me.lblLineSize.Size = New System.Drawing.Size(30, 13)
        Me.lblLineSize.TabIndex = 30
        Me.lblLineSize.Text = "Size"
        Me.lblLineSize.Visible = False
        '
        'btnColor2
        '
        Me.btnColor2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor2.ForeColor = System.Drawing.Color.Black
        Me.btnColor2.Location = New System.Drawing.Point(5, 65)
        Me.btnColor2.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor2.Name = "btnColor2"
        Me.btnColor2.Size = New System.Drawing.Size(72, 21)
        Me.btnColor2.TabIndex = 23
        Me.btnColor2.TabStop = False
        Me.btnColor2.Text = "-"
        Me.btnColor2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor2.UseVisualStyleBackColor = True
        Me.btnColor2.Visible = False
        '
        'btnColor3
        '
        Me.btnColor3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor3.ForeColor = System.Drawing.Color.Black
        Me.btnColor3.Location = New System.Drawing.Point(5, 94)
        Me.btnColor3.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor3.Name = "btnColor3"
        Me.btnColor3.Size = New System.Drawing.Size(72, 21)
        Me.btnColor3.TabIndex = 24
        Me.btnColor3.TabStop = False
        Me.btnColor3.Text = "-"
        Me.btnColor3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor3.UseVisualStyleBackColor = True
        Me.btnColor3.Visible = False
        '
        'btnColor4
        '
        Me.btnColor4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor4.ForeColor = System.Drawing.Color.Black
        Me.btnColor4.Location = New System.Drawing.Point(5, 123)
        Me.btnColor4.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor4.Name = "btnColor4"
        Me.btnColor4.Size = New System.Drawing.Size(72, 21)
        Me.btnColor4.TabIndex = 25
        Me.btnColor4.TabStop = False
        Me.btnColor4.Text = "-"
        Me.btnColor4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor4.UseVisualStyleBackColor = True
        Me.btnColor4.Visible = False
        '
        'lblDisplayType
        '
        Me.lblDisplayType.AutoSize = True
        Me.lblDisplayType.Font = New System.Drawing.Font("Tahoma", 8.25!, CType(-1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblDisplayType.ForeColor = System.Drawing.Color.Black
        Me.lblDisplayType.Location = New System.Drawing.Point(78, 13)
        Me.lblDisplayType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDisplayType.Name = "lblDisplayType"
        Me.lblDisplayType.Size = New System.Drawing.Size(79, 13)
        Me.lblDisplayType.TabIndex = 55
        Me.lblDisplayType.Text = "Display Type"
        Me.lblDisplayType.Visible = False
        '
        'btnColor5
        '
        Me.btnColor5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnColor5.ForeColor = System.Drawing.Color.Black
        Me.btnColor5.Location = New System.Drawing.Point(5, 152)
        Me.btnColor5.Margin = New System.Windows.Forms.Padding(4)
        Me.btnColor5.Name = "btnColor5"
        Me.btnColor5.Size = New System.Drawing.Size(72, 21)
        Me.btnColor5.TabIndex = 43
        Me.btnColor5.TabStop = False
        Me.btnColor5.Text = "-"
        Me.btnColor5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnColor5.UseVisualStyleBackColor = True
        Me.btnColor5.Visible = False
        '
        'cmbLineType5
        '
        Me.cmbLineType5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineType5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineType5.FormattingEnabled = True
        Me.cmbLineType5.Items.AddRange(New Object() {"Line", "Histogram", "Point", "Cloud", "Hide", "Stacked", "Stair Step", "UpDown"})
        Me.cmbLineType5.Location = New System.Drawing.Point(80, 152)
        Me.cmbLineType5.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineType5.Name = "cmbLineType5"
        Me.cmbLineType5.Size = New System.Drawing.Size(74, 21)
        Me.cmbLineType5.TabIndex = 54
        Me.cmbLineType5.Visible = False
        '
        'cmbLineType1
        '
        Me.cmbLineType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineType1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineType1.FormattingEnabled = True
        Me.cmbLineType1.Items.AddRange(New Object() {"Line", "Histogram", "Point", "Cloud", "Hide", "Stacked", "Stair Step", "UpDown"})
        Me.cmbLineType1.Location = New System.Drawing.Point(80, 36)
        Me.cmbLineType1.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineType1.Name = "cmbLineType1"
        Me.cmbLineType1.Size = New System.Drawing.Size(74, 21)
        Me.cmbLineType1.TabIndex = 50
        Me.cmbLineType1.Visible = False
        '
        'cmbLineType4
        '
        Me.cmbLineType4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineType4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineType4.FormattingEnabled = True
        Me.cmbLineType4.Items.AddRange(New Object() {"Line", "Histogram", "Point", "Cloud", "Hide", "Stacked", "Stair Step", "UpDown"})
        Me.cmbLineType4.Location = New System.Drawing.Point(80, 123)
        Me.cmbLineType4.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineType4.Name = "cmbLineType4"
        Me.cmbLineType4.Size = New System.Drawing.Size(74, 21)
        Me.cmbLineType4.TabIndex = 53
        Me.cmbLineType4.Visible = False
        '
        'cmbLineType2
        '
        Me.cmbLineType2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineType2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineType2.FormattingEnabled = True
        Me.cmbLineType2.Items.AddRange(New Object() {"Line", "Histogram", "Point", "Cloud", "Hide", "Stacked", "Stair Step", "UpDown"})
        Me.cmbLineType2.Location = New System.Drawing.Point(80, 65)
        Me.cmbLineType2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineType2.Name = "cmbLineType2"
        Me.cmbLineType2.Size = New System.Drawing.Size(74, 21)
        Me.cmbLineType2.TabIndex = 51
        Me.cmbLineType2.Visible = False
        '
        'cmbLineType3
        '
        Me.cmbLineType3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbLineType3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineType3.FormattingEnabled = True
        Me.cmbLineType3.Items.AddRange(New Object() {"Line", "Histogram", "Point", "Cloud", "Hide", "Stacked", "Stair Step", "UpDown"})
        Me.cmbLineType3.Location = New System.Drawing.Point(80, 94)
        Me.cmbLineType3.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLineType3.Name = "cmbLineType3"
        Me.cmbLineType3.Size = New System.Drawing.Size(74, 21)
        Me.cmbLineType3.TabIndex = 52
        Me.cmbLineType3.Visible = False
        '
        'cbUpDownStyle
        '
        Me.cbUpDownStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUpDownStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cbUpDownStyle.FormattingEnabled = True
        Me.cbUpDownStyle.Items.AddRange(New Object() {"None", "By Close Price", "By Zero", "By Prev Value"})
        Me.cbUpDownStyle.Location = New System.Drawing.Point(229, 42)
        Me.cbUpDownStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.cbUpDownStyle.Name = "cbUpDownStyle"
        Me.cbUpDownStyle.Size = New System.Drawing.Size(94, 21)
        Me.cbUpDownStyle.TabIndex = 47
        Me.cbUpDownStyle.Visible = False
        '
        'cmbDecimal
        '
        Me.cmbDecimal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDecimal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbDecimal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDecimal.FormattingEnabled = True
        Me.cmbDecimal.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7"})
        Me.cmbDecimal.Location = New System.Drawing.Point(237, 92)
        Me.cmbDecimal.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbDecimal.Name = "cmbDecimal"
        Me.cmbDecimal.Size = New System.Drawing.Size(42, 21)
        Me.cmbDecimal.TabIndex = 41
        Me.cmbDecimal.Visible = False
        '
        'lblDecimal
        '
        Me.lblDecimal.AutoSize = True
        Me.lblDecimal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblDecimal.ForeColor = System.Drawing.Color.Black
        Me.lblDecimal.Location = New System.Drawing.Point(221, 75)
        Me.lblDecimal.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDecimal.Name = "lblDecimal"
        Me.lblDecimal.Size = New System.Drawing.Size(84, 13)
        Me.lblDecimal.TabIndex = 40
        Me.lblDecimal.Text = "Decimal point"
        Me.lblDecimal.Visible = False
        '
        'LabelUpDownStyle
        '
        Me.LabelUpDownStyle.AutoSize = True
        Me.LabelUpDownStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, CType(-1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LabelUpDownStyle.ForeColor = System.Drawing.Color.Black
        Me.LabelUpDownStyle.Location = New System.Drawing.Point(220, 21)
        Me.LabelUpDownStyle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelUpDownStyle.Name = "LabelUpDownStyle"
        Me.LabelUpDownStyle.Size = New System.Drawing.Size(91, 13)
        Me.LabelUpDownStyle.TabIndex = 48
        Me.LabelUpDownStyle.Text = "Up/Down Style"
        Me.LabelUpDownStyle.Visible = False
        '
        'chkRealtimePortal
        '
        Me.chkRealtimePortal.AutoSize = True
        Me.chkRealtimePortal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRealtimePortal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.chkRealtimePortal.ForeColor = System.Drawing.Color.Black
        Me.chkRealtimePortal.Location = New System.Drawing.Point(220, 18)
        Me.chkRealtimePortal.Margin = New System.Windows.Forms.Padding(4)
        Me.chkRealtimePortal.Name = "chkRealtimePortal"
        Me.chkRealtimePortal.Size = New System.Drawing.Size(155, 17)
        Me.chkRealtimePortal.TabIndex = 46
        Me.chkRealtimePortal.Text = "Use Realtime Portal Method"
        Me.chkRealtimePortal.UseVisualStyleBackColor = True
        Me.chkRealtimePortal.Visible = False
        '
        'GBSimulate
        '
        Me.GBSimulate.Controls.Add(Me.cbSimulate)
        Me.GBSimulate.Controls.Add(Me.chkSimulate)
        Me.GBSimulate.Location = New System.Drawing.Point(154, 10)
        Me.GBSimulate.Name = "GBSimulate"
        Me.GBSimulate.Size = New System.Drawing.Size(133, 74)
        Me.GBSimulate.TabIndex = 67
        Me.GBSimulate.TabStop = False
        Me.GBSimulate.Text = "Simulate"
        Me.GBSimulate.Visible = False
        '
        'cbSimulate
        '
        Me.cbSimulate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSimulate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbSimulate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSimulate.FormattingEnabled = True
        Me.cbSimulate.Items.AddRange(New Object() {"BuySell Signal", "Candle Signal", "Area Signal"})
        Me.cbSimulate.Location = New System.Drawing.Point(28, 43)
        Me.cbSimulate.Margin = New System.Windows.Forms.Padding(4)
        Me.cbSimulate.Name = "cbSimulate"
        Me.cbSimulate.Size = New System.Drawing.Size(91, 21)
        Me.cbSimulate.TabIndex = 58
        Me.cbSimulate.Visible = False
        '
        'chkSimulate
        '
        Me.chkSimulate.AutoSize = True
        Me.chkSimulate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSimulate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.chkSimulate.ForeColor = System.Drawing.Color.Black
        Me.chkSimulate.Location = New System.Drawing.Point(11, 18)
        Me.chkSimulate.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSimulate.Name = "chkSimulate"
        Me.chkSimulate.Size = New System.Drawing.Size(84, 17)
        Me.chkSimulate.TabIndex = 42
        Me.chkSimulate.Text = "Use Simulate"
        Me.chkSimulate.UseVisualStyleBackColor = True
        Me.chkSimulate.Visible = False
        '
        'chkSignalPrice
        '
        Me.chkSignalPrice.AutoSize = True
        Me.chkSignalPrice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSignalPrice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.chkSignalPrice.ForeColor = System.Drawing.Color.Black
        Me.chkSignalPrice.Location = New System.Drawing.Point(156, 114)
        Me.chkSignalPrice.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSignalPrice.Name = "chkSignalPrice"
        Me.chkSignalPrice.Size = New System.Drawing.Size(96, 17)
        Me.chkSignalPrice.TabIndex = 44
        Me.chkSignalPrice.Text = "Forecast Signal"
        Me.chkSignalPrice.UseVisualStyleBackColor = True
        Me.chkSignalPrice.Visible = False
        '
        'chkTickVisibled
        '
        Me.chkTickVisibled.AutoSize = True
        Me.chkTickVisibled.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTickVisibled.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.chkTickVisibled.ForeColor = System.Drawing.Color.Black
        Me.chkTickVisibled.Location = New System.Drawing.Point(156, 90)
        Me.chkTickVisibled.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTickVisibled.Name = "chkTickVisibled"
        Me.chkTickVisibled.Size = New System.Drawing.Size(101, 17)
        Me.chkTickVisibled.TabIndex = 32
        Me.chkTickVisibled.Text = "Display Last Tick"
        Me.chkTickVisibled.UseVisualStyleBackColor = True
        Me.chkTickVisibled.Visible = False
        '
        'chkAlertBS
        '
        Me.chkAlertBS.AutoSize = True
        Me.chkAlertBS.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkAlertBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.chkAlertBS.ForeColor = System.Drawing.Color.Black
        Me.chkAlertBS.Location = New System.Drawing.Point(43, 273)
        Me.chkAlertBS.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAlertBS.Name = "chkAlertBS"
        Me.chkAlertBS.Size = New System.Drawing.Size(46, 17)
        Me.chkAlertBS.TabIndex = 45
        Me.chkAlertBS.Text = "Alert"
        Me.chkAlertBS.UseVisualStyleBackColor = True
        Me.chkAlertBS.Visible = False
        '
        'btnAddNew
        '
        Me.btnAddNew.BackColor = System.Drawing.Color.Silver
        Me.btnAddNew.Enabled = False
        Me.btnAddNew.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAddNew.ForeColor = System.Drawing.Color.Black
        Me.btnAddNew.Image = Global.TorneRel.Windows.Forms.StockChart.My.Resources.Resources.chart_plus
        Me.btnAddNew.Location = New System.Drawing.Point(102, 437)
        Me.btnAddNew.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddNew.Name = "btnAddNew"
        Me.btnAddNew.Size = New System.Drawing.Size(120, 26)
        Me.btnAddNew.TabIndex = 66
        Me.btnAddNew.Text = "Add to New Panel"
        Me.btnAddNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddNew.UseVisualStyleBackColor = True
        Me.btnAddNew.Visible = False
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.Color.Silver
        Me.btnAdd.Enabled = False
        Me.btnAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAdd.ForeColor = System.Drawing.Color.Black
        Me.btnAdd.Image = Global.TorneRel.Windows.Forms.StockChart.My.Resources.Resources.chart
        Me.btnAdd.Location = New System.Drawing.Point(222, 437)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(131, 26)
        Me.btnAdd.TabIndex = 39
        Me.btnAdd.Text = "Add to Active panel"
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.UseVisualStyleBackColor = True
        Me.btnAdd.Visible = False
        '
        'btnRemove
        '
        Me.btnRemove.BackColor = System.Drawing.Color.Silver
        Me.btnRemove.Enabled = False
        Me.btnRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnRemove.ForeColor = System.Drawing.Color.Black
        Me.btnRemove.Image = Global.TorneRel.Windows.Forms.StockChart.My.Resources.Resources.DeleteHS
        Me.btnRemove.Location = New System.Drawing.Point(353, 437)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(72, 26)
        Me.btnRemove.TabIndex = 7
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemove.UseVisualStyleBackColor = True
        Me.btnRemove.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.Color.White
        Me.ListBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.ItemHeight = 14
        Me.ListBox1.Location = New System.Drawing.Point(3, 3)
        Me.ListBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(406, 72)
        Me.ListBox1.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.PanelEdit)
        Me.Panel1.Controls.Add(Me.PanelListIndy)
        Me.Panel1.Location = New System.Drawing.Point(2, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(437, 465)
        Me.Panel1.TabIndex = 8
        '
        'PanelEdit
        '
        Me.PanelEdit.Controls.Add(Me.Button2)
        Me.PanelEdit.Controls.Add(Me.lblParamDetail)
        Me.PanelEdit.Controls.Add(Me.Panel2)
        Me.PanelEdit.Controls.Add(Me.btnAddNew)
        Me.PanelEdit.Controls.Add(Me.TabControl1)
        Me.PanelEdit.Controls.Add(Me.btnAdd)
        Me.PanelEdit.Controls.Add(Me.btnRemove)
        Me.PanelEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEdit.Location = New System.Drawing.Point(10, 0)
        Me.PanelEdit.Name = "PanelEdit"
        Me.PanelEdit.Size = New System.Drawing.Size(425, 463)
        Me.PanelEdit.TabIndex = 71
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Location = New System.Drawing.Point(5, 438)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(63, 23)
        Me.Button2.TabIndex = 69
        Me.Button2.Text = "<< Show"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'lblParamDetail
        '
        Me.lblParamDetail.AutoSize = True
        Me.lblParamDetail.ForeColor = System.Drawing.Color.Red
        Me.lblParamDetail.Location = New System.Drawing.Point(55, 443)
        Me.lblParamDetail.Name = "lblParamDetail"
        Me.lblParamDetail.Size = New System.Drawing.Size(12, 13)
        Me.lblParamDetail.TabIndex = 68
        Me.lblParamDetail.Text = "-"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TabControl3)
        Me.Panel2.Controls.Add(Me.TextBoxDescription)
        Me.Panel2.Location = New System.Drawing.Point(2, 110)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(423, 322)
        Me.Panel2.TabIndex = 70
        '
        'TabControl3
        '
        Me.TabControl3.Controls.Add(Me.TPParameter)
        Me.TabControl3.Controls.Add(Me.TPDisplayType)
        Me.TabControl3.Controls.Add(Me.tpOther)
        Me.TabControl3.Location = New System.Drawing.Point(2, 7)
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.SelectedIndex = 0
        Me.TabControl3.Size = New System.Drawing.Size(418, 265)
        Me.TabControl3.TabIndex = 68
        '
        'TPParameter
        '
        Me.TPParameter.Controls.Add(Me.GroupBox3)
        Me.TPParameter.Controls.Add(Me.chkRealtimePortal)
        Me.TPParameter.Location = New System.Drawing.Point(4, 22)
        Me.TPParameter.Name = "TPParameter"
        Me.TPParameter.Padding = New System.Windows.Forms.Padding(3)
        Me.TPParameter.Size = New System.Drawing.Size(410, 239)
        Me.TPParameter.TabIndex = 0
        Me.TPParameter.Text = "Parameter"
        Me.TPParameter.UseVisualStyleBackColor = True
        '
        'TPDisplayType
        '
        Me.TPDisplayType.Controls.Add(Me.GroupBox2)
        Me.TPDisplayType.Controls.Add(Me.LabelUpDownStyle)
        Me.TPDisplayType.Controls.Add(Me.lblDecimal)
        Me.TPDisplayType.Controls.Add(Me.cmbDecimal)
        Me.TPDisplayType.Controls.Add(Me.cbUpDownStyle)
        Me.TPDisplayType.Location = New System.Drawing.Point(4, 22)
        Me.TPDisplayType.Name = "TPDisplayType"
        Me.TPDisplayType.Padding = New System.Windows.Forms.Padding(3)
        Me.TPDisplayType.Size = New System.Drawing.Size(410, 239)
        Me.TPDisplayType.TabIndex = 1
        Me.TPDisplayType.Text = "Display Type"
        Me.TPDisplayType.UseVisualStyleBackColor = True
        '
        'tpOther
        '
        Me.tpOther.Controls.Add(Me.lblMASource)
        Me.tpOther.Controls.Add(Me.chkTickVisibled)
        Me.tpOther.Controls.Add(Me.cmbMAType)
        Me.tpOther.Controls.Add(Me.cmbSource)
        Me.tpOther.Controls.Add(Me.cmbSource2)
        Me.tpOther.Controls.Add(Me.cmbMAType2)
        Me.tpOther.Controls.Add(Me.lblMaType)
        Me.tpOther.Controls.Add(Me.chkAlertBS)
        Me.tpOther.Controls.Add(Me.lblSource)
        Me.tpOther.Controls.Add(Me.chkSignalPrice)
        Me.tpOther.Controls.Add(Me.GBSimulate)
        Me.tpOther.Controls.Add(Me.lblMaType2)
        Me.tpOther.Controls.Add(Me.lblSource2)
        Me.tpOther.Location = New System.Drawing.Point(4, 22)
        Me.tpOther.Name = "tpOther"
        Me.tpOther.Size = New System.Drawing.Size(410, 239)
        Me.tpOther.TabIndex = 2
        Me.tpOther.Text = "Other"
        Me.tpOther.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(2, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(420, 107)
        Me.TabControl1.TabIndex = 7
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(412, 81)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "ALL Panels"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PanelListIndy
        '
        Me.PanelListIndy.Controls.Add(Me.TabControl2)
        Me.PanelListIndy.Controls.Add(Me.TextBoxSearch)
        Me.PanelListIndy.Controls.Add(Me.Button1)
        Me.PanelListIndy.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelListIndy.Location = New System.Drawing.Point(0, 0)
        Me.PanelListIndy.Name = "PanelListIndy"
        Me.PanelListIndy.Size = New System.Drawing.Size(10, 463)
        Me.PanelListIndy.TabIndex = 70
        Me.PanelListIndy.Visible = False
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Location = New System.Drawing.Point(3, 3)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(225, 430)
        Me.TabControl2.TabIndex = 8
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TreeViewIndicator)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(217, 404)
        Me.TabPage2.TabIndex = 0
        Me.TabPage2.Text = "ALL Indicators"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TreeViewOverlays)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(217, 404)
        Me.TabPage3.TabIndex = 1
        Me.TabPage3.Text = "Signal"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TreeViewOverlays
        '
        Me.TreeViewOverlays.BackColor = System.Drawing.Color.White
        Me.TreeViewOverlays.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeViewOverlays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewOverlays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TreeViewOverlays.FullRowSelect = True
        Me.TreeViewOverlays.HideSelection = False
        Me.TreeViewOverlays.Location = New System.Drawing.Point(3, 3)
        Me.TreeViewOverlays.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeViewOverlays.Name = "TreeViewOverlays"
        Me.TreeViewOverlays.Size = New System.Drawing.Size(211, 398)
        Me.TreeViewOverlays.TabIndex = 1
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TreeViewSearch)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(217, 404)
        Me.TabPage4.TabIndex = 2
        Me.TabPage4.Text = "Search"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TreeViewSearch
        '
        Me.TreeViewSearch.BackColor = System.Drawing.Color.White
        Me.TreeViewSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeViewSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TreeViewSearch.FullRowSelect = True
        Me.TreeViewSearch.HideSelection = False
        Me.TreeViewSearch.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewSearch.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeViewSearch.Name = "TreeViewSearch"
        Me.TreeViewSearch.Size = New System.Drawing.Size(217, 404)
        Me.TreeViewSearch.TabIndex = 2
        '
        'TextBoxSearch
        '
        Me.TextBoxSearch.Location = New System.Drawing.Point(6, 439)
        Me.TextBoxSearch.Name = "TextBoxSearch"
        Me.TextBoxSearch.Size = New System.Drawing.Size(151, 21)
        Me.TextBoxSearch.TabIndex = 9
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(162, 438)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(63, 23)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Search"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmIndicatorDialog2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(435, 510)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIndicatorDialog2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Indicator"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GBSimulate.ResumeLayout(False)
        Me.GBSimulate.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.PanelEdit.ResumeLayout(False)
        Me.PanelEdit.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabControl3.ResumeLayout(False)
        Me.TPParameter.ResumeLayout(False)
        Me.TPParameter.PerformLayout()
        Me.TPDisplayType.ResumeLayout(False)
        Me.TPDisplayType.PerformLayout()
        Me.tpOther.ResumeLayout(False)
        Me.tpOther.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.PanelListIndy.ResumeLayout(False)
        Me.PanelListIndy.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
