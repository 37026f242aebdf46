<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcBetaView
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ComboBox_AutoComplete = New System.Windows.Forms.ComboBox
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlControl = New System.Windows.Forms.Panel
        Me.Button_GO = New System.Windows.Forms.Button
        Me.IU = New System.Windows.Forms.Button
        Me.IV = New System.Windows.Forms.Button
        Me.SI = New System.Windows.Forms.Button
        Me.LE = New System.Windows.Forms.Button
        Me.MIU = New System.Windows.Forms.Button
        Me.lblDateTimeFromGraph = New System.Windows.Forms.Label
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 21)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(396, 397)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ComboBox_AutoComplete
        '
        Me.ComboBox_AutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_AutoComplete.Enabled = False
        Me.ComboBox_AutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox_AutoComplete.FormattingEnabled = True
        Me.ComboBox_AutoComplete.Location = New System.Drawing.Point(0, 0)
        Me.ComboBox_AutoComplete.Name = "ComboBox_AutoComplete"
        Me.ComboBox_AutoComplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_AutoComplete.TabIndex = 1
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.CustomFormat = "dd/MM/yy"
        Me.DateTimePicker1.Enabled = False
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker1.Location = New System.Drawing.Point(126, 1)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(98, 20)
        Me.DateTimePicker1.TabIndex = 2
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.CustomFormat = "dd/MM/yy"
        Me.DateTimePicker2.Enabled = False
        Me.DateTimePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker2.Location = New System.Drawing.Point(258, 1)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(98, 20)
        Me.DateTimePicker2.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.Location = New System.Drawing.Point(225, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "To"
        '
        'pnlControl
        '
        Me.pnlControl.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlControl.Controls.Add(Me.lblDateTimeFromGraph)
        Me.pnlControl.Controls.Add(Me.Button_GO)
        Me.pnlControl.Controls.Add(Me.ComboBox_AutoComplete)
        Me.pnlControl.Controls.Add(Me.Label1)
        Me.pnlControl.Controls.Add(Me.DateTimePicker1)
        Me.pnlControl.Controls.Add(Me.DateTimePicker2)
        Me.pnlControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlControl.Location = New System.Drawing.Point(0, 0)
        Me.pnlControl.Name = "pnlControl"
        Me.pnlControl.Size = New System.Drawing.Size(396, 21)
        Me.pnlControl.TabIndex = 5
        Me.pnlControl.Visible = False
        '
        'Button_GO
        '
        Me.Button_GO.BackColor = System.Drawing.SystemColors.Control
        Me.Button_GO.Enabled = False
        Me.Button_GO.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button_GO.Location = New System.Drawing.Point(358, 2)
        Me.Button_GO.Name = "Button_GO"
        Me.Button_GO.Size = New System.Drawing.Size(33, 20)
        Me.Button_GO.TabIndex = 4
        Me.Button_GO.Text = "GO"
        Me.Button_GO.UseVisualStyleBackColor = False
        '
        'IU
        '
        Me.IU.Location = New System.Drawing.Point(5, 583)
        Me.IU.Name = "IU"
        Me.IU.Size = New System.Drawing.Size(75, 23)
        Me.IU.TabIndex = 8
        Me.IU.Text = "IU"
        Me.IU.UseVisualStyleBackColor = True
        Me.IU.Visible = False
        '
        'IV
        '
        Me.IV.Location = New System.Drawing.Point(83, 583)
        Me.IV.Name = "IV"
        Me.IV.Size = New System.Drawing.Size(75, 23)
        Me.IV.TabIndex = 9
        Me.IV.Text = "IV"
        Me.IV.UseVisualStyleBackColor = True
        Me.IV.Visible = False
        '
        'SI
        '
        Me.SI.Location = New System.Drawing.Point(161, 583)
        Me.SI.Name = "SI"
        Me.SI.Size = New System.Drawing.Size(75, 23)
        Me.SI.TabIndex = 10
        Me.SI.Text = "SI"
        Me.SI.UseVisualStyleBackColor = True
        Me.SI.Visible = False
        '
        'LE
        '
        Me.LE.Location = New System.Drawing.Point(238, 583)
        Me.LE.Name = "LE"
        Me.LE.Size = New System.Drawing.Size(75, 23)
        Me.LE.TabIndex = 11
        Me.LE.Text = "LE"
        Me.LE.UseVisualStyleBackColor = True
        Me.LE.Visible = False
        '
        'MIU
        '
        Me.MIU.Location = New System.Drawing.Point(318, 583)
        Me.MIU.Name = "MIU"
        Me.MIU.Size = New System.Drawing.Size(75, 23)
        Me.MIU.TabIndex = 12
        Me.MIU.Text = "MIU"
        Me.MIU.UseVisualStyleBackColor = True
        Me.MIU.Visible = False
        '
        'lblDateTimeFromGraph
        '
        Me.lblDateTimeFromGraph.AutoSize = True
        Me.lblDateTimeFromGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblDateTimeFromGraph.ForeColor = System.Drawing.Color.White
        Me.lblDateTimeFromGraph.Location = New System.Drawing.Point(0, 4)
        Me.lblDateTimeFromGraph.Name = "lblDateTimeFromGraph"
        Me.lblDateTimeFromGraph.Size = New System.Drawing.Size(45, 13)
        Me.lblDateTimeFromGraph.TabIndex = 5
        Me.lblDateTimeFromGraph.Text = "Label2"
        Me.lblDateTimeFromGraph.Visible = False
        '
        'wcBetaView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.pnlControl)
        Me.Controls.Add(Me.IU)
        Me.Controls.Add(Me.MIU)
        Me.Controls.Add(Me.LE)
        Me.Controls.Add(Me.SI)
        Me.Controls.Add(Me.IV)
        Me.Name = "wcBetaView"
        Me.Size = New System.Drawing.Size(396, 418)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlControl.ResumeLayout(False)
        Me.pnlControl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlControl As System.Windows.Forms.Panel
    Friend WithEvents Button_GO As System.Windows.Forms.Button
    Friend WithEvents IU As System.Windows.Forms.Button
    Friend WithEvents IV As System.Windows.Forms.Button
    Friend WithEvents SI As System.Windows.Forms.Button
    Friend WithEvents LE As System.Windows.Forms.Button
    Friend WithEvents MIU As System.Windows.Forms.Button
    Friend WithEvents lblDateTimeFromGraph As System.Windows.Forms.Label

End Class
