<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcPriceTfexMultiPages ' UserControl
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmbAutoComplete = New System.Windows.Forms.ComboBox()
        Me.ttDescription = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(899, 556)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'cmbAutoComplete
        '
        Me.cmbAutoComplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbAutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbAutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAutoComplete.FormattingEnabled = True
        Me.cmbAutoComplete.Location = New System.Drawing.Point(255, 424)
        Me.cmbAutoComplete.Name = "cmbAutoComplete"
        Me.cmbAutoComplete.Size = New System.Drawing.Size(121, 21)
        Me.cmbAutoComplete.TabIndex = 1
        Me.cmbAutoComplete.Visible = False
        '
        'ttDescription
        '
        Me.ttDescription.Active = False
        Me.ttDescription.AutomaticDelay = 1000
        Me.ttDescription.AutoPopDelay = 5000
        Me.ttDescription.BackColor = System.Drawing.Color.White
        Me.ttDescription.ForeColor = System.Drawing.Color.DarkBlue
        Me.ttDescription.InitialDelay = 100
        Me.ttDescription.IsBalloon = True
        Me.ttDescription.ReshowDelay = 100
        Me.ttDescription.ShowAlways = True
        Me.ttDescription.StripAmpersands = True
        Me.ttDescription.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ttDescription.ToolTipTitle = "Info guide"
        Me.ttDescription.UseAnimation = False
        Me.ttDescription.UseFading = False
        '
        'wcPriceTfexMultiPages
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmbAutoComplete)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcPriceTfexMultiPages"
        Me.Size = New System.Drawing.Size(899, 556)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmbAutoComplete As System.Windows.Forms.ComboBox
    Friend WithEvents ttDescription As System.Windows.Forms.ToolTip

End Class
