Imports System.Globalization
Imports System.Net

' Stands in for: the portal's configuration page (SmartPortal/Config.asp) that the program loads
' at start. Body: "Name=value;" pairs, each a field of the program's MainConfig, pointing the web
' service, the template web service, the fund API and the real-time port at this server (the host
' and port the request came to), and the standard themes (mdlFunctions.CheckStandardTheme's names,
' served from data/Themes by GetThemeBinaryFile and GetPictureThemeBinaryFile). With "userid=" (the
' session stamp page) it also gives the user's web session id.
Public Module ConfigPage

    ''' <summary>The key given to every client of this server run (the passphrase of what they pack for it, as Cmd 0034's templates).</summary>
    Public ReadOnly KeyAuth As String = Guid.NewGuid().ToString("N")

    Public Function Content(ByVal oRequest As HttpListenerRequest, ByVal intRealtimePort As Integer) As String
        Dim strHost As String = oRequest.Url.Host
        Dim strRoot As String = "http://" & strHost & ":" & oRequest.Url.Port
        Dim lst As New List(Of String) From {
            "WebService=" & strRoot & SmartServer.ServicePath,
            "WebServiceTemplate=" & strRoot & SmartServer.TemplateServicePath,
            "WebServiceFundUrl=" & strRoot & SmartServer.FundApiPath.TrimEnd("/"c),
            "KeyAuth=" & KeyAuth,
            "DateTimeServer=" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
            "TimeoutWS=30000",
            "KeepAlive=False",
            "SoapVersion=Soap11",
            "ProtocalVersion=1.1",
            "ForceTemplate=N",
            "ThemeStandard=Blue|Pink|Dark|Green|Yellow",
            "BroadcastIP=" & strHost,
            "BroadcastPort=" & intRealtimePort}
        Dim strUser As String = oRequest.QueryString("userid")
        If strUser <> "" Then lst.Add("session_webid=" & Sessions.NewSession(strUser))
        Return String.Join(";", lst) & ";"
    End Function

End Module
