''' <summary>
''' Holds one row's cells, open to this assembly and subclasses.
''' </summary>
Public Class GridRow
    Protected Friend Property Items() As New List(Of GridCell)

End Class
