''' <summary>
''' Holds one page of symbols: an ordered list, which clsFlashActive checks for membership, and a
''' public dictionary keyed by string.
''' </summary>
Public Class clsListOfSymbols
    Private m_Symbols As New List(Of clsSymbol)
    Public dictSymbols As New Dictionary(Of String, clsSymbol)
    Public Property Symbols() As List(Of clsSymbol)
        Get
            Return m_Symbols
        End Get
        Set(ByVal value As List(Of clsSymbol))
            m_Symbols = value
        End Set
    End Property

End Class
