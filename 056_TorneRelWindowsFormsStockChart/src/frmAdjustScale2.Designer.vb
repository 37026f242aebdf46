<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdjustScale2
    Inherits TorneRel.Windows.Forms.StockChart.MasterForm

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
        Me.ListBoxPanel = New System.Windows.Forms.ListBox()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.gbScaleType = New System.Windows.Forms.GroupBox()
        Me.rdPChangeTic = New System.Windows.Forms.RadioButton()
        Me.rdPChange = New System.Windows.Forms.RadioButton()
        Me.rdLog = New System.Windows.Forms.RadioButton()
        Me.rdLinear = New System.Windows.Forms.RadioButton()
        Me.cbAuto = New System.Windows.Forms.CheckBox()
        Me.btnDecInc = New System.Windows.Forms.Button()
        Me.btnIncInc = New System.Windows.Forms.Button()
        Me.btnDecMin = New System.Windows.Forms.Button()
        Me.btnIncMin = New System.Windows.Forms.Button()
        Me.btnDecMax = New System.Windows.Forms.Button()
        Me.btnIncMax = New System.Windows.Forms.Button()
        Me.txtInc = New System.Windows.Forms.TextBox()
        Me.txtMin = New System.Windows.Forms.TextBox()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbTitle = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnIncMajor = New System.Windows.Forms.Button()
        Me.txtIncMajor = New System.Windows.Forms.TextBox()
        Me.btnDecMajor = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.gbScaleType.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'frmResize
        '
        Me.FormResize.Location = New System.Drawing.Point(715, 405)
        '
        'ListBoxPanel
        '
        Me.ListBoxPanel.BackColor = System.Drawing.Color.Silver
        Me.ListBoxPanel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBoxPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListBoxPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxPanel.ForeColor = System.Drawing.Color.Black
        Me.ListBoxPanel.FormattingEnabled = True
        Me.ListBoxPanel.Location = New System.Drawing.Point(0, 0)
        Me.ListBoxPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBoxPanel.Name = "ListBoxPanel"
        Me.ListBoxPanel.Size = New System.Drawing.Size(80, 247)
        Me.ListBoxPanel.TabIndex = 13
        Me.ListBoxPanel.TabStop = False
        '
        'btnDown
        '
        Me.btnDown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDown.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDown.ForeColor = System.Drawing.Color.Black
        Me.btnDown.Location = New System.Drawing.Point(119, 110)
        Me.btnDown.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(60, 22)
        Me.btnDown.TabIndex = 36
        Me.btnDown.TabStop = False
        Me.btnDown.Text = "Down"
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUp.ForeColor = System.Drawing.Color.Black
        Me.btnUp.Location = New System.Drawing.Point(58, 110)
        Me.btnUp.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(60, 22)
        Me.btnUp.TabIndex = 35
        Me.btnUp.TabStop = False
        Me.btnUp.Text = "Up"
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'gbScaleType
        '
        Me.gbScaleType.BackColor = System.Drawing.Color.Silver
        Me.gbScaleType.Controls.Add(Me.rdPChangeTic)
        Me.gbScaleType.Controls.Add(Me.rdPChange)
        Me.gbScaleType.Controls.Add(Me.rdLog)
        Me.gbScaleType.Controls.Add(Me.rdLinear)
        Me.gbScaleType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbScaleType.Location = New System.Drawing.Point(2, 133)
        Me.gbScaleType.Margin = New System.Windows.Forms.Padding(4)
        Me.gbScaleType.Name = "gbScaleType"
        Me.gbScaleType.Padding = New System.Windows.Forms.Padding(4)
        Me.gbScaleType.Size = New System.Drawing.Size(201, 61)
        Me.gbScaleType.TabIndex = 32
        Me.gbScaleType.TabStop = False
        Me.gbScaleType.Text = "Scale Type"
        '
        'rdPChangeTic
        '
        Me.rdPChangeTic.AutoSize = True
        Me.rdPChangeTic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdPChangeTic.ForeColor = System.Drawing.Color.Black
        Me.rdPChangeTic.Location = New System.Drawing.Point(119, 16)
        Me.rdPChangeTic.Margin = New System.Windows.Forms.Padding(4)
        Me.rdPChangeTic.Name = "rdPChangeTic"
        Me.rdPChangeTic.Size = New System.Drawing.Size(79, 17)
        Me.rdPChangeTic.TabIndex = 3
        Me.rdPChangeTic.Text = "%Chg (Tic)"
        Me.rdPChangeTic.UseVisualStyleBackColor = False
        '
        'rdPChange
        '
        Me.rdPChange.AutoSize = True
        Me.rdPChange.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdPChange.ForeColor = System.Drawing.Color.Black
        Me.rdPChange.Location = New System.Drawing.Point(63, 16)
        Me.rdPChange.Margin = New System.Windows.Forms.Padding(4)
        Me.rdPChange.Name = "rdPChange"
        Me.rdPChange.Size = New System.Drawing.Size(55, 17)
        Me.rdPChange.TabIndex = 2
        Me.rdPChange.Text = "%Chg"
        Me.rdPChange.UseVisualStyleBackColor = False
        '
        'rdLog
        '
        Me.rdLog.AutoSize = True
        Me.rdLog.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdLog.ForeColor = System.Drawing.Color.Black
        Me.rdLog.Location = New System.Drawing.Point(6, 33)
        Me.rdLog.Margin = New System.Windows.Forms.Padding(4)
        Me.rdLog.Name = "rdLog"
        Me.rdLog.Size = New System.Drawing.Size(42, 17)
        Me.rdLog.TabIndex = 1
        Me.rdLog.Text = "Log"
        Me.rdLog.UseVisualStyleBackColor = False
        '
        'rdLinear
        '
        Me.rdLinear.AutoSize = True
        Me.rdLinear.Checked = True
        Me.rdLinear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdLinear.ForeColor = System.Drawing.Color.Black
        Me.rdLinear.Location = New System.Drawing.Point(6, 16)
        Me.rdLinear.Margin = New System.Windows.Forms.Padding(4)
        Me.rdLinear.Name = "rdLinear"
        Me.rdLinear.Size = New System.Drawing.Size(54, 17)
        Me.rdLinear.TabIndex = 0
        Me.rdLinear.TabStop = True
        Me.rdLinear.Text = "Linear"
        Me.rdLinear.UseVisualStyleBackColor = False
        '
        'cbAuto
        '
        Me.cbAuto.AutoSize = True
        Me.cbAuto.BackColor = System.Drawing.Color.Transparent
        Me.cbAuto.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.cbAuto.FlatAppearance.CheckedBackColor = System.Drawing.Color.Blue
        Me.cbAuto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbAuto.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbAuto.ForeColor = System.Drawing.Color.Black
        Me.cbAuto.Location = New System.Drawing.Point(8, 115)
        Me.cbAuto.Margin = New System.Windows.Forms.Padding(4)
        Me.cbAuto.Name = "cbAuto"
        Me.cbAuto.Size = New System.Drawing.Size(12, 11)
        Me.cbAuto.TabIndex = 31
        Me.cbAuto.UseVisualStyleBackColor = False
        '
        'btnDecInc
        '
        Me.btnDecInc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDecInc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDecInc.ForeColor = System.Drawing.Color.Blue
        Me.btnDecInc.Location = New System.Drawing.Point(171, 85)
        Me.btnDecInc.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDecInc.Name = "btnDecInc"
        Me.btnDecInc.Size = New System.Drawing.Size(23, 18)
        Me.btnDecInc.TabIndex = 30
        Me.btnDecInc.TabStop = False
        Me.btnDecInc.Text = "-"
        Me.btnDecInc.UseVisualStyleBackColor = True
        '
        'btnIncInc
        '
        Me.btnIncInc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnIncInc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIncInc.ForeColor = System.Drawing.Color.Blue
        Me.btnIncInc.Location = New System.Drawing.Point(149, 85)
        Me.btnIncInc.Margin = New System.Windows.Forms.Padding(4)
        Me.btnIncInc.Name = "btnIncInc"
        Me.btnIncInc.Size = New System.Drawing.Size(21, 18)
        Me.btnIncInc.TabIndex = 29
        Me.btnIncInc.TabStop = False
        Me.btnIncInc.Text = "+"
        Me.btnIncInc.UseVisualStyleBackColor = True
        '
        'btnDecMin
        '
        Me.btnDecMin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDecMin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDecMin.ForeColor = System.Drawing.Color.Blue
        Me.btnDecMin.Location = New System.Drawing.Point(171, 40)
        Me.btnDecMin.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDecMin.Name = "btnDecMin"
        Me.btnDecMin.Size = New System.Drawing.Size(23, 18)
        Me.btnDecMin.TabIndex = 28
        Me.btnDecMin.TabStop = False
        Me.btnDecMin.Text = "-"
        Me.btnDecMin.UseVisualStyleBackColor = True
        '
        'btnIncMin
        '
        Me.btnIncMin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnIncMin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIncMin.ForeColor = System.Drawing.Color.Blue
        Me.btnIncMin.Location = New System.Drawing.Point(149, 40)
        Me.btnIncMin.Margin = New System.Windows.Forms.Padding(4)
        Me.btnIncMin.Name = "btnIncMin"
        Me.btnIncMin.Size = New System.Drawing.Size(21, 18)
        Me.btnIncMin.TabIndex = 27
        Me.btnIncMin.TabStop = False
        Me.btnIncMin.Text = "+"
        Me.btnIncMin.UseVisualStyleBackColor = True
        '
        'btnDecMax
        '
        Me.btnDecMax.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDecMax.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDecMax.ForeColor = System.Drawing.Color.Blue
        Me.btnDecMax.Location = New System.Drawing.Point(171, 18)
        Me.btnDecMax.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDecMax.Name = "btnDecMax"
        Me.btnDecMax.Size = New System.Drawing.Size(23, 18)
        Me.btnDecMax.TabIndex = 26
        Me.btnDecMax.TabStop = False
        Me.btnDecMax.Text = "-"
        Me.btnDecMax.UseVisualStyleBackColor = True
        '
        'btnIncMax
        '
        Me.btnIncMax.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnIncMax.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIncMax.ForeColor = System.Drawing.Color.Blue
        Me.btnIncMax.Location = New System.Drawing.Point(149, 18)
        Me.btnIncMax.Margin = New System.Windows.Forms.Padding(4)
        Me.btnIncMax.Name = "btnIncMax"
        Me.btnIncMax.Size = New System.Drawing.Size(21, 18)
        Me.btnIncMax.TabIndex = 25
        Me.btnIncMax.TabStop = False
        Me.btnIncMax.Text = "+"
        Me.btnIncMax.UseVisualStyleBackColor = True
        '
        'txtInc
        '
        Me.txtInc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInc.Location = New System.Drawing.Point(60, 84)
        Me.txtInc.Margin = New System.Windows.Forms.Padding(4)
        Me.txtInc.Name = "txtInc"
        Me.txtInc.Size = New System.Drawing.Size(85, 21)
        Me.txtInc.TabIndex = 24
        '
        'txtMin
        '
        Me.txtMin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMin.Location = New System.Drawing.Point(60, 40)
        Me.txtMin.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(85, 21)
        Me.txtMin.TabIndex = 23
        '
        'txtMax
        '
        Me.txtMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMax.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMax.Location = New System.Drawing.Point(60, 18)
        Me.txtMax.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(85, 21)
        Me.txtMax.TabIndex = 22
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(4, 87)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Minor Tick"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(4, 44)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Min"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(4, 21)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Max"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(3, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 13)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Y-Axis"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Silver
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.ListBoxPanel)
        Me.Panel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(3, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(289, 251)
        Me.Panel1.TabIndex = 38
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.btnIncMajor)
        Me.Panel2.Controls.Add(Me.txtIncMajor)
        Me.Panel2.Controls.Add(Me.btnDecMajor)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.gbScaleType)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.btnIncMax)
        Me.Panel2.Controls.Add(Me.btnIncInc)
        Me.Panel2.Controls.Add(Me.btnDown)
        Me.Panel2.Controls.Add(Me.btnDecMin)
        Me.Panel2.Controls.Add(Me.txtInc)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.btnUp)
        Me.Panel2.Controls.Add(Me.txtMax)
        Me.Panel2.Controls.Add(Me.btnDecMax)
        Me.Panel2.Controls.Add(Me.btnDecInc)
        Me.Panel2.Controls.Add(Me.cbAuto)
        Me.Panel2.Controls.Add(Me.btnIncMin)
        Me.Panel2.Controls.Add(Me.txtMin)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(80, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(207, 249)
        Me.Panel2.TabIndex = 38
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cbTitle)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(3, 190)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 56)
        Me.GroupBox1.TabIndex = 43
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(19, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(27, 13)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "Title"
        '
        'cbTitle
        '
        Me.cbTitle.AutoSize = True
        Me.cbTitle.BackColor = System.Drawing.Color.Transparent
        Me.cbTitle.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.cbTitle.FlatAppearance.CheckedBackColor = System.Drawing.Color.Blue
        Me.cbTitle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbTitle.ForeColor = System.Drawing.Color.Black
        Me.cbTitle.Location = New System.Drawing.Point(5, 21)
        Me.cbTitle.Margin = New System.Windows.Forms.Padding(4)
        Me.cbTitle.Name = "cbTitle"
        Me.cbTitle.Size = New System.Drawing.Size(12, 11)
        Me.cbTitle.TabIndex = 32
        Me.cbTitle.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(4, 65)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Major Tick"
        '
        'btnIncMajor
        '
        Me.btnIncMajor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnIncMajor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIncMajor.ForeColor = System.Drawing.Color.Blue
        Me.btnIncMajor.Location = New System.Drawing.Point(149, 63)
        Me.btnIncMajor.Margin = New System.Windows.Forms.Padding(4)
        Me.btnIncMajor.Name = "btnIncMajor"
        Me.btnIncMajor.Size = New System.Drawing.Size(21, 18)
        Me.btnIncMajor.TabIndex = 41
        Me.btnIncMajor.TabStop = False
        Me.btnIncMajor.Text = "+"
        Me.btnIncMajor.UseVisualStyleBackColor = True
        '
        'txtIncMajor
        '
        Me.txtIncMajor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIncMajor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIncMajor.Location = New System.Drawing.Point(60, 62)
        Me.txtIncMajor.Margin = New System.Windows.Forms.Padding(4)
        Me.txtIncMajor.Name = "txtIncMajor"
        Me.txtIncMajor.Size = New System.Drawing.Size(85, 21)
        Me.txtIncMajor.TabIndex = 40
        '
        'btnDecMajor
        '
        Me.btnDecMajor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDecMajor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDecMajor.ForeColor = System.Drawing.Color.Blue
        Me.btnDecMajor.Location = New System.Drawing.Point(171, 63)
        Me.btnDecMajor.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDecMajor.Name = "btnDecMajor"
        Me.btnDecMajor.Size = New System.Drawing.Size(23, 18)
        Me.btnDecMajor.TabIndex = 42
        Me.btnDecMajor.TabStop = False
        Me.btnDecMajor.Text = "-"
        Me.btnDecMajor.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(22, 114)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 13)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Auto"
        '
        'frmAdjustScale2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(296, 276)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdjustScale2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Scale"
        Me.gbScaleType.ResumeLayout(False)
        Me.gbScaleType.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListBoxPanel As System.Windows.Forms.ListBox
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents gbScaleType As System.Windows.Forms.GroupBox
    Friend WithEvents rdPChangeTic As System.Windows.Forms.RadioButton
    Friend WithEvents rdPChange As System.Windows.Forms.RadioButton
    Friend WithEvents rdLog As System.Windows.Forms.RadioButton
    Friend WithEvents rdLinear As System.Windows.Forms.RadioButton
    Friend WithEvents cbAuto As System.Windows.Forms.CheckBox
    Friend WithEvents btnDecInc As System.Windows.Forms.Button
    Friend WithEvents btnIncInc As System.Windows.Forms.Button
    Friend WithEvents btnDecMin As System.Windows.Forms.Button
    Friend WithEvents btnIncMin As System.Windows.Forms.Button
    Friend WithEvents btnDecMax As System.Windows.Forms.Button
    Friend WithEvents btnIncMax As System.Windows.Forms.Button
    Friend WithEvents txtInc As System.Windows.Forms.TextBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnIncMajor As System.Windows.Forms.Button
    Friend WithEvents txtIncMajor As System.Windows.Forms.TextBox
    Friend WithEvents btnDecMajor As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbTitle As System.Windows.Forms.CheckBox
End Class
