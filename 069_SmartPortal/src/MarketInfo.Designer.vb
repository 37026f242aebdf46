Partial Class MarketInfo
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'MarketInfo
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "MarketInfo"
        Me.ResumeLayout(False)

    End Sub
End Class
