' Abstract base that holds an annotation's key, caption, x/y position and starting record and
' value, each through plain get/set pairs with no checks. With XmlSerializer, Key, Caption, x and
' y become XML attributes, while StartRecord, StartValue and the two public fields become child
' elements.
Imports System.Xml.Serialization
Public MustInherit Class Anotation
    ''' <summary>
    ''' Key and Caption start as empty strings rather than Nothing, so reading them before they are
    ''' set returns "".
    ''' </summary>
    Private _Key As String = ""
    Private _Caption As String = ""
    Private _x As Single
    Private _y As Single
    Private _StartRecord As Double
    Private _StartValue As Double
    Public StartDateCarlendar As String = ""
    Public RecordCountFormSimple As Integer = 0

    Public Property StartRecord() As Double
        Get
            Return _StartRecord
        End Get
        Set(ByVal value As Double)
            _StartRecord = value
        End Set
    End Property

    Public Property StartValue() As Double
        Get
            Return _StartValue
        End Get
        Set(ByVal value As Double)
            _StartValue = value
        End Set
    End Property

    <XmlAttribute("Key")> Public Property Key() As String
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    <XmlAttribute("Caption")> Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property

    ''' <summary>
    ''' Attribute names are lowercase "x" and "y", so XML being read must use that exact case to
    ''' fill these values.
    ''' </summary>
    <XmlAttribute("x")> Public Property x() As Single
        Get
            Return _x
        End Get
        Set(ByVal value As Single)
            _x = value
        End Set
    End Property

    <XmlAttribute("y")> Public Property y() As Single
        Get
            Return _y
        End Get
        Set(ByVal value As Single)
            _y = value
        End Set
    End Property
End Class
