''' <summary>
''' Name/value pair for one field of the current message: ConditionCollection replaces the
''' upper-cased Name with the upper-cased Value inside condition expressions, and it reads MSGTYPE,
''' HIDDENVALUE and SYMBOL pairs separately.
''' </summary>
Public Class FieldMapping
    Private _Name As String
    Private _Value As String
    Public Sub New(ByVal Name As String, ByVal Value As String)
        Me.Name = Name
        Me.Value = Value
    End Sub
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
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
