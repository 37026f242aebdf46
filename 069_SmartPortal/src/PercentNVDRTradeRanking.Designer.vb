Partial Class PercentNVDRTradeRanking

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()

        Me.SuspendLayout()
        '
        'PercentNVDRTradeRanking
        '
        Me.AllowDrop = False
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Enabled = False
        Me.Name = "PercentNVDRTradeRanking"

        Me.ResumeLayout(False)

    End Sub

End Class
