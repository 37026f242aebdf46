''' <summary>
''' Holds a list of symbol pages together with the page and symbol currently selected. The setters
''' store whatever is assigned, and nothing ties ActivePage or ActiveSymbol to the entries in
''' ListOfSymbols.
''' </summary>
Public Class clsPagesCollection
   
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The list starts empty, so it is Nothing only if a caller assigns Nothing.
    ''' </summary>
    Private m_ListOfSymbols As New List(Of clsListOfSymbols)
    Public Property ListOfSymbols() As List(Of clsListOfSymbols)
        Get
            Return m_ListOfSymbols
        End Get
        Set(ByVal value As List(Of clsListOfSymbols))
            m_ListOfSymbols = value
        End Set
    End Property
    'Page ของแต่ละฟอร์ม
    Private m_ActivePage As clsListOfSymbols
    Public Property ActivePage() As clsListOfSymbols
        Get
            Return m_ActivePage
        End Get
        Set(ByVal value As clsListOfSymbols)
            m_ActivePage = value
        End Set
    End Property
    'Symbol ของแต่ละฟอร์ม
    Private m_ActiveSymbol As clsSymbol
    Public Property ActiveSymbol() As clsSymbol
        Get
            Return m_ActiveSymbol
        End Get
        Set(ByVal value As clsSymbol)
            m_ActiveSymbol = value
        End Set
    End Property
End Class
