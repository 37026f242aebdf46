<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputBox
    Inherits MasterForm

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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.BoxRow = New System.Windows.Forms.TextBox
        Me.LabelRow = New System.Windows.Forms.Label
        Me.LabelColumn = New System.Windows.Forms.Label
        Me.BoxColumn = New System.Windows.Forms.TextBox
        Me.LabelPage = New System.Windows.Forms.Label
        Me.BoxPage = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.CheckBoxSector = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackColor = System.Drawing.Color.LightGray
        Me.OK_Button.ForeColor = System.Drawing.Color.Black
        Me.OK_Button.Location = New System.Drawing.Point(295, 12)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 23)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackColor = System.Drawing.Color.LightGray
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.ForeColor = System.Drawing.Color.Black
        Me.Cancel_Button.Location = New System.Drawing.Point(295, 41)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(78, 23)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LemonChiffon
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(2, 4, 2, 2)
        Me.Label1.Size = New System.Drawing.Size(381, 63)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = vbCrLf & "Message"
        '
        'BoxRow
        '
        Me.BoxRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.BoxRow.HideSelection = False
        Me.BoxRow.Location = New System.Drawing.Point(59, 39)
        Me.BoxRow.MaxLength = 2
        Me.BoxRow.Name = "BoxRow"
        Me.BoxRow.Size = New System.Drawing.Size(74, 23)
        Me.BoxRow.TabIndex = 0
        '
        'LabelRow
        '
        Me.LabelRow.AutoSize = True
        Me.LabelRow.BackColor = System.Drawing.Color.Transparent
        Me.LabelRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelRow.ForeColor = System.Drawing.Color.White
        Me.LabelRow.Location = New System.Drawing.Point(3, 42)
        Me.LabelRow.Name = "LabelRow"
        Me.LabelRow.Size = New System.Drawing.Size(50, 17)
        Me.LabelRow.TabIndex = 4
        Me.LabelRow.Text = "Rows :"
        '
        'LabelColumn
        '
        Me.LabelColumn.AutoSize = True
        Me.LabelColumn.BackColor = System.Drawing.Color.Transparent
        Me.LabelColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelColumn.ForeColor = System.Drawing.Color.White
        Me.LabelColumn.Location = New System.Drawing.Point(137, 42)
        Me.LabelColumn.Name = "LabelColumn"
        Me.LabelColumn.Size = New System.Drawing.Size(70, 17)
        Me.LabelColumn.TabIndex = 5
        Me.LabelColumn.Text = "Columns :"
        '
        'BoxColumn
        '
        Me.BoxColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.BoxColumn.HideSelection = False
        Me.BoxColumn.Location = New System.Drawing.Point(209, 39)
        Me.BoxColumn.MaxLength = 2
        Me.BoxColumn.Name = "BoxColumn"
        Me.BoxColumn.Size = New System.Drawing.Size(74, 23)
        Me.BoxColumn.TabIndex = 0
        '
        'LabelPage
        '
        Me.LabelPage.AutoSize = True
        Me.LabelPage.BackColor = System.Drawing.Color.Transparent
        Me.LabelPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.LabelPage.ForeColor = System.Drawing.Color.White
        Me.LabelPage.Location = New System.Drawing.Point(3, 13)
        Me.LabelPage.Name = "LabelPage"
        Me.LabelPage.Size = New System.Drawing.Size(56, 17)
        Me.LabelPage.TabIndex = 7
        Me.LabelPage.Text = "Pages :"
        '
        'BoxPage
        '
        Me.BoxPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.BoxPage.HideSelection = False
        Me.BoxPage.Location = New System.Drawing.Point(59, 10)
        Me.BoxPage.MaxLength = 2
        Me.BoxPage.Name = "BoxPage"
        Me.BoxPage.Size = New System.Drawing.Size(74, 23)
        Me.BoxPage.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(4, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(383, 65)
        Me.Panel1.TabIndex = 9
        '
        'CheckBoxSector
        '
        Me.CheckBoxSector.AutoSize = True
        Me.CheckBoxSector.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxSector.Checked = True
        Me.CheckBoxSector.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSector.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxSector.ForeColor = System.Drawing.Color.White
        Me.CheckBoxSector.Location = New System.Drawing.Point(140, 41)
        Me.CheckBoxSector.Name = "CheckBoxSector"
        Me.CheckBoxSector.Size = New System.Drawing.Size(91, 20)
        Me.CheckBoxSector.TabIndex = 10
        Me.CheckBoxSector.Text = "All Sectors"
        Me.CheckBoxSector.UseVisualStyleBackColor = False
        Me.CheckBoxSector.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.DarkSlateGray
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.LabelPage)
        Me.Panel2.Controls.Add(Me.CheckBoxSector)
        Me.Panel2.Controls.Add(Me.Cancel_Button)
        Me.Panel2.Controls.Add(Me.BoxRow)
        Me.Panel2.Controls.Add(Me.OK_Button)
        Me.Panel2.Controls.Add(Me.LabelRow)
        Me.Panel2.Controls.Add(Me.BoxPage)
        Me.Panel2.Controls.Add(Me.LabelColumn)
        Me.Panel2.Controls.Add(Me.BoxColumn)
        Me.Panel2.Location = New System.Drawing.Point(5, 88)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(381, 74)
        Me.Panel2.TabIndex = 11
        '
        'frmInputBox
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(391, 165)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInputBox"
        Me.ShowInTaskbar = False
        Me.Text = "frmInputBox"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BoxRow As System.Windows.Forms.TextBox
    Friend WithEvents LabelRow As System.Windows.Forms.Label
    Friend WithEvents LabelColumn As System.Windows.Forms.Label
    Friend WithEvents BoxColumn As System.Windows.Forms.TextBox
    Friend WithEvents LabelPage As System.Windows.Forms.Label
    Friend WithEvents BoxPage As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxSector As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
