Partial Public Class TotalScan

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'TotalScan
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "TotalScan"
        Me.ResumeLayout(False)

    End Sub

End Class
