Partial Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConditionSetting))
        Me.gbDefault = New System.Windows.Forms.GroupBox()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.lblDefaultCriteria = New System.Windows.Forms.Label()
        Me.cmbCriteria = New System.Windows.Forms.ComboBox()
        Me.cmbFundType = New System.Windows.Forms.ComboBox()
        Me.cmbBroker = New System.Windows.Forms.ComboBox()
        Me.lblSelectStockIndicator = New System.Windows.Forms.Label()
        Me.dgvConditions = New System.Windows.Forms.DataGridView()
        Me.Active = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Condition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Edit = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Delete = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.gbInformations = New System.Windows.Forms.GroupBox()
        Me.pnlDisplay = New System.Windows.Forms.Panel()
        Me.txtInformations = New System.Windows.Forms.TextBox()
        Me.pnlSeeMore = New System.Windows.Forms.Panel()
        Me.lblSeeMore = New System.Windows.Forms.Label()
        Me.tcConditions = New System.Windows.Forms.TabControl()
        Me.tpValuation = New System.Windows.Forms.TabPage()
        Me.cmbValuationValue02 = New System.Windows.Forms.ComboBox()
        Me.txtValuationValue02 = New System.Windows.Forms.TextBox()
        Me.lblAddConditionSuccess = New System.Windows.Forms.Label()
        Me.lblEditConditionSuccess = New System.Windows.Forms.Label()
        Me.lblNotFoundCondition = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtValuationValue01 = New System.Windows.Forms.TextBox()
        Me.lblOperator01 = New System.Windows.Forms.Label()
        Me.cmbValuationOperator = New System.Windows.Forms.ComboBox()
        Me.cmbValuationValue01 = New System.Windows.Forms.ComboBox()
        Me.lblValuation = New System.Windows.Forms.Label()
        Me.tpFundamental = New System.Windows.Forms.TabPage()
        Me.cmbFundamentalValue02 = New System.Windows.Forms.ComboBox()
        Me.txtFundamentalValue02 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtFundamentalValue01 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbFundamentalOperator = New System.Windows.Forms.ComboBox()
        Me.cmbFundamentalValue01 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tpPerformance = New System.Windows.Forms.TabPage()
        Me.cmbPerformanceValue02 = New System.Windows.Forms.ComboBox()
        Me.txtPerformanceValue02 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPerformanceValue01 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbPerformanceOperator = New System.Windows.Forms.ComboBox()
        Me.cmbPerformanceValue01 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tpChargeFees = New System.Windows.Forms.TabPage()
        Me.cmbChargeFeeValue02 = New System.Windows.Forms.ComboBox()
        Me.txtChargeFeeValue02 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtChargeFeeValue01 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbChargeFeeOperator = New System.Windows.Forms.ComboBox()
        Me.cmbChargeFeeValue01 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnScanValue = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtEnabled = New System.Windows.Forms.TextBox()
        Me.txtDisabled = New System.Windows.Forms.TextBox()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipContinue = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblEditConditionInfo = New System.Windows.Forms.Label()
        Me.ToolTipEditInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCancelEdit = New System.Windows.Forms.Button()
        Me.btnSaveEdit = New System.Windows.Forms.Button()
        Me.pbHelpOnline = New System.Windows.Forms.PictureBox()
        Me.btnAddCondition = New System.Windows.Forms.Button()
        Me.pnlSpecialConditions = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.gbDefault.SuspendLayout()
        CType(Me.dgvConditions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbInformations.SuspendLayout()
        Me.pnlDisplay.SuspendLayout()
        Me.pnlSeeMore.SuspendLayout()
        Me.tcConditions.SuspendLayout()
        Me.tpValuation.SuspendLayout()
        Me.tpFundamental.SuspendLayout()
        Me.tpPerformance.SuspendLayout()
        Me.tpChargeFees.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pbHelpOnline, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSpecialConditions.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbDefault
        '
        Me.gbDefault.Controls.Add(Me.btnRemove)
        Me.gbDefault.Controls.Add(Me.btnAdd)
        Me.gbDefault.Controls.Add(Me.lblDefaultCriteria)
        Me.gbDefault.Controls.Add(Me.cmbCriteria)
        Me.gbDefault.Location = New System.Drawing.Point(9, 5)
        Me.gbDefault.Name = "gbDefault"
        Me.gbDefault.Size = New System.Drawing.Size(394, 43)
        Me.gbDefault.TabIndex = 8
        Me.gbDefault.TabStop = False
        Me.gbDefault.Text = "Favorite Criteria"
        '
        'btnRemove
        '
        Me.btnRemove.Image = My.Resources.Resources.DeleteHS
        Me.btnRemove.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnRemove.Location = New System.Drawing.Point(319, 13)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(72, 25)
        Me.btnRemove.TabIndex = 20
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAdd.Image = My.Resources.Resources.Add_a_Selection_Rule1
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAdd.Location = New System.Drawing.Point(263, 13)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(55, 25)
        Me.btnAdd.TabIndex = 18
        Me.btnAdd.Text = "Add"
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'lblDefaultCriteria
        '
        Me.lblDefaultCriteria.AutoSize = True
        Me.lblDefaultCriteria.Location = New System.Drawing.Point(1, 19)
        Me.lblDefaultCriteria.Name = "lblDefaultCriteria"
        Me.lblDefaultCriteria.Size = New System.Drawing.Size(43, 13)
        Me.lblDefaultCriteria.TabIndex = 6
        Me.lblDefaultCriteria.Text = "Select :"
        Me.lblDefaultCriteria.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbCriteria
        '
        Me.cmbCriteria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCriteria.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbCriteria.FormattingEnabled = True
        Me.cmbCriteria.Location = New System.Drawing.Point(45, 15)
        Me.cmbCriteria.Name = "cmbCriteria"
        Me.cmbCriteria.Size = New System.Drawing.Size(216, 21)
        Me.cmbCriteria.TabIndex = 7
        '
        'cmbFundType
        '
        Me.cmbFundType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFundType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFundType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbFundType.FormattingEnabled = True
        Me.cmbFundType.Location = New System.Drawing.Point(115, 52)
        Me.cmbFundType.Name = "cmbFundType"
        Me.cmbFundType.Size = New System.Drawing.Size(404, 21)
        Me.cmbFundType.TabIndex = 7
        Me.cmbFundType.Tag = "fund_type"
        '
        'cmbBroker
        '
        Me.cmbBroker.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBroker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBroker.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbBroker.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbBroker.FormattingEnabled = True
        Me.cmbBroker.Location = New System.Drawing.Point(115, 20)
        Me.cmbBroker.Name = "cmbBroker"
        Me.cmbBroker.Size = New System.Drawing.Size(404, 21)
        Me.cmbBroker.TabIndex = 6
        Me.cmbBroker.Tag = "broker"
        '
        'lblSelectStockIndicator
        '
        Me.lblSelectStockIndicator.AutoSize = True
        Me.lblSelectStockIndicator.Location = New System.Drawing.Point(7, 24)
        Me.lblSelectStockIndicator.Name = "lblSelectStockIndicator"
        Me.lblSelectStockIndicator.Size = New System.Drawing.Size(104, 13)
        Me.lblSelectStockIndicator.TabIndex = 5
        Me.lblSelectStockIndicator.Text = "Asset Management :"
        Me.lblSelectStockIndicator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvConditions
        '
        Me.dgvConditions.AllowUserToAddRows = False
        Me.dgvConditions.AllowUserToDeleteRows = False
        Me.dgvConditions.AllowUserToResizeColumns = False
        Me.dgvConditions.AllowUserToResizeRows = False
        Me.dgvConditions.BackgroundColor = System.Drawing.Color.White
        Me.dgvConditions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvConditions.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvConditions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvConditions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Active, Me.Condition, Me.Edit, Me.Delete})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvConditions.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvConditions.Location = New System.Drawing.Point(9, 354)
        Me.dgvConditions.MultiSelect = False
        Me.dgvConditions.Name = "dgvConditions"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvConditions.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvConditions.RowHeadersVisible = False
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgvConditions.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvConditions.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvConditions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvConditions.ShowCellErrors = False
        Me.dgvConditions.ShowEditingIcon = False
        Me.dgvConditions.ShowRowErrors = False
        Me.dgvConditions.Size = New System.Drawing.Size(750, 171)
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
        Me.Condition.Width = 604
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
        Me.gbInformations.Location = New System.Drawing.Point(546, 3)
        Me.gbInformations.Name = "gbInformations"
        Me.gbInformations.Size = New System.Drawing.Size(216, 92)
        Me.gbInformations.TabIndex = 21
        Me.gbInformations.TabStop = False
        Me.gbInformations.Text = "  Informations"
        '
        'pnlDisplay
        '
        Me.pnlDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDisplay.Controls.Add(Me.txtInformations)
        Me.pnlDisplay.Controls.Add(Me.pnlSeeMore)
        Me.pnlDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDisplay.Location = New System.Drawing.Point(3, 16)
        Me.pnlDisplay.Name = "pnlDisplay"
        Me.pnlDisplay.Size = New System.Drawing.Size(210, 73)
        Me.pnlDisplay.TabIndex = 3
        '
        'txtInformations
        '
        Me.txtInformations.BackColor = System.Drawing.Color.White
        Me.txtInformations.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInformations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtInformations.ForeColor = System.Drawing.Color.Navy
        Me.txtInformations.Location = New System.Drawing.Point(0, 0)
        Me.txtInformations.Multiline = True
        Me.txtInformations.Name = "txtInformations"
        Me.txtInformations.ReadOnly = True
        Me.txtInformations.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInformations.Size = New System.Drawing.Size(208, 56)
        Me.txtInformations.TabIndex = 0
        Me.txtInformations.Text = " n/a"
        '
        'pnlSeeMore
        '
        Me.pnlSeeMore.BackColor = System.Drawing.Color.White
        Me.pnlSeeMore.Controls.Add(Me.lblSeeMore)
        Me.pnlSeeMore.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSeeMore.Location = New System.Drawing.Point(0, 56)
        Me.pnlSeeMore.Name = "pnlSeeMore"
        Me.pnlSeeMore.Size = New System.Drawing.Size(208, 15)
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
        Me.lblSeeMore.Location = New System.Drawing.Point(144, 0)
        Me.lblSeeMore.Name = "lblSeeMore"
        Me.lblSeeMore.Size = New System.Drawing.Size(52, 13)
        Me.lblSeeMore.TabIndex = 2
        Me.lblSeeMore.Text = "See more"
        Me.lblSeeMore.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tcConditions
        '
        Me.tcConditions.Controls.Add(Me.tpValuation)
        Me.tcConditions.Controls.Add(Me.tpFundamental)
        Me.tcConditions.Controls.Add(Me.tpPerformance)
        Me.tcConditions.Controls.Add(Me.tpChargeFees)
        Me.tcConditions.Location = New System.Drawing.Point(9, 177)
        Me.tcConditions.Name = "tcConditions"
        Me.tcConditions.SelectedIndex = 0
        Me.tcConditions.Size = New System.Drawing.Size(750, 145)
        Me.tcConditions.TabIndex = 25
        '
        'tpValuation
        '
        Me.tpValuation.BackColor = System.Drawing.SystemColors.Control
        Me.tpValuation.Controls.Add(Me.cmbValuationValue02)
        Me.tpValuation.Controls.Add(Me.txtValuationValue02)
        Me.tpValuation.Controls.Add(Me.lblAddConditionSuccess)
        Me.tpValuation.Controls.Add(Me.lblEditConditionSuccess)
        Me.tpValuation.Controls.Add(Me.lblNotFoundCondition)
        Me.tpValuation.Controls.Add(Me.Label1)
        Me.tpValuation.Controls.Add(Me.txtValuationValue01)
        Me.tpValuation.Controls.Add(Me.lblOperator01)
        Me.tpValuation.Controls.Add(Me.cmbValuationOperator)
        Me.tpValuation.Controls.Add(Me.cmbValuationValue01)
        Me.tpValuation.Controls.Add(Me.lblValuation)
        Me.tpValuation.Location = New System.Drawing.Point(4, 22)
        Me.tpValuation.Name = "tpValuation"
        Me.tpValuation.Padding = New System.Windows.Forms.Padding(3)
        Me.tpValuation.Size = New System.Drawing.Size(742, 119)
        Me.tpValuation.TabIndex = 0
        Me.tpValuation.Tag = "valuation"
        Me.tpValuation.Text = "Valuation"
        '
        'cmbValuationValue02
        '
        Me.cmbValuationValue02.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbValuationValue02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValuationValue02.FormattingEnabled = True
        Me.cmbValuationValue02.Location = New System.Drawing.Point(340, 16)
        Me.cmbValuationValue02.Name = "cmbValuationValue02"
        Me.cmbValuationValue02.Size = New System.Drawing.Size(256, 21)
        Me.cmbValuationValue02.TabIndex = 26
        Me.cmbValuationValue02.Tag = "0"
        '
        'txtValuationValue02
        '
        Me.txtValuationValue02.BackColor = System.Drawing.SystemColors.Window
        Me.txtValuationValue02.Location = New System.Drawing.Point(259, 86)
        Me.txtValuationValue02.MaxLength = 30
        Me.txtValuationValue02.Name = "txtValuationValue02"
        Me.txtValuationValue02.Size = New System.Drawing.Size(170, 20)
        Me.txtValuationValue02.TabIndex = 25
        '
        'lblAddConditionSuccess
        '
        Me.lblAddConditionSuccess.AutoSize = True
        Me.lblAddConditionSuccess.BackColor = System.Drawing.Color.DarkGreen
        Me.lblAddConditionSuccess.Font = New System.Drawing.Font("Arial", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAddConditionSuccess.ForeColor = System.Drawing.Color.White
        Me.lblAddConditionSuccess.Location = New System.Drawing.Point(317, 67)
        Me.lblAddConditionSuccess.Name = "lblAddConditionSuccess"
        Me.lblAddConditionSuccess.Size = New System.Drawing.Size(152, 16)
        Me.lblAddConditionSuccess.TabIndex = 31
        Me.lblAddConditionSuccess.Text = "Add condition success."
        Me.lblAddConditionSuccess.Visible = False
        '
        'lblEditConditionSuccess
        '
        Me.lblEditConditionSuccess.AutoSize = True
        Me.lblEditConditionSuccess.BackColor = System.Drawing.Color.DarkGreen
        Me.lblEditConditionSuccess.Font = New System.Drawing.Font("Arial", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblEditConditionSuccess.ForeColor = System.Drawing.Color.White
        Me.lblEditConditionSuccess.Location = New System.Drawing.Point(317, 67)
        Me.lblEditConditionSuccess.Name = "lblEditConditionSuccess"
        Me.lblEditConditionSuccess.Size = New System.Drawing.Size(151, 16)
        Me.lblEditConditionSuccess.TabIndex = 34
        Me.lblEditConditionSuccess.Text = "Edit condition success."
        Me.lblEditConditionSuccess.Visible = False
        '
        'lblNotFoundCondition
        '
        Me.lblNotFoundCondition.AutoSize = True
        Me.lblNotFoundCondition.BackColor = System.Drawing.Color.Firebrick
        Me.lblNotFoundCondition.Font = New System.Drawing.Font("Arial", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblNotFoundCondition.ForeColor = System.Drawing.Color.White
        Me.lblNotFoundCondition.Location = New System.Drawing.Point(306, 67)
        Me.lblNotFoundCondition.Name = "lblNotFoundCondition"
        Me.lblNotFoundCondition.Size = New System.Drawing.Size(173, 16)
        Me.lblNotFoundCondition.TabIndex = 33
        Me.lblNotFoundCondition.Text = "This condition not found!!!"
        Me.lblNotFoundCondition.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Value :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtValuationValue01
        '
        Me.txtValuationValue01.BackColor = System.Drawing.SystemColors.Window
        Me.txtValuationValue01.Location = New System.Drawing.Point(78, 86)
        Me.txtValuationValue01.MaxLength = 30
        Me.txtValuationValue01.Name = "txtValuationValue01"
        Me.txtValuationValue01.Size = New System.Drawing.Size(170, 20)
        Me.txtValuationValue01.TabIndex = 23
        '
        'lblOperator01
        '
        Me.lblOperator01.AutoSize = True
        Me.lblOperator01.Location = New System.Drawing.Point(21, 54)
        Me.lblOperator01.Name = "lblOperator01"
        Me.lblOperator01.Size = New System.Drawing.Size(54, 13)
        Me.lblOperator01.TabIndex = 15
        Me.lblOperator01.Text = "Operator :"
        Me.lblOperator01.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbValuationOperator
        '
        Me.cmbValuationOperator.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbValuationOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValuationOperator.FormattingEnabled = True
        Me.cmbValuationOperator.Items.AddRange(New Object() {">", "<", "="})
        Me.cmbValuationOperator.Location = New System.Drawing.Point(78, 51)
        Me.cmbValuationOperator.Name = "cmbValuationOperator"
        Me.cmbValuationOperator.Size = New System.Drawing.Size(144, 21)
        Me.cmbValuationOperator.TabIndex = 16
        '
        'cmbValuationValue01
        '
        Me.cmbValuationValue01.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbValuationValue01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValuationValue01.FormattingEnabled = True
        Me.cmbValuationValue01.Location = New System.Drawing.Point(78, 16)
        Me.cmbValuationValue01.Name = "cmbValuationValue01"
        Me.cmbValuationValue01.Size = New System.Drawing.Size(256, 21)
        Me.cmbValuationValue01.TabIndex = 13
        Me.cmbValuationValue01.Tag = "0"
        '
        'lblValuation
        '
        Me.lblValuation.AutoSize = True
        Me.lblValuation.Location = New System.Drawing.Point(18, 19)
        Me.lblValuation.Name = "lblValuation"
        Me.lblValuation.Size = New System.Drawing.Size(57, 13)
        Me.lblValuation.TabIndex = 12
        Me.lblValuation.Text = "Valuation :"
        Me.lblValuation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpFundamental
        '
        Me.tpFundamental.BackColor = System.Drawing.SystemColors.Control
        Me.tpFundamental.Controls.Add(Me.cmbFundamentalValue02)
        Me.tpFundamental.Controls.Add(Me.txtFundamentalValue02)
        Me.tpFundamental.Controls.Add(Me.Label3)
        Me.tpFundamental.Controls.Add(Me.txtFundamentalValue01)
        Me.tpFundamental.Controls.Add(Me.Label4)
        Me.tpFundamental.Controls.Add(Me.cmbFundamentalOperator)
        Me.tpFundamental.Controls.Add(Me.cmbFundamentalValue01)
        Me.tpFundamental.Controls.Add(Me.Label5)
        Me.tpFundamental.Location = New System.Drawing.Point(4, 22)
        Me.tpFundamental.Name = "tpFundamental"
        Me.tpFundamental.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFundamental.Size = New System.Drawing.Size(742, 119)
        Me.tpFundamental.TabIndex = 1
        Me.tpFundamental.Tag = "fundamental"
        Me.tpFundamental.Text = "Fundamental"
        '
        'cmbFundamentalValue02
        '
        Me.cmbFundamentalValue02.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbFundamentalValue02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFundamentalValue02.FormattingEnabled = True
        Me.cmbFundamentalValue02.Location = New System.Drawing.Point(340, 16)
        Me.cmbFundamentalValue02.Name = "cmbFundamentalValue02"
        Me.cmbFundamentalValue02.Size = New System.Drawing.Size(256, 21)
        Me.cmbFundamentalValue02.TabIndex = 34
        Me.cmbFundamentalValue02.Tag = "0"
        '
        'txtFundamentalValue02
        '
        Me.txtFundamentalValue02.BackColor = System.Drawing.SystemColors.Window
        Me.txtFundamentalValue02.Location = New System.Drawing.Point(259, 86)
        Me.txtFundamentalValue02.MaxLength = 30
        Me.txtFundamentalValue02.Name = "txtFundamentalValue02"
        Me.txtFundamentalValue02.Size = New System.Drawing.Size(170, 20)
        Me.txtFundamentalValue02.TabIndex = 33
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Value :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFundamentalValue01
        '
        Me.txtFundamentalValue01.BackColor = System.Drawing.SystemColors.Window
        Me.txtFundamentalValue01.Location = New System.Drawing.Point(78, 86)
        Me.txtFundamentalValue01.MaxLength = 30
        Me.txtFundamentalValue01.Name = "txtFundamentalValue01"
        Me.txtFundamentalValue01.Size = New System.Drawing.Size(170, 20)
        Me.txtFundamentalValue01.TabIndex = 31
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Operator :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbFundamentalOperator
        '
        Me.cmbFundamentalOperator.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbFundamentalOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFundamentalOperator.FormattingEnabled = True
        Me.cmbFundamentalOperator.Items.AddRange(New Object() {">", "<", "="})
        Me.cmbFundamentalOperator.Location = New System.Drawing.Point(78, 51)
        Me.cmbFundamentalOperator.Name = "cmbFundamentalOperator"
        Me.cmbFundamentalOperator.Size = New System.Drawing.Size(144, 21)
        Me.cmbFundamentalOperator.TabIndex = 30
        '
        'cmbFundamentalValue01
        '
        Me.cmbFundamentalValue01.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbFundamentalValue01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFundamentalValue01.FormattingEnabled = True
        Me.cmbFundamentalValue01.Location = New System.Drawing.Point(78, 16)
        Me.cmbFundamentalValue01.Name = "cmbFundamentalValue01"
        Me.cmbFundamentalValue01.Size = New System.Drawing.Size(256, 21)
        Me.cmbFundamentalValue01.TabIndex = 28
        Me.cmbFundamentalValue01.Tag = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 13)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Fundamental :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpPerformance
        '
        Me.tpPerformance.BackColor = System.Drawing.SystemColors.Control
        Me.tpPerformance.Controls.Add(Me.cmbPerformanceValue02)
        Me.tpPerformance.Controls.Add(Me.txtPerformanceValue02)
        Me.tpPerformance.Controls.Add(Me.Label6)
        Me.tpPerformance.Controls.Add(Me.txtPerformanceValue01)
        Me.tpPerformance.Controls.Add(Me.Label7)
        Me.tpPerformance.Controls.Add(Me.cmbPerformanceOperator)
        Me.tpPerformance.Controls.Add(Me.cmbPerformanceValue01)
        Me.tpPerformance.Controls.Add(Me.Label8)
        Me.tpPerformance.Location = New System.Drawing.Point(4, 22)
        Me.tpPerformance.Name = "tpPerformance"
        Me.tpPerformance.Size = New System.Drawing.Size(742, 119)
        Me.tpPerformance.TabIndex = 2
        Me.tpPerformance.Tag = "performance"
        Me.tpPerformance.Text = "Performance"
        '
        'cmbPerformanceValue02
        '
        Me.cmbPerformanceValue02.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbPerformanceValue02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPerformanceValue02.FormattingEnabled = True
        Me.cmbPerformanceValue02.Location = New System.Drawing.Point(340, 16)
        Me.cmbPerformanceValue02.Name = "cmbPerformanceValue02"
        Me.cmbPerformanceValue02.Size = New System.Drawing.Size(256, 21)
        Me.cmbPerformanceValue02.TabIndex = 34
        Me.cmbPerformanceValue02.Tag = "0"
        '
        'txtPerformanceValue02
        '
        Me.txtPerformanceValue02.BackColor = System.Drawing.SystemColors.Window
        Me.txtPerformanceValue02.Location = New System.Drawing.Point(259, 86)
        Me.txtPerformanceValue02.MaxLength = 30
        Me.txtPerformanceValue02.Name = "txtPerformanceValue02"
        Me.txtPerformanceValue02.Size = New System.Drawing.Size(170, 20)
        Me.txtPerformanceValue02.TabIndex = 33
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(35, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 13)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "Value :"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPerformanceValue01
        '
        Me.txtPerformanceValue01.BackColor = System.Drawing.SystemColors.Window
        Me.txtPerformanceValue01.Location = New System.Drawing.Point(78, 86)
        Me.txtPerformanceValue01.MaxLength = 30
        Me.txtPerformanceValue01.Name = "txtPerformanceValue01"
        Me.txtPerformanceValue01.Size = New System.Drawing.Size(170, 20)
        Me.txtPerformanceValue01.TabIndex = 31
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(21, 54)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Operator :"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbPerformanceOperator
        '
        Me.cmbPerformanceOperator.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbPerformanceOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPerformanceOperator.FormattingEnabled = True
        Me.cmbPerformanceOperator.Items.AddRange(New Object() {">", "<", "="})
        Me.cmbPerformanceOperator.Location = New System.Drawing.Point(78, 51)
        Me.cmbPerformanceOperator.Name = "cmbPerformanceOperator"
        Me.cmbPerformanceOperator.Size = New System.Drawing.Size(144, 21)
        Me.cmbPerformanceOperator.TabIndex = 30
        '
        'cmbPerformanceValue01
        '
        Me.cmbPerformanceValue01.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbPerformanceValue01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPerformanceValue01.FormattingEnabled = True
        Me.cmbPerformanceValue01.Location = New System.Drawing.Point(78, 16)
        Me.cmbPerformanceValue01.Name = "cmbPerformanceValue01"
        Me.cmbPerformanceValue01.Size = New System.Drawing.Size(256, 21)
        Me.cmbPerformanceValue01.TabIndex = 28
        Me.cmbPerformanceValue01.Tag = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(2, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Performance :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpChargeFees
        '
        Me.tpChargeFees.BackColor = System.Drawing.SystemColors.Control
        Me.tpChargeFees.Controls.Add(Me.cmbChargeFeeValue02)
        Me.tpChargeFees.Controls.Add(Me.txtChargeFeeValue02)
        Me.tpChargeFees.Controls.Add(Me.Label9)
        Me.tpChargeFees.Controls.Add(Me.txtChargeFeeValue01)
        Me.tpChargeFees.Controls.Add(Me.Label10)
        Me.tpChargeFees.Controls.Add(Me.cmbChargeFeeOperator)
        Me.tpChargeFees.Controls.Add(Me.cmbChargeFeeValue01)
        Me.tpChargeFees.Controls.Add(Me.Label11)
        Me.tpChargeFees.Location = New System.Drawing.Point(4, 22)
        Me.tpChargeFees.Name = "tpChargeFees"
        Me.tpChargeFees.Size = New System.Drawing.Size(742, 119)
        Me.tpChargeFees.TabIndex = 3
        Me.tpChargeFees.Tag = "charge_fee"
        Me.tpChargeFees.Text = "Charge Fees"
        '
        'cmbChargeFeeValue02
        '
        Me.cmbChargeFeeValue02.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbChargeFeeValue02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChargeFeeValue02.FormattingEnabled = True
        Me.cmbChargeFeeValue02.Location = New System.Drawing.Point(340, 16)
        Me.cmbChargeFeeValue02.Name = "cmbChargeFeeValue02"
        Me.cmbChargeFeeValue02.Size = New System.Drawing.Size(256, 21)
        Me.cmbChargeFeeValue02.TabIndex = 34
        Me.cmbChargeFeeValue02.Tag = "0"
        '
        'txtChargeFeeValue02
        '
        Me.txtChargeFeeValue02.BackColor = System.Drawing.SystemColors.Window
        Me.txtChargeFeeValue02.Location = New System.Drawing.Point(259, 86)
        Me.txtChargeFeeValue02.MaxLength = 30
        Me.txtChargeFeeValue02.Name = "txtChargeFeeValue02"
        Me.txtChargeFeeValue02.Size = New System.Drawing.Size(170, 20)
        Me.txtChargeFeeValue02.TabIndex = 33
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(35, 89)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 13)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "Value :"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtChargeFeeValue01
        '
        Me.txtChargeFeeValue01.BackColor = System.Drawing.SystemColors.Window
        Me.txtChargeFeeValue01.Location = New System.Drawing.Point(78, 86)
        Me.txtChargeFeeValue01.MaxLength = 30
        Me.txtChargeFeeValue01.Name = "txtChargeFeeValue01"
        Me.txtChargeFeeValue01.Size = New System.Drawing.Size(170, 20)
        Me.txtChargeFeeValue01.TabIndex = 31
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(21, 54)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(54, 13)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "Operator :"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbChargeFeeOperator
        '
        Me.cmbChargeFeeOperator.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbChargeFeeOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChargeFeeOperator.FormattingEnabled = True
        Me.cmbChargeFeeOperator.Items.AddRange(New Object() {">", "<", "="})
        Me.cmbChargeFeeOperator.Location = New System.Drawing.Point(78, 51)
        Me.cmbChargeFeeOperator.Name = "cmbChargeFeeOperator"
        Me.cmbChargeFeeOperator.Size = New System.Drawing.Size(144, 21)
        Me.cmbChargeFeeOperator.TabIndex = 30
        '
        'cmbChargeFeeValue01
        '
        Me.cmbChargeFeeValue01.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbChargeFeeValue01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChargeFeeValue01.FormattingEnabled = True
        Me.cmbChargeFeeValue01.Location = New System.Drawing.Point(78, 16)
        Me.cmbChargeFeeValue01.Name = "cmbChargeFeeValue01"
        Me.cmbChargeFeeValue01.Size = New System.Drawing.Size(256, 21)
        Me.cmbChargeFeeValue01.TabIndex = 28
        Me.cmbChargeFeeValue01.Tag = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(2, 19)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(73, 13)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "Charge Fees :"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.lblSelectStockIndicator)
        Me.GroupBox1.Controls.Add(Me.cmbBroker)
        Me.GroupBox1.Controls.Add(Me.cmbFundType)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(531, 83)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Groups"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnClear)
        Me.Panel1.Controls.Add(Me.btnScanValue)
        Me.Panel1.Location = New System.Drawing.Point(258, 527)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(268, 34)
        Me.Panel1.TabIndex = 27
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(185, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 25)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "Cancel"
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnClear.Image = My.Resources.Resources.ClearText
        Me.btnClear.Location = New System.Drawing.Point(104, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(74, 25)
        Me.btnClear.TabIndex = 17
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'btnScanValue
        '
        Me.btnScanValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnScanValue.Image = My.Resources.Resources.ZoomHS1
        Me.btnScanValue.Location = New System.Drawing.Point(7, 5)
        Me.btnScanValue.Name = "btnScanValue"
        Me.btnScanValue.Size = New System.Drawing.Size(90, 25)
        Me.btnScanValue.TabIndex = 24
        Me.btnScanValue.Text = "Screener"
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
        Me.txtEnabled.Location = New System.Drawing.Point(9, 532)
        Me.txtEnabled.Name = "txtEnabled"
        Me.txtEnabled.Size = New System.Drawing.Size(39, 20)
        Me.txtEnabled.TabIndex = 28
        Me.txtEnabled.Visible = False
        '
        'txtDisabled
        '
        Me.txtDisabled.BackColor = System.Drawing.Color.Gainsboro
        Me.txtDisabled.Location = New System.Drawing.Point(54, 532)
        Me.txtDisabled.Name = "txtDisabled"
        Me.txtDisabled.Size = New System.Drawing.Size(39, 20)
        Me.txtDisabled.TabIndex = 29
        Me.txtDisabled.Visible = False
        '
        'ToolTipHelp
        '
        Me.ToolTipHelp.IsBalloon = True
        Me.ToolTipHelp.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipHelp.ToolTipTitle = "Information"
        '
        'ToolTipContinue
        '
        Me.ToolTipContinue.IsBalloon = True
        Me.ToolTipContinue.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipContinue.ToolTipTitle = "Information"
        '
        'lblEditConditionInfo
        '
        Me.lblEditConditionInfo.AutoSize = True
        Me.lblEditConditionInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEditConditionInfo.Font = New System.Drawing.Font("Arial", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblEditConditionInfo.ForeColor = System.Drawing.Color.White
        Me.lblEditConditionInfo.Location = New System.Drawing.Point(429, 327)
        Me.lblEditConditionInfo.Name = "lblEditConditionInfo"
        Me.lblEditConditionInfo.Size = New System.Drawing.Size(189, 16)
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
        Me.btnCancelEdit.Location = New System.Drawing.Point(286, 322)
        Me.btnCancelEdit.Name = "btnCancelEdit"
        Me.btnCancelEdit.Size = New System.Drawing.Size(133, 25)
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
        Me.btnSaveEdit.Location = New System.Drawing.Point(147, 322)
        Me.btnSaveEdit.Name = "btnSaveEdit"
        Me.btnSaveEdit.Size = New System.Drawing.Size(133, 25)
        Me.btnSaveEdit.TabIndex = 35
        Me.btnSaveEdit.Tag = "0"
        Me.btnSaveEdit.Text = "Save Edit Condition"
        Me.btnSaveEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveEdit.UseVisualStyleBackColor = True
        '
        'pbHelpOnline
        '
        Me.pbHelpOnline.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbHelpOnline.BackgroundImage = My.Resources.Resources.help_circle_blue19x19
        Me.pbHelpOnline.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pbHelpOnline.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbHelpOnline.Location = New System.Drawing.Point(742, 541)
        Me.pbHelpOnline.Name = "pbHelpOnline"
        Me.pbHelpOnline.Size = New System.Drawing.Size(20, 20)
        Me.pbHelpOnline.TabIndex = 32
        Me.pbHelpOnline.TabStop = False
        Me.pbHelpOnline.Visible = False
        '
        'btnAddCondition
        '
        Me.btnAddCondition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAddCondition.ForeColor = System.Drawing.Color.Black
        Me.btnAddCondition.Image = My.Resources.Resources.list1_add
        Me.btnAddCondition.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddCondition.Location = New System.Drawing.Point(8, 322)
        Me.btnAddCondition.Name = "btnAddCondition"
        Me.btnAddCondition.Size = New System.Drawing.Size(133, 25)
        Me.btnAddCondition.TabIndex = 19
        Me.btnAddCondition.Tag = "0"
        Me.btnAddCondition.Text = "Add New Condition"
        Me.btnAddCondition.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddCondition.UseVisualStyleBackColor = True
        '
        'pnlSpecialConditions
        '
        Me.pnlSpecialConditions.Controls.Add(Me.Label2)
        Me.pnlSpecialConditions.Location = New System.Drawing.Point(10, 140)
        Me.pnlSpecialConditions.Name = "pnlSpecialConditions"
        Me.pnlSpecialConditions.Size = New System.Drawing.Size(747, 28)
        Me.pnlSpecialConditions.TabIndex = 38
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(179, 28)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Auto Render Controls Here"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(47, 55)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Fund Type :"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmConditionSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 568)
        Me.Controls.Add(Me.pnlSpecialConditions)
        Me.Controls.Add(Me.lblEditConditionInfo)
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
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConditionSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fund Screener : Condition Setting"
        Me.gbDefault.ResumeLayout(False)
        Me.gbDefault.PerformLayout()
        CType(Me.dgvConditions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbInformations.ResumeLayout(False)
        Me.pnlDisplay.ResumeLayout(False)
        Me.pnlDisplay.PerformLayout()
        Me.pnlSeeMore.ResumeLayout(False)
        Me.pnlSeeMore.PerformLayout()
        Me.tcConditions.ResumeLayout(False)
        Me.tpValuation.ResumeLayout(False)
        Me.tpValuation.PerformLayout()
        Me.tpFundamental.ResumeLayout(False)
        Me.tpFundamental.PerformLayout()
        Me.tpPerformance.ResumeLayout(False)
        Me.tpPerformance.PerformLayout()
        Me.tpChargeFees.ResumeLayout(False)
        Me.tpChargeFees.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.pbHelpOnline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSpecialConditions.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
