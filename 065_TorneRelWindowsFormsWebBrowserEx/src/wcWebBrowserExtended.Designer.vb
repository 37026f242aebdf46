<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcWebBrowserExtended
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private WithEvents saveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents printToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents printPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents pageSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem


    Private WithEvents propertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem


    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator

    Private toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.saveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.printToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.printPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.pageSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.propertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.goButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.backButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.forwardButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.stopButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.refreshButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.homeButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.printButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip
        Me.toolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsTopMenu.SuspendLayout()
        Me.statusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'saveAsToolStripMenuItem
        '
        Me.saveAsToolStripMenuItem.Name = "saveAsToolStripMenuItem"
        Me.saveAsToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        Me.saveAsToolStripMenuItem.Text = "Save &As..."
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 6)
        '
        'printToolStripMenuItem
        '
        Me.printToolStripMenuItem.Name = "printToolStripMenuItem"
        Me.printToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.printToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        Me.printToolStripMenuItem.Text = "&Print..."
        '
        'printPreviewToolStripMenuItem
        '
        Me.printPreviewToolStripMenuItem.Name = "printPreviewToolStripMenuItem"
        Me.printPreviewToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        Me.printPreviewToolStripMenuItem.Text = "Print Pre&view..."
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(6, 6)
        '
        'exitToolStripMenuItem
        '
        Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
        Me.exitToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        Me.exitToolStripMenuItem.Text = "E&xit"
        '
        'pageSetupToolStripMenuItem
        '
        Me.pageSetupToolStripMenuItem.Name = "pageSetupToolStripMenuItem"
        Me.pageSetupToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        Me.pageSetupToolStripMenuItem.Text = "Page Set&up..."
        '
        'propertiesToolStripMenuItem
        '
        Me.propertiesToolStripMenuItem.Name = "propertiesToolStripMenuItem"
        Me.propertiesToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        Me.propertiesToolStripMenuItem.Text = "Properties"
        '
        'tsTopMenu
        '
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox1, Me.goButton, Me.ToolStripSeparator3, Me.backButton, Me.ToolStripSeparator9, Me.forwardButton, Me.ToolStripSeparator4, Me.stopButton, Me.ToolStripSeparator7, Me.refreshButton, Me.ToolStripSeparator5, Me.homeButton, Me.ToolStripSeparator8, Me.printButton, Me.ToolStripSeparator6})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsTopMenu.Size = New System.Drawing.Size(739, 25)
        Me.tsTopMenu.TabIndex = 2
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ToolStripComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ToolStripComboBox1.AutoSize = False
        Me.ToolStripComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(250, 23)
        Me.ToolStripComboBox1.Text = "about:blank"
        '
        'goButton
        '
        Me.goButton.Image = Global.TorneRel.Windows.Forms.WebBrowserExtend.My.Resources.Resources.forward
        Me.goButton.Name = "goButton"
        Me.goButton.Size = New System.Drawing.Size(42, 22)
        Me.goButton.Text = "Go"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'backButton
        '
        Me.backButton.Enabled = False
        Me.backButton.Image = Global.TorneRel.Windows.Forms.WebBrowserExtend.My.Resources.Resources.GoRtlHS
        Me.backButton.Name = "backButton"
        Me.backButton.Size = New System.Drawing.Size(52, 22)
        Me.backButton.Text = "Back"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'forwardButton
        '
        Me.forwardButton.Enabled = False
        Me.forwardButton.Image = Global.TorneRel.Windows.Forms.WebBrowserExtend.My.Resources.Resources.GoLtrHS
        Me.forwardButton.Name = "forwardButton"
        Me.forwardButton.Size = New System.Drawing.Size(70, 22)
        Me.forwardButton.Text = "Forward"
        Me.forwardButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'stopButton
        '
        Me.stopButton.Image = Global.TorneRel.Windows.Forms.WebBrowserExtend.My.Resources.Resources.StopControl
        Me.stopButton.Name = "stopButton"
        Me.stopButton.Size = New System.Drawing.Size(51, 22)
        Me.stopButton.Text = "Stop"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'refreshButton
        '
        Me.refreshButton.Image = Global.TorneRel.Windows.Forms.WebBrowserExtend.My.Resources.Resources.refresh
        Me.refreshButton.Name = "refreshButton"
        Me.refreshButton.Size = New System.Drawing.Size(66, 22)
        Me.refreshButton.Text = "Refresh"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'homeButton
        '
        Me.homeButton.Image = Global.TorneRel.Windows.Forms.WebBrowserExtend.My.Resources.Resources.home
        Me.homeButton.Name = "homeButton"
        Me.homeButton.Size = New System.Drawing.Size(60, 22)
        Me.homeButton.Text = "Home"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'printButton
        '
        Me.printButton.Image = Global.TorneRel.Windows.Forms.WebBrowserExtend.My.Resources.Resources.Print1
        Me.printButton.Name = "printButton"
        Me.printButton.Size = New System.Drawing.Size(52, 22)
        Me.printButton.Text = "Print"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'statusStrip1
        '
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripStatusLabel1})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 495)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Size = New System.Drawing.Size(739, 22)
        Me.statusStrip1.TabIndex = 3
        '
        'toolStripStatusLabel1
        '
        Me.toolStripStatusLabel1.BackColor = System.Drawing.Color.Transparent
        Me.toolStripStatusLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.toolStripStatusLabel1.Name = "toolStripStatusLabel1"
        Me.toolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 25)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser2"
        Me.WebBrowser1.Size = New System.Drawing.Size(739, 470)
        Me.WebBrowser1.TabIndex = 4
        '
        'wcWebBrowserExtended
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.tsTopMenu)
        Me.Controls.Add(Me.statusStrip1)
        Me.Name = "wcWebBrowserExtended"
        Me.Size = New System.Drawing.Size(739, 517)
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Private WithEvents goButton As System.Windows.Forms.ToolStripButton
    Private WithEvents backButton As System.Windows.Forms.ToolStripButton
    Private WithEvents forwardButton As System.Windows.Forms.ToolStripButton
    Private WithEvents stopButton As System.Windows.Forms.ToolStripButton
    Private WithEvents refreshButton As System.Windows.Forms.ToolStripButton
    Private WithEvents homeButton As System.Windows.Forms.ToolStripButton
    Private WithEvents printButton As System.Windows.Forms.ToolStripButton
    Private WithEvents statusStrip1 As System.Windows.Forms.StatusStrip
    Private WithEvents toolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents WebBrowser1 As TorneRel.Windows.Forms.WebBrowserExtend.clsExtendedWebBrowser = New TorneRel.Windows.Forms.WebBrowserExtend.clsExtendedWebBrowser()

End Class
