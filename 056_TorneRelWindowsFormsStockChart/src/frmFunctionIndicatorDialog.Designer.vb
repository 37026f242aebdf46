<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFunctionIndicatorDialog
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
        Me.components = New System.ComponentModel.Container()
        Me.TreeViewIndicator = New System.Windows.Forms.TreeView()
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
        Me.btnAddNew = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelEdit = New System.Windows.Forms.Panel()
        Me.lblParamDetail = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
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
        Me.Panel1.SuspendLayout()
        Me.PanelEdit.SuspendLayout()
        Me.lblParamDetail.SuspendLayout()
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
        Me.TreeViewIndicator.Size = New System.Drawing.Size(211, 440)
        Me.TreeViewIndicator.TabIndex = 0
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
        Me.GroupBox3.Location = New System.Drawing.Point(2, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(220, 218)
        Me.GroupBox3.TabIndex = 65
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Parameters"
        Me.GroupBox3.Visible = False
        '
        'txtParam6
        '
        Me.txtParam6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtParam6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParam6.Location = New System.Drawing.Point(114, 193)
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
        Me.txtParam5.Location = New System.Drawing.Point(114, 163)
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
        Me.txtParam4.Location = New System.Drawing.Point(114, 133)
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
        Me.txtParam3.Location = New System.Drawing.Point(114, 103)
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
        Me.txtParam2.Location = New System.Drawing.Point(114, 73)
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
        Me.txtParam1.Location = New System.Drawing.Point(114, 43)
        Me.txtParam1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtParam1.Name = "txtParam1"
        Me.txtParam1.Size = New System.Drawing.Size(41, 21)
        Me.txtParam1.TabIndex = 10
        Me.txtParam1.Visible = False
        '
        'lblParameter
        '
        Me.lblParameter.AutoSize = True
        Me.lblParameter.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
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
        Me.btnDec6.Location = New System.Drawing.Point(184, 193)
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
        Me.btnInc6.Location = New System.Drawing.Point(157, 193)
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
        Me.btnInc1.Location = New System.Drawing.Point(157, 43)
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
        Me.btnDec5.Location = New System.Drawing.Point(184, 163)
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
        Me.btnDec1.Location = New System.Drawing.Point(184, 43)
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
        Me.btnInc5.Location = New System.Drawing.Point(157, 163)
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
        Me.btnInc2.Location = New System.Drawing.Point(157, 73)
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
        Me.btnDec2.Location = New System.Drawing.Point(184, 73)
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
        Me.btnInc3.Location = New System.Drawing.Point(157, 103)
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
        Me.btnDec3.Location = New System.Drawing.Point(184, 103)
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
        Me.btnInc4.Location = New System.Drawing.Point(157, 133)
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
        Me.btnDec4.Location = New System.Drawing.Point(184, 133)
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
        Me.lblValue.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblValue.ForeColor = System.Drawing.Color.Black
        Me.lblValue.Location = New System.Drawing.Point(115, 18)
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
        Me.lblAdjust.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblAdjust.ForeColor = System.Drawing.Color.Black
        Me.lblAdjust.Location = New System.Drawing.Point(161, 18)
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
        Me.lblMASource.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblMASource.ForeColor = System.Drawing.Color.Black
        Me.lblMASource.Location = New System.Drawing.Point(225, 12)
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
        Me.lblMaType.Location = New System.Drawing.Point(225, 89)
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
        Me.cmbMAType2.Location = New System.Drawing.Point(272, 111)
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
        Me.cmbMAType.Location = New System.Drawing.Point(272, 85)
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
        Me.lblMaType2.Location = New System.Drawing.Point(225, 115)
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
        Me.cmbSource2.Location = New System.Drawing.Point(272, 59)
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
        Me.lblSource.Location = New System.Drawing.Point(225, 38)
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
        Me.lblSource2.Location = New System.Drawing.Point(225, 63)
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
        Me.cmbSource.Location = New System.Drawing.Point(272, 34)
        Me.cmbSource.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbSource.Name = "cmbSource"
        Me.cmbSource.Size = New System.Drawing.Size(85, 21)
        Me.cmbSource.TabIndex = 3
        Me.cmbSource.Visible = False
        '
        'btnAddNew
        '
        Me.btnAddNew.BackColor = System.Drawing.Color.Silver
        Me.btnAddNew.Enabled = False
        Me.btnAddNew.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAddNew.ForeColor = System.Drawing.Color.Black
        Me.btnAddNew.Image = My.Resources.Resources.chart_plus
        Me.btnAddNew.Location = New System.Drawing.Point(27, 478)
        Me.btnAddNew.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddNew.Name = "btnAddNew"
        Me.btnAddNew.Size = New System.Drawing.Size(123, 26)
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
        Me.btnAdd.Image = My.Resources.Resources.chart
        Me.btnAdd.Location = New System.Drawing.Point(155, 478)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(130, 26)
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
        Me.btnRemove.Image = My.Resources.Resources.DeleteHS
        Me.btnRemove.Location = New System.Drawing.Point(290, 478)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(85, 26)
        Me.btnRemove.TabIndex = 7
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemove.UseVisualStyleBackColor = True
        Me.btnRemove.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.PanelEdit)
        Me.Panel1.Controls.Add(Me.PanelListIndy)
        Me.Panel1.Location = New System.Drawing.Point(4, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(611, 511)
        Me.Panel1.TabIndex = 8
        '
        'PanelEdit
        '
        Me.PanelEdit.Controls.Add(Me.lblParamDetail)
        Me.PanelEdit.Controls.Add(Me.btnAddNew)
        Me.PanelEdit.Controls.Add(Me.btnAdd)
        Me.PanelEdit.Controls.Add(Me.btnRemove)
        Me.PanelEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEdit.Location = New System.Drawing.Point(230, 0)
        Me.PanelEdit.Name = "PanelEdit"
        Me.PanelEdit.Size = New System.Drawing.Size(379, 509)
        Me.PanelEdit.TabIndex = 71
        '
        'lblParamDetail
        '
        Me.lblParamDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblParamDetail.Controls.Add(Me.Label1)
        Me.lblParamDetail.Controls.Add(Me.GroupBox3)
        Me.lblParamDetail.Controls.Add(Me.cmbSource)
        Me.lblParamDetail.Controls.Add(Me.cmbMAType2)
        Me.lblParamDetail.Controls.Add(Me.lblSource2)
        Me.lblParamDetail.Controls.Add(Me.lblMaType2)
        Me.lblParamDetail.Controls.Add(Me.lblSource)
        Me.lblParamDetail.Controls.Add(Me.lblMaType)
        Me.lblParamDetail.Controls.Add(Me.cmbSource2)
        Me.lblParamDetail.Controls.Add(Me.cmbMAType)
        Me.lblParamDetail.Controls.Add(Me.lblMASource)
        Me.lblParamDetail.Location = New System.Drawing.Point(1, 2)
        Me.lblParamDetail.Name = "lblParamDetail"
        Me.lblParamDetail.Size = New System.Drawing.Size(375, 466)
        Me.lblParamDetail.TabIndex = 70
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 445)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(12, 13)
        Me.Label1.TabIndex = 71
        Me.Label1.Text = "-"
        '
        'PanelListIndy
        '
        Me.PanelListIndy.Controls.Add(Me.TabControl2)
        Me.PanelListIndy.Controls.Add(Me.TextBoxSearch)
        Me.PanelListIndy.Controls.Add(Me.Button1)
        Me.PanelListIndy.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelListIndy.Location = New System.Drawing.Point(0, 0)
        Me.PanelListIndy.Name = "PanelListIndy"
        Me.PanelListIndy.Size = New System.Drawing.Size(230, 509)
        Me.PanelListIndy.TabIndex = 70
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Location = New System.Drawing.Point(3, 3)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(225, 472)
        Me.TabControl2.TabIndex = 8
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TreeViewIndicator)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(217, 446)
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
        Me.TabPage3.Size = New System.Drawing.Size(217, 446)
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
        Me.TreeViewOverlays.Size = New System.Drawing.Size(211, 440)
        Me.TreeViewOverlays.TabIndex = 1
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TreeViewSearch)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(217, 446)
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
        Me.TreeViewSearch.Size = New System.Drawing.Size(217, 446)
        Me.TreeViewSearch.TabIndex = 2
        '
        'TextBoxSearch
        '
        Me.TextBoxSearch.Location = New System.Drawing.Point(6, 480)
        Me.TextBoxSearch.Name = "TextBoxSearch"
        Me.TextBoxSearch.Size = New System.Drawing.Size(151, 21)
        Me.TextBoxSearch.TabIndex = 9
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(162, 479)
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
        'frmFunctionIndicatorDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(618, 533)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFunctionIndicatorDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Indicator"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.PanelEdit.ResumeLayout(False)
        Me.lblParamDetail.ResumeLayout(False)
        Me.lblParamDetail.PerformLayout()
        Me.PanelListIndy.ResumeLayout(False)
        Me.PanelListIndy.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeViewIndicator As System.Windows.Forms.TreeView
    Friend WithEvents cmbSource As System.Windows.Forms.ComboBox
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents cmbMAType As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaType As System.Windows.Forms.Label
    Friend WithEvents lblParam3 As System.Windows.Forms.Label
    Friend WithEvents lblParam2 As System.Windows.Forms.Label
    Friend WithEvents lblParam4 As System.Windows.Forms.Label
    Friend WithEvents lblParam1 As System.Windows.Forms.Label
    Friend WithEvents btnDec1 As System.Windows.Forms.Button
    Friend WithEvents btnInc1 As System.Windows.Forms.Button
    Friend WithEvents txtParam1 As System.Windows.Forms.TextBox
    Friend WithEvents btnDec4 As System.Windows.Forms.Button
    Friend WithEvents btnInc4 As System.Windows.Forms.Button
    Friend WithEvents txtParam4 As System.Windows.Forms.TextBox
    Friend WithEvents btnDec3 As System.Windows.Forms.Button
    Friend WithEvents btnInc3 As System.Windows.Forms.Button
    Friend WithEvents txtParam3 As System.Windows.Forms.TextBox
    Friend WithEvents btnDec2 As System.Windows.Forms.Button
    Friend WithEvents btnInc2 As System.Windows.Forms.Button
    Friend WithEvents txtParam2 As System.Windows.Forms.TextBox
    Friend WithEvents cmbMAType2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaType2 As System.Windows.Forms.Label
    Friend WithEvents cmbSource2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblSource2 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents lblParameter As System.Windows.Forms.Label
    Friend WithEvents lblAdjust As System.Windows.Forms.Label
    Friend WithEvents lblMASource As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.pnlClient = Panel1
    End Sub
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TreeViewOverlays As System.Windows.Forms.TreeView
    Friend WithEvents TextBoxSearch As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TreeViewSearch As System.Windows.Forms.TreeView
    Friend WithEvents txtParam6 As System.Windows.Forms.TextBox
    Friend WithEvents btnDec6 As System.Windows.Forms.Button
    Friend WithEvents btnInc6 As System.Windows.Forms.Button
    Friend WithEvents lblParam6 As System.Windows.Forms.Label
    Friend WithEvents txtParam5 As System.Windows.Forms.TextBox
    Friend WithEvents btnDec5 As System.Windows.Forms.Button
    Friend WithEvents btnInc5 As System.Windows.Forms.Button
    Friend WithEvents lblParam5 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents btnAddNew As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents PanelListIndy As System.Windows.Forms.Panel
    Friend WithEvents PanelEdit As System.Windows.Forms.Panel
    Friend WithEvents lblParamDetail As System.Windows.Forms.Panel
    Friend WithEvents Label1 As Label
End Class
