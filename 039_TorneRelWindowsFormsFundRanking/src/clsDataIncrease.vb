''' <summary>
''' Carries a symbol, a column index and a value as plain public fields.
''' </summary>
Public Class clsDataIncrease
    Public SymbolInc As String = ""
    Public ColInc As Integer = 0
    Public ValInc As String = ""
End Class
