''' <summary>
''' One cell of a GridTable. The same object stands in its row's and its column's Items, so a
''' change made through either is seen by both.
''' </summary>
Public Class GridCell
    Public Property Value() As String = ""
    Public Property ForeColor() As Color
    Public Property BackColor() As Color
End Class
