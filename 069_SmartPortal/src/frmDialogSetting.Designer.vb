Partial Class frmDialogSetting
    Inherits SmartPortal.MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.GroupBoxGeneral = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cbuseSmartbrowser = New System.Windows.Forms.CheckBox
        Me.cbStartLastVersion = New System.Windows.Forms.CheckBox
        Me.cbHotkey = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBox_FlashRealtime = New System.Windows.Forms.CheckBox
        Me.CheckBox_IRInfo = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.chkAlwaysUseDefault = New System.Windows.Forms.CheckBox
        Me.CheckBox_All_NewsBar = New System.Windows.Forms.CheckBox
        Me.CheckBox_BCS_NewsBar = New System.Windows.Forms.CheckBox
        Me.CheckBox_StatusBar = New System.Windows.Forms.CheckBox
        Me.CheckBox_BannerBar = New System.Windows.Forms.CheckBox
        Me.CheckBox_QuickBar = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbExcludeDW = New System.Windows.Forms.CheckBox
        Me.CheckBox_Tooltip = New System.Windows.Forms.CheckBox
        Me.CheckBox_Flash = New System.Windows.Forms.CheckBox
        Me.CheckBox_AutoComplete = New System.Windows.Forms.CheckBox
        Me.CheckBox_DisplayVolume = New System.Windows.Forms.CheckBox
        Me.GroupBoxColors = New System.Windows.Forms.GroupBox
        Me.CustomTabControl1 = New SmartPortal.CustomTabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PropertyGridColor = New System.Windows.Forms.PropertyGrid
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.BtSaveImg = New System.Windows.Forms.Button
        Me.BtBrowse = New System.Windows.Forms.Button
        Me.PanelImgSample = New System.Windows.Forms.Panel
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.cbSizeControl = New System.Windows.Forms.ComboBox
        Me.Panel_Color = New System.Windows.Forms.Panel
        Me.BtUseTheme2 = New System.Windows.Forms.Button
        Me.rb_color_Current = New System.Windows.Forms.RadioButton
        Me.rb_color_all = New System.Windows.Forms.RadioButton
        Me.GroupBoxConnection = New System.Windows.Forms.GroupBox
        Me.RadioButton_UsingFirewall = New System.Windows.Forms.RadioButton
        Me.RadioButton_NotUsingFirewall = New System.Windows.Forms.RadioButton
        Me.GroupBox_Proxy = New System.Windows.Forms.GroupBox
        Me.cbBpRealtime = New System.Windows.Forms.CheckBox
        Me.cbBpWebService = New System.Windows.Forms.CheckBox
        Me.GroupBoxAuthenDomain = New System.Windows.Forms.GroupBox
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.rb_bc_2 = New System.Windows.Forms.RadioButton
        Me.rb_bc_1 = New System.Windows.Forms.RadioButton
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.rb_ws_2 = New System.Windows.Forms.RadioButton
        Me.rb_ws_1 = New System.Windows.Forms.RadioButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.tbDomain = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox_ProxyPassword = New System.Windows.Forms.TextBox
        Me.TextBox_ProxyUsername = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.CheckBox_Authentication = New System.Windows.Forms.CheckBox
        Me.TextBox_ProxyPort = New System.Windows.Forms.TextBox
        Me.TextBox_ProxyAddress = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBox_ProxyType = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBoxFont = New System.Windows.Forms.GroupBox
        Me.Panel_font = New System.Windows.Forms.Panel
        Me.rb_font_current = New System.Windows.Forms.RadioButton
        Me.rb_font_all = New System.Windows.Forms.RadioButton
        Me.PropertyGridFont = New System.Windows.Forms.PropertyGrid
        Me.GroupBoxDefault = New System.Windows.Forms.GroupBox
        Me.Panel_restore = New System.Windows.Forms.Panel
        Me.rb_restore_current = New System.Windows.Forms.RadioButton
        Me.rb_restore_all = New System.Windows.Forms.RadioButton
        Me.ButtonRestoreFont = New System.Windows.Forms.Button
        Me.ButtonRestoreColor = New System.Windows.Forms.Button
        Me.ButtonRestoreGeneral = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblInitializingSettings = New System.Windows.Forms.Label
        Me.GroupBoxTheme = New System.Windows.Forms.GroupBox
        Me.ComboBoxtheme = New System.Windows.Forms.ComboBox
        Me.BtNewTheme = New System.Windows.Forms.Button
        Me.BtDelete = New System.Windows.Forms.Button
        Me.BtUseTheme = New System.Windows.Forms.Button
        Me.ListBoxTheme = New System.Windows.Forms.ListBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBoxGeneral.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxColors.SuspendLayout()
        Me.CustomTabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel_Color.SuspendLayout()
        Me.GroupBoxConnection.SuspendLayout()
        Me.GroupBox_Proxy.SuspendLayout()
        Me.GroupBoxAuthenDomain.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.GroupBoxFont.SuspendLayout()
        Me.Panel_font.SuspendLayout()
        Me.GroupBoxDefault.SuspendLayout()
        Me.Panel_restore.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBoxTheme.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.Color.White
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(144, 400)
        Me.TreeView1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.LightGray
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(398, 369)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Cancel"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackColor = System.Drawing.Color.LightGray
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Location = New System.Drawing.Point(303, 369)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(87, 23)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "Apply"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackColor = System.Drawing.Color.LightGray
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Location = New System.Drawing.Point(208, 369)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(87, 23)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "OK"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'GroupBoxGeneral
        '
        Me.GroupBoxGeneral.Controls.Add(Me.GroupBox3)
        Me.GroupBoxGeneral.Controls.Add(Me.GroupBox2)
        Me.GroupBoxGeneral.Controls.Add(Me.GroupBox1)
        Me.GroupBoxGeneral.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxGeneral.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxGeneral.Location = New System.Drawing.Point(145, 0)
        Me.GroupBoxGeneral.Name = "GroupBoxGeneral"
        Me.GroupBoxGeneral.Size = New System.Drawing.Size(342, 339)
        Me.GroupBoxGeneral.TabIndex = 5
        Me.GroupBoxGeneral.TabStop = False
        Me.GroupBoxGeneral.Text = "General"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbuseSmartbrowser)
        Me.GroupBox3.Controls.Add(Me.cbStartLastVersion)
        Me.GroupBox3.Controls.Add(Me.cbHotkey)
        Me.GroupBox3.ForeColor = System.Drawing.Color.Black
        Me.GroupBox3.Location = New System.Drawing.Point(6, 261)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(325, 69)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Application"
        '
        'cbuseSmartbrowser
        '
        Me.cbuseSmartbrowser.AutoSize = True
        Me.cbuseSmartbrowser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbuseSmartbrowser.Location = New System.Drawing.Point(14, 44)
        Me.cbuseSmartbrowser.Name = "cbuseSmartbrowser"
        Me.cbuseSmartbrowser.Size = New System.Drawing.Size(209, 17)
        Me.cbuseSmartbrowser.TabIndex = 13
        Me.cbuseSmartbrowser.Text = "Use smart browser as default browser"
        Me.cbuseSmartbrowser.UseVisualStyleBackColor = True
        '
        'cbStartLastVersion
        '
        Me.cbStartLastVersion.AutoSize = True
        Me.cbStartLastVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbStartLastVersion.Location = New System.Drawing.Point(160, 22)
        Me.cbStartLastVersion.Name = "cbStartLastVersion"
        Me.cbStartLastVersion.Size = New System.Drawing.Size(148, 17)
        Me.cbStartLastVersion.TabIndex = 12
        Me.cbStartLastVersion.Text = "Always use latest version"
        Me.cbStartLastVersion.UseVisualStyleBackColor = True
        Me.cbStartLastVersion.Visible = False
        '
        'cbHotkey
        '
        Me.cbHotkey.AutoSize = True
        Me.cbHotkey.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbHotkey.Location = New System.Drawing.Point(14, 22)
        Me.cbHotkey.Name = "cbHotkey"
        Me.cbHotkey.Size = New System.Drawing.Size(63, 17)
        Me.cbHotkey.TabIndex = 11
        Me.cbHotkey.Text = "Hot key"
        Me.cbHotkey.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox_FlashRealtime)
        Me.GroupBox2.Controls.Add(Me.CheckBox_IRInfo)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.CheckBox_StatusBar)
        Me.GroupBox2.Controls.Add(Me.CheckBox_BannerBar)
        Me.GroupBox2.Controls.Add(Me.CheckBox_QuickBar)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(7, 117)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(324, 141)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Screen"
        '
        'CheckBox_FlashRealtime
        '
        Me.CheckBox_FlashRealtime.AutoSize = True
        Me.CheckBox_FlashRealtime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_FlashRealtime.Location = New System.Drawing.Point(167, 40)
        Me.CheckBox_FlashRealtime.Name = "CheckBox_FlashRealtime"
        Me.CheckBox_FlashRealtime.Size = New System.Drawing.Size(132, 17)
        Me.CheckBox_FlashRealtime.TabIndex = 15
        Me.CheckBox_FlashRealtime.Text = "Display Flash Realtime"
        Me.CheckBox_FlashRealtime.UseVisualStyleBackColor = True
        '
        'CheckBox_IRInfo
        '
        Me.CheckBox_IRInfo.AutoSize = True
        Me.CheckBox_IRInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_IRInfo.Location = New System.Drawing.Point(167, 19)
        Me.CheckBox_IRInfo.Name = "CheckBox_IRInfo"
        Me.CheckBox_IRInfo.Size = New System.Drawing.Size(123, 17)
        Me.CheckBox_IRInfo.TabIndex = 14
        Me.CheckBox_IRInfo.Text = "Auto Display IR Info"
        Me.CheckBox_IRInfo.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkAlwaysUseDefault)
        Me.GroupBox4.Controls.Add(Me.CheckBox_All_NewsBar)
        Me.GroupBox4.Controls.Add(Me.CheckBox_BCS_NewsBar)
        Me.GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Black
        Me.GroupBox4.Location = New System.Drawing.Point(9, 78)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(306, 59)
        Me.GroupBox4.TabIndex = 13
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "News Bar"
        '
        'chkAlwaysUseDefault
        '
        Me.chkAlwaysUseDefault.AutoSize = True
        Me.chkAlwaysUseDefault.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlwaysUseDefault.Location = New System.Drawing.Point(156, 36)
        Me.chkAlwaysUseDefault.Name = "chkAlwaysUseDefault"
        Me.chkAlwaysUseDefault.Size = New System.Drawing.Size(136, 17)
        Me.chkAlwaysUseDefault.TabIndex = 13
        Me.chkAlwaysUseDefault.Text = "Always use the default"
        Me.chkAlwaysUseDefault.UseVisualStyleBackColor = True
        '
        'CheckBox_All_NewsBar
        '
        Me.CheckBox_All_NewsBar.AutoSize = True
        Me.CheckBox_All_NewsBar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_All_NewsBar.Location = New System.Drawing.Point(11, 22)
        Me.CheckBox_All_NewsBar.Name = "CheckBox_All_NewsBar"
        Me.CheckBox_All_NewsBar.Size = New System.Drawing.Size(94, 17)
        Me.CheckBox_All_NewsBar.TabIndex = 6
        Me.CheckBox_All_NewsBar.Text = "tordano Bar Trade"
        Me.CheckBox_All_NewsBar.UseVisualStyleBackColor = True
        '
        'CheckBox_BCS_NewsBar
        '
        Me.CheckBox_BCS_NewsBar.AutoSize = True
        Me.CheckBox_BCS_NewsBar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_BCS_NewsBar.Location = New System.Drawing.Point(119, 17)
        Me.CheckBox_BCS_NewsBar.Name = "CheckBox_BCS_NewsBar"
        Me.CheckBox_BCS_NewsBar.Size = New System.Drawing.Size(64, 17)
        Me.CheckBox_BCS_NewsBar.TabIndex = 12
        Me.CheckBox_BCS_NewsBar.Text = "BCS Bar"
        Me.CheckBox_BCS_NewsBar.UseVisualStyleBackColor = True
        '
        'CheckBox_StatusBar
        '
        Me.CheckBox_StatusBar.AutoSize = True
        Me.CheckBox_StatusBar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_StatusBar.Location = New System.Drawing.Point(13, 60)
        Me.CheckBox_StatusBar.Name = "CheckBox_StatusBar"
        Me.CheckBox_StatusBar.Size = New System.Drawing.Size(67, 17)
        Me.CheckBox_StatusBar.TabIndex = 10
        Me.CheckBox_StatusBar.Text = "Task Bar"
        Me.CheckBox_StatusBar.UseVisualStyleBackColor = True
        '
        'CheckBox_BannerBar
        '
        Me.CheckBox_BannerBar.AutoSize = True
        Me.CheckBox_BannerBar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_BannerBar.Location = New System.Drawing.Point(13, 19)
        Me.CheckBox_BannerBar.Name = "CheckBox_BannerBar"
        Me.CheckBox_BannerBar.Size = New System.Drawing.Size(73, 17)
        Me.CheckBox_BannerBar.TabIndex = 8
        Me.CheckBox_BannerBar.Text = "Index Bar"
        Me.CheckBox_BannerBar.UseVisualStyleBackColor = True
        '
        'CheckBox_QuickBar
        '
        Me.CheckBox_QuickBar.AutoSize = True
        Me.CheckBox_QuickBar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_QuickBar.Location = New System.Drawing.Point(13, 40)
        Me.CheckBox_QuickBar.Name = "CheckBox_QuickBar"
        Me.CheckBox_QuickBar.Size = New System.Drawing.Size(71, 17)
        Me.CheckBox_QuickBar.TabIndex = 9
        Me.CheckBox_QuickBar.Text = "Quick Bar"
        Me.CheckBox_QuickBar.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbExcludeDW)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Tooltip)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Flash)
        Me.GroupBox1.Controls.Add(Me.CheckBox_AutoComplete)
        Me.GroupBox1.Controls.Add(Me.CheckBox_DisplayVolume)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(7, 18)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(321, 94)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Client Windows"
        '
        'cbExcludeDW
        '
        Me.cbExcludeDW.AutoSize = True
        Me.cbExcludeDW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbExcludeDW.Location = New System.Drawing.Point(187, 44)
        Me.cbExcludeDW.Name = "cbExcludeDW"
        Me.cbExcludeDW.Size = New System.Drawing.Size(83, 17)
        Me.cbExcludeDW.TabIndex = 9
        Me.cbExcludeDW.Text = "Exclude DW"
        Me.cbExcludeDW.UseVisualStyleBackColor = True
        '
        'CheckBox_Tooltip
        '
        Me.CheckBox_Tooltip.AutoSize = True
        Me.CheckBox_Tooltip.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_Tooltip.Location = New System.Drawing.Point(187, 19)
        Me.CheckBox_Tooltip.Name = "CheckBox_Tooltip"
        Me.CheckBox_Tooltip.Size = New System.Drawing.Size(83, 17)
        Me.CheckBox_Tooltip.TabIndex = 8
        Me.CheckBox_Tooltip.Text = "Tooltip Text"
        Me.CheckBox_Tooltip.UseVisualStyleBackColor = True
        '
        'CheckBox_Flash
        '
        Me.CheckBox_Flash.AutoSize = True
        Me.CheckBox_Flash.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_Flash.Location = New System.Drawing.Point(16, 19)
        Me.CheckBox_Flash.Name = "CheckBox_Flash"
        Me.CheckBox_Flash.Size = New System.Drawing.Size(84, 17)
        Me.CheckBox_Flash.TabIndex = 3
        Me.CheckBox_Flash.Text = "Flash Active"
        Me.CheckBox_Flash.UseVisualStyleBackColor = True
        '
        'CheckBox_AutoComplete
        '
        Me.CheckBox_AutoComplete.AutoSize = True
        Me.CheckBox_AutoComplete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_AutoComplete.Location = New System.Drawing.Point(16, 42)
        Me.CheckBox_AutoComplete.Name = "CheckBox_AutoComplete"
        Me.CheckBox_AutoComplete.Size = New System.Drawing.Size(94, 17)
        Me.CheckBox_AutoComplete.TabIndex = 4
        Me.CheckBox_AutoComplete.Text = "AutoComplete"
        Me.CheckBox_AutoComplete.UseVisualStyleBackColor = True
        '
        'CheckBox_DisplayVolume
        '
        Me.CheckBox_DisplayVolume.AutoSize = True
        Me.CheckBox_DisplayVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_DisplayVolume.Location = New System.Drawing.Point(16, 66)
        Me.CheckBox_DisplayVolume.Name = "CheckBox_DisplayVolume"
        Me.CheckBox_DisplayVolume.Size = New System.Drawing.Size(160, 17)
        Me.CheckBox_DisplayVolume.TabIndex = 7
        Me.CheckBox_DisplayVolume.Text = "Display Volume as Board Lot"
        Me.CheckBox_DisplayVolume.UseVisualStyleBackColor = True
        '
        'GroupBoxColors
        '
        Me.GroupBoxColors.Controls.Add(Me.CustomTabControl1)
        Me.GroupBoxColors.Controls.Add(Me.Panel_Color)
        Me.GroupBoxColors.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxColors.Location = New System.Drawing.Point(145, 0)
        Me.GroupBoxColors.Name = "GroupBoxColors"
        Me.GroupBoxColors.Size = New System.Drawing.Size(342, 336)
        Me.GroupBoxColors.TabIndex = 10
        Me.GroupBoxColors.TabStop = False
        Me.GroupBoxColors.Text = "Colors"
        '
        'CustomTabControl1
        '
        Me.CustomTabControl1.Controls.Add(Me.TabPage1)
        Me.CustomTabControl1.Controls.Add(Me.TabPage2)
        Me.CustomTabControl1.Controls.Add(Me.TabPage3)
        Me.CustomTabControl1.DisplayManager = SmartPortal.CustomTabControl.TabControlDisplayManager.[Default]
        Me.CustomTabControl1.Location = New System.Drawing.Point(3, 14)
        Me.CustomTabControl1.Name = "CustomTabControl1"
        Me.CustomTabControl1.SelectedIndex = 0
        Me.CustomTabControl1.Size = New System.Drawing.Size(335, 253)
        Me.CustomTabControl1.TabIndex = 12
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.ForeColor = System.Drawing.Color.Transparent
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(327, 227)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Color"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.PropertyGridColor)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(321, 221)
        Me.Panel2.TabIndex = 8
        '
        'PropertyGridColor
        '
        Me.PropertyGridColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGridColor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PropertyGridColor.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGridColor.Name = "PropertyGridColor"
        Me.PropertyGridColor.Size = New System.Drawing.Size(319, 219)
        Me.PropertyGridColor.TabIndex = 7
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(327, 227)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Image"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Controls.Add(Me.BtSaveImg)
        Me.Panel3.Controls.Add(Me.BtBrowse)
        Me.Panel3.Controls.Add(Me.PanelImgSample)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(321, 221)
        Me.Panel3.TabIndex = 15
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(15, 13)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(189, 21)
        Me.TextBox1.TabIndex = 0
        '
        'BtSaveImg
        '
        Me.BtSaveImg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtSaveImg.Location = New System.Drawing.Point(15, 99)
        Me.BtSaveImg.Name = "BtSaveImg"
        Me.BtSaveImg.Size = New System.Drawing.Size(101, 23)
        Me.BtSaveImg.TabIndex = 14
        Me.BtSaveImg.Text = "Save"
        Me.BtSaveImg.UseVisualStyleBackColor = True
        '
        'BtBrowse
        '
        Me.BtBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtBrowse.Location = New System.Drawing.Point(208, 12)
        Me.BtBrowse.Name = "BtBrowse"
        Me.BtBrowse.Size = New System.Drawing.Size(101, 23)
        Me.BtBrowse.TabIndex = 12
        Me.BtBrowse.Text = "Browse"
        Me.BtBrowse.UseVisualStyleBackColor = True
        '
        'PanelImgSample
        '
        Me.PanelImgSample.BackColor = System.Drawing.Color.DimGray
        Me.PanelImgSample.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelImgSample.Location = New System.Drawing.Point(15, 49)
        Me.PanelImgSample.Name = "PanelImgSample"
        Me.PanelImgSample.Size = New System.Drawing.Size(294, 40)
        Me.PanelImgSample.TabIndex = 13
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(327, 227)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Size Control"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label8)
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.cbSizeControl)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(321, 221)
        Me.Panel4.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.CadetBlue
        Me.Label8.Location = New System.Drawing.Point(10, 12)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(228, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Select Size MenuBar ,ToolBar , TaskBar "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(25, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Size Control :"
        '
        'cbSizeControl
        '
        Me.cbSizeControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSizeControl.FormattingEnabled = True
        Me.cbSizeControl.Items.AddRange(New Object() {"Normal", "Large"})
        Me.cbSizeControl.Location = New System.Drawing.Point(110, 38)
        Me.cbSizeControl.Name = "cbSizeControl"
        Me.cbSizeControl.Size = New System.Drawing.Size(121, 21)
        Me.cbSizeControl.TabIndex = 0
        '
        'Panel_Color
        '
        Me.Panel_Color.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Color.Controls.Add(Me.BtUseTheme2)
        Me.Panel_Color.Controls.Add(Me.rb_color_Current)
        Me.Panel_Color.Controls.Add(Me.rb_color_all)
        Me.Panel_Color.Location = New System.Drawing.Point(6, 268)
        Me.Panel_Color.Name = "Panel_Color"
        Me.Panel_Color.Size = New System.Drawing.Size(331, 62)
        Me.Panel_Color.TabIndex = 11
        '
        'BtUseTheme2
        '
        Me.BtUseTheme2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtUseTheme2.Location = New System.Drawing.Point(218, 8)
        Me.BtUseTheme2.Name = "BtUseTheme2"
        Me.BtUseTheme2.Size = New System.Drawing.Size(101, 23)
        Me.BtUseTheme2.TabIndex = 11
        Me.BtUseTheme2.Text = "Use Theme"
        Me.BtUseTheme2.UseVisualStyleBackColor = True
        '
        'rb_color_Current
        '
        Me.rb_color_Current.AutoSize = True
        Me.rb_color_Current.Location = New System.Drawing.Point(8, 8)
        Me.rb_color_Current.Name = "rb_color_Current"
        Me.rb_color_Current.Size = New System.Drawing.Size(153, 17)
        Me.rb_color_Current.TabIndex = 8
        Me.rb_color_Current.Text = "Current Template Only"
        Me.rb_color_Current.UseVisualStyleBackColor = True
        '
        'rb_color_all
        '
        Me.rb_color_all.AutoSize = True
        Me.rb_color_all.Checked = True
        Me.rb_color_all.Location = New System.Drawing.Point(8, 34)
        Me.rb_color_all.Name = "rb_color_all"
        Me.rb_color_all.Size = New System.Drawing.Size(135, 17)
        Me.rb_color_all.TabIndex = 10
        Me.rb_color_all.TabStop = True
        Me.rb_color_all.Text = "All Template Active"
        Me.rb_color_all.UseVisualStyleBackColor = True
        '
        'GroupBoxConnection
        '
        Me.GroupBoxConnection.Controls.Add(Me.RadioButton_UsingFirewall)
        Me.GroupBoxConnection.Controls.Add(Me.RadioButton_NotUsingFirewall)
        Me.GroupBoxConnection.Controls.Add(Me.GroupBox_Proxy)
        Me.GroupBoxConnection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GroupBoxConnection.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxConnection.Location = New System.Drawing.Point(145, 0)
        Me.GroupBoxConnection.Name = "GroupBoxConnection"
        Me.GroupBoxConnection.Size = New System.Drawing.Size(342, 336)
        Me.GroupBoxConnection.TabIndex = 11
        Me.GroupBoxConnection.TabStop = False
        Me.GroupBoxConnection.Text = "Connection"
        '
        'RadioButton_UsingFirewall
        '
        Me.RadioButton_UsingFirewall.AutoSize = True
        Me.RadioButton_UsingFirewall.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.RadioButton_UsingFirewall.Location = New System.Drawing.Point(171, 17)
        Me.RadioButton_UsingFirewall.Name = "RadioButton_UsingFirewall"
        Me.RadioButton_UsingFirewall.Size = New System.Drawing.Size(131, 17)
        Me.RadioButton_UsingFirewall.TabIndex = 6
        Me.RadioButton_UsingFirewall.Text = "Using Proxy && Firewall"
        Me.RadioButton_UsingFirewall.UseVisualStyleBackColor = True
        '
        'RadioButton_NotUsingFirewall
        '
        Me.RadioButton_NotUsingFirewall.AutoSize = True
        Me.RadioButton_NotUsingFirewall.Checked = True
        Me.RadioButton_NotUsingFirewall.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.RadioButton_NotUsingFirewall.Location = New System.Drawing.Point(13, 17)
        Me.RadioButton_NotUsingFirewall.Name = "RadioButton_NotUsingFirewall"
        Me.RadioButton_NotUsingFirewall.Size = New System.Drawing.Size(151, 17)
        Me.RadioButton_NotUsingFirewall.TabIndex = 5
        Me.RadioButton_NotUsingFirewall.TabStop = True
        Me.RadioButton_NotUsingFirewall.Text = "Not Using Proxy && Firewall"
        Me.RadioButton_NotUsingFirewall.UseVisualStyleBackColor = True
        '
        'GroupBox_Proxy
        '
        Me.GroupBox_Proxy.Controls.Add(Me.cbBpRealtime)
        Me.GroupBox_Proxy.Controls.Add(Me.cbBpWebService)
        Me.GroupBox_Proxy.Controls.Add(Me.GroupBoxAuthenDomain)
        Me.GroupBox_Proxy.Controls.Add(Me.tbDomain)
        Me.GroupBox_Proxy.Controls.Add(Me.Label9)
        Me.GroupBox_Proxy.Controls.Add(Me.TextBox_ProxyPassword)
        Me.GroupBox_Proxy.Controls.Add(Me.TextBox_ProxyUsername)
        Me.GroupBox_Proxy.Controls.Add(Me.Label4)
        Me.GroupBox_Proxy.Controls.Add(Me.Label5)
        Me.GroupBox_Proxy.Controls.Add(Me.CheckBox_Authentication)
        Me.GroupBox_Proxy.Controls.Add(Me.TextBox_ProxyPort)
        Me.GroupBox_Proxy.Controls.Add(Me.TextBox_ProxyAddress)
        Me.GroupBox_Proxy.Controls.Add(Me.Label3)
        Me.GroupBox_Proxy.Controls.Add(Me.Label2)
        Me.GroupBox_Proxy.Controls.Add(Me.ComboBox_ProxyType)
        Me.GroupBox_Proxy.Controls.Add(Me.Label1)
        Me.GroupBox_Proxy.Enabled = False
        Me.GroupBox_Proxy.ForeColor = System.Drawing.Color.Black
        Me.GroupBox_Proxy.Location = New System.Drawing.Point(11, 39)
        Me.GroupBox_Proxy.Name = "GroupBox_Proxy"
        Me.GroupBox_Proxy.Size = New System.Drawing.Size(321, 291)
        Me.GroupBox_Proxy.TabIndex = 7
        Me.GroupBox_Proxy.TabStop = False
        Me.GroupBox_Proxy.Text = "Proxy && Firewall"
        '
        'cbBpRealtime
        '
        Me.cbBpRealtime.AutoSize = True
        Me.cbBpRealtime.Location = New System.Drawing.Point(164, 266)
        Me.cbBpRealtime.Name = "cbBpRealtime"
        Me.cbBpRealtime.Size = New System.Drawing.Size(120, 17)
        Me.cbBpRealtime.TabIndex = 18
        Me.cbBpRealtime.Text = "Bypass Realtime"
        Me.cbBpRealtime.UseVisualStyleBackColor = True
        '
        'cbBpWebService
        '
        Me.cbBpWebService.AutoSize = True
        Me.cbBpWebService.Location = New System.Drawing.Point(19, 266)
        Me.cbBpWebService.Name = "cbBpWebService"
        Me.cbBpWebService.Size = New System.Drawing.Size(139, 17)
        Me.cbBpWebService.TabIndex = 17
        Me.cbBpWebService.Text = "Bypass Web Service"
        Me.cbBpWebService.UseVisualStyleBackColor = True
        '
        'GroupBoxAuthenDomain
        '
        Me.GroupBoxAuthenDomain.Controls.Add(Me.Panel6)
        Me.GroupBoxAuthenDomain.Controls.Add(Me.Panel5)
        Me.GroupBoxAuthenDomain.Controls.Add(Me.Label12)
        Me.GroupBoxAuthenDomain.Controls.Add(Me.Label11)
        Me.GroupBoxAuthenDomain.Location = New System.Drawing.Point(14, 165)
        Me.GroupBoxAuthenDomain.Name = "GroupBoxAuthenDomain"
        Me.GroupBoxAuthenDomain.Size = New System.Drawing.Size(279, 90)
        Me.GroupBoxAuthenDomain.TabIndex = 16
        Me.GroupBoxAuthenDomain.TabStop = False
        Me.GroupBoxAuthenDomain.Text = "Select Username Type"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.rb_bc_2)
        Me.Panel6.Controls.Add(Me.rb_bc_1)
        Me.Panel6.Location = New System.Drawing.Point(115, 51)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(158, 38)
        Me.Panel6.TabIndex = 23
        '
        'rb_bc_2
        '
        Me.rb_bc_2.AutoSize = True
        Me.rb_bc_2.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rb_bc_2.Location = New System.Drawing.Point(21, 21)
        Me.rb_bc_2.Name = "rb_bc_2"
        Me.rb_bc_2.Size = New System.Drawing.Size(130, 15)
        Me.rb_bc_2.TabIndex = 1
        Me.rb_bc_2.TabStop = True
        Me.rb_bc_2.Text = "alternative username"
        Me.rb_bc_2.UseVisualStyleBackColor = True
        '
        'rb_bc_1
        '
        Me.rb_bc_1.AutoSize = True
        Me.rb_bc_1.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rb_bc_1.Location = New System.Drawing.Point(21, 4)
        Me.rb_bc_1.Name = "rb_bc_1"
        Me.rb_bc_1.Size = New System.Drawing.Size(72, 15)
        Me.rb_bc_1.TabIndex = 0
        Me.rb_bc_1.TabStop = True
        Me.rb_bc_1.Text = "username"
        Me.rb_bc_1.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.rb_ws_2)
        Me.Panel5.Controls.Add(Me.rb_ws_1)
        Me.Panel5.Location = New System.Drawing.Point(115, 13)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(158, 38)
        Me.Panel5.TabIndex = 22
        '
        'rb_ws_2
        '
        Me.rb_ws_2.AutoSize = True
        Me.rb_ws_2.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rb_ws_2.Location = New System.Drawing.Point(21, 21)
        Me.rb_ws_2.Name = "rb_ws_2"
        Me.rb_ws_2.Size = New System.Drawing.Size(130, 15)
        Me.rb_ws_2.TabIndex = 1
        Me.rb_ws_2.TabStop = True
        Me.rb_ws_2.Text = "alternative username"
        Me.rb_ws_2.UseVisualStyleBackColor = True
        '
        'rb_ws_1
        '
        Me.rb_ws_1.AutoSize = True
        Me.rb_ws_1.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rb_ws_1.Location = New System.Drawing.Point(21, 4)
        Me.rb_ws_1.Name = "rb_ws_1"
        Me.rb_ws_1.Size = New System.Drawing.Size(72, 15)
        Me.rb_ws_1.TabIndex = 0
        Me.rb_ws_1.TabStop = True
        Me.rb_ws_1.Text = "username"
        Me.rb_ws_1.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label12.Location = New System.Drawing.Point(52, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Realtime:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label11.Location = New System.Drawing.Point(33, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(71, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Web Service:"
        '
        'tbDomain
        '
        Me.tbDomain.BackColor = System.Drawing.Color.Azure
        Me.tbDomain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.tbDomain.Location = New System.Drawing.Point(146, 142)
        Me.tbDomain.Name = "tbDomain"
        Me.tbDomain.Size = New System.Drawing.Size(140, 21)
        Me.tbDomain.TabIndex = 14
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label9.Location = New System.Drawing.Point(33, 146)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(115, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Alternative Username:"
        '
        'TextBox_ProxyPassword
        '
        Me.TextBox_ProxyPassword.Enabled = False
        Me.TextBox_ProxyPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TextBox_ProxyPassword.Location = New System.Drawing.Point(146, 117)
        Me.TextBox_ProxyPassword.Name = "TextBox_ProxyPassword"
        Me.TextBox_ProxyPassword.Size = New System.Drawing.Size(68, 21)
        Me.TextBox_ProxyPassword.TabIndex = 12
        Me.TextBox_ProxyPassword.UseSystemPasswordChar = True
        '
        'TextBox_ProxyUsername
        '
        Me.TextBox_ProxyUsername.Enabled = False
        Me.TextBox_ProxyUsername.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TextBox_ProxyUsername.Location = New System.Drawing.Point(146, 92)
        Me.TextBox_ProxyUsername.Name = "TextBox_ProxyUsername"
        Me.TextBox_ProxyUsername.Size = New System.Drawing.Size(140, 21)
        Me.TextBox_ProxyUsername.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label4.Location = New System.Drawing.Point(33, 122)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Password:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label5.Location = New System.Drawing.Point(33, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Username:"
        '
        'CheckBox_Authentication
        '
        Me.CheckBox_Authentication.AutoSize = True
        Me.CheckBox_Authentication.Location = New System.Drawing.Point(40, 72)
        Me.CheckBox_Authentication.Name = "CheckBox_Authentication"
        Me.CheckBox_Authentication.Size = New System.Drawing.Size(144, 17)
        Me.CheckBox_Authentication.TabIndex = 8
        Me.CheckBox_Authentication.Text = "Using Authentication"
        Me.CheckBox_Authentication.UseVisualStyleBackColor = True
        '
        'TextBox_ProxyPort
        '
        Me.TextBox_ProxyPort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TextBox_ProxyPort.Location = New System.Drawing.Point(233, 45)
        Me.TextBox_ProxyPort.Name = "TextBox_ProxyPort"
        Me.TextBox_ProxyPort.Size = New System.Drawing.Size(68, 21)
        Me.TextBox_ProxyPort.TabIndex = 7
        '
        'TextBox_ProxyAddress
        '
        Me.TextBox_ProxyAddress.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TextBox_ProxyAddress.Location = New System.Drawing.Point(73, 45)
        Me.TextBox_ProxyAddress.Name = "TextBox_ProxyAddress"
        Me.TextBox_ProxyAddress.Size = New System.Drawing.Size(122, 21)
        Me.TextBox_ProxyAddress.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label3.Location = New System.Drawing.Point(202, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Port:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.Location = New System.Drawing.Point(20, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Address:"
        '
        'ComboBox_ProxyType
        '
        Me.ComboBox_ProxyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_ProxyType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ComboBox_ProxyType.FormattingEnabled = True
        Me.ComboBox_ProxyType.Items.AddRange(New Object() {"HTTP", "HTTPS", "SOCKS4", "SOCKS5"})
        Me.ComboBox_ProxyType.Location = New System.Drawing.Point(73, 20)
        Me.ComboBox_ProxyType.Name = "ComboBox_ProxyType"
        Me.ComboBox_ProxyType.Size = New System.Drawing.Size(140, 21)
        Me.ComboBox_ProxyType.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Proxy Type:"
        '
        'GroupBoxFont
        '
        Me.GroupBoxFont.Controls.Add(Me.Panel_font)
        Me.GroupBoxFont.Controls.Add(Me.PropertyGridFont)
        Me.GroupBoxFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxFont.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxFont.Location = New System.Drawing.Point(145, 0)
        Me.GroupBoxFont.Name = "GroupBoxFont"
        Me.GroupBoxFont.Size = New System.Drawing.Size(342, 336)
        Me.GroupBoxFont.TabIndex = 8
        Me.GroupBoxFont.TabStop = False
        Me.GroupBoxFont.Text = "Font"
        Me.GroupBoxFont.Visible = False
        '
        'Panel_font
        '
        Me.Panel_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_font.Controls.Add(Me.rb_font_current)
        Me.Panel_font.Controls.Add(Me.rb_font_all)
        Me.Panel_font.Location = New System.Drawing.Point(6, 268)
        Me.Panel_font.Name = "Panel_font"
        Me.Panel_font.Size = New System.Drawing.Size(331, 62)
        Me.Panel_font.TabIndex = 12
        '
        'rb_font_current
        '
        Me.rb_font_current.AutoSize = True
        Me.rb_font_current.Checked = True
        Me.rb_font_current.Location = New System.Drawing.Point(8, 8)
        Me.rb_font_current.Name = "rb_font_current"
        Me.rb_font_current.Size = New System.Drawing.Size(151, 17)
        Me.rb_font_current.TabIndex = 8
        Me.rb_font_current.TabStop = True
        Me.rb_font_current.Text = "Current Template Only"
        Me.rb_font_current.UseVisualStyleBackColor = True
        '
        'rb_font_all
        '
        Me.rb_font_all.AutoSize = True
        Me.rb_font_all.Location = New System.Drawing.Point(8, 34)
        Me.rb_font_all.Name = "rb_font_all"
        Me.rb_font_all.Size = New System.Drawing.Size(135, 17)
        Me.rb_font_all.TabIndex = 10
        Me.rb_font_all.Text = "All Template Active"
        Me.rb_font_all.UseVisualStyleBackColor = True
        '
        'PropertyGridFont
        '
        Me.PropertyGridFont.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PropertyGridFont.Location = New System.Drawing.Point(6, 14)
        Me.PropertyGridFont.Name = "PropertyGridFont"
        Me.PropertyGridFont.Size = New System.Drawing.Size(330, 248)
        Me.PropertyGridFont.TabIndex = 8
        '
        'GroupBoxDefault
        '
        Me.GroupBoxDefault.Controls.Add(Me.Panel_restore)
        Me.GroupBoxDefault.Controls.Add(Me.ButtonRestoreFont)
        Me.GroupBoxDefault.Controls.Add(Me.ButtonRestoreColor)
        Me.GroupBoxDefault.Controls.Add(Me.ButtonRestoreGeneral)
        Me.GroupBoxDefault.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxDefault.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxDefault.Location = New System.Drawing.Point(145, 0)
        Me.GroupBoxDefault.Name = "GroupBoxDefault"
        Me.GroupBoxDefault.Size = New System.Drawing.Size(342, 339)
        Me.GroupBoxDefault.TabIndex = 8
        Me.GroupBoxDefault.TabStop = False
        Me.GroupBoxDefault.Text = "Default"
        '
        'Panel_restore
        '
        Me.Panel_restore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_restore.Controls.Add(Me.rb_restore_current)
        Me.Panel_restore.Controls.Add(Me.rb_restore_all)
        Me.Panel_restore.Location = New System.Drawing.Point(5, 271)
        Me.Panel_restore.Name = "Panel_restore"
        Me.Panel_restore.Size = New System.Drawing.Size(331, 62)
        Me.Panel_restore.TabIndex = 12
        '
        'rb_restore_current
        '
        Me.rb_restore_current.AutoSize = True
        Me.rb_restore_current.Location = New System.Drawing.Point(8, 8)
        Me.rb_restore_current.Name = "rb_restore_current"
        Me.rb_restore_current.Size = New System.Drawing.Size(151, 17)
        Me.rb_restore_current.TabIndex = 8
        Me.rb_restore_current.Text = "Current Template Only"
        Me.rb_restore_current.UseVisualStyleBackColor = True
        '
        'rb_restore_all
        '
        Me.rb_restore_all.AutoSize = True
        Me.rb_restore_all.Checked = True
        Me.rb_restore_all.Location = New System.Drawing.Point(8, 34)
        Me.rb_restore_all.Name = "rb_restore_all"
        Me.rb_restore_all.Size = New System.Drawing.Size(135, 17)
        Me.rb_restore_all.TabIndex = 10
        Me.rb_restore_all.TabStop = True
        Me.rb_restore_all.Text = "All Template Active"
        Me.rb_restore_all.UseVisualStyleBackColor = True
        '
        'ButtonRestoreFont
        '
        Me.ButtonRestoreFont.BackColor = System.Drawing.Color.LightGray
        Me.ButtonRestoreFont.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRestoreFont.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ButtonRestoreFont.ForeColor = System.Drawing.Color.Black
        Me.ButtonRestoreFont.Location = New System.Drawing.Point(23, 86)
        Me.ButtonRestoreFont.Name = "ButtonRestoreFont"
        Me.ButtonRestoreFont.Size = New System.Drawing.Size(297, 23)
        Me.ButtonRestoreFont.TabIndex = 2
        Me.ButtonRestoreFont.Text = "Restore font configurations"
        Me.ButtonRestoreFont.UseVisualStyleBackColor = False
        '
        'ButtonRestoreColor
        '
        Me.ButtonRestoreColor.BackColor = System.Drawing.Color.LightGray
        Me.ButtonRestoreColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRestoreColor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ButtonRestoreColor.ForeColor = System.Drawing.Color.Black
        Me.ButtonRestoreColor.Location = New System.Drawing.Point(23, 57)
        Me.ButtonRestoreColor.Name = "ButtonRestoreColor"
        Me.ButtonRestoreColor.Size = New System.Drawing.Size(297, 23)
        Me.ButtonRestoreColor.TabIndex = 1
        Me.ButtonRestoreColor.Text = "Restore color configurations"
        Me.ButtonRestoreColor.UseVisualStyleBackColor = False
        '
        'ButtonRestoreGeneral
        '
        Me.ButtonRestoreGeneral.BackColor = System.Drawing.Color.LightGray
        Me.ButtonRestoreGeneral.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRestoreGeneral.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ButtonRestoreGeneral.ForeColor = System.Drawing.Color.Black
        Me.ButtonRestoreGeneral.Location = New System.Drawing.Point(23, 28)
        Me.ButtonRestoreGeneral.Name = "ButtonRestoreGeneral"
        Me.ButtonRestoreGeneral.Size = New System.Drawing.Size(297, 23)
        Me.ButtonRestoreGeneral.TabIndex = 0
        Me.ButtonRestoreGeneral.Text = "Restore general configurations"
        Me.ButtonRestoreGeneral.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblInitializingSettings)
        Me.Panel1.Controls.Add(Me.TreeView1)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.GroupBoxGeneral)
        Me.Panel1.Controls.Add(Me.GroupBoxFont)
        Me.Panel1.Controls.Add(Me.GroupBoxConnection)
        Me.Panel1.Controls.Add(Me.GroupBoxColors)
        Me.Panel1.Controls.Add(Me.GroupBoxTheme)
        Me.Panel1.Controls.Add(Me.GroupBoxDefault)
        Me.Panel1.Location = New System.Drawing.Point(5, 17)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(495, 402)
        Me.Panel1.TabIndex = 12
        '
        'lblInitializingSettings
        '
        Me.lblInitializingSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInitializingSettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInitializingSettings.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblInitializingSettings.Location = New System.Drawing.Point(148, 333)
        Me.lblInitializingSettings.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInitializingSettings.Name = "lblInitializingSettings"
        Me.lblInitializingSettings.Size = New System.Drawing.Size(339, 23)
        Me.lblInitializingSettings.TabIndex = 13
        Me.lblInitializingSettings.Text = "[Information]"
        Me.lblInitializingSettings.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBoxTheme
        '
        Me.GroupBoxTheme.Controls.Add(Me.ComboBoxtheme)
        Me.GroupBoxTheme.Controls.Add(Me.BtNewTheme)
        Me.GroupBoxTheme.Controls.Add(Me.BtDelete)
        Me.GroupBoxTheme.Controls.Add(Me.BtUseTheme)
        Me.GroupBoxTheme.Controls.Add(Me.ListBoxTheme)
        Me.GroupBoxTheme.Controls.Add(Me.Label6)
        Me.GroupBoxTheme.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxTheme.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxTheme.Location = New System.Drawing.Point(145, -1)
        Me.GroupBoxTheme.Name = "GroupBoxTheme"
        Me.GroupBoxTheme.Size = New System.Drawing.Size(342, 339)
        Me.GroupBoxTheme.TabIndex = 12
        Me.GroupBoxTheme.TabStop = False
        Me.GroupBoxTheme.Text = "Theme"
        '
        'ComboBoxtheme
        '
        Me.ComboBoxtheme.BackColor = System.Drawing.Color.FloralWhite
        Me.ComboBoxtheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxtheme.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ComboBoxtheme.FormattingEnabled = True
        Me.ComboBoxtheme.Location = New System.Drawing.Point(156, 188)
        Me.ComboBoxtheme.Name = "ComboBoxtheme"
        Me.ComboBoxtheme.Size = New System.Drawing.Size(121, 21)
        Me.ComboBoxtheme.TabIndex = 9
        '
        'BtNewTheme
        '
        Me.BtNewTheme.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtNewTheme.Location = New System.Drawing.Point(11, 187)
        Me.BtNewTheme.Name = "BtNewTheme"
        Me.BtNewTheme.Size = New System.Drawing.Size(139, 23)
        Me.BtNewTheme.TabIndex = 8
        Me.BtNewTheme.Text = "New Theme From . ."
        Me.BtNewTheme.UseVisualStyleBackColor = True
        '
        'BtDelete
        '
        Me.BtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtDelete.Location = New System.Drawing.Point(227, 74)
        Me.BtDelete.Name = "BtDelete"
        Me.BtDelete.Size = New System.Drawing.Size(101, 23)
        Me.BtDelete.TabIndex = 7
        Me.BtDelete.Text = "Delete"
        Me.BtDelete.UseVisualStyleBackColor = True
        '
        'BtUseTheme
        '
        Me.BtUseTheme.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtUseTheme.Location = New System.Drawing.Point(227, 42)
        Me.BtUseTheme.Name = "BtUseTheme"
        Me.BtUseTheme.Size = New System.Drawing.Size(101, 23)
        Me.BtUseTheme.TabIndex = 6
        Me.BtUseTheme.Text = "Use Theme"
        Me.BtUseTheme.UseVisualStyleBackColor = True
        '
        'ListBoxTheme
        '
        Me.ListBoxTheme.FormattingEnabled = True
        Me.ListBoxTheme.Location = New System.Drawing.Point(11, 41)
        Me.ListBoxTheme.Name = "ListBoxTheme"
        Me.ListBoxTheme.Size = New System.Drawing.Size(202, 134)
        Me.ListBoxTheme.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 23)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(171, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Select a theme for your self :"
        '
        'frmDialogSetting
        '
        Me.AcceptButton = Me.Button3
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(503, 423)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialogSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Settings"
        Me.GroupBoxGeneral.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxColors.ResumeLayout(False)
        Me.CustomTabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel_Color.ResumeLayout(False)
        Me.Panel_Color.PerformLayout()
        Me.GroupBoxConnection.ResumeLayout(False)
        Me.GroupBoxConnection.PerformLayout()
        Me.GroupBox_Proxy.ResumeLayout(False)
        Me.GroupBox_Proxy.PerformLayout()
        Me.GroupBoxAuthenDomain.ResumeLayout(False)
        Me.GroupBoxAuthenDomain.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.GroupBoxFont.ResumeLayout(False)
        Me.Panel_font.ResumeLayout(False)
        Me.Panel_font.PerformLayout()
        Me.GroupBoxDefault.ResumeLayout(False)
        Me.Panel_restore.ResumeLayout(False)
        Me.Panel_restore.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBoxTheme.ResumeLayout(False)
        Me.GroupBoxTheme.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
