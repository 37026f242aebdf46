Partial Class frmTickerProperties
    Inherits SmartPortal.MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkSET100FF = New System.Windows.Forms.CheckBox
        Me.chkSET50FF = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlFilterCondition = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFilterBuyVal = New System.Windows.Forms.TextBox
        Me.txtFilterSellVal = New System.Windows.Forms.TextBox
        Me.txtFilterBuyVol = New System.Windows.Forms.TextBox
        Me.txtFilterSellVol = New System.Windows.Forms.TextBox
        Me.cmbFilterBuyVal = New System.Windows.Forms.ComboBox
        Me.cmbFilterSellVal = New System.Windows.Forms.ComboBox
        Me.cmbFilterBuyVol = New System.Windows.Forms.ComboBox
        Me.chkFilterBuyVal = New System.Windows.Forms.CheckBox
        Me.chkFilterSellVal = New System.Windows.Forms.CheckBox
        Me.chkFilterBuyVol = New System.Windows.Forms.CheckBox
        Me.chkFilterSellVol = New System.Windows.Forms.CheckBox
        Me.cmbFilterSellVol = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkSETWB = New System.Windows.Forms.CheckBox
        Me.pnlButtom = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lbStyle = New System.Windows.Forms.Label
        Me.lbBetween = New System.Windows.Forms.Label
        Me.lbRows = New System.Windows.Forms.Label
        Me.updRow = New System.Windows.Forms.NumericUpDown
        Me.cmbStyle = New System.Windows.Forms.ComboBox
        Me.lbColumns = New System.Windows.Forms.Label
        Me.lbDisplayProperties = New System.Windows.Forms.Label
        Me.lblSideStyle = New System.Windows.Forms.Label
        Me.lblColor = New System.Windows.Forms.Label
        Me.cmbColorStyle = New System.Windows.Forms.ComboBox
        Me.cmbSide = New System.Windows.Forms.ComboBox
        Me.cklbColumn = New System.Windows.Forms.CheckedListBox
        Me.chkSETTHSI = New System.Windows.Forms.CheckBox
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.rdbBoard = New System.Windows.Forms.RadioButton
        Me.rdbFilter = New System.Windows.Forms.RadioButton
        Me.rdbStock = New System.Windows.Forms.RadioButton
        Me.rdbPortfolio = New System.Windows.Forms.RadioButton
        Me.rdbAll = New System.Windows.Forms.RadioButton
        Me.chkSETCLMV = New System.Windows.Forms.CheckBox
        Me.pnlFilter = New System.Windows.Forms.Panel
        Me.pnlFilterGroup = New System.Windows.Forms.Panel
        Me.pnlConditionFilterRight = New System.Windows.Forms.Panel
        Me.pnlConditionFilterMiddle = New System.Windows.Forms.Panel
        Me.pnlConditionFilterLeft = New System.Windows.Forms.Panel
        Me.pnlChg = New System.Windows.Forms.Panel
        Me.ckbChgUp = New System.Windows.Forms.CheckBox
        Me.ckbChgDown = New System.Windows.Forms.CheckBox
        Me.ckbNoChg = New System.Windows.Forms.CheckBox
        Me.TreeViewIndustry = New System.Windows.Forms.TreeView
        Me.lbFilterDetail = New System.Windows.Forms.Label
        Me.pnlAll = New System.Windows.Forms.Panel
        Me.lblAllSymbolExcludeDW = New System.Windows.Forms.Label
        Me.lbAllDetail = New System.Windows.Forms.Label
        Me.pnlBoard = New System.Windows.Forms.Panel
        Me.lblBoardExcludeDW = New System.Windows.Forms.Label
        Me.lbBoardDetail = New System.Windows.Forms.Label
        Me.pnlStock = New System.Windows.Forms.Panel
        Me.lblStockExcludeDW = New System.Windows.Forms.Label
        Me.cmbSymbol = New System.Windows.Forms.ComboBox
        Me.ListBoxSymbol = New System.Windows.Forms.ListBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lbSymbol = New System.Windows.Forms.Label
        Me.lbStockDetail = New System.Windows.Forms.Label
        Me.pnlPortfolio = New System.Windows.Forms.Panel
        Me.lblPortfolioExcludeDW = New System.Windows.Forms.Label
        Me.lbPortfilioDetail = New System.Windows.Forms.Label
        Me.chksSET = New System.Windows.Forms.CheckBox
        Me.ckbDerivativeWarrant = New System.Windows.Forms.CheckBox
        Me.chkSETHD = New System.Windows.Forms.CheckBox
        Me.ckbSet = New System.Windows.Forms.CheckBox
        Me.ckbForeign = New System.Windows.Forms.CheckBox
        Me.ckbIndustry = New System.Windows.Forms.CheckBox
        Me.ckbTfexOption = New System.Windows.Forms.CheckBox
        Me.ckbMai = New System.Windows.Forms.CheckBox
        Me.ckbWarrant = New System.Windows.Forms.CheckBox
        Me.ckbSet100 = New System.Windows.Forms.CheckBox
        Me.ckbSet50 = New System.Windows.Forms.CheckBox
        Me.ckbtfexfuture = New System.Windows.Forms.CheckBox
        Me.chkDR = New System.Windows.Forms.CheckBox
        Me.chkETF = New System.Windows.Forms.CheckBox
        Me.chkLIETF = New System.Windows.Forms.CheckBox
        Me.Panel2.SuspendLayout()
        Me.pnlFilterCondition.SuspendLayout()
        Me.pnlButtom.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.updRow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.pnlFilterGroup.SuspendLayout()
        Me.pnlChg.SuspendLayout()
        Me.pnlAll.SuspendLayout()
        Me.pnlBoard.SuspendLayout()
        Me.pnlStock.SuspendLayout()
        Me.pnlPortfolio.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkSET100FF
        '
        Me.chkSET100FF.AutoSize = True
        Me.chkSET100FF.BackColor = System.Drawing.SystemColors.Control
        Me.chkSET100FF.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSET100FF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkSET100FF.Location = New System.Drawing.Point(734, 379)
        Me.chkSET100FF.Name = "chkSET100FF"
        Me.chkSET100FF.Size = New System.Drawing.Size(74, 17)
        Me.chkSET100FF.TabIndex = 21
        Me.chkSET100FF.Text = "SET100FF"
        Me.chkSET100FF.UseVisualStyleBackColor = False
        '
        'chkSET50FF
        '
        Me.chkSET50FF.AutoSize = True
        Me.chkSET50FF.BackColor = System.Drawing.SystemColors.Control
        Me.chkSET50FF.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSET50FF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkSET50FF.Location = New System.Drawing.Point(734, 359)
        Me.chkSET50FF.Name = "chkSET50FF"
        Me.chkSET50FF.Size = New System.Drawing.Size(68, 17)
        Me.chkSET50FF.TabIndex = 20
        Me.chkSET50FF.Text = "SET50FF"
        Me.chkSET50FF.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.DarkGray
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.pnlFilterCondition)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Location = New System.Drawing.Point(5, 399)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(479, 145)
        Me.Panel2.TabIndex = 8
        '
        'pnlFilterCondition
        '
        Me.pnlFilterCondition.BackColor = System.Drawing.Color.LightGray
        Me.pnlFilterCondition.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFilterCondition.Controls.Add(Me.Label4)
        Me.pnlFilterCondition.Controls.Add(Me.Label3)
        Me.pnlFilterCondition.Controls.Add(Me.Label2)
        Me.pnlFilterCondition.Controls.Add(Me.Label1)
        Me.pnlFilterCondition.Controls.Add(Me.txtFilterBuyVal)
        Me.pnlFilterCondition.Controls.Add(Me.txtFilterSellVal)
        Me.pnlFilterCondition.Controls.Add(Me.txtFilterBuyVol)
        Me.pnlFilterCondition.Controls.Add(Me.txtFilterSellVol)
        Me.pnlFilterCondition.Controls.Add(Me.cmbFilterBuyVal)
        Me.pnlFilterCondition.Controls.Add(Me.cmbFilterSellVal)
        Me.pnlFilterCondition.Controls.Add(Me.cmbFilterBuyVol)
        Me.pnlFilterCondition.Controls.Add(Me.chkFilterBuyVal)
        Me.pnlFilterCondition.Controls.Add(Me.chkFilterSellVal)
        Me.pnlFilterCondition.Controls.Add(Me.chkFilterBuyVol)
        Me.pnlFilterCondition.Controls.Add(Me.chkFilterSellVol)
        Me.pnlFilterCondition.Controls.Add(Me.cmbFilterSellVol)
        Me.pnlFilterCondition.Location = New System.Drawing.Point(3, 29)
        Me.pnlFilterCondition.Name = "pnlFilterCondition"
        Me.pnlFilterCondition.Size = New System.Drawing.Size(471, 107)
        Me.pnlFilterCondition.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(303, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 13)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "฿"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(303, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "฿"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(303, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Shares"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(303, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Shares"
        '
        'txtFilterBuyVal
        '
        Me.txtFilterBuyVal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterBuyVal.Location = New System.Drawing.Point(146, 73)
        Me.txtFilterBuyVal.MaxLength = 20
        Me.txtFilterBuyVal.Name = "txtFilterBuyVal"
        Me.txtFilterBuyVal.Size = New System.Drawing.Size(149, 21)
        Me.txtFilterBuyVal.TabIndex = 13
        '
        'txtFilterSellVal
        '
        Me.txtFilterSellVal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterSellVal.Location = New System.Drawing.Point(146, 50)
        Me.txtFilterSellVal.MaxLength = 20
        Me.txtFilterSellVal.Name = "txtFilterSellVal"
        Me.txtFilterSellVal.Size = New System.Drawing.Size(149, 21)
        Me.txtFilterSellVal.TabIndex = 12
        '
        'txtFilterBuyVol
        '
        Me.txtFilterBuyVol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterBuyVol.Location = New System.Drawing.Point(146, 27)
        Me.txtFilterBuyVol.MaxLength = 20
        Me.txtFilterBuyVol.Name = "txtFilterBuyVol"
        Me.txtFilterBuyVol.Size = New System.Drawing.Size(149, 21)
        Me.txtFilterBuyVol.TabIndex = 11
        '
        'txtFilterSellVol
        '
        Me.txtFilterSellVol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterSellVol.Location = New System.Drawing.Point(146, 4)
        Me.txtFilterSellVol.MaxLength = 20
        Me.txtFilterSellVol.Name = "txtFilterSellVol"
        Me.txtFilterSellVol.Size = New System.Drawing.Size(149, 21)
        Me.txtFilterSellVol.TabIndex = 10
        '
        'cmbFilterBuyVal
        '
        Me.cmbFilterBuyVal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterBuyVal.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbFilterBuyVal.FormattingEnabled = True
        Me.cmbFilterBuyVal.Items.AddRange(New Object() {">", "<", ">=", "<="})
        Me.cmbFilterBuyVal.Location = New System.Drawing.Point(80, 73)
        Me.cmbFilterBuyVal.Name = "cmbFilterBuyVal"
        Me.cmbFilterBuyVal.Size = New System.Drawing.Size(50, 21)
        Me.cmbFilterBuyVal.TabIndex = 9
        '
        'cmbFilterSellVal
        '
        Me.cmbFilterSellVal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterSellVal.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbFilterSellVal.FormattingEnabled = True
        Me.cmbFilterSellVal.Items.AddRange(New Object() {">", "<", ">=", "<="})
        Me.cmbFilterSellVal.Location = New System.Drawing.Point(80, 50)
        Me.cmbFilterSellVal.Name = "cmbFilterSellVal"
        Me.cmbFilterSellVal.Size = New System.Drawing.Size(50, 21)
        Me.cmbFilterSellVal.TabIndex = 8
        '
        'cmbFilterBuyVol
        '
        Me.cmbFilterBuyVol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterBuyVol.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbFilterBuyVol.FormattingEnabled = True
        Me.cmbFilterBuyVol.Items.AddRange(New Object() {">", "<", ">=", "<="})
        Me.cmbFilterBuyVol.Location = New System.Drawing.Point(80, 27)
        Me.cmbFilterBuyVol.Name = "cmbFilterBuyVol"
        Me.cmbFilterBuyVol.Size = New System.Drawing.Size(50, 21)
        Me.cmbFilterBuyVol.TabIndex = 7
        '
        'chkFilterBuyVal
        '
        Me.chkFilterBuyVal.AutoSize = True
        Me.chkFilterBuyVal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFilterBuyVal.Location = New System.Drawing.Point(6, 75)
        Me.chkFilterBuyVal.Name = "chkFilterBuyVal"
        Me.chkFilterBuyVal.Size = New System.Drawing.Size(52, 17)
        Me.chkFilterBuyVal.TabIndex = 6
        Me.chkFilterBuyVal.Text = "B_Val"
        Me.chkFilterBuyVal.UseVisualStyleBackColor = True
        '
        'chkFilterSellVal
        '
        Me.chkFilterSellVal.AutoSize = True
        Me.chkFilterSellVal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFilterSellVal.Location = New System.Drawing.Point(6, 52)
        Me.chkFilterSellVal.Name = "chkFilterSellVal"
        Me.chkFilterSellVal.Size = New System.Drawing.Size(52, 17)
        Me.chkFilterSellVal.TabIndex = 5
        Me.chkFilterSellVal.Text = "S_Val"
        Me.chkFilterSellVal.UseVisualStyleBackColor = True
        '
        'chkFilterBuyVol
        '
        Me.chkFilterBuyVol.AutoSize = True
        Me.chkFilterBuyVol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFilterBuyVol.Location = New System.Drawing.Point(6, 29)
        Me.chkFilterBuyVol.Name = "chkFilterBuyVol"
        Me.chkFilterBuyVol.Size = New System.Drawing.Size(52, 17)
        Me.chkFilterBuyVol.TabIndex = 4
        Me.chkFilterBuyVol.Text = "B_Vol"
        Me.chkFilterBuyVol.UseVisualStyleBackColor = True
        '
        'chkFilterSellVol
        '
        Me.chkFilterSellVol.AutoSize = True
        Me.chkFilterSellVol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFilterSellVol.Location = New System.Drawing.Point(6, 6)
        Me.chkFilterSellVol.Name = "chkFilterSellVol"
        Me.chkFilterSellVol.Size = New System.Drawing.Size(52, 17)
        Me.chkFilterSellVol.TabIndex = 3
        Me.chkFilterSellVol.Text = "S_Vol"
        Me.chkFilterSellVol.UseVisualStyleBackColor = True
        '
        'cmbFilterSellVol
        '
        Me.cmbFilterSellVol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterSellVol.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbFilterSellVol.FormattingEnabled = True
        Me.cmbFilterSellVol.Items.AddRange(New Object() {">", "<", ">=", "<="})
        Me.cmbFilterSellVol.Location = New System.Drawing.Point(80, 4)
        Me.cmbFilterSellVol.Name = "cmbFilterSellVol"
        Me.cmbFilterSellVol.Size = New System.Drawing.Size(50, 21)
        Me.cmbFilterSellVol.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(6, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Filter : Conditions"
        '
        'chkSETWB
        '
        Me.chkSETWB.AutoSize = True
        Me.chkSETWB.BackColor = System.Drawing.SystemColors.Control
        Me.chkSETWB.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSETWB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkSETWB.Location = New System.Drawing.Point(579, 439)
        Me.chkSETWB.Name = "chkSETWB"
        Me.chkSETWB.Size = New System.Drawing.Size(60, 17)
        Me.chkSETWB.TabIndex = 19
        Me.chkSETWB.Text = "SETWB"
        Me.chkSETWB.UseVisualStyleBackColor = False
        '
        'pnlButtom
        '
        Me.pnlButtom.BackColor = System.Drawing.Color.DarkGray
        Me.pnlButtom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlButtom.Controls.Add(Me.Panel1)
        Me.pnlButtom.Controls.Add(Me.lbColumns)
        Me.pnlButtom.Controls.Add(Me.lbDisplayProperties)
        Me.pnlButtom.Controls.Add(Me.lblSideStyle)
        Me.pnlButtom.Controls.Add(Me.lblColor)
        Me.pnlButtom.Controls.Add(Me.cmbColorStyle)
        Me.pnlButtom.Controls.Add(Me.cmbSide)
        Me.pnlButtom.Controls.Add(Me.cklbColumn)
        Me.pnlButtom.Location = New System.Drawing.Point(5, 256)
        Me.pnlButtom.Name = "pnlButtom"
        Me.pnlButtom.Size = New System.Drawing.Size(479, 140)
        Me.pnlButtom.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.LightGray
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lbStyle)
        Me.Panel1.Controls.Add(Me.lbBetween)
        Me.Panel1.Controls.Add(Me.lbRows)
        Me.Panel1.Controls.Add(Me.updRow)
        Me.Panel1.Controls.Add(Me.cmbStyle)
        Me.Panel1.Location = New System.Drawing.Point(268, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(206, 105)
        Me.Panel1.TabIndex = 1
        '
        'lbStyle
        '
        Me.lbStyle.AutoSize = True
        Me.lbStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbStyle.Location = New System.Drawing.Point(3, 12)
        Me.lbStyle.Name = "lbStyle"
        Me.lbStyle.Size = New System.Drawing.Size(42, 13)
        Me.lbStyle.TabIndex = 2
        Me.lbStyle.Text = "Style :"
        '
        'lbBetween
        '
        Me.lbBetween.AutoSize = True
        Me.lbBetween.Font = New System.Drawing.Font("Tahoma", 7.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbBetween.ForeColor = System.Drawing.Color.Black
        Me.lbBetween.Location = New System.Drawing.Point(17, 63)
        Me.lbBetween.Name = "lbBetween"
        Me.lbBetween.Size = New System.Drawing.Size(84, 12)
        Me.lbBetween.TabIndex = 6
        Me.lbBetween.Text = "[Between x - x]"
        '
        'lbRows
        '
        Me.lbRows.AutoSize = True
        Me.lbRows.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbRows.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbRows.Location = New System.Drawing.Point(2, 40)
        Me.lbRows.Name = "lbRows"
        Me.lbRows.Size = New System.Drawing.Size(43, 13)
        Me.lbRows.TabIndex = 4
        Me.lbRows.Text = "Rows :"
        '
        'updRow
        '
        Me.updRow.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.updRow.Location = New System.Drawing.Point(48, 37)
        Me.updRow.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.updRow.Name = "updRow"
        Me.updRow.Size = New System.Drawing.Size(95, 20)
        Me.updRow.TabIndex = 8
        '
        'cmbStyle
        '
        Me.cmbStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStyle.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbStyle.FormattingEnabled = True
        Me.cmbStyle.Items.AddRange(New Object() {"Waterfall", "Replace"})
        Me.cmbStyle.Location = New System.Drawing.Point(47, 8)
        Me.cmbStyle.Name = "cmbStyle"
        Me.cmbStyle.Size = New System.Drawing.Size(96, 21)
        Me.cmbStyle.TabIndex = 3
        '
        'lbColumns
        '
        Me.lbColumns.AutoSize = True
        Me.lbColumns.BackColor = System.Drawing.Color.Transparent
        Me.lbColumns.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbColumns.ForeColor = System.Drawing.Color.Black
        Me.lbColumns.Location = New System.Drawing.Point(124, 8)
        Me.lbColumns.Name = "lbColumns"
        Me.lbColumns.Size = New System.Drawing.Size(88, 13)
        Me.lbColumns.TabIndex = 4
        Me.lbColumns.Text = "Show Columns"
        '
        'lbDisplayProperties
        '
        Me.lbDisplayProperties.AutoSize = True
        Me.lbDisplayProperties.BackColor = System.Drawing.Color.Transparent
        Me.lbDisplayProperties.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbDisplayProperties.ForeColor = System.Drawing.Color.Black
        Me.lbDisplayProperties.Location = New System.Drawing.Point(6, 8)
        Me.lbDisplayProperties.Name = "lbDisplayProperties"
        Me.lbDisplayProperties.Size = New System.Drawing.Size(116, 13)
        Me.lbDisplayProperties.TabIndex = 3
        Me.lbDisplayProperties.Text = "Display Properties :"
        '
        'lblSideStyle
        '
        Me.lblSideStyle.AutoSize = True
        Me.lblSideStyle.BackColor = System.Drawing.Color.LightGray
        Me.lblSideStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSideStyle.Location = New System.Drawing.Point(115, 68)
        Me.lblSideStyle.Name = "lblSideStyle"
        Me.lblSideStyle.Size = New System.Drawing.Size(38, 13)
        Me.lblSideStyle.TabIndex = 12
        Me.lblSideStyle.Text = "Style :"
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.BackColor = System.Drawing.Color.LightGray
        Me.lblColor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor.Location = New System.Drawing.Point(115, 90)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(39, 13)
        Me.lblColor.TabIndex = 11
        Me.lblColor.Text = "Color :"
        '
        'cmbColorStyle
        '
        Me.cmbColorStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColorStyle.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbColorStyle.FormattingEnabled = True
        Me.cmbColorStyle.Items.AddRange(New Object() {"None", "Side Color"})
        Me.cmbColorStyle.Location = New System.Drawing.Point(154, 89)
        Me.cmbColorStyle.Name = "cmbColorStyle"
        Me.cmbColorStyle.Size = New System.Drawing.Size(99, 21)
        Me.cmbColorStyle.TabIndex = 10
        '
        'cmbSide
        '
        Me.cmbSide.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSide.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbSide.FormattingEnabled = True
        Me.cmbSide.Items.AddRange(New Object() {"+/-", "B/S"})
        Me.cmbSide.Location = New System.Drawing.Point(154, 65)
        Me.cmbSide.Name = "cmbSide"
        Me.cmbSide.Size = New System.Drawing.Size(99, 21)
        Me.cmbSide.TabIndex = 1
        '
        'cklbColumn
        '
        Me.cklbColumn.BackColor = System.Drawing.Color.LightGray
        Me.cklbColumn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cklbColumn.CheckOnClick = True
        Me.cklbColumn.ColumnWidth = 80
        Me.cklbColumn.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cklbColumn.FormattingEnabled = True
        Me.cklbColumn.Items.AddRange(New Object() {"Symbol", "Volume", "Last", "Chg", "%Chg", "Time", "Side", "Value"})
        Me.cklbColumn.Location = New System.Drawing.Point(4, 29)
        Me.cklbColumn.MultiColumn = True
        Me.cklbColumn.Name = "cklbColumn"
        Me.cklbColumn.Size = New System.Drawing.Size(261, 104)
        Me.cklbColumn.TabIndex = 9
        '
        'chkSETTHSI
        '
        Me.chkSETTHSI.AutoSize = True
        Me.chkSETTHSI.BackColor = System.Drawing.SystemColors.Control
        Me.chkSETTHSI.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSETTHSI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkSETTHSI.Location = New System.Drawing.Point(653, 359)
        Me.chkSETTHSI.Name = "chkSETTHSI"
        Me.chkSETTHSI.Size = New System.Drawing.Size(67, 17)
        Me.chkSETTHSI.TabIndex = 18
        Me.chkSETTHSI.Text = "SETTHSI"
        Me.chkSETTHSI.UseVisualStyleBackColor = False
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.DarkGray
        Me.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTop.Controls.Add(Me.rdbBoard)
        Me.pnlTop.Controls.Add(Me.rdbFilter)
        Me.pnlTop.Controls.Add(Me.rdbStock)
        Me.pnlTop.Controls.Add(Me.rdbPortfolio)
        Me.pnlTop.Controls.Add(Me.rdbAll)
        Me.pnlTop.Location = New System.Drawing.Point(5, 21)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(479, 29)
        Me.pnlTop.TabIndex = 0
        '
        'rdbBoard
        '
        Me.rdbBoard.AutoSize = True
        Me.rdbBoard.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbBoard.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rdbBoard.Location = New System.Drawing.Point(251, 5)
        Me.rdbBoard.Name = "rdbBoard"
        Me.rdbBoard.Size = New System.Drawing.Size(58, 17)
        Me.rdbBoard.TabIndex = 1
        Me.rdbBoard.TabStop = True
        Me.rdbBoard.Text = "Board"
        Me.rdbBoard.UseVisualStyleBackColor = True
        '
        'rdbFilter
        '
        Me.rdbFilter.AutoSize = True
        Me.rdbFilter.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbFilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rdbFilter.Location = New System.Drawing.Point(82, 5)
        Me.rdbFilter.Name = "rdbFilter"
        Me.rdbFilter.Size = New System.Drawing.Size(54, 17)
        Me.rdbFilter.TabIndex = 1
        Me.rdbFilter.TabStop = True
        Me.rdbFilter.Text = "Filter"
        Me.rdbFilter.UseVisualStyleBackColor = True
        '
        'rdbStock
        '
        Me.rdbStock.AutoSize = True
        Me.rdbStock.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbStock.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rdbStock.Location = New System.Drawing.Point(164, 5)
        Me.rdbStock.Name = "rdbStock"
        Me.rdbStock.Size = New System.Drawing.Size(67, 17)
        Me.rdbStock.TabIndex = 1
        Me.rdbStock.TabStop = True
        Me.rdbStock.Text = "Symbol"
        Me.rdbStock.UseVisualStyleBackColor = True
        '
        'rdbPortfolio
        '
        Me.rdbPortfolio.AutoSize = True
        Me.rdbPortfolio.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbPortfolio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rdbPortfolio.Location = New System.Drawing.Point(330, 5)
        Me.rdbPortfolio.Name = "rdbPortfolio"
        Me.rdbPortfolio.Size = New System.Drawing.Size(73, 17)
        Me.rdbPortfolio.TabIndex = 1
        Me.rdbPortfolio.TabStop = True
        Me.rdbPortfolio.Text = "Portfolio"
        Me.rdbPortfolio.UseVisualStyleBackColor = True
        '
        'rdbAll
        '
        Me.rdbAll.AutoSize = True
        Me.rdbAll.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbAll.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rdbAll.Location = New System.Drawing.Point(9, 5)
        Me.rdbAll.Name = "rdbAll"
        Me.rdbAll.Size = New System.Drawing.Size(39, 17)
        Me.rdbAll.TabIndex = 1
        Me.rdbAll.TabStop = True
        Me.rdbAll.Text = "All"
        Me.rdbAll.UseVisualStyleBackColor = True
        '
        'chkSETCLMV
        '
        Me.chkSETCLMV.AutoSize = True
        Me.chkSETCLMV.BackColor = System.Drawing.SystemColors.Control
        Me.chkSETCLMV.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSETCLMV.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkSETCLMV.Location = New System.Drawing.Point(579, 459)
        Me.chkSETCLMV.Name = "chkSETCLMV"
        Me.chkSETCLMV.Size = New System.Drawing.Size(70, 17)
        Me.chkSETCLMV.TabIndex = 17
        Me.chkSETCLMV.Text = "SETCLMV"
        Me.chkSETCLMV.UseVisualStyleBackColor = False
        '
        'pnlFilter
        '
        Me.pnlFilter.BackColor = System.Drawing.Color.DarkGray
        Me.pnlFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFilter.Controls.Add(Me.pnlFilterGroup)
        Me.pnlFilter.Controls.Add(Me.pnlChg)
        Me.pnlFilter.Controls.Add(Me.TreeViewIndustry)
        Me.pnlFilter.Controls.Add(Me.lbFilterDetail)
        Me.pnlFilter.Location = New System.Drawing.Point(5, 53)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(479, 200)
        Me.pnlFilter.TabIndex = 1
        '
        'pnlFilterGroup
        '
        Me.pnlFilterGroup.BackColor = System.Drawing.Color.LightGray
        Me.pnlFilterGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFilterGroup.Controls.Add(Me.pnlConditionFilterRight)
        Me.pnlFilterGroup.Controls.Add(Me.pnlConditionFilterMiddle)
        Me.pnlFilterGroup.Controls.Add(Me.pnlConditionFilterLeft)
        Me.pnlFilterGroup.Location = New System.Drawing.Point(2, 48)
        Me.pnlFilterGroup.Name = "pnlFilterGroup"
        Me.pnlFilterGroup.Size = New System.Drawing.Size(325, 147)
        Me.pnlFilterGroup.TabIndex = 8
        '
        'pnlConditionFilterRight
        '
        Me.pnlConditionFilterRight.BackColor = System.Drawing.Color.Transparent
        Me.pnlConditionFilterRight.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlConditionFilterRight.Location = New System.Drawing.Point(216, 0)
        Me.pnlConditionFilterRight.Name = "pnlConditionFilterRight"
        Me.pnlConditionFilterRight.Size = New System.Drawing.Size(108, 145)
        Me.pnlConditionFilterRight.TabIndex = 2
        '
        'pnlConditionFilterMiddle
        '
        Me.pnlConditionFilterMiddle.BackColor = System.Drawing.Color.Transparent
        Me.pnlConditionFilterMiddle.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlConditionFilterMiddle.Location = New System.Drawing.Point(108, 0)
        Me.pnlConditionFilterMiddle.Name = "pnlConditionFilterMiddle"
        Me.pnlConditionFilterMiddle.Size = New System.Drawing.Size(108, 145)
        Me.pnlConditionFilterMiddle.TabIndex = 1
        '
        'pnlConditionFilterLeft
        '
        Me.pnlConditionFilterLeft.BackColor = System.Drawing.Color.Transparent
        Me.pnlConditionFilterLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlConditionFilterLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlConditionFilterLeft.Name = "pnlConditionFilterLeft"
        Me.pnlConditionFilterLeft.Size = New System.Drawing.Size(108, 145)
        Me.pnlConditionFilterLeft.TabIndex = 0
        '
        'pnlChg
        '
        Me.pnlChg.BackColor = System.Drawing.Color.DarkGray
        Me.pnlChg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlChg.Controls.Add(Me.ckbChgUp)
        Me.pnlChg.Controls.Add(Me.ckbChgDown)
        Me.pnlChg.Controls.Add(Me.ckbNoChg)
        Me.pnlChg.ForeColor = System.Drawing.Color.Gray
        Me.pnlChg.Location = New System.Drawing.Point(2, 24)
        Me.pnlChg.Name = "pnlChg"
        Me.pnlChg.Size = New System.Drawing.Size(325, 22)
        Me.pnlChg.TabIndex = 8
        '
        'ckbChgUp
        '
        Me.ckbChgUp.AutoSize = True
        Me.ckbChgUp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbChgUp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbChgUp.Location = New System.Drawing.Point(5, 3)
        Me.ckbChgUp.Name = "ckbChgUp"
        Me.ckbChgUp.Size = New System.Drawing.Size(53, 17)
        Me.ckbChgUp.TabIndex = 1
        Me.ckbChgUp.Text = "Chg+"
        Me.ckbChgUp.UseVisualStyleBackColor = True
        '
        'ckbChgDown
        '
        Me.ckbChgDown.AutoSize = True
        Me.ckbChgDown.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbChgDown.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbChgDown.Location = New System.Drawing.Point(65, 3)
        Me.ckbChgDown.Name = "ckbChgDown"
        Me.ckbChgDown.Size = New System.Drawing.Size(49, 17)
        Me.ckbChgDown.TabIndex = 2
        Me.ckbChgDown.Text = "Chg-"
        Me.ckbChgDown.UseVisualStyleBackColor = True
        '
        'ckbNoChg
        '
        Me.ckbNoChg.AutoSize = True
        Me.ckbNoChg.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbNoChg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbNoChg.Location = New System.Drawing.Point(122, 3)
        Me.ckbNoChg.Name = "ckbNoChg"
        Me.ckbNoChg.Size = New System.Drawing.Size(61, 17)
        Me.ckbNoChg.TabIndex = 3
        Me.ckbNoChg.Text = "No Chg"
        Me.ckbNoChg.UseVisualStyleBackColor = True
        '
        'TreeViewIndustry
        '
        Me.TreeViewIndustry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewIndustry.BackColor = System.Drawing.Color.LightGray
        Me.TreeViewIndustry.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeViewIndustry.CheckBoxes = True
        Me.TreeViewIndustry.Font = New System.Drawing.Font("Tahoma", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TreeViewIndustry.Location = New System.Drawing.Point(330, 24)
        Me.TreeViewIndustry.Name = "TreeViewIndustry"
        Me.TreeViewIndustry.Size = New System.Drawing.Size(144, 171)
        Me.TreeViewIndustry.TabIndex = 14
        '
        'lbFilterDetail
        '
        Me.lbFilterDetail.AutoSize = True
        Me.lbFilterDetail.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbFilterDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbFilterDetail.Location = New System.Drawing.Point(7, 6)
        Me.lbFilterDetail.Name = "lbFilterDetail"
        Me.lbFilterDetail.Size = New System.Drawing.Size(236, 13)
        Me.lbFilterDetail.TabIndex = 0
        Me.lbFilterDetail.Text = "Display symbol that matched conditions." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'pnlAll
        '
        Me.pnlAll.BackColor = System.Drawing.Color.DarkGray
        Me.pnlAll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlAll.Controls.Add(Me.lblAllSymbolExcludeDW)
        Me.pnlAll.Controls.Add(Me.lbAllDetail)
        Me.pnlAll.Location = New System.Drawing.Point(5, 53)
        Me.pnlAll.Name = "pnlAll"
        Me.pnlAll.Size = New System.Drawing.Size(479, 200)
        Me.pnlAll.TabIndex = 5
        '
        'lblAllSymbolExcludeDW
        '
        Me.lblAllSymbolExcludeDW.AutoSize = True
        Me.lblAllSymbolExcludeDW.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAllSymbolExcludeDW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblAllSymbolExcludeDW.Location = New System.Drawing.Point(7, 28)
        Me.lblAllSymbolExcludeDW.Name = "lblAllSymbolExcludeDW"
        Me.lblAllSymbolExcludeDW.Size = New System.Drawing.Size(28, 13)
        Me.lblAllSymbolExcludeDW.TabIndex = 1
        Me.lblAllSymbolExcludeDW.Text = "{0}"
        '
        'lbAllDetail
        '
        Me.lbAllDetail.AutoSize = True
        Me.lbAllDetail.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbAllDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbAllDetail.Location = New System.Drawing.Point(7, 6)
        Me.lbAllDetail.Name = "lbAllDetail"
        Me.lbAllDetail.Size = New System.Drawing.Size(111, 13)
        Me.lbAllDetail.TabIndex = 0
        Me.lbAllDetail.Text = "Display all symbol."
        '
        'pnlBoard
        '
        Me.pnlBoard.BackColor = System.Drawing.Color.DarkGray
        Me.pnlBoard.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBoard.Controls.Add(Me.lblBoardExcludeDW)
        Me.pnlBoard.Controls.Add(Me.lbBoardDetail)
        Me.pnlBoard.Location = New System.Drawing.Point(5, 53)
        Me.pnlBoard.Name = "pnlBoard"
        Me.pnlBoard.Size = New System.Drawing.Size(479, 200)
        Me.pnlBoard.TabIndex = 1
        '
        'lblBoardExcludeDW
        '
        Me.lblBoardExcludeDW.AutoSize = True
        Me.lblBoardExcludeDW.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblBoardExcludeDW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblBoardExcludeDW.Location = New System.Drawing.Point(7, 40)
        Me.lblBoardExcludeDW.Name = "lblBoardExcludeDW"
        Me.lblBoardExcludeDW.Size = New System.Drawing.Size(28, 13)
        Me.lblBoardExcludeDW.TabIndex = 1
        Me.lblBoardExcludeDW.Text = "{0}"
        '
        'lbBoardDetail
        '
        Me.lbBoardDetail.AutoSize = True
        Me.lbBoardDetail.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbBoardDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbBoardDetail.Location = New System.Drawing.Point(7, 6)
        Me.lbBoardDetail.Name = "lbBoardDetail"
        Me.lbBoardDetail.Size = New System.Drawing.Size(258, 26)
        Me.lbBoardDetail.TabIndex = 0
        Me.lbBoardDetail.Text = "Display all symbol that contained  in price of " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "stockquote template."
        '
        'pnlStock
        '
        Me.pnlStock.BackColor = System.Drawing.Color.DarkGray
        Me.pnlStock.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStock.Controls.Add(Me.lblStockExcludeDW)
        Me.pnlStock.Controls.Add(Me.cmbSymbol)
        Me.pnlStock.Controls.Add(Me.ListBoxSymbol)
        Me.pnlStock.Controls.Add(Me.btnClear)
        Me.pnlStock.Controls.Add(Me.btnRemove)
        Me.pnlStock.Controls.Add(Me.btnAdd)
        Me.pnlStock.Controls.Add(Me.lbSymbol)
        Me.pnlStock.Controls.Add(Me.lbStockDetail)
        Me.pnlStock.Location = New System.Drawing.Point(5, 53)
        Me.pnlStock.Name = "pnlStock"
        Me.pnlStock.Size = New System.Drawing.Size(479, 200)
        Me.pnlStock.TabIndex = 6
        '
        'lblStockExcludeDW
        '
        Me.lblStockExcludeDW.AutoSize = True
        Me.lblStockExcludeDW.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblStockExcludeDW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblStockExcludeDW.Location = New System.Drawing.Point(7, 29)
        Me.lblStockExcludeDW.Name = "lblStockExcludeDW"
        Me.lblStockExcludeDW.Size = New System.Drawing.Size(28, 13)
        Me.lblStockExcludeDW.TabIndex = 7
        Me.lblStockExcludeDW.Text = "{0}"
        '
        'cmbSymbol
        '
        Me.cmbSymbol.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbSymbol.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbSymbol.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbSymbol.FormattingEnabled = True
        Me.cmbSymbol.Location = New System.Drawing.Point(69, 55)
        Me.cmbSymbol.Name = "cmbSymbol"
        Me.cmbSymbol.Size = New System.Drawing.Size(126, 21)
        Me.cmbSymbol.TabIndex = 1
        '
        'ListBoxSymbol
        '
        Me.ListBoxSymbol.BackColor = System.Drawing.Color.LightGray
        Me.ListBoxSymbol.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ListBoxSymbol.FormattingEnabled = True
        Me.ListBoxSymbol.Location = New System.Drawing.Point(201, 54)
        Me.ListBoxSymbol.Name = "ListBoxSymbol"
        Me.ListBoxSymbol.ScrollAlwaysVisible = True
        Me.ListBoxSymbol.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxSymbol.Size = New System.Drawing.Size(272, 134)
        Me.ListBoxSymbol.Sorted = True
        Me.ListBoxSymbol.TabIndex = 6
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.LightGray
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClear.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnClear.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnClear.Location = New System.Drawing.Point(123, 153)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(73, 23)
        Me.btnClear.TabIndex = 5
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = False
        '
        'btnRemove
        '
        Me.btnRemove.BackColor = System.Drawing.Color.LightGray
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnRemove.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnRemove.Location = New System.Drawing.Point(123, 124)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(73, 23)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = False
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.Color.LightGray
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAdd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnAdd.Location = New System.Drawing.Point(123, 94)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(73, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = False
        '
        'lbSymbol
        '
        Me.lbSymbol.AutoSize = True
        Me.lbSymbol.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbSymbol.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbSymbol.Location = New System.Drawing.Point(6, 57)
        Me.lbSymbol.Name = "lbSymbol"
        Me.lbSymbol.Size = New System.Drawing.Size(55, 13)
        Me.lbSymbol.TabIndex = 2
        Me.lbSymbol.Text = "Symbol :"
        '
        'lbStockDetail
        '
        Me.lbStockDetail.AutoSize = True
        Me.lbStockDetail.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbStockDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbStockDetail.Location = New System.Drawing.Point(7, 6)
        Me.lbStockDetail.Name = "lbStockDetail"
        Me.lbStockDetail.Size = New System.Drawing.Size(236, 13)
        Me.lbStockDetail.TabIndex = 0
        Me.lbStockDetail.Text = "Enter your symbol and click 'add' button."
        '
        'pnlPortfolio
        '
        Me.pnlPortfolio.BackColor = System.Drawing.Color.DarkGray
        Me.pnlPortfolio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPortfolio.Controls.Add(Me.lblPortfolioExcludeDW)
        Me.pnlPortfolio.Controls.Add(Me.lbPortfilioDetail)
        Me.pnlPortfolio.Location = New System.Drawing.Point(5, 53)
        Me.pnlPortfolio.Name = "pnlPortfolio"
        Me.pnlPortfolio.Size = New System.Drawing.Size(479, 200)
        Me.pnlPortfolio.TabIndex = 7
        '
        'lblPortfolioExcludeDW
        '
        Me.lblPortfolioExcludeDW.AutoSize = True
        Me.lblPortfolioExcludeDW.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPortfolioExcludeDW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPortfolioExcludeDW.Location = New System.Drawing.Point(7, 29)
        Me.lblPortfolioExcludeDW.Name = "lblPortfolioExcludeDW"
        Me.lblPortfolioExcludeDW.Size = New System.Drawing.Size(28, 13)
        Me.lblPortfolioExcludeDW.TabIndex = 1
        Me.lblPortfolioExcludeDW.Text = "{0}"
        '
        'lbPortfilioDetail
        '
        Me.lbPortfilioDetail.AutoSize = True
        Me.lbPortfilioDetail.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbPortfilioDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbPortfilioDetail.Location = New System.Drawing.Point(7, 6)
        Me.lbPortfilioDetail.Name = "lbPortfilioDetail"
        Me.lbPortfilioDetail.Size = New System.Drawing.Size(261, 13)
        Me.lbPortfilioDetail.TabIndex = 0
        Me.lbPortfilioDetail.Text = "Display all symbol that contained in portfolio."
        '
        'chksSET
        '
        Me.chksSET.AutoSize = True
        Me.chksSET.BackColor = System.Drawing.SystemColors.Control
        Me.chksSET.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chksSET.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chksSET.Location = New System.Drawing.Point(579, 419)
        Me.chksSET.Name = "chksSET"
        Me.chksSET.Size = New System.Drawing.Size(49, 17)
        Me.chksSET.TabIndex = 16
        Me.chksSET.Text = "sSET"
        Me.chksSET.UseVisualStyleBackColor = False
        '
        'ckbDerivativeWarrant
        '
        Me.ckbDerivativeWarrant.AutoSize = True
        Me.ckbDerivativeWarrant.BackColor = System.Drawing.SystemColors.Control
        Me.ckbDerivativeWarrant.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ckbDerivativeWarrant.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbDerivativeWarrant.Location = New System.Drawing.Point(653, 399)
        Me.ckbDerivativeWarrant.Name = "ckbDerivativeWarrant"
        Me.ckbDerivativeWarrant.Size = New System.Drawing.Size(43, 17)
        Me.ckbDerivativeWarrant.TabIndex = 15
        Me.ckbDerivativeWarrant.Text = "DW"
        Me.ckbDerivativeWarrant.UseVisualStyleBackColor = False
        '
        'chkSETHD
        '
        Me.chkSETHD.AutoSize = True
        Me.chkSETHD.BackColor = System.Drawing.SystemColors.Control
        Me.chkSETHD.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSETHD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkSETHD.Location = New System.Drawing.Point(653, 339)
        Me.chkSETHD.Name = "chkSETHD"
        Me.chkSETHD.Size = New System.Drawing.Size(58, 17)
        Me.chkSETHD.TabIndex = 14
        Me.chkSETHD.Text = "SETHD"
        Me.chkSETHD.UseVisualStyleBackColor = False
        '
        'ckbSet
        '
        Me.ckbSet.AutoSize = True
        Me.ckbSet.BackColor = System.Drawing.SystemColors.Control
        Me.ckbSet.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbSet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbSet.Location = New System.Drawing.Point(579, 339)
        Me.ckbSet.Name = "ckbSet"
        Me.ckbSet.Size = New System.Drawing.Size(44, 17)
        Me.ckbSet.TabIndex = 4
        Me.ckbSet.Text = "SET"
        Me.ckbSet.UseVisualStyleBackColor = False
        '
        'ckbForeign
        '
        Me.ckbForeign.AutoSize = True
        Me.ckbForeign.BackColor = System.Drawing.SystemColors.Control
        Me.ckbForeign.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbForeign.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbForeign.Location = New System.Drawing.Point(653, 419)
        Me.ckbForeign.Name = "ckbForeign"
        Me.ckbForeign.Size = New System.Drawing.Size(62, 17)
        Me.ckbForeign.TabIndex = 5
        Me.ckbForeign.Text = "Foreign"
        Me.ckbForeign.UseVisualStyleBackColor = False
        '
        'ckbIndustry
        '
        Me.ckbIndustry.AutoSize = True
        Me.ckbIndustry.BackColor = System.Drawing.SystemColors.Control
        Me.ckbIndustry.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbIndustry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbIndustry.Location = New System.Drawing.Point(734, 339)
        Me.ckbIndustry.Name = "ckbIndustry"
        Me.ckbIndustry.Size = New System.Drawing.Size(67, 17)
        Me.ckbIndustry.TabIndex = 10
        Me.ckbIndustry.Text = "Industry"
        Me.ckbIndustry.UseVisualStyleBackColor = False
        '
        'ckbTfexOption
        '
        Me.ckbTfexOption.AutoSize = True
        Me.ckbTfexOption.BackColor = System.Drawing.SystemColors.Control
        Me.ckbTfexOption.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbTfexOption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbTfexOption.Location = New System.Drawing.Point(653, 459)
        Me.ckbTfexOption.Name = "ckbTfexOption"
        Me.ckbTfexOption.Size = New System.Drawing.Size(90, 17)
        Me.ckbTfexOption.TabIndex = 13
        Me.ckbTfexOption.Text = "TFEX Options"
        Me.ckbTfexOption.UseVisualStyleBackColor = False
        '
        'ckbMai
        '
        Me.ckbMai.AutoSize = True
        Me.ckbMai.BackColor = System.Drawing.SystemColors.Control
        Me.ckbMai.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbMai.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbMai.Location = New System.Drawing.Point(579, 359)
        Me.ckbMai.Name = "ckbMai"
        Me.ckbMai.Size = New System.Drawing.Size(45, 17)
        Me.ckbMai.TabIndex = 9
        Me.ckbMai.Text = "MAI"
        Me.ckbMai.UseVisualStyleBackColor = False
        '
        'ckbWarrant
        '
        Me.ckbWarrant.AutoSize = True
        Me.ckbWarrant.BackColor = System.Drawing.SystemColors.Control
        Me.ckbWarrant.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbWarrant.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbWarrant.Location = New System.Drawing.Point(653, 379)
        Me.ckbWarrant.Name = "ckbWarrant"
        Me.ckbWarrant.Size = New System.Drawing.Size(66, 17)
        Me.ckbWarrant.TabIndex = 6
        Me.ckbWarrant.Text = "Warrant"
        Me.ckbWarrant.UseVisualStyleBackColor = False
        '
        'ckbSet100
        '
        Me.ckbSet100.AutoSize = True
        Me.ckbSet100.BackColor = System.Drawing.SystemColors.Control
        Me.ckbSet100.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbSet100.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbSet100.Location = New System.Drawing.Point(579, 399)
        Me.ckbSet100.Name = "ckbSet100"
        Me.ckbSet100.Size = New System.Drawing.Size(62, 17)
        Me.ckbSet100.TabIndex = 8
        Me.ckbSet100.Text = "SET100"
        Me.ckbSet100.UseVisualStyleBackColor = False
        '
        'ckbSet50
        '
        Me.ckbSet50.AutoSize = True
        Me.ckbSet50.BackColor = System.Drawing.SystemColors.Control
        Me.ckbSet50.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbSet50.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbSet50.Location = New System.Drawing.Point(579, 379)
        Me.ckbSet50.Name = "ckbSet50"
        Me.ckbSet50.Size = New System.Drawing.Size(56, 17)
        Me.ckbSet50.TabIndex = 7
        Me.ckbSet50.Text = "SET50"
        Me.ckbSet50.UseVisualStyleBackColor = False
        '
        'ckbtfexfuture
        '
        Me.ckbtfexfuture.AutoSize = True
        Me.ckbtfexfuture.BackColor = System.Drawing.SystemColors.Control
        Me.ckbtfexfuture.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ckbtfexfuture.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbtfexfuture.Location = New System.Drawing.Point(653, 439)
        Me.ckbtfexfuture.Name = "ckbtfexfuture"
        Me.ckbtfexfuture.Size = New System.Drawing.Size(90, 17)
        Me.ckbtfexfuture.TabIndex = 12
        Me.ckbtfexfuture.Text = "TFEX Futures"
        Me.ckbtfexfuture.UseVisualStyleBackColor = False
        '
        'chkDR
        '
        Me.chkDR.AutoSize = True
        Me.chkDR.BackColor = System.Drawing.SystemColors.Control
        Me.chkDR.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkDR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkDR.Location = New System.Drawing.Point(734, 400)
        Me.chkDR.Name = "chkDR"
        Me.chkDR.Size = New System.Drawing.Size(40, 17)
        Me.chkDR.TabIndex = 22
        Me.chkDR.Text = "DR"
        Me.chkDR.UseVisualStyleBackColor = False
        '
        'chkETF
        '
        Me.chkETF.AutoSize = True
        Me.chkETF.BackColor = System.Drawing.SystemColors.Control
        Me.chkETF.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkETF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkETF.Location = New System.Drawing.Point(734, 419)
        Me.chkETF.Name = "chkETF"
        Me.chkETF.Size = New System.Drawing.Size(44, 17)
        Me.chkETF.TabIndex = 23
        Me.chkETF.Text = "ETF"
        Me.chkETF.UseVisualStyleBackColor = False
        '
        'chkLIETF
        '
        Me.chkLIETF.AutoSize = True
        Me.chkLIETF.BackColor = System.Drawing.SystemColors.Control
        Me.chkLIETF.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkLIETF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkLIETF.Location = New System.Drawing.Point(758, 439)
        Me.chkLIETF.Name = "chkLIETF"
        Me.chkLIETF.Size = New System.Drawing.Size(63, 17)
        Me.chkLIETF.TabIndex = 24
        Me.chkLIETF.Text = "L&&I ETF"
        Me.chkLIETF.UseVisualStyleBackColor = False
        '
        'frmTickerProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(861, 549)
        Me.Controls.Add(Me.chkLIETF)
        Me.Controls.Add(Me.chkETF)
        Me.Controls.Add(Me.chkDR)
        Me.Controls.Add(Me.chkSET100FF)
        Me.Controls.Add(Me.chkSET50FF)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.chkSETWB)
        Me.Controls.Add(Me.pnlButtom)
        Me.Controls.Add(Me.chkSETTHSI)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlFilter)
        Me.Controls.Add(Me.pnlBoard)
        Me.Controls.Add(Me.pnlAll)
        Me.Controls.Add(Me.pnlPortfolio)
        Me.Controls.Add(Me.pnlStock)
        Me.Controls.Add(Me.chkSETCLMV)
        Me.Controls.Add(Me.chksSET)
        Me.Controls.Add(Me.ckbDerivativeWarrant)
        Me.Controls.Add(Me.chkSETHD)
        Me.Controls.Add(Me.ckbSet)
        Me.Controls.Add(Me.ckbForeign)
        Me.Controls.Add(Me.ckbIndustry)
        Me.Controls.Add(Me.ckbTfexOption)
        Me.Controls.Add(Me.ckbMai)
        Me.Controls.Add(Me.ckbWarrant)
        Me.Controls.Add(Me.ckbSet100)
        Me.Controls.Add(Me.ckbSet50)
        Me.Controls.Add(Me.ckbtfexfuture)
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTickerProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ticker Properties"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlFilterCondition.ResumeLayout(False)
        Me.pnlFilterCondition.PerformLayout()
        Me.pnlButtom.ResumeLayout(False)
        Me.pnlButtom.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.updRow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.pnlFilterGroup.ResumeLayout(False)
        Me.pnlChg.ResumeLayout(False)
        Me.pnlChg.PerformLayout()
        Me.pnlAll.ResumeLayout(False)
        Me.pnlAll.PerformLayout()
        Me.pnlBoard.ResumeLayout(False)
        Me.pnlBoard.PerformLayout()
        Me.pnlStock.ResumeLayout(False)
        Me.pnlStock.PerformLayout()
        Me.pnlPortfolio.ResumeLayout(False)
        Me.pnlPortfolio.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
