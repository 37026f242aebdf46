''' <summary>
''' Stores one name and value pair as strings that start empty; GetParamList matches on Name and
''' joins the Value texts.
''' </summary>
Public Class Parameter

    Private _Name As String = ""
    Private _Value As String = ""

    Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal Value As String)
            _Value = Value
        End Set
    End Property

    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

End Class
