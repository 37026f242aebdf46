''' <summary>
''' Pairs a symbol with a column number and a text value.
''' </summary>
Public Class clsDataIncrease
    Public SymbolInc As String = ""
    Public ColInc As Integer = 0
    Public ValInc As String = ""
End Class
