''' <summary>
''' Wraps a list of clsDataIncrease items that starts empty; the setter takes the caller's list by
''' reference.
''' </summary>
Public Class clsListDataIncrease
    Private _listDataIncrease As New List(Of clsDataIncrease)()

    Public Property ListDataIncrease() As List(Of clsDataIncrease)
        Get
            Return Me._listDataIncrease
        End Get

        Set(value As List(Of clsDataIncrease))
            Me._listDataIncrease = value
        End Set
    End Property
End Class
