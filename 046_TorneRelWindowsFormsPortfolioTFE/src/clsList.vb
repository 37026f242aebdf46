''' <summary>
''' Two list holders: clsListOfMain keeps a named list of clsMain rows, and clsListOfOffSet keeps a
''' list of clsOffSet rows. Each list starts empty and is replaced wholesale by its setter.
''' clsFlashActive searches these lists by Row on the active page.
''' </summary>
Public Class clsListOfMain
    Private _Name As String
    Private _Mains As New List(Of clsMain)
    Public Property Mains() As List(Of clsMain)
        Get
            Return _Mains
        End Get
        Set(ByVal value As List(Of clsMain))
            _Mains = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
End Class
Public Class clsListOfOffSet
    Private _OffSet As New List(Of clsOffSet)
    Public Property OffSet() As List(Of clsOffSet)
        Get
            Return _OffSet
        End Get
        Set(ByVal value As List(Of clsOffSet))
            _OffSet = value
        End Set
    End Property

End Class
