''' <summary>
''' On load, fills the whole form with a single wcBidOfferVol control docked to fill it.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim layoutControl As New wcBidOfferVol
        layoutControl.Dock = DockStyle.Fill

        Me.Controls.Add(layoutControl)

    End Sub

End Class
