''' <summary>
''' One record of the XD ranking reply (Cmd 0037), as the service sends it, and the grid row that
''' shows it.
''' </summary>
Public Class Symbol
    Public Property Symbol As String
    Public Property Prev As String
    Public Property Dividend As String
    Public Property PDividend As String
    Public Property XDDate As String
    Public Property AvgVal5 As String
    Public Property Row As Integer
End Class
