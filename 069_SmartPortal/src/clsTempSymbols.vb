''' <summary>
''' This Class use for temporary keep Symbol
''' Design for use in case data change from many views,
''' And then the storage need some changes.
''' </summary>
''' <remarks></remarks>
Public Class clsTempSymbols

   'Structure : 1 List contain list of each type of symbol
   Private m_AllSymbols As List(Of List(Of clsSymbol))
   ''' <summary>
   ''' Each inner list holds the symbols of one type. The setter replaces the whole structure and
   ''' accepts Nothing.
   ''' </summary>
   Public Property AllSymbols() As List(Of List(Of clsSymbol))
      Get
         Return m_AllSymbols
      End Get
      Set(ByVal value As List(Of List(Of clsSymbol)))
         m_AllSymbols = value
      End Set
   End Property


   ''' Create New.
   Public Sub New()
      ' This starts with no inner lists, so callers must add one before indexing into it.
      m_AllSymbols = New List(Of List(Of clsSymbol))
   End Sub


End Class
