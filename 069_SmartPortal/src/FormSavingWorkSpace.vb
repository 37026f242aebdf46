''' <summary>
''' Shown while the workspace (templates and settings) is being saved (mdiPortal.frmSaveWorkSpace).
''' </summary>
Public Class FormSavingWorkSpace
    Inherits Form

    Public Sub New()
        Text = Application.ProductName
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(360, 140)
        Controls.Add(New Label With {.Text = "Saving workspace...", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub
End Class
