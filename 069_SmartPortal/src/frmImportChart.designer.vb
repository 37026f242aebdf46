<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportChart
    Inherits SmartPortal.MasterForm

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
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.clNo = New System.Windows.Forms.ColumnHeader
        Me.clTemplateName = New System.Windows.Forms.ColumnHeader
        Me.clFileStatus = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonImport = New System.Windows.Forms.Button
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.chkSelectTemplate = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblImportProgress = New System.Windows.Forms.Label
        Me.lblDestinantionPath = New System.Windows.Forms.Label
        Me.btnBrowns = New System.Windows.Forms.Button
        Me.chkIncludeSubFolder = New System.Windows.Forms.CheckBox
        Me.lblSelectNumber = New System.Windows.Forms.Label
        Me.lblBrokenTemplate = New System.Windows.Forms.Label
        Me.lblLoading = New System.Windows.Forms.Label
        Me.lblCanImportTemplateNumber = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clNo, Me.clTemplateName, Me.clFileStatus})
        Me.ListView1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(6, 61)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(545, 462)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'clNo
        '
        Me.clNo.Text = "No"
        '
        'clTemplateName
        '
        Me.clTemplateName.Text = "Chart Name"
        Me.clTemplateName.Width = 310
        '
        'clFileStatus
        '
        Me.clFileStatus.Text = "File Status"
        Me.clFileStatus.Width = 140
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(305, 18)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select chart for import to your chart."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonImport
        '
        Me.ButtonImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonImport.BackColor = System.Drawing.Color.LightGray
        Me.ButtonImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonImport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonImport.ForeColor = System.Drawing.Color.Black
        Me.ButtonImport.Location = New System.Drawing.Point(366, 543)
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.Size = New System.Drawing.Size(87, 27)
        Me.ButtonImport.TabIndex = 2
        Me.ButtonImport.Text = "Import"
        Me.ButtonImport.UseVisualStyleBackColor = False
        '
        'ButtonClose
        '
        Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClose.BackColor = System.Drawing.Color.LightGray
        Me.ButtonClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonClose.ForeColor = System.Drawing.Color.Black
        Me.ButtonClose.Location = New System.Drawing.Point(459, 543)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(87, 27)
        Me.ButtonClose.TabIndex = 3
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = False
        '
        'chkSelectTemplate
        '
        Me.chkSelectTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSelectTemplate.AutoSize = True
        Me.chkSelectTemplate.BackColor = System.Drawing.Color.Transparent
        Me.chkSelectTemplate.Location = New System.Drawing.Point(7, 531)
        Me.chkSelectTemplate.Name = "chkSelectTemplate"
        Me.chkSelectTemplate.Size = New System.Drawing.Size(78, 17)
        Me.chkSelectTemplate.TabIndex = 4
        Me.chkSelectTemplate.Text = "Select All"
        Me.chkSelectTemplate.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.LemonChiffon
        Me.Panel1.Controls.Add(Me.lblImportProgress)
        Me.Panel1.Controls.Add(Me.lblDestinantionPath)
        Me.Panel1.Controls.Add(Me.btnBrowns)
        Me.Panel1.Controls.Add(Me.chkIncludeSubFolder)
        Me.Panel1.Controls.Add(Me.lblSelectNumber)
        Me.Panel1.Controls.Add(Me.lblBrokenTemplate)
        Me.Panel1.Controls.Add(Me.lblLoading)
        Me.Panel1.Controls.Add(Me.lblCanImportTemplateNumber)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.chkSelectTemplate)
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Controls.Add(Me.ButtonClose)
        Me.Panel1.Controls.Add(Me.ButtonImport)
        Me.Panel1.Location = New System.Drawing.Point(3, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(557, 575)
        Me.Panel1.TabIndex = 5
        '
        'lblImportProgress
        '
        Me.lblImportProgress.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblImportProgress.AutoSize = True
        Me.lblImportProgress.BackColor = System.Drawing.Color.White
        Me.lblImportProgress.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportProgress.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblImportProgress.Location = New System.Drawing.Point(211, 280)
        Me.lblImportProgress.Name = "lblImportProgress"
        Me.lblImportProgress.Size = New System.Drawing.Size(138, 13)
        Me.lblImportProgress.TabIndex = 15
        Me.lblImportProgress.Text = "Import Chart: 100.00%"
        Me.lblImportProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDestinantionPath
        '
        Me.lblDestinantionPath.AutoSize = True
        Me.lblDestinantionPath.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDestinantionPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestinantionPath.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblDestinantionPath.Location = New System.Drawing.Point(9, 42)
        Me.lblDestinantionPath.Name = "lblDestinantionPath"
        Me.lblDestinantionPath.Size = New System.Drawing.Size(37, 13)
        Me.lblDestinantionPath.TabIndex = 14
        Me.lblDestinantionPath.Text = "C:test"
        Me.lblDestinantionPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowns
        '
        Me.btnBrowns.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowns.BackColor = System.Drawing.Color.LightGray
        Me.btnBrowns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowns.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowns.ForeColor = System.Drawing.Color.Black
        Me.btnBrowns.Location = New System.Drawing.Point(273, 543)
        Me.btnBrowns.Name = "btnBrowns"
        Me.btnBrowns.Size = New System.Drawing.Size(87, 27)
        Me.btnBrowns.TabIndex = 13
        Me.btnBrowns.Text = "Browse..."
        Me.btnBrowns.UseVisualStyleBackColor = False
        '
        'chkIncludeSubFolder
        '
        Me.chkIncludeSubFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeSubFolder.AutoSize = True
        Me.chkIncludeSubFolder.BackColor = System.Drawing.Color.Transparent
        Me.chkIncludeSubFolder.Location = New System.Drawing.Point(134, 528)
        Me.chkIncludeSubFolder.Name = "chkIncludeSubFolder"
        Me.chkIncludeSubFolder.Size = New System.Drawing.Size(136, 17)
        Me.chkIncludeSubFolder.TabIndex = 11
        Me.chkIncludeSubFolder.Text = "Include Sub Folders"
        Me.chkIncludeSubFolder.UseVisualStyleBackColor = False
        Me.chkIncludeSubFolder.Visible = False
        '
        'lblSelectNumber
        '
        Me.lblSelectNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectNumber.AutoSize = True
        Me.lblSelectNumber.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectNumber.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblSelectNumber.Location = New System.Drawing.Point(83, 532)
        Me.lblSelectNumber.Name = "lblSelectNumber"
        Me.lblSelectNumber.Size = New System.Drawing.Size(24, 13)
        Me.lblSelectNumber.TabIndex = 8
        Me.lblSelectNumber.Text = "(0)"
        Me.lblSelectNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBrokenTemplate
        '
        Me.lblBrokenTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBrokenTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBrokenTemplate.ForeColor = System.Drawing.Color.Firebrick
        Me.lblBrokenTemplate.Location = New System.Drawing.Point(3, 554)
        Me.lblBrokenTemplate.Name = "lblBrokenTemplate"
        Me.lblBrokenTemplate.Size = New System.Drawing.Size(159, 19)
        Me.lblBrokenTemplate.TabIndex = 7
        Me.lblBrokenTemplate.Text = "* Broken Template : 0"
        Me.lblBrokenTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLoading
        '
        Me.lblLoading.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblLoading.AutoSize = True
        Me.lblLoading.BackColor = System.Drawing.Color.White
        Me.lblLoading.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoading.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblLoading.Location = New System.Drawing.Point(233, 260)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(94, 13)
        Me.lblLoading.TabIndex = 6
        Me.lblLoading.Text = "Loading Chart..."
        Me.lblLoading.Visible = False
        '
        'lblCanImportTemplateNumber
        '
        Me.lblCanImportTemplateNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCanImportTemplateNumber.Font = New System.Drawing.Font("Tahoma", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCanImportTemplateNumber.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblCanImportTemplateNumber.Location = New System.Drawing.Point(384, 11)
        Me.lblCanImportTemplateNumber.Name = "lblCanImportTemplateNumber"
        Me.lblCanImportTemplateNumber.Size = New System.Drawing.Size(168, 18)
        Me.lblCanImportTemplateNumber.TabIndex = 5
        Me.lblCanImportTemplateNumber.Text = "Chart : 0 / 0"
        Me.lblCanImportTemplateNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmImportChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(564, 600)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmImportChart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Chart"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonImport As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents chkSelectTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblCanImportTemplateNumber As System.Windows.Forms.Label
    Friend WithEvents clNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents clTemplateName As System.Windows.Forms.ColumnHeader
    Friend WithEvents clFileStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents lblBrokenTemplate As System.Windows.Forms.Label
    Friend WithEvents lblSelectNumber As System.Windows.Forms.Label
    Friend WithEvents chkIncludeSubFolder As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowns As System.Windows.Forms.Button
    Friend WithEvents lblDestinantionPath As System.Windows.Forms.Label
    Friend WithEvents lblImportProgress As System.Windows.Forms.Label
End Class
