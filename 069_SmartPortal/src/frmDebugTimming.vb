''' <summary>
''' Debug > DataIn Timming Graph: the debug window of the graphs' data timing (mdiPortal.frmDebugTimeGraph).
''' </summary>
Public Class frmDebugTimming
    Inherits Form

    Public Sub New()
        Text = "DataIn Timming Graph"
        Size = New Size(400, 300)
    End Sub
End Class
