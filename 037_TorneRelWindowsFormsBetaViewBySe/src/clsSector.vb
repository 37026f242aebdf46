''' <summary>
''' One entry of ListOfSector ("name|no|sym;sym"): the sector's name, its number and its stocks.
''' </summary>
Public Class clsSector
    Public Name As String = ""
    Public No As String = ""
    Public ValueSymbol As New List(Of String)
End Class
