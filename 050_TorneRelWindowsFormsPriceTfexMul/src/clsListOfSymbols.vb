''' <summary>
''' Holds one page of symbols as both a list and a string-keyed dictionary; the class neither fills
''' the two nor keeps them in step.
''' </summary>
Public Class clsListOfSymbols

    Public Property Symbols() As List(Of clsSymbol)
        Get
            Return oSymbols
        End Get
        Set(ByVal Value As List(Of clsSymbol))
            oSymbols = Value
        End Set
    End Property
    Dim oSymbols As New List(Of clsSymbol)
    Public dictSymbols As New Dictionary(Of String, clsSymbol)

End Class
