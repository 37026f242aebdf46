Imports TorneRel.Libraries.Serialization

''' <summary>
''' Proxy settings of the connection (Connection.xml and the CacheProxy profiles), saved through
''' SerializeProvider. The password is kept apart in a .txt file beside the XML (Encrypt/Decrypt).
''' </summary>
Public Class clsConnectionSetting
    Inherits SerializeProvider

    Public Enum DomainAuthenTypes
        username
        username_optional
    End Enum

    Public Name As String = ""
    Public Firewall As String = ""
    Public Authentication As String = ""
    Public ProxyType As String = "HTTP"
    Public ProxyAddress As String = ""
    Public ProxyPort As String = ""
    Public ProxyUsername As String = ""
    Public ProxyUsernameOptional As String = ""
    Public ProxyPassword As String = ""
    Public ByPassWebService As String = ""
    Public ByPassRealtime As String = ""
    Public WebServiceDomain As DomainAuthenTypes = DomainAuthenTypes.username
    Public RealtimeDomain As DomainAuthenTypes = DomainAuthenTypes.username

    Private Const PasswordKey As String = "CONNECTION_SETTING"

    Public Function Clone() As clsConnectionSetting
        Return CType(Me.MemberwiseClone(), clsConnectionSetting)
    End Function

    ''' <summary>Writes the password, encoded, to strPath.</summary>
    Public Sub Encrypt(ByVal strPath As String, ByVal strPassword As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strPath))
        IO.File.WriteAllText(strPath, clsEncryption.EncryptionBase64Chars(strPassword, PasswordKey))
    End Sub

    ''' <summary>Reads back the password that Encrypt wrote to strPath.</summary>
    Public Function Decrypt(ByVal strPath As String) As String
        Return clsEncryption.DecryptionBase64Chars(IO.File.ReadAllText(strPath), PasswordKey)
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
