''' <summary>
''' Tracks every symbol page plus the currently active page and active symbol. The properties only
''' expose their backing fields, so nothing here ensures that ActivePage is one of the entries in
''' ListOfSymbols. clsFlashActive reads ActivePage on each timer tick to decide whether a flash
''' continues.
''' </summary>
Public Class clsPagesCollection

    Private m_ListOfSymbols As New List(Of clsListOfSymbols)

    Private m_ActivePage As clsListOfSymbols
    Private m_ActiveSymbol As clsSymbol
    Public Property ActiveSymbol() As clsSymbol
        Get
            Return m_ActiveSymbol
        End Get
        Set(ByVal value As clsSymbol)
            m_ActiveSymbol = value
        End Set
    End Property

    Public Property ActivePage() As clsListOfSymbols
        Get
            Return m_ActivePage
        End Get
        Set(ByVal value As clsListOfSymbols)
            m_ActivePage = value
        End Set
    End Property
    Public Property ListOfSymbols() As List(Of clsListOfSymbols)
        Get
            Return m_ListOfSymbols
        End Get
        Set(ByVal value As List(Of clsListOfSymbols))
            m_ListOfSymbols = value
        End Set
    End Property

End Class
