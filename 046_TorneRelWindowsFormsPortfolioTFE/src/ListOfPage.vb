''' <summary>
''' Holds a list of clsPages objects and the one marked active; both are plain settable properties
''' with no checks, so ActivePage need not belong to ListOfPages.
''' </summary>
Public Class ListOfPage

    Dim _ListOfPages As New List(Of clsPages)
    Dim _ActivePage As clsPages

#Region "Property"
    Public Property ActivePage() As clsPages
        Get
            Return _ActivePage
        End Get
        Set(ByVal value As clsPages)
            _ActivePage = value
        End Set
    End Property

    Public Property ListOfPages() As List(Of clsPages)
        Get
            Return _ListOfPages
        End Get
        Set(ByVal value As List(Of clsPages))
            _ListOfPages = value
        End Set
    End Property

#End Region


End Class
