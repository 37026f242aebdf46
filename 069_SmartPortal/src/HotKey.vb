' Maps a name template and an integer key value to XML attributes for serialization.
' clsHotKeyLists adds no members to SerializeProvider.
Imports TorneRel.Libraries.Serialization
Public Class clsHotKeyLists
    Inherits SerializeProvider

End Class
Public Class HotKey
    Private _NameTemplate As String = ""
    <Xml.Serialization.XmlAttribute("NameTemplate")>
    Public Property NameTemplate As String
        Get
            Return _NameTemplate
        End Get
        Set(ByVal value As String)
            _NameTemplate = value
        End Set
    End Property
    Private _Hotkey As Integer = 0

    ''' <summary>
    ''' The XML attribute is named HotKey even though the property is cb, so renaming either one
    ''' changes the stored format differently.
    ''' </summary>
    <Xml.Serialization.XmlAttribute("HotKey")>
    Public Property cb() As Integer
        Get
            Return _Hotkey
        End Get
        Set(ByVal value As Integer)
            _Hotkey = value
        End Set
    End Property
End Class
