<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AlertSettingsControl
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
        Me.pnlAction = New System.Windows.Forms.Panel
        Me.gbAction = New System.Windows.Forms.GroupBox
        Me.rdbOutside = New System.Windows.Forms.RadioButton
        Me.rdbInside = New System.Windows.Forms.RadioButton
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.btnAlertPopup = New System.Windows.Forms.Button
        Me.chkPopupNotifier = New System.Windows.Forms.CheckBox
        Me.chkSound = New System.Windows.Forms.CheckBox
        Me.chkPopup = New System.Windows.Forms.CheckBox
        Me.pnlTabRule = New System.Windows.Forms.Panel
        Me.tabRuleSetting = New System.Windows.Forms.TabControl
        Me.tabNormal = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lvConditions = New System.Windows.Forms.ListView
        Me.colSymbol = New System.Windows.Forms.ColumnHeader
        Me.colExpression = New System.Windows.Forms.ColumnHeader
        Me.colMemo = New System.Windows.Forms.ColumnHeader
        Me.colFrequancy = New System.Windows.Forms.ColumnHeader
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblSaveDataSuccess = New System.Windows.Forms.Label
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.cmbFrequancy = New System.Windows.Forms.ComboBox
        Me.lblActive = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.lblSymbol = New System.Windows.Forms.Label
        Me.cmbSymbol = New System.Windows.Forms.ComboBox
        Me.lblAlert = New System.Windows.Forms.Label
        Me.lblUnit = New System.Windows.Forms.Label
        Me.cmbAlert = New System.Windows.Forms.ComboBox
        Me.cmbMemo = New System.Windows.Forms.ComboBox
        Me.lblCondition = New System.Windows.Forms.Label
        Me.txtHiddenValue = New System.Windows.Forms.TextBox
        Me.cmbOperator = New System.Windows.Forms.ComboBox
        Me.chkTfex = New System.Windows.Forms.CheckBox
        Me.lblValue = New System.Windows.Forms.Label
        Me.chkSet = New System.Windows.Forms.CheckBox
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.lblMemo = New System.Windows.Forms.Label
        Me.SmartAlert = New System.Windows.Forms.TabPage
        Me.ButtonApply = New System.Windows.Forms.Button
        Me.GroupBoxScreen = New System.Windows.Forms.GroupBox
        Me.CheckBoxAlert1 = New System.Windows.Forms.CheckBox
        Me.GroupBoxChannel = New System.Windows.Forms.GroupBox
        Me.btnSetting = New System.Windows.Forms.Button
        Me.CheckBoxEmail = New System.Windows.Forms.CheckBox
        Me.pnlAction.SuspendLayout()
        Me.gbAction.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlTabRule.SuspendLayout()
        Me.tabRuleSetting.SuspendLayout()
        Me.tabNormal.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SmartAlert.SuspendLayout()
        Me.GroupBoxScreen.SuspendLayout()
        Me.GroupBoxChannel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAction
        '
        Me.pnlAction.Controls.Add(Me.gbAction)
        Me.pnlAction.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAction.Location = New System.Drawing.Point(0, 0)
        Me.pnlAction.Name = "pnlAction"
        Me.pnlAction.Size = New System.Drawing.Size(790, 60)
        Me.pnlAction.TabIndex = 0
        '
        'gbAction
        '
        Me.gbAction.Controls.Add(Me.rdbOutside)
        Me.gbAction.Controls.Add(Me.rdbInside)
        Me.gbAction.Controls.Add(Me.Panel4)
        Me.gbAction.Controls.Add(Me.chkPopupNotifier)
        Me.gbAction.Controls.Add(Me.chkSound)
        Me.gbAction.Controls.Add(Me.chkPopup)
        Me.gbAction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbAction.Location = New System.Drawing.Point(0, 0)
        Me.gbAction.Name = "gbAction"
        Me.gbAction.Size = New System.Drawing.Size(790, 60)
        Me.gbAction.TabIndex = 0
        Me.gbAction.TabStop = False
        Me.gbAction.Text = "Action"
        '
        'rdbOutside
        '
        Me.rdbOutside.AutoSize = True
        Me.rdbOutside.ForeColor = System.Drawing.Color.Black
        Me.rdbOutside.Location = New System.Drawing.Point(249, 39)
        Me.rdbOutside.Name = "rdbOutside"
        Me.rdbOutside.Size = New System.Drawing.Size(76, 17)
        Me.rdbOutside.TabIndex = 8
        Me.rdbOutside.Tag = "0"
        Me.rdbOutside.Text = "Popup-Out"
        Me.rdbOutside.UseVisualStyleBackColor = True
        '
        'rdbInside
        '
        Me.rdbInside.AutoSize = True
        Me.rdbInside.ForeColor = System.Drawing.Color.Black
        Me.rdbInside.Location = New System.Drawing.Point(177, 39)
        Me.rdbInside.Name = "rdbInside"
        Me.rdbInside.Size = New System.Drawing.Size(68, 17)
        Me.rdbInside.TabIndex = 7
        Me.rdbInside.TabStop = True
        Me.rdbInside.Tag = "1"
        Me.rdbInside.Text = "Popup-In"
        Me.rdbInside.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnAlertPopup)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(670, 16)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(117, 41)
        Me.Panel4.TabIndex = 6
        '
        'btnAlertPopup
        '
        Me.btnAlertPopup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAlertPopup.Image = Global.TorneRel.Windows.Forms.AlertSettings.My.Resources.Resources.list_02
        Me.btnAlertPopup.Location = New System.Drawing.Point(5, 0)
        Me.btnAlertPopup.Name = "btnAlertPopup"
        Me.btnAlertPopup.Size = New System.Drawing.Size(106, 34)
        Me.btnAlertPopup.TabIndex = 4
        Me.btnAlertPopup.Text = "Alert Popup"
        Me.btnAlertPopup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAlertPopup.UseVisualStyleBackColor = True
        '
        'chkPopupNotifier
        '
        Me.chkPopupNotifier.AutoSize = True
        Me.chkPopupNotifier.ForeColor = System.Drawing.Color.Black
        Me.chkPopupNotifier.Location = New System.Drawing.Point(81, 20)
        Me.chkPopupNotifier.Name = "chkPopupNotifier"
        Me.chkPopupNotifier.Size = New System.Drawing.Size(64, 17)
        Me.chkPopupNotifier.TabIndex = 5
        Me.chkPopupNotifier.Text = "Inactive"
        Me.chkPopupNotifier.UseVisualStyleBackColor = True
        '
        'chkSound
        '
        Me.chkSound.AutoSize = True
        Me.chkSound.ForeColor = System.Drawing.Color.Black
        Me.chkSound.Location = New System.Drawing.Point(13, 20)
        Me.chkSound.Name = "chkSound"
        Me.chkSound.Size = New System.Drawing.Size(57, 17)
        Me.chkSound.TabIndex = 1
        Me.chkSound.Text = "Sound"
        Me.chkSound.UseVisualStyleBackColor = True
        '
        'chkPopup
        '
        Me.chkPopup.AutoSize = True
        Me.chkPopup.ForeColor = System.Drawing.Color.Black
        Me.chkPopup.Location = New System.Drawing.Point(155, 20)
        Me.chkPopup.Name = "chkPopup"
        Me.chkPopup.Size = New System.Drawing.Size(57, 17)
        Me.chkPopup.TabIndex = 0
        Me.chkPopup.Text = "Popup"
        Me.chkPopup.UseVisualStyleBackColor = True
        '
        'pnlTabRule
        '
        Me.pnlTabRule.Controls.Add(Me.tabRuleSetting)
        Me.pnlTabRule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTabRule.Location = New System.Drawing.Point(0, 60)
        Me.pnlTabRule.Name = "pnlTabRule"
        Me.pnlTabRule.Size = New System.Drawing.Size(790, 530)
        Me.pnlTabRule.TabIndex = 1
        '
        'tabRuleSetting
        '
        Me.tabRuleSetting.Controls.Add(Me.tabNormal)
        Me.tabRuleSetting.Controls.Add(Me.SmartAlert)
        Me.tabRuleSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabRuleSetting.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.tabRuleSetting.Location = New System.Drawing.Point(0, 0)
        Me.tabRuleSetting.Name = "tabRuleSetting"
        Me.tabRuleSetting.SelectedIndex = 0
        Me.tabRuleSetting.Size = New System.Drawing.Size(790, 530)
        Me.tabRuleSetting.TabIndex = 0
        '
        'tabNormal
        '
        Me.tabNormal.Controls.Add(Me.Panel1)
        Me.tabNormal.Controls.Add(Me.Panel3)
        Me.tabNormal.Location = New System.Drawing.Point(4, 22)
        Me.tabNormal.Name = "tabNormal"
        Me.tabNormal.Padding = New System.Windows.Forms.Padding(3)
        Me.tabNormal.Size = New System.Drawing.Size(782, 504)
        Me.tabNormal.TabIndex = 0
        Me.tabNormal.Text = "Normal"
        Me.tabNormal.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.lvConditions)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 130)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(776, 371)
        Me.Panel1.TabIndex = 7
        '
        'lvConditions
        '
        Me.lvConditions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvConditions.CheckBoxes = True
        Me.lvConditions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSymbol, Me.colExpression, Me.colMemo, Me.colFrequancy})
        Me.lvConditions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvConditions.ForeColor = System.Drawing.Color.Black
        Me.lvConditions.FullRowSelect = True
        Me.lvConditions.GridLines = True
        Me.lvConditions.Location = New System.Drawing.Point(0, 68)
        Me.lvConditions.Name = "lvConditions"
        Me.lvConditions.Size = New System.Drawing.Size(776, 303)
        Me.lvConditions.TabIndex = 3
        Me.lvConditions.UseCompatibleStateImageBehavior = False
        Me.lvConditions.View = System.Windows.Forms.View.Details
        '
        'colSymbol
        '
        Me.colSymbol.Text = "Symbol"
        Me.colSymbol.Width = 170
        '
        'colExpression
        '
        Me.colExpression.Text = "Expression"
        Me.colExpression.Width = 220
        '
        'colMemo
        '
        Me.colMemo.Text = "Memo"
        Me.colMemo.Width = 270
        '
        'colFrequancy
        '
        Me.colFrequancy.Text = "Frequency"
        Me.colFrequancy.Width = 80
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.chkSelectAll)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 40)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(776, 28)
        Me.Panel5.TabIndex = 8
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.chkSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSelectAll.Location = New System.Drawing.Point(5, 4)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(76, 18)
        Me.chkSelectAll.TabIndex = 6
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.lblSaveDataSuccess)
        Me.Panel2.Controls.Add(Me.btnNew)
        Me.Panel2.Controls.Add(Me.btnSave)
        Me.Panel2.Controls.Add(Me.btnRemove)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(776, 40)
        Me.Panel2.TabIndex = 7
        '
        'lblSaveDataSuccess
        '
        Me.lblSaveDataSuccess.AutoSize = True
        Me.lblSaveDataSuccess.BackColor = System.Drawing.Color.DarkGreen
        Me.lblSaveDataSuccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSaveDataSuccess.ForeColor = System.Drawing.Color.White
        Me.lblSaveDataSuccess.Location = New System.Drawing.Point(296, 13)
        Me.lblSaveDataSuccess.Name = "lblSaveDataSuccess"
        Me.lblSaveDataSuccess.Size = New System.Drawing.Size(247, 16)
        Me.lblSaveDataSuccess.TabIndex = 7
        Me.lblSaveDataSuccess.Text = "Add alert condition is successfully."
        '
        'btnNew
        '
        Me.btnNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnNew.Image = Global.TorneRel.Windows.Forms.AlertSettings.My.Resources.Resources.bell_06
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.Location = New System.Drawing.Point(2, 4)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(91, 32)
        Me.btnNew.TabIndex = 6
        Me.btnNew.Text = "Add New"
        Me.btnNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnSave.Image = Global.TorneRel.Windows.Forms.AlertSettings.My.Resources.Resources.bell_04
        Me.btnSave.Location = New System.Drawing.Point(196, 4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(91, 32)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save"
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnRemove.Image = Global.TorneRel.Windows.Forms.AlertSettings.My.Resources.Resources.bell_05
        Me.btnRemove.Location = New System.Drawing.Point(99, 4)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(91, 32)
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lblDescription)
        Me.Panel3.Controls.Add(Me.cmbFrequancy)
        Me.Panel3.Controls.Add(Me.lblActive)
        Me.Panel3.Controls.Add(Me.ComboBox1)
        Me.Panel3.Controls.Add(Me.lblSymbol)
        Me.Panel3.Controls.Add(Me.cmbSymbol)
        Me.Panel3.Controls.Add(Me.lblAlert)
        Me.Panel3.Controls.Add(Me.lblUnit)
        Me.Panel3.Controls.Add(Me.cmbAlert)
        Me.Panel3.Controls.Add(Me.cmbMemo)
        Me.Panel3.Controls.Add(Me.lblCondition)
        Me.Panel3.Controls.Add(Me.txtHiddenValue)
        Me.Panel3.Controls.Add(Me.cmbOperator)
        Me.Panel3.Controls.Add(Me.chkTfex)
        Me.Panel3.Controls.Add(Me.lblValue)
        Me.Panel3.Controls.Add(Me.chkSet)
        Me.Panel3.Controls.Add(Me.txtValue)
        Me.Panel3.Controls.Add(Me.lblMemo)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(776, 127)
        Me.Panel3.TabIndex = 16
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblDescription.ForeColor = System.Drawing.Color.Black
        Me.lblDescription.Location = New System.Drawing.Point(76, 4)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(195, 13)
        Me.lblDescription.TabIndex = 17
        Me.lblDescription.Text = "Add new alert setting condition..."
        '
        'cmbFrequancy
        '
        Me.cmbFrequancy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrequancy.Enabled = False
        Me.cmbFrequancy.FormattingEnabled = True
        Me.cmbFrequancy.Location = New System.Drawing.Point(79, 99)
        Me.cmbFrequancy.Name = "cmbFrequancy"
        Me.cmbFrequancy.Size = New System.Drawing.Size(178, 21)
        Me.cmbFrequancy.TabIndex = 16
        '
        'lblActive
        '
        Me.lblActive.AutoSize = True
        Me.lblActive.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblActive.Location = New System.Drawing.Point(3, 98)
        Me.lblActive.Name = "lblActive"
        Me.lblActive.Size = New System.Drawing.Size(74, 13)
        Me.lblActive.TabIndex = 15
        Me.lblActive.Text = "Frequency :"
        Me.lblActive.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"FOREX", "FRIDX", "IS", "IU", "LE1", "LE2", "MIU", "NH", "PD", "3S"})
        Me.ComboBox1.Location = New System.Drawing.Point(355, 98)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(20, 21)
        Me.ComboBox1.TabIndex = 2
        Me.ComboBox1.Visible = False
        '
        'lblSymbol
        '
        Me.lblSymbol.AutoSize = True
        Me.lblSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSymbol.Location = New System.Drawing.Point(19, 27)
        Me.lblSymbol.Name = "lblSymbol"
        Me.lblSymbol.Size = New System.Drawing.Size(55, 13)
        Me.lblSymbol.TabIndex = 0
        Me.lblSymbol.Text = "Symbol :"
        Me.lblSymbol.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbSymbol
        '
        Me.cmbSymbol.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbSymbol.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbSymbol.FormattingEnabled = True
        Me.cmbSymbol.Location = New System.Drawing.Point(79, 24)
        Me.cmbSymbol.Name = "cmbSymbol"
        Me.cmbSymbol.Size = New System.Drawing.Size(172, 21)
        Me.cmbSymbol.TabIndex = 1
        '
        'lblAlert
        '
        Me.lblAlert.AutoSize = True
        Me.lblAlert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAlert.Location = New System.Drawing.Point(30, 53)
        Me.lblAlert.Name = "lblAlert"
        Me.lblAlert.Size = New System.Drawing.Size(41, 13)
        Me.lblAlert.TabIndex = 2
        Me.lblAlert.Text = "Alert :"
        Me.lblAlert.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblUnit.Location = New System.Drawing.Point(421, 53)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(43, 13)
        Me.lblUnit.TabIndex = 14
        Me.lblUnit.Text = "lblUnit"
        Me.lblUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblUnit.Visible = False
        '
        'cmbAlert
        '
        Me.cmbAlert.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlert.Enabled = False
        Me.cmbAlert.FormattingEnabled = True
        Me.cmbAlert.Location = New System.Drawing.Point(79, 49)
        Me.cmbAlert.Name = "cmbAlert"
        Me.cmbAlert.Size = New System.Drawing.Size(103, 21)
        Me.cmbAlert.TabIndex = 3
        '
        'cmbMemo
        '
        Me.cmbMemo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMemo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbMemo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbMemo.Enabled = False
        Me.cmbMemo.FormattingEnabled = True
        Me.cmbMemo.Location = New System.Drawing.Point(79, 74)
        Me.cmbMemo.Name = "cmbMemo"
        Me.cmbMemo.Size = New System.Drawing.Size(676, 21)
        Me.cmbMemo.TabIndex = 13
        '
        'lblCondition
        '
        Me.lblCondition.AutoSize = True
        Me.lblCondition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblCondition.Location = New System.Drawing.Point(185, 53)
        Me.lblCondition.Name = "lblCondition"
        Me.lblCondition.Size = New System.Drawing.Size(56, 13)
        Me.lblCondition.TabIndex = 4
        Me.lblCondition.Text = "Operator"
        '
        'txtHiddenValue
        '
        Me.txtHiddenValue.Enabled = False
        Me.txtHiddenValue.Location = New System.Drawing.Point(381, 98)
        Me.txtHiddenValue.Name = "txtHiddenValue"
        Me.txtHiddenValue.Size = New System.Drawing.Size(24, 20)
        Me.txtHiddenValue.TabIndex = 12
        Me.txtHiddenValue.Visible = False
        '
        'cmbOperator
        '
        Me.cmbOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperator.Enabled = False
        Me.cmbOperator.FormattingEnabled = True
        Me.cmbOperator.Location = New System.Drawing.Point(244, 49)
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Size = New System.Drawing.Size(45, 21)
        Me.cmbOperator.TabIndex = 5
        '
        'chkTfex
        '
        Me.chkTfex.AutoSize = True
        Me.chkTfex.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkTfex.Location = New System.Drawing.Point(314, 26)
        Me.chkTfex.Name = "chkTfex"
        Me.chkTfex.Size = New System.Drawing.Size(57, 17)
        Me.chkTfex.TabIndex = 11
        Me.chkTfex.Text = "TFEX"
        Me.chkTfex.UseVisualStyleBackColor = True
        Me.chkTfex.Visible = False
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblValue.Location = New System.Drawing.Point(293, 53)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(39, 13)
        Me.lblValue.TabIndex = 6
        Me.lblValue.Text = "Value"
        Me.lblValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkSet
        '
        Me.chkSet.AutoSize = True
        Me.chkSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSet.Location = New System.Drawing.Point(257, 26)
        Me.chkSet.Name = "chkSet"
        Me.chkSet.Size = New System.Drawing.Size(50, 17)
        Me.chkSet.TabIndex = 10
        Me.chkSet.Text = "SET"
        Me.chkSet.UseVisualStyleBackColor = True
        Me.chkSet.Visible = False
        '
        'txtValue
        '
        Me.txtValue.Enabled = False
        Me.txtValue.Location = New System.Drawing.Point(336, 49)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(82, 20)
        Me.txtValue.TabIndex = 7
        '
        'lblMemo
        '
        Me.lblMemo.AutoSize = True
        Me.lblMemo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemo.Location = New System.Drawing.Point(25, 77)
        Me.lblMemo.Name = "lblMemo"
        Me.lblMemo.Size = New System.Drawing.Size(48, 13)
        Me.lblMemo.TabIndex = 8
        Me.lblMemo.Text = "Memo :"
        Me.lblMemo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SmartAlert
        '
        Me.SmartAlert.Controls.Add(Me.ButtonApply)
        Me.SmartAlert.Controls.Add(Me.GroupBoxScreen)
        Me.SmartAlert.Controls.Add(Me.GroupBoxChannel)
        Me.SmartAlert.Location = New System.Drawing.Point(4, 22)
        Me.SmartAlert.Name = "SmartAlert"
        Me.SmartAlert.Padding = New System.Windows.Forms.Padding(3)
        Me.SmartAlert.Size = New System.Drawing.Size(782, 504)
        Me.SmartAlert.TabIndex = 1
        Me.SmartAlert.Text = "Smart Alert"
        Me.SmartAlert.UseVisualStyleBackColor = True
        '
        'ButtonApply
        '
        Me.ButtonApply.Location = New System.Drawing.Point(8, 110)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(75, 26)
        Me.ButtonApply.TabIndex = 2
        Me.ButtonApply.Text = "Apply"
        Me.ButtonApply.UseVisualStyleBackColor = True
        '
        'GroupBoxScreen
        '
        Me.GroupBoxScreen.Controls.Add(Me.CheckBoxAlert1)
        Me.GroupBoxScreen.Location = New System.Drawing.Point(198, 6)
        Me.GroupBoxScreen.Name = "GroupBoxScreen"
        Me.GroupBoxScreen.Size = New System.Drawing.Size(296, 97)
        Me.GroupBoxScreen.TabIndex = 1
        Me.GroupBoxScreen.TabStop = False
        Me.GroupBoxScreen.Text = "Screen"
        '
        'CheckBoxAlert1
        '
        Me.CheckBoxAlert1.AutoSize = True
        Me.CheckBoxAlert1.Checked = True
        Me.CheckBoxAlert1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAlert1.Location = New System.Drawing.Point(18, 31)
        Me.CheckBoxAlert1.Name = "CheckBoxAlert1"
        Me.CheckBoxAlert1.Size = New System.Drawing.Size(258, 17)
        Me.CheckBoxAlert1.TabIndex = 2
        Me.CheckBoxAlert1.Text = "Automatically display detail if there are new alerts."
        Me.CheckBoxAlert1.UseVisualStyleBackColor = True
        '
        'GroupBoxChannel
        '
        Me.GroupBoxChannel.Controls.Add(Me.btnSetting)
        Me.GroupBoxChannel.Controls.Add(Me.CheckBoxEmail)
        Me.GroupBoxChannel.Location = New System.Drawing.Point(9, 6)
        Me.GroupBoxChannel.Name = "GroupBoxChannel"
        Me.GroupBoxChannel.Size = New System.Drawing.Size(183, 97)
        Me.GroupBoxChannel.TabIndex = 0
        Me.GroupBoxChannel.TabStop = False
        Me.GroupBoxChannel.Text = "Channel"
        '
        'btnSetting
        '
        Me.btnSetting.Location = New System.Drawing.Point(71, 27)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(89, 23)
        Me.btnSetting.TabIndex = 2
        Me.btnSetting.Text = "SETTING"
        Me.btnSetting.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSetting.UseVisualStyleBackColor = True
        '
        'CheckBoxEmail
        '
        Me.CheckBoxEmail.AutoSize = True
        Me.CheckBoxEmail.Checked = True
        Me.CheckBoxEmail.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxEmail.Location = New System.Drawing.Point(17, 31)
        Me.CheckBoxEmail.Name = "CheckBoxEmail"
        Me.CheckBoxEmail.Size = New System.Drawing.Size(51, 17)
        Me.CheckBoxEmail.TabIndex = 0
        Me.CheckBoxEmail.Text = "Email"
        Me.CheckBoxEmail.UseVisualStyleBackColor = True
        '
        'AlertSettingsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlTabRule)
        Me.Controls.Add(Me.pnlAction)
        Me.Name = "AlertSettingsControl"
        Me.Size = New System.Drawing.Size(790, 590)
        Me.pnlAction.ResumeLayout(False)
        Me.gbAction.ResumeLayout(False)
        Me.gbAction.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.pnlTabRule.ResumeLayout(False)
        Me.tabRuleSetting.ResumeLayout(False)
        Me.tabNormal.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.SmartAlert.ResumeLayout(False)
        Me.GroupBoxScreen.ResumeLayout(False)
        Me.GroupBoxScreen.PerformLayout()
        Me.GroupBoxChannel.ResumeLayout(False)
        Me.GroupBoxChannel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAction As System.Windows.Forms.Panel
    Friend WithEvents gbAction As System.Windows.Forms.GroupBox
    Friend WithEvents chkSound As System.Windows.Forms.CheckBox
    Friend WithEvents chkPopup As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTabRule As System.Windows.Forms.Panel
    Friend WithEvents lvConditions As System.Windows.Forms.ListView
    Friend WithEvents colSymbol As System.Windows.Forms.ColumnHeader
    Friend WithEvents colExpression As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMemo As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAlertPopup As System.Windows.Forms.Button
    Friend WithEvents tabNormal As System.Windows.Forms.TabPage
    Friend WithEvents lblMemo As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Public WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents lblCondition As System.Windows.Forms.Label
    Public WithEvents cmbAlert As System.Windows.Forms.ComboBox
    Friend WithEvents lblAlert As System.Windows.Forms.Label
    Friend WithEvents cmbSymbol As System.Windows.Forms.ComboBox
    Friend WithEvents lblSymbol As System.Windows.Forms.Label
    Friend WithEvents chkTfex As System.Windows.Forms.CheckBox
    Friend WithEvents chkSet As System.Windows.Forms.CheckBox
    Friend WithEvents txtHiddenValue As System.Windows.Forms.TextBox
    Friend WithEvents cmbMemo As System.Windows.Forms.ComboBox
    Friend WithEvents chkPopupNotifier As System.Windows.Forms.CheckBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblUnit As System.Windows.Forms.Label
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents SmartAlert As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnSetting As System.Windows.Forms.Button
    Public WithEvents CheckBoxEmail As System.Windows.Forms.CheckBox
    Public WithEvents CheckBoxAlert1 As System.Windows.Forms.CheckBox
    Public WithEvents tabRuleSetting As System.Windows.Forms.TabControl
    Public WithEvents GroupBoxScreen As System.Windows.Forms.GroupBox
    Public WithEvents GroupBoxChannel As System.Windows.Forms.GroupBox
    Public WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents lblActive As System.Windows.Forms.Label
    Friend WithEvents colFrequancy As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents rdbOutside As System.Windows.Forms.RadioButton
    Friend WithEvents rdbInside As System.Windows.Forms.RadioButton
    Friend WithEvents cmbFrequancy As System.Windows.Forms.ComboBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblSaveDataSuccess As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel

End Class
