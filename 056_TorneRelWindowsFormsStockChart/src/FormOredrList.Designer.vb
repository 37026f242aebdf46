<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOredrList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOredrList))
        Me.CheckBoxEnabled = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBoxPrice = New System.Windows.Forms.TextBox
        Me.TextBoxBudget = New System.Windows.Forms.TextBox
        Me.TextBoxVolume = New System.Windows.Forms.TextBox
        Me.TextBoxPin = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.ComboBoxAccountID = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btn100Percent = New System.Windows.Forms.Button
        Me.btn75Percent = New System.Windows.Forms.Button
        Me.btn50Percent = New System.Windows.Forms.Button
        Me.btn25Percent = New System.Windows.Forms.Button
        Me.pnlAvailableInformation = New System.Windows.Forms.Panel
        Me.lblAvailableInformationNumber = New System.Windows.Forms.Label
        Me.lblAvailableInformation = New System.Windows.Forms.Label
        Me.cmbTradeConditionId = New System.Windows.Forms.ComboBox
        Me.btnDownPrice = New System.Windows.Forms.Button
        Me.btnUpPrice = New System.Windows.Forms.Button
        Me.lblErrorMsg = New System.Windows.Forms.Label
        Me.tcMainApp = New System.Windows.Forms.TabControl
        Me.tpBuy = New System.Windows.Forms.TabPage
        Me.pnlMainApp = New System.Windows.Forms.Panel
        Me.pnlMainContent = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblSymbol = New System.Windows.Forms.Label
        Me.lblLast = New System.Windows.Forms.Label
        Me.lblChgPChg = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblFloor = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblCeiling = New System.Windows.Forms.Label
        Me.lblSymbolInfo = New System.Windows.Forms.Label
        Me.pbHelpOnline = New System.Windows.Forms.PictureBox
        Me.txtPriceBgColorNormal = New System.Windows.Forms.TextBox
        Me.txtVolBgColorWarning = New System.Windows.Forms.TextBox
        Me.txtVolBgColorNormal = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblBudget = New System.Windows.Forms.Label
        Me.lblNotSupportOddLot = New System.Windows.Forms.Label
        Me.pbDelete = New System.Windows.Forms.PictureBox
        Me.pbCheck = New System.Windows.Forms.PictureBox
        Me.tpSell = New System.Windows.Forms.TabPage
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlAvailableInformation.SuspendLayout()
        Me.tcMainApp.SuspendLayout()
        Me.tpBuy.SuspendLayout()
        Me.pnlMainApp.SuspendLayout()
        Me.pnlMainContent.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pbHelpOnline, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckBoxEnabled
        '
        Me.CheckBoxEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxEnabled.AutoSize = True
        Me.CheckBoxEnabled.Checked = True
        Me.CheckBoxEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxEnabled.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.CheckBoxEnabled.ForeColor = System.Drawing.Color.Gray
        Me.CheckBoxEnabled.Location = New System.Drawing.Point(333, 61)
        Me.CheckBoxEnabled.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxEnabled.Name = "CheckBoxEnabled"
        Me.CheckBoxEnabled.Size = New System.Drawing.Size(144, 19)
        Me.CheckBoxEnabled.TabIndex = 0
        Me.CheckBoxEnabled.Text = "Enable Trade Line"
        Me.CheckBoxEnabled.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Gray
        Me.Label2.Location = New System.Drawing.Point(30, 142)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Price:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Gray
        Me.Label3.Location = New System.Drawing.Point(19, 267)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Budget:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Gray
        Me.Label4.Location = New System.Drawing.Point(18, 202)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 15)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Volume:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Gray
        Me.Label5.Location = New System.Drawing.Point(13, 308)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 15)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Pincode:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxPrice
        '
        Me.TextBoxPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBoxPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TextBoxPrice.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TextBoxPrice.Location = New System.Drawing.Point(323, 138)
        Me.TextBoxPrice.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxPrice.Name = "TextBoxPrice"
        Me.TextBoxPrice.Size = New System.Drawing.Size(122, 21)
        Me.TextBoxPrice.TabIndex = 6
        Me.TextBoxPrice.Text = "xx.xx"
        Me.TextBoxPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxBudget
        '
        Me.TextBoxBudget.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxBudget.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TextBoxBudget.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TextBoxBudget.Location = New System.Drawing.Point(18, 232)
        Me.TextBoxBudget.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxBudget.Name = "TextBoxBudget"
        Me.TextBoxBudget.Size = New System.Drawing.Size(52, 21)
        Me.TextBoxBudget.TabIndex = 7
        Me.TextBoxBudget.Text = "1,000"
        Me.TextBoxBudget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxBudget.Visible = False
        '
        'TextBoxVolume
        '
        Me.TextBoxVolume.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxVolume.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBoxVolume.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TextBoxVolume.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TextBoxVolume.Location = New System.Drawing.Point(83, 200)
        Me.TextBoxVolume.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxVolume.Name = "TextBoxVolume"
        Me.TextBoxVolume.Size = New System.Drawing.Size(387, 21)
        Me.TextBoxVolume.TabIndex = 8
        Me.TextBoxVolume.Text = "1,000"
        Me.TextBoxVolume.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxPin
        '
        Me.TextBoxPin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxPin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TextBoxPin.ForeColor = System.Drawing.Color.Gray
        Me.TextBoxPin.Location = New System.Drawing.Point(83, 306)
        Me.TextBoxPin.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxPin.Name = "TextBoxPin"
        Me.TextBoxPin.Size = New System.Drawing.Size(387, 21)
        Me.TextBoxPin.TabIndex = 9
        Me.TextBoxPin.UseSystemPasswordChar = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Gray
        Me.Label6.Location = New System.Drawing.Point(11, 62)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 15)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Account:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxAccountID
        '
        Me.ComboBoxAccountID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxAccountID.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ComboBoxAccountID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAccountID.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ComboBoxAccountID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ComboBoxAccountID.ForeColor = System.Drawing.Color.RoyalBlue
        Me.ComboBoxAccountID.FormattingEnabled = True
        Me.ComboBoxAccountID.Location = New System.Drawing.Point(81, 59)
        Me.ComboBoxAccountID.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxAccountID.Name = "ComboBoxAccountID"
        Me.ComboBoxAccountID.Size = New System.Drawing.Size(243, 23)
        Me.ComboBoxAccountID.TabIndex = 11
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.Gray
        Me.btnOK.Location = New System.Drawing.Point(9, 375)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(478, 33)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "Done"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btn100Percent
        '
        Me.btn100Percent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn100Percent.BackColor = System.Drawing.Color.Red
        Me.btn100Percent.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn100Percent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btn100Percent.ForeColor = System.Drawing.Color.White
        Me.btn100Percent.Location = New System.Drawing.Point(415, 224)
        Me.btn100Percent.Margin = New System.Windows.Forms.Padding(2)
        Me.btn100Percent.Name = "btn100Percent"
        Me.btn100Percent.Size = New System.Drawing.Size(55, 22)
        Me.btn100Percent.TabIndex = 20
        Me.btn100Percent.Text = "100%"
        Me.btn100Percent.UseVisualStyleBackColor = False
        '
        'btn75Percent
        '
        Me.btn75Percent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn75Percent.BackColor = System.Drawing.Color.Red
        Me.btn75Percent.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn75Percent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btn75Percent.ForeColor = System.Drawing.Color.White
        Me.btn75Percent.Location = New System.Drawing.Point(361, 224)
        Me.btn75Percent.Margin = New System.Windows.Forms.Padding(2)
        Me.btn75Percent.Name = "btn75Percent"
        Me.btn75Percent.Size = New System.Drawing.Size(50, 22)
        Me.btn75Percent.TabIndex = 19
        Me.btn75Percent.Text = "75%"
        Me.btn75Percent.UseVisualStyleBackColor = False
        '
        'btn50Percent
        '
        Me.btn50Percent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn50Percent.BackColor = System.Drawing.Color.Red
        Me.btn50Percent.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn50Percent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btn50Percent.ForeColor = System.Drawing.Color.White
        Me.btn50Percent.Location = New System.Drawing.Point(307, 224)
        Me.btn50Percent.Margin = New System.Windows.Forms.Padding(2)
        Me.btn50Percent.Name = "btn50Percent"
        Me.btn50Percent.Size = New System.Drawing.Size(50, 22)
        Me.btn50Percent.TabIndex = 18
        Me.btn50Percent.Text = "50%"
        Me.btn50Percent.UseVisualStyleBackColor = False
        '
        'btn25Percent
        '
        Me.btn25Percent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn25Percent.BackColor = System.Drawing.Color.Red
        Me.btn25Percent.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn25Percent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btn25Percent.ForeColor = System.Drawing.Color.White
        Me.btn25Percent.Location = New System.Drawing.Point(253, 224)
        Me.btn25Percent.Margin = New System.Windows.Forms.Padding(2)
        Me.btn25Percent.Name = "btn25Percent"
        Me.btn25Percent.Size = New System.Drawing.Size(50, 22)
        Me.btn25Percent.TabIndex = 17
        Me.btn25Percent.Text = "25%"
        Me.btn25Percent.UseVisualStyleBackColor = False
        '
        'pnlAvailableInformation
        '
        Me.pnlAvailableInformation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAvailableInformation.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAvailableInformation.Controls.Add(Me.lblAvailableInformationNumber)
        Me.pnlAvailableInformation.Controls.Add(Me.lblAvailableInformation)
        Me.pnlAvailableInformation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlAvailableInformation.Location = New System.Drawing.Point(16, 96)
        Me.pnlAvailableInformation.Name = "pnlAvailableInformation"
        Me.pnlAvailableInformation.Size = New System.Drawing.Size(460, 20)
        Me.pnlAvailableInformation.TabIndex = 16
        '
        'lblAvailableInformationNumber
        '
        Me.lblAvailableInformationNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAvailableInformationNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAvailableInformationNumber.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblAvailableInformationNumber.Location = New System.Drawing.Point(166, 0)
        Me.lblAvailableInformationNumber.Name = "lblAvailableInformationNumber"
        Me.lblAvailableInformationNumber.Size = New System.Drawing.Size(294, 20)
        Me.lblAvailableInformationNumber.TabIndex = 1
        Me.lblAvailableInformationNumber.Text = "0.00 THB"
        Me.lblAvailableInformationNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAvailableInformation
        '
        Me.lblAvailableInformation.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblAvailableInformation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAvailableInformation.ForeColor = System.Drawing.Color.Gray
        Me.lblAvailableInformation.Location = New System.Drawing.Point(0, 0)
        Me.lblAvailableInformation.Name = "lblAvailableInformation"
        Me.lblAvailableInformation.Size = New System.Drawing.Size(166, 20)
        Me.lblAvailableInformation.TabIndex = 0
        Me.lblAvailableInformation.Text = "Available Balance"
        Me.lblAvailableInformation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbTradeConditionId
        '
        Me.cmbTradeConditionId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTradeConditionId.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbTradeConditionId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTradeConditionId.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbTradeConditionId.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmbTradeConditionId.ForeColor = System.Drawing.Color.RoyalBlue
        Me.cmbTradeConditionId.FormattingEnabled = True
        Me.cmbTradeConditionId.Items.AddRange(New Object() {">", "<"})
        Me.cmbTradeConditionId.Location = New System.Drawing.Point(81, 138)
        Me.cmbTradeConditionId.Margin = New System.Windows.Forms.Padding(2)
        Me.cmbTradeConditionId.Name = "cmbTradeConditionId"
        Me.cmbTradeConditionId.Size = New System.Drawing.Size(193, 23)
        Me.cmbTradeConditionId.TabIndex = 15
        '
        'btnDownPrice
        '
        Me.btnDownPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDownPrice.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDownPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnDownPrice.ForeColor = System.Drawing.Color.Gray
        Me.btnDownPrice.Location = New System.Drawing.Point(297, 138)
        Me.btnDownPrice.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDownPrice.Name = "btnDownPrice"
        Me.btnDownPrice.Size = New System.Drawing.Size(22, 22)
        Me.btnDownPrice.TabIndex = 11
        Me.btnDownPrice.Text = "-"
        Me.btnDownPrice.UseVisualStyleBackColor = True
        '
        'btnUpPrice
        '
        Me.btnUpPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpPrice.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnUpPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnUpPrice.ForeColor = System.Drawing.Color.Gray
        Me.btnUpPrice.Location = New System.Drawing.Point(449, 138)
        Me.btnUpPrice.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUpPrice.Name = "btnUpPrice"
        Me.btnUpPrice.Size = New System.Drawing.Size(22, 22)
        Me.btnUpPrice.TabIndex = 10
        Me.btnUpPrice.Text = "+"
        Me.btnUpPrice.UseVisualStyleBackColor = True
        '
        'lblErrorMsg
        '
        Me.lblErrorMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrorMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblErrorMsg.ForeColor = System.Drawing.Color.Red
        Me.lblErrorMsg.Location = New System.Drawing.Point(6, 330)
        Me.lblErrorMsg.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblErrorMsg.Name = "lblErrorMsg"
        Me.lblErrorMsg.Size = New System.Drawing.Size(481, 38)
        Me.lblErrorMsg.TabIndex = 16
        Me.lblErrorMsg.Text = "Test message Test Message Test message " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Test Message Test message Test " & _
            "Message"
        Me.lblErrorMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tcMainApp
        '
        Me.tcMainApp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcMainApp.Controls.Add(Me.tpBuy)
        Me.tcMainApp.Controls.Add(Me.tpSell)
        Me.tcMainApp.Location = New System.Drawing.Point(5, 4)
        Me.tcMainApp.Name = "tcMainApp"
        Me.tcMainApp.SelectedIndex = 0
        Me.tcMainApp.Size = New System.Drawing.Size(510, 449)
        Me.tcMainApp.TabIndex = 17
        '
        'tpBuy
        '
        Me.tpBuy.BackColor = System.Drawing.SystemColors.Control
        Me.tpBuy.Controls.Add(Me.pnlMainApp)
        Me.tpBuy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.tpBuy.Location = New System.Drawing.Point(4, 22)
        Me.tpBuy.Name = "tpBuy"
        Me.tpBuy.Padding = New System.Windows.Forms.Padding(3)
        Me.tpBuy.Size = New System.Drawing.Size(502, 423)
        Me.tpBuy.TabIndex = 0
        Me.tpBuy.Text = "BUY"
        '
        'pnlMainApp
        '
        Me.pnlMainApp.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMainApp.Controls.Add(Me.pnlMainContent)
        Me.pnlMainApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMainApp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.pnlMainApp.Location = New System.Drawing.Point(3, 3)
        Me.pnlMainApp.Name = "pnlMainApp"
        Me.pnlMainApp.Size = New System.Drawing.Size(496, 417)
        Me.pnlMainApp.TabIndex = 0
        '
        'pnlMainContent
        '
        Me.pnlMainContent.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMainContent.Controls.Add(Me.Panel2)
        Me.pnlMainContent.Controls.Add(Me.Panel1)
        Me.pnlMainContent.Controls.Add(Me.lblSymbolInfo)
        Me.pnlMainContent.Controls.Add(Me.pbHelpOnline)
        Me.pnlMainContent.Controls.Add(Me.txtPriceBgColorNormal)
        Me.pnlMainContent.Controls.Add(Me.txtVolBgColorWarning)
        Me.pnlMainContent.Controls.Add(Me.txtVolBgColorNormal)
        Me.pnlMainContent.Controls.Add(Me.Label7)
        Me.pnlMainContent.Controls.Add(Me.lblBudget)
        Me.pnlMainContent.Controls.Add(Me.lblNotSupportOddLot)
        Me.pnlMainContent.Controls.Add(Me.btnOK)
        Me.pnlMainContent.Controls.Add(Me.pnlAvailableInformation)
        Me.pnlMainContent.Controls.Add(Me.lblErrorMsg)
        Me.pnlMainContent.Controls.Add(Me.btn100Percent)
        Me.pnlMainContent.Controls.Add(Me.btn75Percent)
        Me.pnlMainContent.Controls.Add(Me.ComboBoxAccountID)
        Me.pnlMainContent.Controls.Add(Me.Label6)
        Me.pnlMainContent.Controls.Add(Me.TextBoxVolume)
        Me.pnlMainContent.Controls.Add(Me.CheckBoxEnabled)
        Me.pnlMainContent.Controls.Add(Me.btn50Percent)
        Me.pnlMainContent.Controls.Add(Me.TextBoxPin)
        Me.pnlMainContent.Controls.Add(Me.btn25Percent)
        Me.pnlMainContent.Controls.Add(Me.TextBoxBudget)
        Me.pnlMainContent.Controls.Add(Me.TextBoxPrice)
        Me.pnlMainContent.Controls.Add(Me.cmbTradeConditionId)
        Me.pnlMainContent.Controls.Add(Me.Label5)
        Me.pnlMainContent.Controls.Add(Me.Label4)
        Me.pnlMainContent.Controls.Add(Me.pbDelete)
        Me.pnlMainContent.Controls.Add(Me.Label3)
        Me.pnlMainContent.Controls.Add(Me.pbCheck)
        Me.pnlMainContent.Controls.Add(Me.Label2)
        Me.pnlMainContent.Controls.Add(Me.btnDownPrice)
        Me.pnlMainContent.Controls.Add(Me.btnUpPrice)
        Me.pnlMainContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMainContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainContent.Name = "pnlMainContent"
        Me.pnlMainContent.Size = New System.Drawing.Size(496, 417)
        Me.pnlMainContent.TabIndex = 5
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.lblSymbol)
        Me.Panel2.Controls.Add(Me.lblLast)
        Me.Panel2.Controls.Add(Me.lblChgPChg)
        Me.Panel2.Location = New System.Drawing.Point(77, 22)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(396, 29)
        Me.Panel2.TabIndex = 18
        '
        'lblSymbol
        '
        Me.lblSymbol.AutoSize = True
        Me.lblSymbol.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSymbol.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblSymbol.Location = New System.Drawing.Point(0, 0)
        Me.lblSymbol.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSymbol.Name = "lblSymbol"
        Me.lblSymbol.Size = New System.Drawing.Size(62, 15)
        Me.lblSymbol.TabIndex = 29
        Me.lblSymbol.Text = "[Symbol]"
        Me.lblSymbol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLast
        '
        Me.lblLast.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblLast.AutoSize = True
        Me.lblLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblLast.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLast.Location = New System.Drawing.Point(177, 0)
        Me.lblLast.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLast.Name = "lblLast"
        Me.lblLast.Size = New System.Drawing.Size(63, 15)
        Me.lblLast.TabIndex = 30
        Me.lblLast.Text = "9,999.00"
        Me.lblLast.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblChgPChg
        '
        Me.lblChgPChg.AutoSize = True
        Me.lblChgPChg.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblChgPChg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblChgPChg.ForeColor = System.Drawing.Color.Goldenrod
        Me.lblChgPChg.Location = New System.Drawing.Point(287, 0)
        Me.lblChgPChg.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblChgPChg.Name = "lblChgPChg"
        Me.lblChgPChg.Size = New System.Drawing.Size(109, 15)
        Me.lblChgPChg.TabIndex = 31
        Me.lblChgPChg.Text = "+18.00 (+18.00)"
        Me.lblChgPChg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.lblFloor)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.lblCeiling)
        Me.Panel1.Location = New System.Drawing.Point(180, 162)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(293, 15)
        Me.Panel1.TabIndex = 32
        '
        'lblFloor
        '
        Me.lblFloor.AutoSize = True
        Me.lblFloor.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblFloor.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblFloor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFloor.Location = New System.Drawing.Point(78, 0)
        Me.lblFloor.Name = "lblFloor"
        Me.lblFloor.Size = New System.Drawing.Size(93, 13)
        Me.lblFloor.TabIndex = 0
        Me.lblFloor.Text = "Floor: 1,000.00"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label8.Location = New System.Drawing.Point(171, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(19, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = " - "
        '
        'lblCeiling
        '
        Me.lblCeiling.AutoSize = True
        Me.lblCeiling.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblCeiling.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblCeiling.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCeiling.Location = New System.Drawing.Point(190, 0)
        Me.lblCeiling.Name = "lblCeiling"
        Me.lblCeiling.Size = New System.Drawing.Size(103, 13)
        Me.lblCeiling.TabIndex = 2
        Me.lblCeiling.Text = "Ceiling: 1,000.00"
        Me.lblCeiling.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSymbolInfo
        '
        Me.lblSymbolInfo.AutoSize = True
        Me.lblSymbolInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSymbolInfo.ForeColor = System.Drawing.Color.Gray
        Me.lblSymbolInfo.Location = New System.Drawing.Point(14, 22)
        Me.lblSymbolInfo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSymbolInfo.Name = "lblSymbolInfo"
        Me.lblSymbolInfo.Size = New System.Drawing.Size(58, 15)
        Me.lblSymbolInfo.TabIndex = 28
        Me.lblSymbolInfo.Text = "Symbol:"
        Me.lblSymbolInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbHelpOnline
        '
        Me.pbHelpOnline.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbHelpOnline.BackColor = System.Drawing.SystemColors.Control
        Me.pbHelpOnline.BackgroundImage = My.Resources.Resources.help_circle_blue19x19
        Me.pbHelpOnline.Location = New System.Drawing.Point(475, 1)
        Me.pbHelpOnline.Name = "pbHelpOnline"
        Me.pbHelpOnline.Size = New System.Drawing.Size(19, 19)
        Me.pbHelpOnline.TabIndex = 27
        Me.pbHelpOnline.TabStop = False
        '
        'txtPriceBgColorNormal
        '
        Me.txtPriceBgColorNormal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPriceBgColorNormal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPriceBgColorNormal.Location = New System.Drawing.Point(334, 117)
        Me.txtPriceBgColorNormal.Name = "txtPriceBgColorNormal"
        Me.txtPriceBgColorNormal.Size = New System.Drawing.Size(20, 20)
        Me.txtPriceBgColorNormal.TabIndex = 26
        Me.txtPriceBgColorNormal.Visible = False
        '
        'txtVolBgColorWarning
        '
        Me.txtVolBgColorWarning.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtVolBgColorWarning.Location = New System.Drawing.Point(9, 171)
        Me.txtVolBgColorWarning.Name = "txtVolBgColorWarning"
        Me.txtVolBgColorWarning.Size = New System.Drawing.Size(20, 20)
        Me.txtVolBgColorWarning.TabIndex = 25
        Me.txtVolBgColorWarning.Visible = False
        '
        'txtVolBgColorNormal
        '
        Me.txtVolBgColorNormal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtVolBgColorNormal.Location = New System.Drawing.Point(32, 171)
        Me.txtVolBgColorNormal.Name = "txtVolBgColorNormal"
        Me.txtVolBgColorNormal.Size = New System.Drawing.Size(20, 20)
        Me.txtVolBgColorNormal.TabIndex = 24
        Me.txtVolBgColorNormal.Visible = False
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label7.Location = New System.Drawing.Point(440, 269)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 15)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "THB"
        '
        'lblBudget
        '
        Me.lblBudget.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBudget.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblBudget.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblBudget.Location = New System.Drawing.Point(88, 269)
        Me.lblBudget.Name = "lblBudget"
        Me.lblBudget.Size = New System.Drawing.Size(354, 13)
        Me.lblBudget.TabIndex = 22
        Me.lblBudget.Text = "0.00"
        Me.lblBudget.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNotSupportOddLot
        '
        Me.lblNotSupportOddLot.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNotSupportOddLot.AutoSize = True
        Me.lblNotSupportOddLot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblNotSupportOddLot.ForeColor = System.Drawing.Color.Red
        Me.lblNotSupportOddLot.Location = New System.Drawing.Point(378, 184)
        Me.lblNotSupportOddLot.Name = "lblNotSupportOddLot"
        Me.lblNotSupportOddLot.Size = New System.Drawing.Size(98, 13)
        Me.lblNotSupportOddLot.TabIndex = 21
        Me.lblNotSupportOddLot.Text = "ไม่รองรับ Odd Lot *"
        '
        'pbDelete
        '
        Me.pbDelete.BackgroundImage = CType(resources.GetObject("pbDelete.BackgroundImage"), System.Drawing.Image)
        Me.pbDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pbDelete.Location = New System.Drawing.Point(110, 281)
        Me.pbDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.pbDelete.Name = "pbDelete"
        Me.pbDelete.Size = New System.Drawing.Size(22, 22)
        Me.pbDelete.TabIndex = 13
        Me.pbDelete.TabStop = False
        Me.pbDelete.Visible = False
        '
        'pbCheck
        '
        Me.pbCheck.BackgroundImage = CType(resources.GetObject("pbCheck.BackgroundImage"), System.Drawing.Image)
        Me.pbCheck.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pbCheck.Location = New System.Drawing.Point(84, 281)
        Me.pbCheck.Margin = New System.Windows.Forms.Padding(2)
        Me.pbCheck.Name = "pbCheck"
        Me.pbCheck.Size = New System.Drawing.Size(22, 22)
        Me.pbCheck.TabIndex = 12
        Me.pbCheck.TabStop = False
        Me.pbCheck.Visible = False
        '
        'tpSell
        '
        Me.tpSell.BackColor = System.Drawing.SystemColors.Control
        Me.tpSell.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.tpSell.Location = New System.Drawing.Point(4, 22)
        Me.tpSell.Name = "tpSell"
        Me.tpSell.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSell.Size = New System.Drawing.Size(502, 423)
        Me.tpSell.TabIndex = 1
        Me.tpSell.Text = "SELL"
        '
        'ToolTipHelp
        '
        Me.ToolTipHelp.IsBalloon = True
        Me.ToolTipHelp.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipHelp.ToolTipTitle = "Information"
        '
        'FormOredrList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(518, 457)
        Me.Controls.Add(Me.tcMainApp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormOredrList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Trade Line Order"
        Me.pnlAvailableInformation.ResumeLayout(False)
        Me.tcMainApp.ResumeLayout(False)
        Me.tpBuy.ResumeLayout(False)
        Me.pnlMainApp.ResumeLayout(False)
        Me.pnlMainContent.ResumeLayout(False)
        Me.pnlMainContent.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.pbHelpOnline, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxBudget As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAccountID As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnUpPrice As System.Windows.Forms.Button
    Friend WithEvents btnDownPrice As System.Windows.Forms.Button
    Public WithEvents TextBoxPrice As System.Windows.Forms.TextBox
    Public WithEvents TextBoxVolume As System.Windows.Forms.TextBox
    Public WithEvents TextBoxPin As System.Windows.Forms.TextBox
    Public WithEvents CheckBoxEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblErrorMsg As System.Windows.Forms.Label
    Friend WithEvents cmbTradeConditionId As System.Windows.Forms.ComboBox
    Friend WithEvents pnlAvailableInformation As System.Windows.Forms.Panel
    Friend WithEvents lblAvailableInformationNumber As System.Windows.Forms.Label
    Friend WithEvents lblAvailableInformation As System.Windows.Forms.Label
    Friend WithEvents btn25Percent As System.Windows.Forms.Button
    Friend WithEvents btn50Percent As System.Windows.Forms.Button
    Friend WithEvents btn100Percent As System.Windows.Forms.Button
    Friend WithEvents btn75Percent As System.Windows.Forms.Button
    Friend WithEvents tcMainApp As System.Windows.Forms.TabControl
    Friend WithEvents tpBuy As System.Windows.Forms.TabPage
    Friend WithEvents pnlMainApp As System.Windows.Forms.Panel
    Friend WithEvents tpSell As System.Windows.Forms.TabPage
    Friend WithEvents pnlMainContent As System.Windows.Forms.Panel
    Friend WithEvents pbDelete As System.Windows.Forms.PictureBox
    Friend WithEvents pbCheck As System.Windows.Forms.PictureBox
    Friend WithEvents lblNotSupportOddLot As System.Windows.Forms.Label
    Friend WithEvents lblBudget As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtVolBgColorNormal As System.Windows.Forms.TextBox
    Friend WithEvents txtVolBgColorWarning As System.Windows.Forms.TextBox
    Friend WithEvents txtPriceBgColorNormal As System.Windows.Forms.TextBox
    Friend WithEvents pbHelpOnline As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTipHelp As System.Windows.Forms.ToolTip
    Friend WithEvents lblSymbolInfo As System.Windows.Forms.Label
    Friend WithEvents lblSymbol As System.Windows.Forms.Label
    Friend WithEvents lblChgPChg As System.Windows.Forms.Label
    Friend WithEvents lblLast As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblCeiling As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblFloor As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
