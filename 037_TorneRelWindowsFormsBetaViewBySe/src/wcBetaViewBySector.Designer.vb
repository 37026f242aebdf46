<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcBetaViewBySector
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rdbSector = New System.Windows.Forms.RadioButton()
        Me.rdbSET = New System.Windows.Forms.RadioButton()
        Me.lbPeriod = New System.Windows.Forms.Label()
        Me.ComboBox_Sector = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(500, 418)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Controls.Add(Me.rdbSector)
        Me.Panel1.Controls.Add(Me.rdbSET)
        Me.Panel1.Controls.Add(Me.lbPeriod)
        Me.Panel1.Controls.Add(Me.ComboBox_Sector)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(500, 24)
        Me.Panel1.TabIndex = 6
        '
        'rdbSector
        '
        Me.rdbSector.AutoSize = True
        Me.rdbSector.Dock = System.Windows.Forms.DockStyle.Left
        Me.rdbSector.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbSector.ForeColor = System.Drawing.Color.White
        Me.rdbSector.Location = New System.Drawing.Point(184, 0)
        Me.rdbSector.Name = "rdbSector"
        Me.rdbSector.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.rdbSector.Size = New System.Drawing.Size(67, 24)
        Me.rdbSector.TabIndex = 4
        Me.rdbSector.TabStop = True
        Me.rdbSector.Text = "Sector"
        Me.rdbSector.UseVisualStyleBackColor = True
        '
        'rdbSET
        '
        Me.rdbSET.AutoSize = True
        Me.rdbSET.Dock = System.Windows.Forms.DockStyle.Left
        Me.rdbSET.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.rdbSET.ForeColor = System.Drawing.Color.White
        Me.rdbSET.Location = New System.Drawing.Point(125, 0)
        Me.rdbSET.Name = "rdbSET"
        Me.rdbSET.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.rdbSET.Size = New System.Drawing.Size(59, 24)
        Me.rdbSET.TabIndex = 3
        Me.rdbSET.TabStop = True
        Me.rdbSET.Text = "SET"
        Me.rdbSET.UseVisualStyleBackColor = True
        '
        'lbPeriod
        '
        Me.lbPeriod.AutoSize = True
        Me.lbPeriod.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbPeriod.ForeColor = System.Drawing.Color.White
        Me.lbPeriod.Location = New System.Drawing.Point(80, 0)
        Me.lbPeriod.Name = "lbPeriod"
        Me.lbPeriod.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lbPeriod.Size = New System.Drawing.Size(45, 16)
        Me.lbPeriod.TabIndex = 2
        Me.lbPeriod.Text = "Label2"
        '
        'ComboBox_Sector
        '
        Me.ComboBox_Sector.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_Sector.Dock = System.Windows.Forms.DockStyle.Left
        Me.ComboBox_Sector.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Sector.FormattingEnabled = True
        Me.ComboBox_Sector.Location = New System.Drawing.Point(0, 0)
        Me.ComboBox_Sector.Name = "ComboBox_Sector"
        Me.ComboBox_Sector.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_Sector.TabIndex = 1
        '
        'wcBetaViewBySector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcBetaViewBySector"
        Me.Size = New System.Drawing.Size(500, 418)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbPeriod As System.Windows.Forms.Label
    Friend WithEvents rdbSET As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSector As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox_Sector As System.Windows.Forms.ComboBox
    
End Class
