<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcAlertPopup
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlTopMenu = New System.Windows.Forms.Panel()
        Me.pnlButtonAlertSetting = New System.Windows.Forms.Panel()
        Me.btnAlertSetting = New System.Windows.Forms.Button()
        Me.lblInitializing = New System.Windows.Forms.Label()
        Me.rdbWaterfallMode = New System.Windows.Forms.RadioButton()
        Me.rdbReplaceMode = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpAll = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.tpAlertSetting = New System.Windows.Forms.TabPage()
        Me.tpIndicator = New System.Windows.Forms.TabPage()
        Me.pnlTopBorder = New System.Windows.Forms.Panel()
        Me.tmInitializing = New System.Windows.Forms.Timer(Me.components)
        Me.pnlTopMenu.SuspendLayout()
        Me.pnlButtonAlertSetting.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpAll.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = False
        Me.ToolTip1.AutomaticDelay = 1000
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.BackColor = System.Drawing.Color.White
        Me.ToolTip1.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Info guide"
        Me.ToolTip1.UseAnimation = False
        Me.ToolTip1.UseFading = False
        '
        'pnlTopMenu
        '
        Me.pnlTopMenu.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTopMenu.Controls.Add(Me.pnlButtonAlertSetting)
        Me.pnlTopMenu.Controls.Add(Me.lblInitializing)
        Me.pnlTopMenu.Controls.Add(Me.rdbWaterfallMode)
        Me.pnlTopMenu.Controls.Add(Me.rdbReplaceMode)
        Me.pnlTopMenu.Controls.Add(Me.Label1)
        Me.pnlTopMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopMenu.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlTopMenu.Name = "pnlTopMenu"
        Me.pnlTopMenu.Size = New System.Drawing.Size(975, 45)
        Me.pnlTopMenu.TabIndex = 1
        '
        'pnlButtonAlertSetting
        '
        Me.pnlButtonAlertSetting.Controls.Add(Me.btnAlertSetting)
        Me.pnlButtonAlertSetting.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlButtonAlertSetting.Location = New System.Drawing.Point(786, 0)
        Me.pnlButtonAlertSetting.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlButtonAlertSetting.Name = "pnlButtonAlertSetting"
        Me.pnlButtonAlertSetting.Size = New System.Drawing.Size(189, 45)
        Me.pnlButtonAlertSetting.TabIndex = 4
        '
        'btnAlertSetting
        '
        Me.btnAlertSetting.AutoSize = True
        Me.btnAlertSetting.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnAlertSetting.Image = My.Resources.Resources.BackgroundSoundHS
        Me.btnAlertSetting.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAlertSetting.Location = New System.Drawing.Point(43, 4)
        Me.btnAlertSetting.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAlertSetting.Name = "btnAlertSetting"
        Me.btnAlertSetting.Size = New System.Drawing.Size(134, 36)
        Me.btnAlertSetting.TabIndex = 0
        Me.btnAlertSetting.Text = "Alert Setting"
        Me.btnAlertSetting.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAlertSetting.UseVisualStyleBackColor = True
        '
        'lblInitializing
        '
        Me.lblInitializing.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblInitializing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblInitializing.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblInitializing.Location = New System.Drawing.Point(327, 0)
        Me.lblInitializing.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInitializing.Name = "lblInitializing"
        Me.lblInitializing.Size = New System.Drawing.Size(267, 45)
        Me.lblInitializing.TabIndex = 3
        Me.lblInitializing.Text = "Initializing Replace Mode..."
        Me.lblInitializing.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rdbWaterfallMode
        '
        Me.rdbWaterfallMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.rdbWaterfallMode.ForeColor = System.Drawing.Color.Black
        Me.rdbWaterfallMode.Location = New System.Drawing.Point(227, 0)
        Me.rdbWaterfallMode.Margin = New System.Windows.Forms.Padding(4)
        Me.rdbWaterfallMode.Name = "rdbWaterfallMode"
        Me.rdbWaterfallMode.Size = New System.Drawing.Size(100, 45)
        Me.rdbWaterfallMode.TabIndex = 2
        Me.rdbWaterfallMode.Text = "Waterfall"
        Me.rdbWaterfallMode.UseVisualStyleBackColor = True
        '
        'rdbReplaceMode
        '
        Me.rdbReplaceMode.Checked = True
        Me.rdbReplaceMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.rdbReplaceMode.ForeColor = System.Drawing.Color.Black
        Me.rdbReplaceMode.Location = New System.Drawing.Point(127, 0)
        Me.rdbReplaceMode.Margin = New System.Windows.Forms.Padding(4)
        Me.rdbReplaceMode.Name = "rdbReplaceMode"
        Me.rdbReplaceMode.Size = New System.Drawing.Size(100, 45)
        Me.rdbReplaceMode.TabIndex = 1
        Me.rdbReplaceMode.TabStop = True
        Me.rdbReplaceMode.Text = "Replace   "
        Me.rdbReplaceMode.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 45)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = " Display Mode :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlContent
        '
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Control
        Me.pnlContent.Controls.Add(Me.TabControl1)
        Me.pnlContent.Controls.Add(Me.pnlTopBorder)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 45)
        Me.pnlContent.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(975, 478)
        Me.pnlContent.TabIndex = 6
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpAll)
        Me.TabControl1.Controls.Add(Me.tpAlertSetting)
        Me.TabControl1.Controls.Add(Me.tpIndicator)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(0, 1)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(975, 477)
        Me.TabControl1.TabIndex = 7
        '
        'tpAll
        '
        Me.tpAll.Controls.Add(Me.SplitContainer1)
        Me.tpAll.Location = New System.Drawing.Point(4, 26)
        Me.tpAll.Margin = New System.Windows.Forms.Padding(4)
        Me.tpAll.Name = "tpAll"
        Me.tpAll.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.tpAll.Size = New System.Drawing.Size(967, 447)
        Me.tpAll.TabIndex = 0
        Me.tpAll.Text = "All Symbol"
        Me.tpAll.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 1)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.Black
        Me.SplitContainer1.Panel1.Controls.Add(Me.PictureBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.Black
        Me.SplitContainer1.Panel2.Controls.Add(Me.PictureBox2)
        Me.SplitContainer1.Size = New System.Drawing.Size(967, 446)
        Me.SplitContainer1.SplitterDistance = 212
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Red
        Me.PictureBox1.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(133, 62)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Blue
        Me.PictureBox2.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(133, 62)
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'tpAlertSetting
        '
        Me.tpAlertSetting.BackColor = System.Drawing.Color.Black
        Me.tpAlertSetting.Location = New System.Drawing.Point(4, 26)
        Me.tpAlertSetting.Margin = New System.Windows.Forms.Padding(4)
        Me.tpAlertSetting.Name = "tpAlertSetting"
        Me.tpAlertSetting.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.tpAlertSetting.Size = New System.Drawing.Size(967, 455)
        Me.tpAlertSetting.TabIndex = 1
        Me.tpAlertSetting.Text = "Alert Setting"
        '
        'tpIndicator
        '
        Me.tpIndicator.BackColor = System.Drawing.Color.Black
        Me.tpIndicator.Location = New System.Drawing.Point(4, 26)
        Me.tpIndicator.Margin = New System.Windows.Forms.Padding(4)
        Me.tpIndicator.Name = "tpIndicator"
        Me.tpIndicator.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.tpIndicator.Size = New System.Drawing.Size(967, 455)
        Me.tpIndicator.TabIndex = 2
        Me.tpIndicator.Text = "Graph Indicator"
        '
        'pnlTopBorder
        '
        Me.pnlTopBorder.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlTopBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopBorder.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlTopBorder.Name = "pnlTopBorder"
        Me.pnlTopBorder.Size = New System.Drawing.Size(975, 1)
        Me.pnlTopBorder.TabIndex = 6
        '
        'tmInitializing
        '
        Me.tmInitializing.Enabled = True
        Me.tmInitializing.Interval = 1000
        '
        'wcAlertPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlTopMenu)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "wcAlertPopup"
        Me.Size = New System.Drawing.Size(975, 523)
        Me.pnlTopMenu.ResumeLayout(False)
        Me.pnlButtonAlertSetting.ResumeLayout(False)
        Me.pnlButtonAlertSetting.PerformLayout()
        Me.pnlContent.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tpAll.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents rdbWaterfallMode As System.Windows.Forms.RadioButton
    Friend WithEvents rdbReplaceMode As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlTopMenu As System.Windows.Forms.Panel
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents pnlTopBorder As System.Windows.Forms.Panel
    Friend WithEvents lblInitializing As System.Windows.Forms.Label
    Friend WithEvents tmInitializing As System.Windows.Forms.Timer
    Friend WithEvents pnlButtonAlertSetting As System.Windows.Forms.Panel
    Friend WithEvents btnAlertSetting As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpAll As System.Windows.Forms.TabPage
    Friend WithEvents tpAlertSetting As System.Windows.Forms.TabPage
    Friend WithEvents tpIndicator As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox

End Class
