''' <summary>
''' Holds a column's header text, colours, size, alignment and cells. GridColumnAdded reads only
''' Text.
''' </summary>
Public Class GridColumn
    Protected Friend Property Items() As New List(Of GridCell)
    Public Property Text() As String
    Public Property ForeColor() As Color = Color.White
    Public Property BackColor() As Color = Color.Blue
    Public Property Width As Single = 50
    Public Property TextAlignment() As Grid.TextAlign = Grid.TextAlign.Center
    Public Property Height() As Single
End Class
