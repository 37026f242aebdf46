<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionSetting
    Inherits System.Windows.Forms.Form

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
        Me.gbGroupDisplay = New System.Windows.Forms.GroupBox
        Me.lvGroupDisplay = New System.Windows.Forms.ListView
        Me.colGroupDisplay = New System.Windows.Forms.ColumnHeader
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.tcDisplay = New System.Windows.Forms.TabControl
        Me.tpGroup = New System.Windows.Forms.TabPage
        Me.tpColumn = New System.Windows.Forms.TabPage
        Me.gbColumnDisplay = New System.Windows.Forms.GroupBox
        Me.lvColumnDisplay = New System.Windows.Forms.ListView
        Me.colColumnDisplay_lvColumnDisplay = New System.Windows.Forms.ColumnHeader
        Me.gbGroupDisplay.SuspendLayout()
        Me.tcDisplay.SuspendLayout()
        Me.tpGroup.SuspendLayout()
        Me.tpColumn.SuspendLayout()
        Me.gbColumnDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbGroupDisplay
        '
        Me.gbGroupDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.gbGroupDisplay.Controls.Add(Me.lvGroupDisplay)
        Me.gbGroupDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbGroupDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.gbGroupDisplay.ForeColor = System.Drawing.Color.Navy
        Me.gbGroupDisplay.Location = New System.Drawing.Point(3, 3)
        Me.gbGroupDisplay.Name = "gbGroupDisplay"
        Me.gbGroupDisplay.Size = New System.Drawing.Size(235, 213)
        Me.gbGroupDisplay.TabIndex = 5
        Me.gbGroupDisplay.TabStop = False
        Me.gbGroupDisplay.Text = "Groups Display"
        '
        'lvGroupDisplay
        '
        Me.lvGroupDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvGroupDisplay.CheckBoxes = True
        Me.lvGroupDisplay.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colGroupDisplay})
        Me.lvGroupDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvGroupDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvGroupDisplay.GridLines = True
        Me.lvGroupDisplay.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvGroupDisplay.Location = New System.Drawing.Point(3, 16)
        Me.lvGroupDisplay.MultiSelect = False
        Me.lvGroupDisplay.Name = "lvGroupDisplay"
        Me.lvGroupDisplay.ShowItemToolTips = True
        Me.lvGroupDisplay.Size = New System.Drawing.Size(229, 194)
        Me.lvGroupDisplay.TabIndex = 12
        Me.lvGroupDisplay.UseCompatibleStateImageBehavior = False
        Me.lvGroupDisplay.View = System.Windows.Forms.View.Details
        '
        'colGroupDisplay
        '
        Me.colGroupDisplay.Text = "Groups"
        Me.colGroupDisplay.Width = 200
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnCancel.Location = New System.Drawing.Point(208, 261)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(49, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnOK.Location = New System.Drawing.Point(8, 261)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(40, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'tcDisplay
        '
        Me.tcDisplay.Controls.Add(Me.tpGroup)
        Me.tcDisplay.Controls.Add(Me.tpColumn)
        Me.tcDisplay.Location = New System.Drawing.Point(8, 8)
        Me.tcDisplay.Name = "tcDisplay"
        Me.tcDisplay.SelectedIndex = 0
        Me.tcDisplay.Size = New System.Drawing.Size(249, 245)
        Me.tcDisplay.TabIndex = 6
        '
        'tpGroup
        '
        Me.tpGroup.Controls.Add(Me.gbGroupDisplay)
        Me.tpGroup.Location = New System.Drawing.Point(4, 22)
        Me.tpGroup.Name = "tpGroup"
        Me.tpGroup.Padding = New System.Windows.Forms.Padding(3)
        Me.tpGroup.Size = New System.Drawing.Size(241, 219)
        Me.tpGroup.TabIndex = 0
        Me.tpGroup.Text = "Groups"
        Me.tpGroup.UseVisualStyleBackColor = True
        '
        'tpColumn
        '
        Me.tpColumn.Controls.Add(Me.gbColumnDisplay)
        Me.tpColumn.Location = New System.Drawing.Point(4, 22)
        Me.tpColumn.Name = "tpColumn"
        Me.tpColumn.Padding = New System.Windows.Forms.Padding(3)
        Me.tpColumn.Size = New System.Drawing.Size(241, 219)
        Me.tpColumn.TabIndex = 1
        Me.tpColumn.Text = "Columns"
        Me.tpColumn.UseVisualStyleBackColor = True
        '
        'gbColumnDisplay
        '
        Me.gbColumnDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.gbColumnDisplay.Controls.Add(Me.lvColumnDisplay)
        Me.gbColumnDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbColumnDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.gbColumnDisplay.ForeColor = System.Drawing.Color.Navy
        Me.gbColumnDisplay.Location = New System.Drawing.Point(3, 3)
        Me.gbColumnDisplay.Name = "gbColumnDisplay"
        Me.gbColumnDisplay.Size = New System.Drawing.Size(235, 213)
        Me.gbColumnDisplay.TabIndex = 6
        Me.gbColumnDisplay.TabStop = False
        Me.gbColumnDisplay.Text = "Columns Display "
        '
        'lvColumnDisplay
        '
        Me.lvColumnDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvColumnDisplay.CheckBoxes = True
        Me.lvColumnDisplay.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colColumnDisplay_lvColumnDisplay})
        Me.lvColumnDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvColumnDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvColumnDisplay.GridLines = True
        Me.lvColumnDisplay.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvColumnDisplay.Location = New System.Drawing.Point(3, 16)
        Me.lvColumnDisplay.MultiSelect = False
        Me.lvColumnDisplay.Name = "lvColumnDisplay"
        Me.lvColumnDisplay.ShowItemToolTips = True
        Me.lvColumnDisplay.Size = New System.Drawing.Size(229, 194)
        Me.lvColumnDisplay.TabIndex = 12
        Me.lvColumnDisplay.UseCompatibleStateImageBehavior = False
        Me.lvColumnDisplay.View = System.Windows.Forms.View.Details
        '
        'colColumnDisplay_lvColumnDisplay
        '
        Me.colColumnDisplay_lvColumnDisplay.Text = "Columns"
        Me.colColumnDisplay_lvColumnDisplay.Width = 200
        '
        'frmOptionSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(266, 294)
        Me.Controls.Add(Me.tcDisplay)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptionSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Probability Analysis - Options Setting"
        Me.gbGroupDisplay.ResumeLayout(False)
        Me.tcDisplay.ResumeLayout(False)
        Me.tpGroup.ResumeLayout(False)
        Me.tpColumn.ResumeLayout(False)
        Me.gbColumnDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvGroupDisplay As System.Windows.Forms.ListView
    Friend WithEvents colGroupDisplay As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents tcDisplay As System.Windows.Forms.TabControl
    Friend WithEvents tpGroup As System.Windows.Forms.TabPage
    Friend WithEvents tpColumn As System.Windows.Forms.TabPage
    Friend WithEvents gbColumnDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents lvColumnDisplay As System.Windows.Forms.ListView
    Friend WithEvents colColumnDisplay_lvColumnDisplay As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbGroupDisplay As System.Windows.Forms.GroupBox
End Class
