''' <summary>
''' Debug > Queue: the debug window of the chart formula queue (mdiPortal.QueueToolStripMenuItem_Click).
''' </summary>
Public Class frmShowQueue
    Inherits Form

    Public Sub New()
        Text = "Queue"
        Size = New Size(400, 300)
    End Sub
End Class
