Partial Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConditionSetting))
        Me.gbDefault = New System.Windows.Forms.GroupBox()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.lblDefaultCriteria = New System.Windows.Forms.Label()
        Me.cmbDefaultCriteria = New System.Windows.Forms.ComboBox()
        Me.cmbSector = New System.Windows.Forms.ComboBox()
        Me.cmbSymbolType = New System.Windows.Forms.ComboBox()
        Me.lblSelectStockIndicator = New System.Windows.Forms.Label()
        Me.cmbIndustry = New System.Windows.Forms.ComboBox()
        Me.cmbPeriod = New System.Windows.Forms.ComboBox()
        Me.lblPeriod = New System.Windows.Forms.Label()
        Me.cmbValueTech = New System.Windows.Forms.ComboBox()
        Me.cmbOperatorTech = New System.Windows.Forms.ComboBox()
        Me.lblOperator01 = New System.Windows.Forms.Label()
        Me.cmbIndicatorTech = New System.Windows.Forms.ComboBox()
        Me.lblField01 = New System.Windows.Forms.Label()
        Me.cmbPeriod2 = New System.Windows.Forms.ComboBox()
        Me.lblPeriod2 = New System.Windows.Forms.Label()
        Me.txtFields1 = New System.Windows.Forms.TextBox()
        Me.cmbOperatorVal = New System.Windows.Forms.ComboBox()
        Me.lblOperator03 = New System.Windows.Forms.Label()
        Me.cmbIndicatorVal = New System.Windows.Forms.ComboBox()
        Me.lblField03 = New System.Windows.Forms.Label()
        Me.txtFields2 = New System.Windows.Forms.TextBox()
        Me.cmbValueVal = New System.Windows.Forms.ComboBox()
        Me.txtValue2 = New System.Windows.Forms.TextBox()
        Me.txtValue1 = New System.Windows.Forms.TextBox()
        Me.cmbOperatorFund = New System.Windows.Forms.ComboBox()
        Me.lblOperator02 = New System.Windows.Forms.Label()
        Me.cmbIndicatorFund = New System.Windows.Forms.ComboBox()
        Me.lblField02 = New System.Windows.Forms.Label()
        Me.dgvConditions = New System.Windows.Forms.DataGridView()
        Me.Active = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Condition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Edit = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Delete = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.gbInformations = New System.Windows.Forms.GroupBox()
        Me.pnlDisplay = New System.Windows.Forms.Panel()
        Me.lblInitializing = New System.Windows.Forms.Label()
        Me.txtInformations = New System.Windows.Forms.TextBox()
        Me.pnlSeeMore = New System.Windows.Forms.Panel()
        Me.lblSeeMore = New System.Windows.Forms.Label()
        Me.cmbComparison = New System.Windows.Forms.ComboBox()
        Me.lblGroeth = New System.Windows.Forms.Label()
        Me.cmbIndicatorPricePattern = New System.Windows.Forms.ComboBox()
        Me.lblPattern = New System.Windows.Forms.Label()
        Me.tcConditions = New System.Windows.Forms.TabControl()
        Me.tpIndicator = New System.Windows.Forms.TabPage()
        Me.lblROPOnly = New System.Windows.Forms.Label()
        Me.lblRopPeriods = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rdbValue1 = New System.Windows.Forms.RadioButton()
        Me.rdbIndicator1 = New System.Windows.Forms.RadioButton()
        Me.cmbIndicatorTechnicalPeriods2 = New System.Windows.Forms.ComboBox()
        Me.txtValueIndicator = New System.Windows.Forms.TextBox()
        Me.cmbIndicatorTechnicalPeriods1 = New System.Windows.Forms.ComboBox()
        Me.tpFundamental = New System.Windows.Forms.TabPage()
        Me.cmbFundamentalValue = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdbFieldsFund = New System.Windows.Forms.RadioButton()
        Me.cmbFieldsFundamentalCompareValue = New System.Windows.Forms.ComboBox()
        Me.rdbValueFund = New System.Windows.Forms.RadioButton()
        Me.tpValuation = New System.Windows.Forms.TabPage()
        Me.cmbValuationValue = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdbIndicator2 = New System.Windows.Forms.RadioButton()
        Me.rdbValue2 = New System.Windows.Forms.RadioButton()
        Me.cmbIndicatorDisplayPeriods3 = New System.Windows.Forms.ComboBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmbPatternValue = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cmbAnalysisValue = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnFavorites = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnScanValue = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtEnabled = New System.Windows.Forms.TextBox()
        Me.txtDisabled = New System.Windows.Forms.TextBox()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblAddConditionSuccess = New System.Windows.Forms.Label()
        Me.ToolTipContinue = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblNotFoundCondition = New System.Windows.Forms.Label()
        Me.lblEditConditionSuccess = New System.Windows.Forms.Label()
        Me.lblEditConditionInfo = New System.Windows.Forms.Label()
        Me.ToolTipEditInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCancelEdit = New System.Windows.Forms.Button()
        Me.btnSaveEdit = New System.Windows.Forms.Button()
        Me.btnAddCondition = New System.Windows.Forms.Button()
        Me.pbHelpOnline = New System.Windows.Forms.PictureBox()
        Me.gbDefault.SuspendLayout()
        CType(Me.dgvConditions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbInformations.SuspendLayout()
        Me.pnlDisplay.SuspendLayout()
        Me.pnlSeeMore.SuspendLayout()
        Me.tcConditions.SuspendLayout()
        Me.tpIndicator.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tpFundamental.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tpValuation.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pbHelpOnline, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbDefault
        '
        Me.gbDefault.Controls.Add(Me.btnRemove)
        Me.gbDefault.Controls.Add(Me.btnAdd)
        Me.gbDefault.Controls.Add(Me.lblDefaultCriteria)
        Me.gbDefault.Controls.Add(Me.cmbDefaultCriteria)
        Me.gbDefault.Location = New System.Drawing.Point(12, 6)
        Me.gbDefault.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbDefault.Name = "gbDefault"
        Me.gbDefault.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbDefault.Size = New System.Drawing.Size(525, 53)
        Me.gbDefault.TabIndex = 8
        Me.gbDefault.TabStop = False
        Me.gbDefault.Text = "Favorite Criteria"
        '
        'btnRemove
        '
        Me.btnRemove.Image = My.Resources.Resources.DeleteHS
        Me.btnRemove.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnRemove.Location = New System.Drawing.Point(425, 16)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(96, 31)
        Me.btnRemove.TabIndex = 20
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAdd.Image = My.Resources.Resources.Add_a_Selection_Rule
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAdd.Location = New System.Drawing.Point(351, 16)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(73, 31)
        Me.btnAdd.TabIndex = 18
        Me.btnAdd.Text = "Add"
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'lblDefaultCriteria
        '
        Me.lblDefaultCriteria.AutoSize = True
        Me.lblDefaultCriteria.Location = New System.Drawing.Point(1, 23)
        Me.lblDefaultCriteria.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDefaultCriteria.Name = "lblDefaultCriteria"
        Me.lblDefaultCriteria.Size = New System.Drawing.Size(55, 17)
        Me.lblDefaultCriteria.TabIndex = 6
        Me.lblDefaultCriteria.Text = "Select :"
        Me.lblDefaultCriteria.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbDefaultCriteria
        '
        Me.cmbDefaultCriteria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDefaultCriteria.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbDefaultCriteria.FormattingEnabled = True
        Me.cmbDefaultCriteria.Location = New System.Drawing.Point(60, 18)
        Me.cmbDefaultCriteria.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbDefaultCriteria.Name = "cmbDefaultCriteria"
        Me.cmbDefaultCriteria.Size = New System.Drawing.Size(287, 25)
        Me.cmbDefaultCriteria.TabIndex = 7
        '
        'cmbSector
        '
        Me.cmbSector.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSector.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbSector.FormattingEnabled = True
        Me.cmbSector.Location = New System.Drawing.Point(280, 18)
        Me.cmbSector.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbSector.Name = "cmbSector"
        Me.cmbSector.Size = New System.Drawing.Size(132, 25)
        Me.cmbSector.Sorted = True
        Me.cmbSector.TabIndex = 7
        '
        'cmbSymbolType
        '
        Me.cmbSymbolType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSymbolType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSymbolType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbSymbolType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbSymbolType.FormattingEnabled = True
        Me.cmbSymbolType.Location = New System.Drawing.Point(60, 18)
        Me.cmbSymbolType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbSymbolType.Name = "cmbSymbolType"
        Me.cmbSymbolType.Size = New System.Drawing.Size(215, 25)
        Me.cmbSymbolType.TabIndex = 6
        '
        'lblSelectStockIndicator
        '
        Me.lblSelectStockIndicator.AutoSize = True
        Me.lblSelectStockIndicator.Location = New System.Drawing.Point(1, 23)
        Me.lblSelectStockIndicator.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSelectStockIndicator.Name = "lblSelectStockIndicator"
        Me.lblSelectStockIndicator.Size = New System.Drawing.Size(55, 17)
        Me.lblSelectStockIndicator.TabIndex = 5
        Me.lblSelectStockIndicator.Text = "Select :"
        Me.lblSelectStockIndicator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbIndustry
        '
        Me.cmbIndustry.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIndustry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndustry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbIndustry.FormattingEnabled = True
        Me.cmbIndustry.Location = New System.Drawing.Point(280, 18)
        Me.cmbIndustry.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbIndustry.Name = "cmbIndustry"
        Me.cmbIndustry.Size = New System.Drawing.Size(132, 25)
        Me.cmbIndustry.Sorted = True
        Me.cmbIndustry.TabIndex = 9
        '
        'cmbPeriod
        '
        Me.cmbPeriod.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriod.FormattingEnabled = True
        Me.cmbPeriod.Location = New System.Drawing.Point(145, 158)
        Me.cmbPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbPeriod.Name = "cmbPeriod"
        Me.cmbPeriod.Size = New System.Drawing.Size(191, 24)
        Me.cmbPeriod.TabIndex = 17
        '
        'lblPeriod
        '
        Me.lblPeriod.AutoSize = True
        Me.lblPeriod.Location = New System.Drawing.Point(57, 162)
        Me.lblPeriod.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(57, 17)
        Me.lblPeriod.TabIndex = 16
        Me.lblPeriod.Text = "Period :"
        Me.lblPeriod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbValueTech
        '
        Me.cmbValueTech.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbValueTech.BackColor = System.Drawing.SystemColors.Window
        Me.cmbValueTech.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValueTech.FormattingEnabled = True
        Me.cmbValueTech.Location = New System.Drawing.Point(139, 15)
        Me.cmbValueTech.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbValueTech.MaxLength = 10
        Me.cmbValueTech.Name = "cmbValueTech"
        Me.cmbValueTech.Size = New System.Drawing.Size(463, 24)
        Me.cmbValueTech.TabIndex = 15
        '
        'cmbOperatorTech
        '
        Me.cmbOperatorTech.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbOperatorTech.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperatorTech.FormattingEnabled = True
        Me.cmbOperatorTech.Items.AddRange(New Object() {">", "<", "="})
        Me.cmbOperatorTech.Location = New System.Drawing.Point(159, 44)
        Me.cmbOperatorTech.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbOperatorTech.Name = "cmbOperatorTech"
        Me.cmbOperatorTech.Size = New System.Drawing.Size(191, 24)
        Me.cmbOperatorTech.TabIndex = 14
        '
        'lblOperator01
        '
        Me.lblOperator01.AutoSize = True
        Me.lblOperator01.Location = New System.Drawing.Point(41, 48)
        Me.lblOperator01.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOperator01.Name = "lblOperator01"
        Me.lblOperator01.Size = New System.Drawing.Size(73, 17)
        Me.lblOperator01.TabIndex = 12
        Me.lblOperator01.Text = "Operator :"
        Me.lblOperator01.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbIndicatorTech
        '
        Me.cmbIndicatorTech.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbIndicatorTech.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicatorTech.FormattingEnabled = True
        Me.cmbIndicatorTech.Location = New System.Drawing.Point(145, 10)
        Me.cmbIndicatorTech.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbIndicatorTech.Name = "cmbIndicatorTech"
        Me.cmbIndicatorTech.Size = New System.Drawing.Size(463, 24)
        Me.cmbIndicatorTech.TabIndex = 10
        Me.cmbIndicatorTech.Tag = "0"
        '
        'lblField01
        '
        Me.lblField01.AutoSize = True
        Me.lblField01.Location = New System.Drawing.Point(41, 14)
        Me.lblField01.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblField01.Name = "lblField01"
        Me.lblField01.Size = New System.Drawing.Size(70, 17)
        Me.lblField01.TabIndex = 11
        Me.lblField01.Text = "Indicator :"
        Me.lblField01.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbPeriod2
        '
        Me.cmbPeriod2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbPeriod2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriod2.FormattingEnabled = True
        Me.cmbPeriod2.Location = New System.Drawing.Point(145, 158)
        Me.cmbPeriod2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbPeriod2.Name = "cmbPeriod2"
        Me.cmbPeriod2.Size = New System.Drawing.Size(191, 24)
        Me.cmbPeriod2.TabIndex = 27
        '
        'lblPeriod2
        '
        Me.lblPeriod2.AutoSize = True
        Me.lblPeriod2.Location = New System.Drawing.Point(57, 162)
        Me.lblPeriod2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPeriod2.Name = "lblPeriod2"
        Me.lblPeriod2.Size = New System.Drawing.Size(57, 17)
        Me.lblPeriod2.TabIndex = 26
        Me.lblPeriod2.Text = "Period :"
        Me.lblPeriod2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFields1
        '
        Me.txtFields1.BackColor = System.Drawing.SystemColors.Window
        Me.txtFields1.Location = New System.Drawing.Point(139, 50)
        Me.txtFields1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtFields1.MaxLength = 30
        Me.txtFields1.Name = "txtFields1"
        Me.txtFields1.Size = New System.Drawing.Size(225, 22)
        Me.txtFields1.TabIndex = 23
        '
        'cmbOperatorVal
        '
        Me.cmbOperatorVal.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbOperatorVal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperatorVal.FormattingEnabled = True
        Me.cmbOperatorVal.Items.AddRange(New Object() {">", "<", "=", "Between", "Not Between"})
        Me.cmbOperatorVal.Location = New System.Drawing.Point(159, 44)
        Me.cmbOperatorVal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbOperatorVal.Name = "cmbOperatorVal"
        Me.cmbOperatorVal.Size = New System.Drawing.Size(191, 24)
        Me.cmbOperatorVal.TabIndex = 21
        '
        'lblOperator03
        '
        Me.lblOperator03.AutoSize = True
        Me.lblOperator03.Location = New System.Drawing.Point(41, 48)
        Me.lblOperator03.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOperator03.Name = "lblOperator03"
        Me.lblOperator03.Size = New System.Drawing.Size(73, 17)
        Me.lblOperator03.TabIndex = 19
        Me.lblOperator03.Text = "Operator :"
        Me.lblOperator03.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbIndicatorVal
        '
        Me.cmbIndicatorVal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbIndicatorVal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicatorVal.FormattingEnabled = True
        Me.cmbIndicatorVal.Location = New System.Drawing.Point(145, 10)
        Me.cmbIndicatorVal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbIndicatorVal.Name = "cmbIndicatorVal"
        Me.cmbIndicatorVal.Size = New System.Drawing.Size(321, 24)
        Me.cmbIndicatorVal.TabIndex = 17
        Me.cmbIndicatorVal.Tag = "2"
        '
        'lblField03
        '
        Me.lblField03.AutoSize = True
        Me.lblField03.Location = New System.Drawing.Point(37, 14)
        Me.lblField03.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblField03.Name = "lblField03"
        Me.lblField03.Size = New System.Drawing.Size(75, 17)
        Me.lblField03.TabIndex = 18
        Me.lblField03.Text = "Valuation :"
        Me.lblField03.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFields2
        '
        Me.txtFields2.BackColor = System.Drawing.SystemColors.Window
        Me.txtFields2.Location = New System.Drawing.Point(376, 50)
        Me.txtFields2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtFields2.MaxLength = 30
        Me.txtFields2.Name = "txtFields2"
        Me.txtFields2.Size = New System.Drawing.Size(225, 22)
        Me.txtFields2.TabIndex = 24
        '
        'cmbValueVal
        '
        Me.cmbValueVal.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbValueVal.BackColor = System.Drawing.SystemColors.Window
        Me.cmbValueVal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValueVal.FormattingEnabled = True
        Me.cmbValueVal.Location = New System.Drawing.Point(140, 15)
        Me.cmbValueVal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbValueVal.MaxLength = 10
        Me.cmbValueVal.Name = "cmbValueVal"
        Me.cmbValueVal.Size = New System.Drawing.Size(321, 24)
        Me.cmbValueVal.Sorted = True
        Me.cmbValueVal.TabIndex = 22
        '
        'txtValue2
        '
        Me.txtValue2.BackColor = System.Drawing.SystemColors.Window
        Me.txtValue2.Location = New System.Drawing.Point(376, 50)
        Me.txtValue2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtValue2.MaxLength = 30
        Me.txtValue2.Name = "txtValue2"
        Me.txtValue2.Size = New System.Drawing.Size(225, 22)
        Me.txtValue2.TabIndex = 18
        '
        'txtValue1
        '
        Me.txtValue1.BackColor = System.Drawing.SystemColors.Window
        Me.txtValue1.Location = New System.Drawing.Point(139, 50)
        Me.txtValue1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtValue1.MaxLength = 30
        Me.txtValue1.Name = "txtValue1"
        Me.txtValue1.Size = New System.Drawing.Size(225, 22)
        Me.txtValue1.TabIndex = 17
        '
        'cmbOperatorFund
        '
        Me.cmbOperatorFund.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbOperatorFund.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperatorFund.FormattingEnabled = True
        Me.cmbOperatorFund.Items.AddRange(New Object() {">", "<", "=", "<>", ">=", "<=", "Between", "Not Between"})
        Me.cmbOperatorFund.Location = New System.Drawing.Point(159, 44)
        Me.cmbOperatorFund.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbOperatorFund.Name = "cmbOperatorFund"
        Me.cmbOperatorFund.Size = New System.Drawing.Size(191, 24)
        Me.cmbOperatorFund.TabIndex = 15
        '
        'lblOperator02
        '
        Me.lblOperator02.AutoSize = True
        Me.lblOperator02.Location = New System.Drawing.Point(41, 48)
        Me.lblOperator02.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOperator02.Name = "lblOperator02"
        Me.lblOperator02.Size = New System.Drawing.Size(73, 17)
        Me.lblOperator02.TabIndex = 14
        Me.lblOperator02.Text = "Operator :"
        Me.lblOperator02.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbIndicatorFund
        '
        Me.cmbIndicatorFund.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbIndicatorFund.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicatorFund.FormattingEnabled = True
        Me.cmbIndicatorFund.Location = New System.Drawing.Point(145, 10)
        Me.cmbIndicatorFund.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbIndicatorFund.Name = "cmbIndicatorFund"
        Me.cmbIndicatorFund.Size = New System.Drawing.Size(321, 24)
        Me.cmbIndicatorFund.TabIndex = 13
        Me.cmbIndicatorFund.Tag = "1"
        '
        'lblField02
        '
        Me.lblField02.AutoSize = True
        Me.lblField02.Location = New System.Drawing.Point(15, 14)
        Me.lblField02.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblField02.Name = "lblField02"
        Me.lblField02.Size = New System.Drawing.Size(98, 17)
        Me.lblField02.TabIndex = 12
        Me.lblField02.Text = "Fundamental :"
        Me.lblField02.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvConditions
        '
        Me.dgvConditions.AllowUserToAddRows = False
        Me.dgvConditions.AllowUserToDeleteRows = False
        Me.dgvConditions.AllowUserToResizeColumns = False
        Me.dgvConditions.AllowUserToResizeRows = False
        Me.dgvConditions.BackgroundColor = System.Drawing.Color.White
        Me.dgvConditions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvConditions.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvConditions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvConditions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Active, Me.Condition, Me.Edit, Me.Delete})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvConditions.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvConditions.Location = New System.Drawing.Point(12, 380)
        Me.dgvConditions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dgvConditions.MultiSelect = False
        Me.dgvConditions.Name = "dgvConditions"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvConditions.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvConditions.RowHeadersVisible = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgvConditions.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvConditions.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvConditions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvConditions.ShowCellErrors = False
        Me.dgvConditions.ShowEditingIcon = False
        Me.dgvConditions.ShowRowErrors = False
        Me.dgvConditions.Size = New System.Drawing.Size(813, 210)
        Me.dgvConditions.TabIndex = 19
        '
        'Active
        '
        Me.Active.HeaderText = "Active"
        Me.Active.Name = "Active"
        Me.Active.ReadOnly = True
        Me.Active.Width = 60
        '
        'Condition
        '
        Me.Condition.HeaderText = "Condition"
        Me.Condition.Name = "Condition"
        Me.Condition.ReadOnly = True
        Me.Condition.Width = 464
        '
        'Edit
        '
        Me.Edit.HeaderText = "Edit"
        Me.Edit.Name = "Edit"
        Me.Edit.Width = 30
        '
        'Delete
        '
        Me.Delete.HeaderText = "Delete"
        Me.Delete.Name = "Delete"
        Me.Delete.ReadOnly = True
        Me.Delete.Width = 36
        '
        'gbInformations
        '
        Me.gbInformations.Controls.Add(Me.pnlDisplay)
        Me.gbInformations.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.gbInformations.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbInformations.Location = New System.Drawing.Point(543, 6)
        Me.gbInformations.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbInformations.Name = "gbInformations"
        Me.gbInformations.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbInformations.Size = New System.Drawing.Size(288, 113)
        Me.gbInformations.TabIndex = 21
        Me.gbInformations.TabStop = False
        Me.gbInformations.Text = "  Informations"
        '
        'pnlDisplay
        '
        Me.pnlDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDisplay.Controls.Add(Me.lblInitializing)
        Me.pnlDisplay.Controls.Add(Me.txtInformations)
        Me.pnlDisplay.Controls.Add(Me.pnlSeeMore)
        Me.pnlDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDisplay.Location = New System.Drawing.Point(4, 20)
        Me.pnlDisplay.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlDisplay.Name = "pnlDisplay"
        Me.pnlDisplay.Size = New System.Drawing.Size(280, 89)
        Me.pnlDisplay.TabIndex = 3
        '
        'lblInitializing
        '
        Me.lblInitializing.AutoSize = True
        Me.lblInitializing.BackColor = System.Drawing.Color.Gainsboro
        Me.lblInitializing.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInitializing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblInitializing.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblInitializing.Location = New System.Drawing.Point(119, 34)
        Me.lblInitializing.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInitializing.Name = "lblInitializing"
        Me.lblInitializing.Size = New System.Drawing.Size(83, 19)
        Me.lblInitializing.TabIndex = 1
        Me.lblInitializing.Text = "Initializing..."
        '
        'txtInformations
        '
        Me.txtInformations.BackColor = System.Drawing.Color.White
        Me.txtInformations.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInformations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtInformations.ForeColor = System.Drawing.Color.Navy
        Me.txtInformations.Location = New System.Drawing.Point(0, 0)
        Me.txtInformations.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtInformations.Multiline = True
        Me.txtInformations.Name = "txtInformations"
        Me.txtInformations.ReadOnly = True
        Me.txtInformations.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInformations.Size = New System.Drawing.Size(278, 69)
        Me.txtInformations.TabIndex = 0
        Me.txtInformations.Text = " n/a"
        '
        'pnlSeeMore
        '
        Me.pnlSeeMore.BackColor = System.Drawing.Color.White
        Me.pnlSeeMore.Controls.Add(Me.lblSeeMore)
        Me.pnlSeeMore.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSeeMore.Location = New System.Drawing.Point(0, 69)
        Me.pnlSeeMore.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlSeeMore.Name = "pnlSeeMore"
        Me.pnlSeeMore.Size = New System.Drawing.Size(278, 18)
        Me.pnlSeeMore.TabIndex = 3
        Me.pnlSeeMore.Visible = False
        '
        'lblSeeMore
        '
        Me.lblSeeMore.AutoSize = True
        Me.lblSeeMore.BackColor = System.Drawing.Color.White
        Me.lblSeeMore.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSeeMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSeeMore.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSeeMore.Location = New System.Drawing.Point(192, 0)
        Me.lblSeeMore.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSeeMore.Name = "lblSeeMore"
        Me.lblSeeMore.Size = New System.Drawing.Size(69, 17)
        Me.lblSeeMore.TabIndex = 2
        Me.lblSeeMore.Text = "See more"
        Me.lblSeeMore.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbComparison
        '
        Me.cmbComparison.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbComparison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComparison.FormattingEnabled = True
        Me.cmbComparison.Location = New System.Drawing.Point(145, 10)
        Me.cmbComparison.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbComparison.Name = "cmbComparison"
        Me.cmbComparison.Size = New System.Drawing.Size(321, 24)
        Me.cmbComparison.TabIndex = 10
        Me.cmbComparison.Tag = "0"
        '
        'lblGroeth
        '
        Me.lblGroeth.AutoSize = True
        Me.lblGroeth.Location = New System.Drawing.Point(37, 14)
        Me.lblGroeth.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGroeth.Name = "lblGroeth"
        Me.lblGroeth.Size = New System.Drawing.Size(75, 17)
        Me.lblGroeth.TabIndex = 11
        Me.lblGroeth.Text = "Condition :"
        Me.lblGroeth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbIndicatorPricePattern
        '
        Me.cmbIndicatorPricePattern.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbIndicatorPricePattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicatorPricePattern.FormattingEnabled = True
        Me.cmbIndicatorPricePattern.Location = New System.Drawing.Point(145, 10)
        Me.cmbIndicatorPricePattern.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbIndicatorPricePattern.Name = "cmbIndicatorPricePattern"
        Me.cmbIndicatorPricePattern.Size = New System.Drawing.Size(321, 24)
        Me.cmbIndicatorPricePattern.TabIndex = 10
        Me.cmbIndicatorPricePattern.Tag = "0"
        '
        'lblPattern
        '
        Me.lblPattern.AutoSize = True
        Me.lblPattern.Location = New System.Drawing.Point(51, 14)
        Me.lblPattern.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPattern.Name = "lblPattern"
        Me.lblPattern.Size = New System.Drawing.Size(62, 17)
        Me.lblPattern.TabIndex = 11
        Me.lblPattern.Text = "Pattern :"
        Me.lblPattern.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tcConditions
        '
        Me.tcConditions.Controls.Add(Me.tpIndicator)
        Me.tcConditions.Controls.Add(Me.tpFundamental)
        Me.tcConditions.Controls.Add(Me.tpValuation)
        Me.tcConditions.Controls.Add(Me.TabPage1)
        Me.tcConditions.Controls.Add(Me.TabPage2)
        Me.tcConditions.Location = New System.Drawing.Point(12, 126)
        Me.tcConditions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tcConditions.Name = "tcConditions"
        Me.tcConditions.SelectedIndex = 0
        Me.tcConditions.Size = New System.Drawing.Size(819, 222)
        Me.tcConditions.TabIndex = 25
        '
        'tpIndicator
        '
        Me.tpIndicator.BackColor = System.Drawing.SystemColors.Control
        Me.tpIndicator.Controls.Add(Me.lblROPOnly)
        Me.tpIndicator.Controls.Add(Me.lblRopPeriods)
        Me.tpIndicator.Controls.Add(Me.GroupBox3)
        Me.tpIndicator.Controls.Add(Me.cmbIndicatorTechnicalPeriods1)
        Me.tpIndicator.Controls.Add(Me.cmbPeriod)
        Me.tpIndicator.Controls.Add(Me.lblField01)
        Me.tpIndicator.Controls.Add(Me.lblPeriod)
        Me.tpIndicator.Controls.Add(Me.cmbIndicatorTech)
        Me.tpIndicator.Controls.Add(Me.lblOperator01)
        Me.tpIndicator.Controls.Add(Me.cmbOperatorTech)
        Me.tpIndicator.Location = New System.Drawing.Point(4, 25)
        Me.tpIndicator.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tpIndicator.Name = "tpIndicator"
        Me.tpIndicator.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tpIndicator.Size = New System.Drawing.Size(811, 193)
        Me.tpIndicator.TabIndex = 0
        Me.tpIndicator.Text = "Indicator"
        '
        'lblROPOnly
        '
        Me.lblROPOnly.AutoSize = True
        Me.lblROPOnly.ForeColor = System.Drawing.Color.Blue
        Me.lblROPOnly.Location = New System.Drawing.Point(391, 162)
        Me.lblROPOnly.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblROPOnly.Name = "lblROPOnly"
        Me.lblROPOnly.Size = New System.Drawing.Size(237, 17)
        Me.lblROPOnly.TabIndex = 30
        Me.lblROPOnly.Text = "* ROP Use With 'ALL SECTOR' Only"
        '
        'lblRopPeriods
        '
        Me.lblRopPeriods.AutoSize = True
        Me.lblRopPeriods.Location = New System.Drawing.Point(349, 162)
        Me.lblRopPeriods.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRopPeriods.Name = "lblRopPeriods"
        Me.lblRopPeriods.Size = New System.Drawing.Size(33, 17)
        Me.lblRopPeriods.TabIndex = 29
        Me.lblRopPeriods.Text = "Day"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rdbValue1)
        Me.GroupBox3.Controls.Add(Me.cmbValueTech)
        Me.GroupBox3.Controls.Add(Me.rdbIndicator1)
        Me.GroupBox3.Controls.Add(Me.cmbIndicatorTechnicalPeriods2)
        Me.GroupBox3.Controls.Add(Me.txtValueIndicator)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 70)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(799, 81)
        Me.GroupBox3.TabIndex = 28
        Me.GroupBox3.TabStop = False
        '
        'rdbValue1
        '
        Me.rdbValue1.AutoSize = True
        Me.rdbValue1.Location = New System.Drawing.Point(39, 52)
        Me.rdbValue1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdbValue1.Name = "rdbValue1"
        Me.rdbValue1.Size = New System.Drawing.Size(73, 21)
        Me.rdbValue1.TabIndex = 24
        Me.rdbValue1.TabStop = True
        Me.rdbValue1.Text = "Value :"
        Me.rdbValue1.UseVisualStyleBackColor = True
        '
        'rdbIndicator1
        '
        Me.rdbIndicator1.AutoSize = True
        Me.rdbIndicator1.Location = New System.Drawing.Point(39, 16)
        Me.rdbIndicator1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdbIndicator1.Name = "rdbIndicator1"
        Me.rdbIndicator1.Size = New System.Drawing.Size(91, 21)
        Me.rdbIndicator1.TabIndex = 23
        Me.rdbIndicator1.TabStop = True
        Me.rdbIndicator1.Text = "Indicator :"
        Me.rdbIndicator1.UseVisualStyleBackColor = True
        '
        'cmbIndicatorTechnicalPeriods2
        '
        Me.cmbIndicatorTechnicalPeriods2.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIndicatorTechnicalPeriods2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicatorTechnicalPeriods2.FormattingEnabled = True
        Me.cmbIndicatorTechnicalPeriods2.Location = New System.Drawing.Point(611, 15)
        Me.cmbIndicatorTechnicalPeriods2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbIndicatorTechnicalPeriods2.Name = "cmbIndicatorTechnicalPeriods2"
        Me.cmbIndicatorTechnicalPeriods2.Size = New System.Drawing.Size(179, 24)
        Me.cmbIndicatorTechnicalPeriods2.Sorted = True
        Me.cmbIndicatorTechnicalPeriods2.TabIndex = 20
        Me.cmbIndicatorTechnicalPeriods2.Tag = "0"
        '
        'txtValueIndicator
        '
        Me.txtValueIndicator.BackColor = System.Drawing.SystemColors.Window
        Me.txtValueIndicator.Location = New System.Drawing.Point(139, 50)
        Me.txtValueIndicator.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtValueIndicator.MaxLength = 30
        Me.txtValueIndicator.Name = "txtValueIndicator"
        Me.txtValueIndicator.Size = New System.Drawing.Size(225, 22)
        Me.txtValueIndicator.TabIndex = 22
        '
        'cmbIndicatorTechnicalPeriods1
        '
        Me.cmbIndicatorTechnicalPeriods1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbIndicatorTechnicalPeriods1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicatorTechnicalPeriods1.FormattingEnabled = True
        Me.cmbIndicatorTechnicalPeriods1.Location = New System.Drawing.Point(617, 10)
        Me.cmbIndicatorTechnicalPeriods1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbIndicatorTechnicalPeriods1.Name = "cmbIndicatorTechnicalPeriods1"
        Me.cmbIndicatorTechnicalPeriods1.Size = New System.Drawing.Size(179, 24)
        Me.cmbIndicatorTechnicalPeriods1.Sorted = True
        Me.cmbIndicatorTechnicalPeriods1.TabIndex = 12
        Me.cmbIndicatorTechnicalPeriods1.Tag = "0"
        '
        'tpFundamental
        '
        Me.tpFundamental.BackColor = System.Drawing.SystemColors.Control
        Me.tpFundamental.Controls.Add(Me.cmbFundamentalValue)
        Me.tpFundamental.Controls.Add(Me.GroupBox4)
        Me.tpFundamental.Controls.Add(Me.lblField02)
        Me.tpFundamental.Controls.Add(Me.cmbIndicatorFund)
        Me.tpFundamental.Controls.Add(Me.lblOperator02)
        Me.tpFundamental.Controls.Add(Me.cmbOperatorFund)
        Me.tpFundamental.Location = New System.Drawing.Point(4, 25)
        Me.tpFundamental.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tpFundamental.Name = "tpFundamental"
        Me.tpFundamental.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tpFundamental.Size = New System.Drawing.Size(811, 193)
        Me.tpFundamental.TabIndex = 1
        Me.tpFundamental.Text = "Fundamental"
        '
        'cmbFundamentalValue
        '
        Me.cmbFundamentalValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbFundamentalValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFundamentalValue.FormattingEnabled = True
        Me.cmbFundamentalValue.Location = New System.Drawing.Point(475, 10)
        Me.cmbFundamentalValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbFundamentalValue.Name = "cmbFundamentalValue"
        Me.cmbFundamentalValue.Size = New System.Drawing.Size(321, 24)
        Me.cmbFundamentalValue.Sorted = True
        Me.cmbFundamentalValue.TabIndex = 31
        Me.cmbFundamentalValue.Tag = "0"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdbFieldsFund)
        Me.GroupBox4.Controls.Add(Me.cmbFieldsFundamentalCompareValue)
        Me.GroupBox4.Controls.Add(Me.txtValue2)
        Me.GroupBox4.Controls.Add(Me.rdbValueFund)
        Me.GroupBox4.Controls.Add(Me.txtValue1)
        Me.GroupBox4.Location = New System.Drawing.Point(5, 70)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(799, 81)
        Me.GroupBox4.TabIndex = 30
        Me.GroupBox4.TabStop = False
        '
        'rdbFieldsFund
        '
        Me.rdbFieldsFund.AutoSize = True
        Me.rdbFieldsFund.Location = New System.Drawing.Point(39, 16)
        Me.rdbFieldsFund.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdbFieldsFund.Name = "rdbFieldsFund"
        Me.rdbFieldsFund.Size = New System.Drawing.Size(67, 21)
        Me.rdbFieldsFund.TabIndex = 30
        Me.rdbFieldsFund.TabStop = True
        Me.rdbFieldsFund.Text = "Field :"
        Me.rdbFieldsFund.UseVisualStyleBackColor = True
        '
        'cmbFieldsFundamentalCompareValue
        '
        Me.cmbFieldsFundamentalCompareValue.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbFieldsFundamentalCompareValue.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFieldsFundamentalCompareValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldsFundamentalCompareValue.FormattingEnabled = True
        Me.cmbFieldsFundamentalCompareValue.Location = New System.Drawing.Point(139, 15)
        Me.cmbFieldsFundamentalCompareValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbFieldsFundamentalCompareValue.MaxLength = 10
        Me.cmbFieldsFundamentalCompareValue.Name = "cmbFieldsFundamentalCompareValue"
        Me.cmbFieldsFundamentalCompareValue.Size = New System.Drawing.Size(463, 24)
        Me.cmbFieldsFundamentalCompareValue.Sorted = True
        Me.cmbFieldsFundamentalCompareValue.TabIndex = 22
        '
        'rdbValueFund
        '
        Me.rdbValueFund.AutoSize = True
        Me.rdbValueFund.Location = New System.Drawing.Point(39, 52)
        Me.rdbValueFund.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdbValueFund.Name = "rdbValueFund"
        Me.rdbValueFund.Size = New System.Drawing.Size(73, 21)
        Me.rdbValueFund.TabIndex = 29
        Me.rdbValueFund.TabStop = True
        Me.rdbValueFund.Text = "Value :"
        Me.rdbValueFund.UseVisualStyleBackColor = True
        '
        'tpValuation
        '
        Me.tpValuation.BackColor = System.Drawing.SystemColors.Control
        Me.tpValuation.Controls.Add(Me.cmbValuationValue)
        Me.tpValuation.Controls.Add(Me.GroupBox2)
        Me.tpValuation.Controls.Add(Me.cmbPeriod2)
        Me.tpValuation.Controls.Add(Me.lblField03)
        Me.tpValuation.Controls.Add(Me.lblPeriod2)
        Me.tpValuation.Controls.Add(Me.cmbIndicatorVal)
        Me.tpValuation.Controls.Add(Me.lblOperator03)
        Me.tpValuation.Controls.Add(Me.cmbOperatorVal)
        Me.tpValuation.Location = New System.Drawing.Point(4, 25)
        Me.tpValuation.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tpValuation.Name = "tpValuation"
        Me.tpValuation.Size = New System.Drawing.Size(811, 193)
        Me.tpValuation.TabIndex = 2
        Me.tpValuation.Text = "Valuation"
        '
        'cmbValuationValue
        '
        Me.cmbValuationValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbValuationValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValuationValue.FormattingEnabled = True
        Me.cmbValuationValue.Location = New System.Drawing.Point(475, 10)
        Me.cmbValuationValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbValuationValue.Name = "cmbValuationValue"
        Me.cmbValuationValue.Size = New System.Drawing.Size(321, 24)
        Me.cmbValuationValue.Sorted = True
        Me.cmbValuationValue.TabIndex = 29
        Me.cmbValuationValue.Tag = "0"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdbIndicator2)
        Me.GroupBox2.Controls.Add(Me.cmbValueVal)
        Me.GroupBox2.Controls.Add(Me.rdbValue2)
        Me.GroupBox2.Controls.Add(Me.txtFields2)
        Me.GroupBox2.Controls.Add(Me.cmbIndicatorDisplayPeriods3)
        Me.GroupBox2.Controls.Add(Me.txtFields1)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 70)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(799, 81)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        '
        'rdbIndicator2
        '
        Me.rdbIndicator2.AutoSize = True
        Me.rdbIndicator2.Location = New System.Drawing.Point(7, 16)
        Me.rdbIndicator2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdbIndicator2.Name = "rdbIndicator2"
        Me.rdbIndicator2.Size = New System.Drawing.Size(125, 21)
        Me.rdbIndicator2.TabIndex = 30
        Me.rdbIndicator2.TabStop = True
        Me.rdbIndicator2.Text = "Indicator/Field :"
        Me.rdbIndicator2.UseVisualStyleBackColor = True
        '
        'rdbValue2
        '
        Me.rdbValue2.AutoSize = True
        Me.rdbValue2.Location = New System.Drawing.Point(7, 52)
        Me.rdbValue2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdbValue2.Name = "rdbValue2"
        Me.rdbValue2.Size = New System.Drawing.Size(73, 21)
        Me.rdbValue2.TabIndex = 29
        Me.rdbValue2.TabStop = True
        Me.rdbValue2.Text = "Value :"
        Me.rdbValue2.UseVisualStyleBackColor = True
        '
        'cmbIndicatorDisplayPeriods3
        '
        Me.cmbIndicatorDisplayPeriods3.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIndicatorDisplayPeriods3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicatorDisplayPeriods3.FormattingEnabled = True
        Me.cmbIndicatorDisplayPeriods3.Location = New System.Drawing.Point(471, 15)
        Me.cmbIndicatorDisplayPeriods3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbIndicatorDisplayPeriods3.Name = "cmbIndicatorDisplayPeriods3"
        Me.cmbIndicatorDisplayPeriods3.Size = New System.Drawing.Size(320, 24)
        Me.cmbIndicatorDisplayPeriods3.Sorted = True
        Me.cmbIndicatorDisplayPeriods3.TabIndex = 28
        Me.cmbIndicatorDisplayPeriods3.Tag = "0"
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.cmbPatternValue)
        Me.TabPage1.Controls.Add(Me.cmbIndicatorPricePattern)
        Me.TabPage1.Controls.Add(Me.lblPattern)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(811, 193)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "Price Pattern"
        '
        'cmbPatternValue
        '
        Me.cmbPatternValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbPatternValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPatternValue.FormattingEnabled = True
        Me.cmbPatternValue.Location = New System.Drawing.Point(475, 10)
        Me.cmbPatternValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbPatternValue.Name = "cmbPatternValue"
        Me.cmbPatternValue.Size = New System.Drawing.Size(321, 24)
        Me.cmbPatternValue.Sorted = True
        Me.cmbPatternValue.TabIndex = 13
        Me.cmbPatternValue.Tag = "0"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.cmbAnalysisValue)
        Me.TabPage2.Controls.Add(Me.lblGroeth)
        Me.TabPage2.Controls.Add(Me.cmbComparison)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(811, 193)
        Me.TabPage2.TabIndex = 4
        Me.TabPage2.Text = "Analysis"
        '
        'cmbAnalysisValue
        '
        Me.cmbAnalysisValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbAnalysisValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnalysisValue.FormattingEnabled = True
        Me.cmbAnalysisValue.Location = New System.Drawing.Point(475, 10)
        Me.cmbAnalysisValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbAnalysisValue.Name = "cmbAnalysisValue"
        Me.cmbAnalysisValue.Size = New System.Drawing.Size(321, 24)
        Me.cmbAnalysisValue.Sorted = True
        Me.cmbAnalysisValue.TabIndex = 14
        Me.cmbAnalysisValue.Tag = "0"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnFavorites)
        Me.GroupBox1.Controls.Add(Me.lblSelectStockIndicator)
        Me.GroupBox1.Controls.Add(Me.cmbSymbolType)
        Me.GroupBox1.Controls.Add(Me.cmbSector)
        Me.GroupBox1.Controls.Add(Me.cmbIndustry)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 64)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(525, 53)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Groups"
        '
        'btnFavorites
        '
        Me.btnFavorites.Image = My.Resources.Resources._1406638643_star__plus
        Me.btnFavorites.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFavorites.Location = New System.Drawing.Point(416, 16)
        Me.btnFavorites.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnFavorites.Name = "btnFavorites"
        Me.btnFavorites.Size = New System.Drawing.Size(104, 31)
        Me.btnFavorites.TabIndex = 21
        Me.btnFavorites.Text = "Favorite..."
        Me.btnFavorites.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFavorites.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnClear)
        Me.Panel1.Controls.Add(Me.btnScanValue)
        Me.Panel1.Location = New System.Drawing.Point(255, 593)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(331, 42)
        Me.Panel1.TabIndex = 27
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(224, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(99, 31)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "Cancel"
        '
        'btnClear
        '
        Me.btnClear.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnClear.Image = My.Resources.Resources.ClearText
        Me.btnClear.Location = New System.Drawing.Point(117, 6)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(99, 31)
        Me.btnClear.TabIndex = 17
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'btnScanValue
        '
        Me.btnScanValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnScanValue.Image = My.Resources.Resources.ZoomHS1
        Me.btnScanValue.Location = New System.Drawing.Point(9, 6)
        Me.btnScanValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnScanValue.Name = "btnScanValue"
        Me.btnScanValue.Size = New System.Drawing.Size(99, 31)
        Me.btnScanValue.TabIndex = 24
        Me.btnScanValue.Text = "Scan"
        Me.btnScanValue.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnScanValue.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
        Me.ToolTip1.ToolTipTitle = "Warning"
        '
        'txtEnabled
        '
        Me.txtEnabled.Location = New System.Drawing.Point(12, 599)
        Me.txtEnabled.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtEnabled.Name = "txtEnabled"
        Me.txtEnabled.Size = New System.Drawing.Size(51, 22)
        Me.txtEnabled.TabIndex = 28
        Me.txtEnabled.Visible = False
        '
        'txtDisabled
        '
        Me.txtDisabled.BackColor = System.Drawing.Color.Gainsboro
        Me.txtDisabled.Location = New System.Drawing.Point(72, 599)
        Me.txtDisabled.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtDisabled.Name = "txtDisabled"
        Me.txtDisabled.Size = New System.Drawing.Size(51, 22)
        Me.txtDisabled.TabIndex = 29
        Me.txtDisabled.Visible = False
        '
        'ToolTipHelp
        '
        Me.ToolTipHelp.IsBalloon = True
        Me.ToolTipHelp.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipHelp.ToolTipTitle = "Information"
        '
        'lblAddConditionSuccess
        '
        Me.lblAddConditionSuccess.AutoSize = True
        Me.lblAddConditionSuccess.BackColor = System.Drawing.Color.DarkGreen
        Me.lblAddConditionSuccess.Font = New System.Drawing.Font("Arial", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAddConditionSuccess.ForeColor = System.Drawing.Color.White
        Me.lblAddConditionSuccess.Location = New System.Drawing.Point(317, 308)
        Me.lblAddConditionSuccess.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAddConditionSuccess.Name = "lblAddConditionSuccess"
        Me.lblAddConditionSuccess.Size = New System.Drawing.Size(188, 19)
        Me.lblAddConditionSuccess.TabIndex = 31
        Me.lblAddConditionSuccess.Text = "Add condition success."
        Me.lblAddConditionSuccess.Visible = False
        '
        'ToolTipContinue
        '
        Me.ToolTipContinue.IsBalloon = True
        Me.ToolTipContinue.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipContinue.ToolTipTitle = "Information"
        '
        'lblNotFoundCondition
        '
        Me.lblNotFoundCondition.AutoSize = True
        Me.lblNotFoundCondition.BackColor = System.Drawing.Color.Firebrick
        Me.lblNotFoundCondition.Font = New System.Drawing.Font("Arial", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblNotFoundCondition.ForeColor = System.Drawing.Color.White
        Me.lblNotFoundCondition.Location = New System.Drawing.Point(304, 308)
        Me.lblNotFoundCondition.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNotFoundCondition.Name = "lblNotFoundCondition"
        Me.lblNotFoundCondition.Size = New System.Drawing.Size(208, 19)
        Me.lblNotFoundCondition.TabIndex = 33
        Me.lblNotFoundCondition.Text = "This condition not found!!!"
        Me.lblNotFoundCondition.Visible = False
        '
        'lblEditConditionSuccess
        '
        Me.lblEditConditionSuccess.AutoSize = True
        Me.lblEditConditionSuccess.BackColor = System.Drawing.Color.DarkGreen
        Me.lblEditConditionSuccess.Font = New System.Drawing.Font("Arial", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblEditConditionSuccess.ForeColor = System.Drawing.Color.White
        Me.lblEditConditionSuccess.Location = New System.Drawing.Point(319, 308)
        Me.lblEditConditionSuccess.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEditConditionSuccess.Name = "lblEditConditionSuccess"
        Me.lblEditConditionSuccess.Size = New System.Drawing.Size(187, 19)
        Me.lblEditConditionSuccess.TabIndex = 34
        Me.lblEditConditionSuccess.Text = "Edit condition success."
        Me.lblEditConditionSuccess.Visible = False
        '
        'lblEditConditionInfo
        '
        Me.lblEditConditionInfo.AutoSize = True
        Me.lblEditConditionInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEditConditionInfo.Font = New System.Drawing.Font("Arial", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblEditConditionInfo.ForeColor = System.Drawing.Color.White
        Me.lblEditConditionInfo.Location = New System.Drawing.Point(572, 353)
        Me.lblEditConditionInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEditConditionInfo.Name = "lblEditConditionInfo"
        Me.lblEditConditionInfo.Size = New System.Drawing.Size(227, 19)
        Me.lblEditConditionInfo.TabIndex = 37
        Me.lblEditConditionInfo.Text = "Edit your condition && save it."
        Me.lblEditConditionInfo.Visible = False
        '
        'ToolTipEditInfo
        '
        Me.ToolTipEditInfo.AutoPopDelay = 8000
        Me.ToolTipEditInfo.InitialDelay = 500
        Me.ToolTipEditInfo.ReshowDelay = 100
        Me.ToolTipEditInfo.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipEditInfo.ToolTipTitle = "Information"
        '
        'btnCancelEdit
        '
        Me.btnCancelEdit.Enabled = False
        Me.btnCancelEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnCancelEdit.ForeColor = System.Drawing.Color.Black
        Me.btnCancelEdit.Image = My.Resources.Resources.cancel
        Me.btnCancelEdit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancelEdit.Location = New System.Drawing.Point(381, 347)
        Me.btnCancelEdit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancelEdit.Name = "btnCancelEdit"
        Me.btnCancelEdit.Size = New System.Drawing.Size(177, 31)
        Me.btnCancelEdit.TabIndex = 36
        Me.btnCancelEdit.Tag = "0"
        Me.btnCancelEdit.Text = "Cancel Edit Condition"
        Me.btnCancelEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancelEdit.UseVisualStyleBackColor = True
        '
        'btnSaveEdit
        '
        Me.btnSaveEdit.Enabled = False
        Me.btnSaveEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnSaveEdit.ForeColor = System.Drawing.Color.Black
        Me.btnSaveEdit.Image = My.Resources.Resources.save_edit03
        Me.btnSaveEdit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSaveEdit.Location = New System.Drawing.Point(196, 347)
        Me.btnSaveEdit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSaveEdit.Name = "btnSaveEdit"
        Me.btnSaveEdit.Size = New System.Drawing.Size(177, 31)
        Me.btnSaveEdit.TabIndex = 35
        Me.btnSaveEdit.Tag = "0"
        Me.btnSaveEdit.Text = "Save Edit Condition"
        Me.btnSaveEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveEdit.UseVisualStyleBackColor = True
        '
        'btnAddCondition
        '
        Me.btnAddCondition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAddCondition.ForeColor = System.Drawing.Color.Black
        Me.btnAddCondition.Image = My.Resources.Resources.list1_add
        Me.btnAddCondition.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddCondition.Location = New System.Drawing.Point(11, 347)
        Me.btnAddCondition.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnAddCondition.Name = "btnAddCondition"
        Me.btnAddCondition.Size = New System.Drawing.Size(177, 31)
        Me.btnAddCondition.TabIndex = 19
        Me.btnAddCondition.Tag = "0"
        Me.btnAddCondition.Text = "Add New Condition"
        Me.btnAddCondition.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddCondition.UseVisualStyleBackColor = True
        '
        'pbHelpOnline
        '
        Me.pbHelpOnline.BackgroundImage = My.Resources.Resources.help_circle_blue19x19
        Me.pbHelpOnline.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pbHelpOnline.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbHelpOnline.Location = New System.Drawing.Point(801, 602)
        Me.pbHelpOnline.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pbHelpOnline.Name = "pbHelpOnline"
        Me.pbHelpOnline.Size = New System.Drawing.Size(27, 25)
        Me.pbHelpOnline.TabIndex = 32
        Me.pbHelpOnline.TabStop = False
        Me.pbHelpOnline.Visible = False
        '
        'frmConditionSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(837, 635)
        Me.Controls.Add(Me.lblEditConditionInfo)
        Me.Controls.Add(Me.lblEditConditionSuccess)
        Me.Controls.Add(Me.lblAddConditionSuccess)
        Me.Controls.Add(Me.lblNotFoundCondition)
        Me.Controls.Add(Me.btnCancelEdit)
        Me.Controls.Add(Me.btnSaveEdit)
        Me.Controls.Add(Me.pbHelpOnline)
        Me.Controls.Add(Me.txtDisabled)
        Me.Controls.Add(Me.txtEnabled)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tcConditions)
        Me.Controls.Add(Me.btnAddCondition)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbInformations)
        Me.Controls.Add(Me.dgvConditions)
        Me.Controls.Add(Me.gbDefault)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConditionSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Total Scan : Condition Setting"
        Me.gbDefault.ResumeLayout(False)
        Me.gbDefault.PerformLayout()
        CType(Me.dgvConditions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbInformations.ResumeLayout(False)
        Me.pnlDisplay.ResumeLayout(False)
        Me.pnlDisplay.PerformLayout()
        Me.pnlSeeMore.ResumeLayout(False)
        Me.pnlSeeMore.PerformLayout()
        Me.tcConditions.ResumeLayout(False)
        Me.tpIndicator.ResumeLayout(False)
        Me.tpIndicator.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tpFundamental.ResumeLayout(False)
        Me.tpFundamental.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.tpValuation.ResumeLayout(False)
        Me.tpValuation.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.pbHelpOnline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
