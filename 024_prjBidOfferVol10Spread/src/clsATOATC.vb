''' <summary>
''' The ATO/ATC sessions that SetAtoAtcTime receives ("start;end;name" entries).
''' </summary>
Public Class clsATOATC
    Public Property ListATOATC As New List(Of clsItemATOATCMP)
End Class
