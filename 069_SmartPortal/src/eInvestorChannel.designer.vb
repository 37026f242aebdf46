Partial Class eInvestorChannel
    Inherits frmMainModule

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'eInvestorChannel
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "eInvestorChannel"
        Me.Text = "eFinancethaiTV"
        Me.ResumeLayout(False)

    End Sub

End Class
