''' <summary>
''' Please log in to the portal from its launcher; the portal was started without a user (mdiPortal.frmPleaseLogin).
''' </summary>
Public Class frmLogineFinSmartPortalF
    Inherits Form

    Public Sub New()
        Text = Application.ProductName
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(360, 140)
        Controls.Add(New Label With {.Text = "Please log in", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub
End Class
