''' <summary>
''' Keeps a list of clsSymbol rows and finds a row's position by its symbol text.
''' </summary>
Public Class clsSymbols
    Private oSymbols As New System.Collections.Generic.List(Of clsSymbol)
    Public Property Symbols() As System.Collections.Generic.List(Of clsSymbol)
        Get
            Return oSymbols
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of clsSymbol))
            oSymbols = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the first matching position, or Count when nothing matches: for symbols A, B, C, "B"
    ''' gives 1 and "Z" gives 3, so callers must check the result against Count before indexing.
    ''' </summary>
    Public Function GetSymbolIdx(ByVal strSymbol As String) As Integer
        Dim i As Integer = 0
        For Each x As clsSymbol In Symbols
            If strSymbol = x.Symbol Then Exit For
            i = i + 1
        Next
        Return i
    End Function
End Class
