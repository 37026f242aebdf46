''' <summary>
''' The portal's configuration page could not be loaded (mdiPortal.frmConfigHasProblem).
''' </summary>
Public Class frmLoadConfigHasProblem
    Inherits Form

    Public Sub New()
        Text = Application.ProductName
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(360, 140)
        Controls.Add(New Label With {.Text = "The configuration could not be loaded", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub
End Class
