<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportFileF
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblExportProgress = New System.Windows.Forms.Label()
        Me.chkIncludeSubFolder = New System.Windows.Forms.CheckBox()
        Me.lblDestinantionPath = New System.Windows.Forms.Label()
        Me.lblSelectNumber = New System.Windows.Forms.Label()
        Me.lblBrokenTemplate = New System.Windows.Forms.Label()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.lblCanExportTemplateNumber = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.clNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clTemplateName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clFileStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.LemonChiffon
        Me.Panel1.Controls.Add(Me.lblExportProgress)
        Me.Panel1.Controls.Add(Me.chkIncludeSubFolder)
        Me.Panel1.Controls.Add(Me.lblDestinantionPath)
        Me.Panel1.Controls.Add(Me.lblSelectNumber)
        Me.Panel1.Controls.Add(Me.lblBrokenTemplate)
        Me.Panel1.Controls.Add(Me.lblLoading)
        Me.Panel1.Controls.Add(Me.lblCanExportTemplateNumber)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.chkSelectAll)
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Controls.Add(Me.ButtonClose)
        Me.Panel1.Controls.Add(Me.ButtonExport)
        Me.Panel1.Location = New System.Drawing.Point(3, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(691, 582)
        Me.Panel1.TabIndex = 5
        '
        'lblExportProgress
        '
        Me.lblExportProgress.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblExportProgress.AutoSize = True
        Me.lblExportProgress.BackColor = System.Drawing.Color.White
        Me.lblExportProgress.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportProgress.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblExportProgress.Location = New System.Drawing.Point(265, 285)
        Me.lblExportProgress.Name = "lblExportProgress"
        Me.lblExportProgress.Size = New System.Drawing.Size(158, 13)
        Me.lblExportProgress.TabIndex = 13
        Me.lblExportProgress.Text = "Export Template: 100.00%"
        Me.lblExportProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkIncludeSubFolder
        '
        Me.chkIncludeSubFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeSubFolder.AutoSize = True
        Me.chkIncludeSubFolder.BackColor = System.Drawing.Color.Transparent
        Me.chkIncludeSubFolder.Location = New System.Drawing.Point(145, 537)
        Me.chkIncludeSubFolder.Name = "chkIncludeSubFolder"
        Me.chkIncludeSubFolder.Size = New System.Drawing.Size(136, 17)
        Me.chkIncludeSubFolder.TabIndex = 10
        Me.chkIncludeSubFolder.Text = "Include Sub Folders"
        Me.chkIncludeSubFolder.UseVisualStyleBackColor = False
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
        Me.lblDestinantionPath.TabIndex = 9
        Me.lblDestinantionPath.Text = "C:test"
        Me.lblDestinantionPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSelectNumber
        '
        Me.lblSelectNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectNumber.AutoSize = True
        Me.lblSelectNumber.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectNumber.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblSelectNumber.Location = New System.Drawing.Point(83, 539)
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
        Me.lblBrokenTemplate.Location = New System.Drawing.Point(3, 561)
        Me.lblBrokenTemplate.Name = "lblBrokenTemplate"
        Me.lblBrokenTemplate.Size = New System.Drawing.Size(214, 19)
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
        Me.lblLoading.Location = New System.Drawing.Point(279, 265)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(132, 13)
        Me.lblLoading.TabIndex = 6
        Me.lblLoading.Text = "Initializing Template..."
        Me.lblLoading.Visible = False
        '
        'lblCanExportTemplateNumber
        '
        Me.lblCanExportTemplateNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCanExportTemplateNumber.Font = New System.Drawing.Font("Tahoma", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCanExportTemplateNumber.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblCanExportTemplateNumber.Location = New System.Drawing.Point(338, 11)
        Me.lblCanExportTemplateNumber.Name = "lblCanExportTemplateNumber"
        Me.lblCanExportTemplateNumber.Size = New System.Drawing.Size(346, 18)
        Me.lblCanExportTemplateNumber.TabIndex = 5
        Me.lblCanExportTemplateNumber.Text = "Template : 0/0"
        Me.lblCanExportTemplateNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 18)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select template for export to your destination."
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.chkSelectAll.Location = New System.Drawing.Point(7, 537)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(78, 17)
        Me.chkSelectAll.TabIndex = 4
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = False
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
        Me.ListView1.Location = New System.Drawing.Point(6, 62)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(679, 468)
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
        Me.clTemplateName.Text = "Template Name"
        Me.clTemplateName.Width = 450
        '
        'clFileStatus
        '
        Me.clFileStatus.Text = "File Status"
        Me.clFileStatus.Width = 140
        '
        'ButtonClose
        '
        Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClose.BackColor = System.Drawing.Color.LightGray
        Me.ButtonClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonClose.ForeColor = System.Drawing.Color.Black
        Me.ButtonClose.Location = New System.Drawing.Point(593, 549)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(87, 27)
        Me.ButtonClose.TabIndex = 3
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = False
        '
        'ButtonExport
        '
        Me.ButtonExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonExport.BackColor = System.Drawing.Color.LightGray
        Me.ButtonExport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonExport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonExport.ForeColor = System.Drawing.Color.Black
        Me.ButtonExport.Location = New System.Drawing.Point(500, 549)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(87, 27)
        Me.ButtonExport.TabIndex = 2
        Me.ButtonExport.Text = "Export"
        Me.ButtonExport.UseVisualStyleBackColor = False
        '
        'frmExportFileF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(698, 607)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmExportFileF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Template"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonExport As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblCanExportTemplateNumber As System.Windows.Forms.Label
    Friend WithEvents clNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents clTemplateName As System.Windows.Forms.ColumnHeader
    Friend WithEvents clFileStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents lblBrokenTemplate As System.Windows.Forms.Label
    Friend WithEvents lblSelectNumber As System.Windows.Forms.Label
    Friend WithEvents lblDestinantionPath As System.Windows.Forms.Label
    Friend WithEvents chkIncludeSubFolder As System.Windows.Forms.CheckBox
    Friend WithEvents lblExportProgress As System.Windows.Forms.Label
End Class
