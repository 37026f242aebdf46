Partial Class frmDialogTemplate
    Inherits SmartPortal.MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDialogTemplate))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxTemplateName = New System.Windows.Forms.TextBox()
        Me.buttonLoad = New System.Windows.Forms.Button()
        Me.buttonSave = New System.Windows.Forms.Button()
        Me.buttonDelete = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ListViewTemplate = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblAlwaysUseDefault = New System.Windows.Forms.Label()
        Me.chkAlwayUseDefault = New System.Windows.Forms.CheckBox()
        Me.LabelStartUpTemplate = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gbRemote = New System.Windows.Forms.GroupBox()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.btnDownload = New System.Windows.Forms.Button()
        Me.btnDeletefromServer = New System.Windows.Forms.Button()
        Me.lblDescLimitTemplate = New System.Windows.Forms.Label()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.chkSyncronize = New System.Windows.Forms.CheckBox()
        Me.chkSelectAllTemplate = New System.Windows.Forms.CheckBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.TabControlRemote = New System.Windows.Forms.TabControl()
        Me.TabPageUser = New System.Windows.Forms.TabPage()
        Me.pnlUser = New System.Windows.Forms.Panel()
        Me.lblNotAuthUser = New System.Windows.Forms.Label()
        Me.TabPageBroker = New System.Windows.Forms.TabPage()
        Me.pnlBroker = New System.Windows.Forms.Panel()
        Me.TabPageSpecial = New System.Windows.Forms.TabPage()
        Me.pnlSpecial = New System.Windows.Forms.Panel()
        Me.lblNotAuthSpecial = New System.Windows.Forms.Label()
        Me.TabPageSystem = New System.Windows.Forms.TabPage()
        Me.pnlSystem = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.gbLocal = New System.Windows.Forms.GroupBox()
        Me.cbAlwayChecktemplateserver = New System.Windows.Forms.CheckBox()
        Me.gbHotkey = New System.Windows.Forms.GroupBox()
        Me.lblDetailTemplate = New System.Windows.Forms.Label()
        Me.txtDetialTemplate = New System.Windows.Forms.TextBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TimerDragDrop = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gbRemote.SuspendLayout()
        Me.TabControlRemote.SuspendLayout()
        Me.TabPageUser.SuspendLayout()
        Me.pnlUser.SuspendLayout()
        Me.TabPageBroker.SuspendLayout()
        Me.TabPageSpecial.SuspendLayout()
        Me.pnlSpecial.SuspendLayout()
        Me.TabPageSystem.SuspendLayout()
        Me.gbLocal.SuspendLayout()
        Me.gbHotkey.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 25)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name :"
        '
        'TextBoxTemplateName
        '
        Me.TextBoxTemplateName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxTemplateName.Location = New System.Drawing.Point(72, 21)
        Me.TextBoxTemplateName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxTemplateName.Name = "TextBoxTemplateName"
        Me.TextBoxTemplateName.Size = New System.Drawing.Size(359, 24)
        Me.TextBoxTemplateName.TabIndex = 2
        '
        'buttonLoad
        '
        Me.buttonLoad.BackColor = System.Drawing.Color.LightGray
        Me.buttonLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.buttonLoad.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.buttonLoad.ForeColor = System.Drawing.Color.Black
        Me.buttonLoad.Location = New System.Drawing.Point(3, 399)
        Me.buttonLoad.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.buttonLoad.Name = "buttonLoad"
        Me.buttonLoad.Size = New System.Drawing.Size(103, 30)
        Me.buttonLoad.TabIndex = 4
        Me.buttonLoad.Text = "Load"
        Me.buttonLoad.UseVisualStyleBackColor = False
        '
        'buttonSave
        '
        Me.buttonSave.BackColor = System.Drawing.Color.LightGray
        Me.buttonSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.buttonSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.buttonSave.ForeColor = System.Drawing.Color.Black
        Me.buttonSave.Location = New System.Drawing.Point(116, 399)
        Me.buttonSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.buttonSave.Name = "buttonSave"
        Me.buttonSave.Size = New System.Drawing.Size(103, 30)
        Me.buttonSave.TabIndex = 5
        Me.buttonSave.Text = "Save"
        Me.buttonSave.UseVisualStyleBackColor = False
        '
        'buttonDelete
        '
        Me.buttonDelete.BackColor = System.Drawing.Color.LightGray
        Me.buttonDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.buttonDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.buttonDelete.ForeColor = System.Drawing.Color.Black
        Me.buttonDelete.Location = New System.Drawing.Point(229, 399)
        Me.buttonDelete.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.buttonDelete.Name = "buttonDelete"
        Me.buttonDelete.Size = New System.Drawing.Size(103, 30)
        Me.buttonDelete.TabIndex = 6
        Me.buttonDelete.Text = "Delete"
        Me.buttonDelete.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.LightGray
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(841, 565)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(103, 30)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'ListViewTemplate
        '
        Me.ListViewTemplate.AllowDrop = True
        Me.ListViewTemplate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListViewTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ListViewTemplate.FullRowSelect = True
        Me.ListViewTemplate.GridLines = True
        Me.ListViewTemplate.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewTemplate.Location = New System.Drawing.Point(4, 140)
        Me.ListViewTemplate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ListViewTemplate.MultiSelect = False
        Me.ListViewTemplate.Name = "ListViewTemplate"
        Me.ListViewTemplate.Size = New System.Drawing.Size(439, 250)
        Me.ListViewTemplate.TabIndex = 8
        Me.ListViewTemplate.UseCompatibleStateImageBehavior = False
        Me.ListViewTemplate.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Please Select Template"
        Me.ColumnHeader1.Width = 150
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Hotkey"
        Me.ColumnHeader2.Width = 69
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Detail"
        Me.ColumnHeader3.Width = 107
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "xmldoc.jpg")
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.LightGray
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Location = New System.Drawing.Point(342, 399)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(103, 30)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "Use Startup"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblAlwaysUseDefault)
        Me.GroupBox1.Controls.Add(Me.chkAlwayUseDefault)
        Me.GroupBox1.Controls.Add(Me.LabelStartUpTemplate)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(4, 435)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(440, 109)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Startup Options"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.LightGray
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.Black
        Me.Button5.Location = New System.Drawing.Point(21, 75)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(122, 30)
        Me.Button5.TabIndex = 12
        Me.Button5.Text = "Use current"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.LightGray
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.Black
        Me.Button4.Location = New System.Drawing.Point(296, 75)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(122, 30)
        Me.Button4.TabIndex = 11
        Me.Button4.Text = "Use blank"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.LightGray
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Location = New System.Drawing.Point(158, 75)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(122, 30)
        Me.Button3.TabIndex = 10
        Me.Button3.Text = "Use default"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 48)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(111, 17)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Current Default :"
        '
        'lblAlwaysUseDefault
        '
        Me.lblAlwaysUseDefault.AutoSize = True
        Me.lblAlwaysUseDefault.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblAlwaysUseDefault.Location = New System.Drawing.Point(123, 48)
        Me.lblAlwaysUseDefault.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAlwaysUseDefault.Name = "lblAlwaysUseDefault"
        Me.lblAlwaysUseDefault.Size = New System.Drawing.Size(13, 17)
        Me.lblAlwaysUseDefault.TabIndex = 14
        Me.lblAlwaysUseDefault.Text = "-"
        '
        'chkAlwayUseDefault
        '
        Me.chkAlwayUseDefault.AutoSize = True
        Me.chkAlwayUseDefault.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.chkAlwayUseDefault.Location = New System.Drawing.Point(257, 22)
        Me.chkAlwayUseDefault.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkAlwayUseDefault.Name = "chkAlwayUseDefault"
        Me.chkAlwayUseDefault.Size = New System.Drawing.Size(165, 21)
        Me.chkAlwayUseDefault.TabIndex = 13
        Me.chkAlwayUseDefault.Text = "Always use the default"
        Me.chkAlwayUseDefault.UseVisualStyleBackColor = True
        '
        'LabelStartUpTemplate
        '
        Me.LabelStartUpTemplate.AutoSize = True
        Me.LabelStartUpTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LabelStartUpTemplate.Location = New System.Drawing.Point(87, 24)
        Me.LabelStartUpTemplate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelStartUpTemplate.Name = "LabelStartUpTemplate"
        Me.LabelStartUpTemplate.Size = New System.Drawing.Size(13, 17)
        Me.LabelStartUpTemplate.TabIndex = 2
        Me.LabelStartUpTemplate.Text = "-"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 24)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 17)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Start with :"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.gbRemote)
        Me.Panel1.Controls.Add(Me.gbLocal)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(3, 26)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(954, 600)
        Me.Panel1.TabIndex = 11
        '
        'gbRemote
        '
        Me.gbRemote.Controls.Add(Me.btnUpload)
        Me.gbRemote.Controls.Add(Me.btnDownload)
        Me.gbRemote.Controls.Add(Me.btnDeletefromServer)
        Me.gbRemote.Controls.Add(Me.lblDescLimitTemplate)
        Me.gbRemote.Controls.Add(Me.lblTemplate)
        Me.gbRemote.Controls.Add(Me.chkSyncronize)
        Me.gbRemote.Controls.Add(Me.chkSelectAllTemplate)
        Me.gbRemote.Controls.Add(Me.btnRefresh)
        Me.gbRemote.Controls.Add(Me.TabControlRemote)
        Me.gbRemote.Controls.Add(Me.ProgressBar1)
        Me.gbRemote.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.gbRemote.Location = New System.Drawing.Point(455, 4)
        Me.gbRemote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbRemote.Name = "gbRemote"
        Me.gbRemote.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbRemote.Size = New System.Drawing.Size(495, 553)
        Me.gbRemote.TabIndex = 32
        Me.gbRemote.TabStop = False
        Me.gbRemote.Text = "Remote (Send templates to server)"
        '
        'btnUpload
        '
        Me.btnUpload.BackColor = System.Drawing.SystemColors.Control
        Me.btnUpload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnUpload.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnUpload.ForeColor = System.Drawing.Color.Black
        Me.btnUpload.Image = Global.SmartPortal.My.Resources.Resources.NavForward
        Me.btnUpload.Location = New System.Drawing.Point(4, 212)
        Me.btnUpload.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Size = New System.Drawing.Size(45, 30)
        Me.btnUpload.TabIndex = 17
        Me.btnUpload.UseVisualStyleBackColor = False
        '
        'btnDownload
        '
        Me.btnDownload.BackColor = System.Drawing.SystemColors.Control
        Me.btnDownload.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnDownload.ForeColor = System.Drawing.Color.Black
        Me.btnDownload.Image = Global.SmartPortal.My.Resources.Resources.NavBack
        Me.btnDownload.Location = New System.Drawing.Point(4, 250)
        Me.btnDownload.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Size = New System.Drawing.Size(45, 30)
        Me.btnDownload.TabIndex = 18
        Me.btnDownload.UseVisualStyleBackColor = False
        '
        'btnDeletefromServer
        '
        Me.btnDeletefromServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnDeletefromServer.Location = New System.Drawing.Point(386, 472)
        Me.btnDeletefromServer.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnDeletefromServer.Name = "btnDeletefromServer"
        Me.btnDeletefromServer.Size = New System.Drawing.Size(103, 30)
        Me.btnDeletefromServer.TabIndex = 44
        Me.btnDeletefromServer.Text = "Delete"
        Me.btnDeletefromServer.UseVisualStyleBackColor = False
        '
        'lblDescLimitTemplate
        '
        Me.lblDescLimitTemplate.AutoSize = True
        Me.lblDescLimitTemplate.Location = New System.Drawing.Point(46, 26)
        Me.lblDescLimitTemplate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDescLimitTemplate.Name = "lblDescLimitTemplate"
        Me.lblDescLimitTemplate.Size = New System.Drawing.Size(232, 18)
        Me.lblDescLimitTemplate.TabIndex = 43
        Me.lblDescLimitTemplate.Text = "Limit for the upload template :"
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(303, 26)
        Me.lblTemplate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(17, 18)
        Me.lblTemplate.TabIndex = 42
        Me.lblTemplate.Text = "0"
        '
        'chkSyncronize
        '
        Me.chkSyncronize.AutoSize = True
        Me.chkSyncronize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSyncronize.Location = New System.Drawing.Point(51, 64)
        Me.chkSyncronize.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkSyncronize.Name = "chkSyncronize"
        Me.chkSyncronize.Size = New System.Drawing.Size(408, 21)
        Me.chkSyncronize.TabIndex = 39
        Me.chkSyncronize.Text = "Syncronize with server  (If save template will be over written)"
        Me.chkSyncronize.UseVisualStyleBackColor = True
        '
        'chkSelectAllTemplate
        '
        Me.chkSelectAllTemplate.AutoSize = True
        Me.chkSelectAllTemplate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSelectAllTemplate.Location = New System.Drawing.Point(69, 476)
        Me.chkSelectAllTemplate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkSelectAllTemplate.Name = "chkSelectAllTemplate"
        Me.chkSelectAllTemplate.Size = New System.Drawing.Size(151, 21)
        Me.chkSelectAllTemplate.TabIndex = 35
        Me.chkSelectAllTemplate.Text = "Select All Template"
        Me.chkSelectAllTemplate.UseVisualStyleBackColor = True
        Me.chkSelectAllTemplate.Visible = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.LightGray
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefresh.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.Black
        Me.btnRefresh.Location = New System.Drawing.Point(274, 472)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(103, 30)
        Me.btnRefresh.TabIndex = 37
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'TabControlRemote
        '
        Me.TabControlRemote.Controls.Add(Me.TabPageUser)
        Me.TabControlRemote.Controls.Add(Me.TabPageBroker)
        Me.TabControlRemote.Controls.Add(Me.TabPageSpecial)
        Me.TabControlRemote.Controls.Add(Me.TabPageSystem)
        Me.TabControlRemote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TabControlRemote.Location = New System.Drawing.Point(51, 94)
        Me.TabControlRemote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControlRemote.Name = "TabControlRemote"
        Me.TabControlRemote.SelectedIndex = 0
        Me.TabControlRemote.Size = New System.Drawing.Size(441, 369)
        Me.TabControlRemote.TabIndex = 33
        '
        'TabPageUser
        '
        Me.TabPageUser.BackColor = System.Drawing.Color.Transparent
        Me.TabPageUser.Controls.Add(Me.pnlUser)
        Me.TabPageUser.Location = New System.Drawing.Point(4, 26)
        Me.TabPageUser.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPageUser.Name = "TabPageUser"
        Me.TabPageUser.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPageUser.Size = New System.Drawing.Size(433, 339)
        Me.TabPageUser.TabIndex = 0
        Me.TabPageUser.Text = "User"
        Me.TabPageUser.UseVisualStyleBackColor = True
        '
        'pnlUser
        '
        Me.pnlUser.AllowDrop = True
        Me.pnlUser.AutoScroll = True
        Me.pnlUser.BackColor = System.Drawing.SystemColors.Window
        Me.pnlUser.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlUser.Controls.Add(Me.lblNotAuthUser)
        Me.pnlUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUser.Location = New System.Drawing.Point(4, 4)
        Me.pnlUser.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlUser.Name = "pnlUser"
        Me.pnlUser.Size = New System.Drawing.Size(425, 331)
        Me.pnlUser.TabIndex = 0
        '
        'lblNotAuthUser
        '
        Me.lblNotAuthUser.AutoSize = True
        Me.lblNotAuthUser.BackColor = System.Drawing.Color.Transparent
        Me.lblNotAuthUser.Font = New System.Drawing.Font("Tahoma", 20.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotAuthUser.ForeColor = System.Drawing.Color.Olive
        Me.lblNotAuthUser.Location = New System.Drawing.Point(68, 105)
        Me.lblNotAuthUser.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNotAuthUser.Name = "lblNotAuthUser"
        Me.lblNotAuthUser.Size = New System.Drawing.Size(275, 41)
        Me.lblNotAuthUser.TabIndex = 0
        Me.lblNotAuthUser.Text = "Not Authorized"
        Me.lblNotAuthUser.Visible = False
        '
        'TabPageBroker
        '
        Me.TabPageBroker.BackColor = System.Drawing.Color.Transparent
        Me.TabPageBroker.Controls.Add(Me.pnlBroker)
        Me.TabPageBroker.Location = New System.Drawing.Point(4, 26)
        Me.TabPageBroker.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPageBroker.Name = "TabPageBroker"
        Me.TabPageBroker.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPageBroker.Size = New System.Drawing.Size(433, 339)
        Me.TabPageBroker.TabIndex = 1
        Me.TabPageBroker.Text = "Broker"
        Me.TabPageBroker.UseVisualStyleBackColor = True
        '
        'pnlBroker
        '
        Me.pnlBroker.AllowDrop = True
        Me.pnlBroker.AutoScroll = True
        Me.pnlBroker.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBroker.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBroker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBroker.Location = New System.Drawing.Point(4, 4)
        Me.pnlBroker.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlBroker.Name = "pnlBroker"
        Me.pnlBroker.Size = New System.Drawing.Size(425, 331)
        Me.pnlBroker.TabIndex = 1
        '
        'TabPageSpecial
        '
        Me.TabPageSpecial.BackColor = System.Drawing.Color.Transparent
        Me.TabPageSpecial.Controls.Add(Me.pnlSpecial)
        Me.TabPageSpecial.Location = New System.Drawing.Point(4, 26)
        Me.TabPageSpecial.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPageSpecial.Name = "TabPageSpecial"
        Me.TabPageSpecial.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPageSpecial.Size = New System.Drawing.Size(433, 339)
        Me.TabPageSpecial.TabIndex = 3
        Me.TabPageSpecial.Text = "Special"
        Me.TabPageSpecial.UseVisualStyleBackColor = True
        '
        'pnlSpecial
        '
        Me.pnlSpecial.AllowDrop = True
        Me.pnlSpecial.AutoScroll = True
        Me.pnlSpecial.BackColor = System.Drawing.SystemColors.Window
        Me.pnlSpecial.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSpecial.Controls.Add(Me.lblNotAuthSpecial)
        Me.pnlSpecial.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSpecial.Location = New System.Drawing.Point(4, 4)
        Me.pnlSpecial.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlSpecial.Name = "pnlSpecial"
        Me.pnlSpecial.Size = New System.Drawing.Size(425, 331)
        Me.pnlSpecial.TabIndex = 1
        '
        'lblNotAuthSpecial
        '
        Me.lblNotAuthSpecial.AutoSize = True
        Me.lblNotAuthSpecial.BackColor = System.Drawing.Color.Transparent
        Me.lblNotAuthSpecial.Font = New System.Drawing.Font("Tahoma", 20.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotAuthSpecial.ForeColor = System.Drawing.Color.Olive
        Me.lblNotAuthSpecial.Location = New System.Drawing.Point(68, 105)
        Me.lblNotAuthSpecial.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNotAuthSpecial.Name = "lblNotAuthSpecial"
        Me.lblNotAuthSpecial.Size = New System.Drawing.Size(275, 41)
        Me.lblNotAuthSpecial.TabIndex = 2
        Me.lblNotAuthSpecial.Text = "Not Authorized"
        Me.lblNotAuthSpecial.Visible = False
        '
        'TabPageSystem
        '
        Me.TabPageSystem.BackColor = System.Drawing.Color.Transparent
        Me.TabPageSystem.Controls.Add(Me.pnlSystem)
        Me.TabPageSystem.Location = New System.Drawing.Point(4, 26)
        Me.TabPageSystem.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPageSystem.Name = "TabPageSystem"
        Me.TabPageSystem.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPageSystem.Size = New System.Drawing.Size(433, 339)
        Me.TabPageSystem.TabIndex = 2
        Me.TabPageSystem.Text = "System"
        Me.TabPageSystem.UseVisualStyleBackColor = True
        '
        'pnlSystem
        '
        Me.pnlSystem.AllowDrop = True
        Me.pnlSystem.AutoScroll = True
        Me.pnlSystem.BackColor = System.Drawing.SystemColors.Window
        Me.pnlSystem.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSystem.Location = New System.Drawing.Point(4, 4)
        Me.pnlSystem.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlSystem.Name = "pnlSystem"
        Me.pnlSystem.Size = New System.Drawing.Size(425, 331)
        Me.pnlSystem.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(51, 513)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgressBar1.MarqueeAnimationSpeed = 30
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(436, 30)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 34
        Me.ProgressBar1.Visible = False
        '
        'gbLocal
        '
        Me.gbLocal.Controls.Add(Me.cbAlwayChecktemplateserver)
        Me.gbLocal.Controls.Add(Me.Button2)
        Me.gbLocal.Controls.Add(Me.buttonDelete)
        Me.gbLocal.Controls.Add(Me.buttonSave)
        Me.gbLocal.Controls.Add(Me.buttonLoad)
        Me.gbLocal.Controls.Add(Me.gbHotkey)
        Me.gbLocal.Controls.Add(Me.GroupBox1)
        Me.gbLocal.Controls.Add(Me.ListViewTemplate)
        Me.gbLocal.Location = New System.Drawing.Point(4, 4)
        Me.gbLocal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbLocal.Name = "gbLocal"
        Me.gbLocal.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbLocal.Size = New System.Drawing.Size(449, 592)
        Me.gbLocal.TabIndex = 14
        Me.gbLocal.TabStop = False
        Me.gbLocal.Text = "Local"
        '
        'cbAlwayChecktemplateserver
        '
        Me.cbAlwayChecktemplateserver.AutoSize = True
        Me.cbAlwayChecktemplateserver.Checked = True
        Me.cbAlwayChecktemplateserver.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAlwayChecktemplateserver.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cbAlwayChecktemplateserver.Location = New System.Drawing.Point(8, 558)
        Me.cbAlwayChecktemplateserver.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbAlwayChecktemplateserver.Name = "cbAlwayChecktemplateserver"
        Me.cbAlwayChecktemplateserver.Size = New System.Drawing.Size(272, 21)
        Me.cbAlwayChecktemplateserver.TabIndex = 40
        Me.cbAlwayChecktemplateserver.Text = "Alway syncronize template with server "
        Me.cbAlwayChecktemplateserver.UseVisualStyleBackColor = True
        Me.cbAlwayChecktemplateserver.Visible = False
        '
        'gbHotkey
        '
        Me.gbHotkey.Controls.Add(Me.lblDetailTemplate)
        Me.gbHotkey.Controls.Add(Me.txtDetialTemplate)
        Me.gbHotkey.Controls.Add(Me.Label1)
        Me.gbHotkey.Controls.Add(Me.ComboBox1)
        Me.gbHotkey.Controls.Add(Me.TextBoxTemplateName)
        Me.gbHotkey.Controls.Add(Me.Label2)
        Me.gbHotkey.ForeColor = System.Drawing.Color.Black
        Me.gbHotkey.Location = New System.Drawing.Point(4, 18)
        Me.gbHotkey.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbHotkey.Name = "gbHotkey"
        Me.gbHotkey.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbHotkey.Size = New System.Drawing.Size(440, 119)
        Me.gbHotkey.TabIndex = 13
        Me.gbHotkey.TabStop = False
        Me.gbHotkey.Text = "Hotkey"
        '
        'lblDetailTemplate
        '
        Me.lblDetailTemplate.AutoSize = True
        Me.lblDetailTemplate.BackColor = System.Drawing.Color.Transparent
        Me.lblDetailTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblDetailTemplate.Location = New System.Drawing.Point(13, 58)
        Me.lblDetailTemplate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDetailTemplate.Name = "lblDetailTemplate"
        Me.lblDetailTemplate.Size = New System.Drawing.Size(55, 17)
        Me.lblDetailTemplate.TabIndex = 13
        Me.lblDetailTemplate.Text = "Detail :"
        '
        'txtDetialTemplate
        '
        Me.txtDetialTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDetialTemplate.Location = New System.Drawing.Point(73, 54)
        Me.txtDetialTemplate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtDetialTemplate.Name = "txtDetialTemplate"
        Me.txtDetialTemplate.Size = New System.Drawing.Size(343, 24)
        Me.txtDetialTemplate.TabIndex = 14
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.DropDownWidth = 90
        Me.ComboBox1.Enabled = False
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"None"})
        Me.ComboBox1.Location = New System.Drawing.Point(85, 86)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(210, 25)
        Me.ComboBox1.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.Location = New System.Drawing.Point(14, 90)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Hotkey :"
        '
        'TimerDragDrop
        '
        Me.TimerDragDrop.Interval = 300
        '
        'frmDialogTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(959, 629)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialogTemplate"
        Me.ShowInTaskbar = False
        Me.Text = "Template"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.gbRemote.ResumeLayout(False)
        Me.gbRemote.PerformLayout()
        Me.TabControlRemote.ResumeLayout(False)
        Me.TabPageUser.ResumeLayout(False)
        Me.pnlUser.ResumeLayout(False)
        Me.pnlUser.PerformLayout()
        Me.TabPageBroker.ResumeLayout(False)
        Me.TabPageSpecial.ResumeLayout(False)
        Me.pnlSpecial.ResumeLayout(False)
        Me.pnlSpecial.PerformLayout()
        Me.TabPageSystem.ResumeLayout(False)
        Me.gbLocal.ResumeLayout(False)
        Me.gbLocal.PerformLayout()
        Me.gbHotkey.ResumeLayout(False)
        Me.gbHotkey.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
