Partial Class BidOfferSET
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'BidOfferSET
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(573, 266)
        Me.Name = "BidOfferSET"
        Me.ResumeLayout(False)
    End Sub
End Class
