Partial Class frmPePbvAvgAnalysis
    Inherits frmMainModule

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'pnlRef
        '
        Me.pnlRef.BackColor = System.Drawing.Color.Black
        Me.pnlRef.BackgroundImage = Nothing
        '
        'frmPePbvAvgAnalysis
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "frmPePbvAvgAnalysis"
        Me.ResumeLayout(False)

    End Sub
End Class
