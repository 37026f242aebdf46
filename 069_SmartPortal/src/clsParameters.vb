''' <summary>
''' Name/value pair of strings, used as the item type of clsPermission.ParamList; both properties
''' store whatever they receive, Nothing included.
''' </summary>
Public Class clsParameters
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Value As String
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

End Class
