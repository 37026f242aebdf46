''' <summary>
''' Holds the pages of symbols as a list of clsListOfSymbols, plus the current selection of one page
''' and one symbol. The two active properties are plain references that start as Nothing. Nothing
''' here checks that they belong to the list, which starts empty.
''' </summary>
Public Class clsPagesCollection

    Public Sub New()

    End Sub

    Public Property ActiveSymbol() As clsSymbol
        Get
            Return oActiveSymbol
        End Get
        Set(ByVal value As clsSymbol)
            oActiveSymbol = value
        End Set
    End Property

    Public Property ActivePage() As clsListOfSymbols
        Get
            Return oActivePage
        End Get
        Set(ByVal value As clsListOfSymbols)
            oActivePage = value
        End Set
    End Property
    Dim oActivePage As clsListOfSymbols
    Dim oActiveSymbol As clsSymbol

    Public Property ListOfSymbols() As List(Of clsListOfSymbols)
        Get
            Return oListOfSymbols
        End Get
        Set(ByVal Value As List(Of clsListOfSymbols))
            oListOfSymbols = Value
        End Set
    End Property
    Dim oListOfSymbols As New List(Of clsListOfSymbols)


End Class
