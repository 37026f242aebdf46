''' <summary>
''' Maps a name template and a detail template to XML attributes named NameTemplate and
''' DetialTemplate. The second attribute's name differs from its property name, DetialTemplate1.
''' Both values default to empty strings.
''' </summary>
Public Class DetialTemplate
    Private _NameTemplate As String = ""
    Private _DetialTemplate As String = ""
    <Xml.Serialization.XmlAttribute("NameTemplate")>
    Public Property NameTemplate() As String
        Get
            Return _NameTemplate
        End Get
        Set(ByVal value As String)
            _NameTemplate = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("DetialTemplate")>
    Public Property DetialTemplate1() As String
        Get
            Return _DetialTemplate
        End Get
        Set(ByVal value As String)
            _DetialTemplate = value
        End Set
    End Property
End Class
