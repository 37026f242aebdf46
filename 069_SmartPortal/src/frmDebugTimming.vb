''' <summary>
''' Debug > DataIn Timming Graph: the debug window of the graphs' data timing (mdiPortal.frmDebugTimeGraph).
''' </summary>
Public Class frmDebugTimming
    Inherits Form

    Public lstTimming As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

    Public Sub New()
        Text = "DataIn Timming Graph"
        Size = New Size(400, 300)
        Controls.Add(lstTimming)
    End Sub

    ''' <summary>A graph of the @GRAPH template reloaded: its timings start again.</summary>
    Public Sub ClearValue()
        lstTimming.Items.Clear()
    End Sub
End Class
