''' <summary>
''' Holds the list of symbol pages together with the currently selected page and symbol. The
''' properties only store and return references, so keeping ActivePage and ActiveSymbol in step with
''' ListOfSymbols is left to the code that assigns them.
''' </summary>
Public Class clsPagesCollection

    ''' <summary>
    ''' Starts as an empty list, so callers can add pages without creating the list first.
    ''' </summary>
    Private m_ListOfSymbols As New List(Of clsListOfSymbols)
    Private m_ActivePage As clsListOfSymbols
    Private m_ActiveSymbol As clsSymbol

    Property ActiveSymbol() As clsSymbol
        Get
            Return (m_ActiveSymbol)
        End Get

        Set(ByVal Value As clsSymbol)
            m_ActiveSymbol = Value

        End Set
    End Property

   
    Property ActivePage() As clsListOfSymbols
        Get
            Return (m_ActivePage)
        End Get

        Set(ByVal Value As clsListOfSymbols)
            m_ActivePage = Value

        End Set
    End Property

    Property ListOfSymbols() As List(Of clsListOfSymbols)

        Get
            Return (m_ListOfSymbols)
        End Get

        Set(ByVal Value As List(Of clsListOfSymbols))

            m_ListOfSymbols = Value
        End Set
    End Property

End Class
