Partial Class News

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'News
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "News"
        Me.ResumeLayout(False)

    End Sub

End Class
