Partial Class FundamentalRanking
    Inherits frmMainModule

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        SuspendLayout()
        ClientSize = New Size(761, 700)
        Name = "FundamentalRanking"
        ResumeLayout(False)
    End Sub

End Class
