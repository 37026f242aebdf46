''' <summary>
''' A group of the revenue chart: in year mode one bar for the year (its own values), in quarter
''' mode the quarter "Qn" holding one series per year.
''' </summary>
Public Class clsGroup
    Inherits clsSeries

    Public ListSeries As New List(Of clsSeries)

    Public Sub DrawGroupSeries(ByVal g As Graphics, ByVal bMode3D As Boolean)
        DrawSeries(g, bMode3D)
    End Sub
End Class
