''' <summary>
''' The session has ended (taken over or expired): log in again (mdiPortal.frmRelogin).
''' </summary>
Public Class frmPleaseLogin
    Inherits Form

    Public Sub New()
        Text = Application.ProductName
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(360, 140)
        Controls.Add(New Label With {.Text = "Please log in again", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub
End Class
