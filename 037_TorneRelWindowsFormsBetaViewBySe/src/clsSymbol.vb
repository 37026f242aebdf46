''' <summary>
''' One stock of the sector: its prices as the reply gave them (DictSymbol) and aligned to the
''' market's dates (SortValueSymbol, date yyyy-MM-dd -> price, oldest first).
''' </summary>
Public Class clsSymbol
    Public NameSymbol As String = ""
    Public DictSymbol As New Dictionary(Of String, String)
    Public SortValueSymbol As New SortedList
End Class
