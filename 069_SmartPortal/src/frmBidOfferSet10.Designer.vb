Partial Class frmBidOfferSet10
    Inherits frmMainModule

    Private components As System.ComponentModel.IContainer

#Region " Windows Form Designer generated code "

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'frmBidOfferSet10
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(573, 266)
        Me.Name = "frmBidOfferSet10"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
