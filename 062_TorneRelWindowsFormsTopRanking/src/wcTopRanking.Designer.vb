<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcTopRanking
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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.LabelDate = New System.Windows.Forms.Label
        Me.RadioButtonAsc = New System.Windows.Forms.RadioButton
        Me.RadioButtonDesc = New System.Windows.Forms.RadioButton
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 50)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(290, 781)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnRefresh)
        Me.Panel1.Controls.Add(Me.LabelDate)
        Me.Panel1.Controls.Add(Me.RadioButtonAsc)
        Me.Panel1.Controls.Add(Me.RadioButtonDesc)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(290, 50)
        Me.Panel1.TabIndex = 2
        '
        'btnRefresh
        '
        Me.btnRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.btnRefresh.Location = New System.Drawing.Point(211, 4)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'LabelDate
        '
        Me.LabelDate.AutoSize = True
        Me.LabelDate.BackColor = System.Drawing.Color.Transparent
        Me.LabelDate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LabelDate.Location = New System.Drawing.Point(18, 28)
        Me.LabelDate.Name = "LabelDate"
        Me.LabelDate.Size = New System.Drawing.Size(57, 15)
        Me.LabelDate.TabIndex = 2
        Me.LabelDate.Text = "[strDate]"
        '
        'RadioButtonAsc
        '
        Me.RadioButtonAsc.AutoSize = True
        Me.RadioButtonAsc.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonAsc.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.RadioButtonAsc.Location = New System.Drawing.Point(5, 4)
        Me.RadioButtonAsc.Name = "RadioButtonAsc"
        Me.RadioButtonAsc.Size = New System.Drawing.Size(84, 18)
        Me.RadioButtonAsc.TabIndex = 1
        Me.RadioButtonAsc.TabStop = True
        Me.RadioButtonAsc.Tag = ""
        Me.RadioButtonAsc.Text = "Ascending"
        Me.RadioButtonAsc.UseVisualStyleBackColor = False
        '
        'RadioButtonDesc
        '
        Me.RadioButtonDesc.AutoSize = True
        Me.RadioButtonDesc.BackColor = System.Drawing.Color.Transparent
        Me.RadioButtonDesc.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.RadioButtonDesc.Location = New System.Drawing.Point(101, 4)
        Me.RadioButtonDesc.Name = "RadioButtonDesc"
        Me.RadioButtonDesc.Size = New System.Drawing.Size(90, 18)
        Me.RadioButtonDesc.TabIndex = 0
        Me.RadioButtonDesc.TabStop = True
        Me.RadioButtonDesc.Tag = ""
        Me.RadioButtonDesc.Text = "Descending"
        Me.RadioButtonDesc.UseVisualStyleBackColor = False
        '
        'wcTopRanking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "wcTopRanking"
        Me.Size = New System.Drawing.Size(290, 831)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelDate As System.Windows.Forms.Label
    Friend WithEvents RadioButtonAsc As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDesc As System.Windows.Forms.RadioButton
    Friend WithEvents btnRefresh As System.Windows.Forms.Button

End Class
