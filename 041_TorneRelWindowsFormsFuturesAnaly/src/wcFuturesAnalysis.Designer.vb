<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcFuturesAnalysis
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
        Me.cboAutoComplete = New System.Windows.Forms.ComboBox
        Me.BgWorkerPictureBox = New System.ComponentModel.BackgroundWorker
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(729, 555)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'cboAutoComplete
        '
        Me.cboAutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cboAutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboAutoComplete.FormattingEnabled = True
        Me.cboAutoComplete.Location = New System.Drawing.Point(21, 20)
        Me.cboAutoComplete.Name = "cboAutoComplete"
        Me.cboAutoComplete.Size = New System.Drawing.Size(121, 21)
        Me.cboAutoComplete.TabIndex = 1
        Me.cboAutoComplete.Visible = False
        '
        'wcFuturesAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboAutoComplete)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcFuturesAnalysis"
        Me.Size = New System.Drawing.Size(729, 555)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cboAutoComplete As System.Windows.Forms.ComboBox
    Friend WithEvents BgWorkerPictureBox As System.ComponentModel.BackgroundWorker

End Class
