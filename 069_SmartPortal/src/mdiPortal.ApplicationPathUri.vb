' Works out the URL of the portal's Config.asp page and sets MainConfig.MainWeb, the base web
' address, from how the program was started. A ClickOnce network launch takes the server name,
' scheme and session options from the activation URI query. An EXE launch takes them from the
' command line, or, when there are no arguments, from a Config.ini next to the executable, which
' can also seed the saved proxy settings. If those steps leave the URL empty, it is rebuilt from
' the deployment update location. Along the way the method fills shared state that other code
' reads, such as MainConfig fields, strAutorun, strLoginFromBrokerViaSSO and bWriteDebugLog.
Imports efinTools.Utillities.Web
Imports System.Deployment.Application
Imports System.IO
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports nsoftware.IPWorksSSL

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the config URL, or an empty string when every route fails. The whole body sits in
    ''' Try blocks with empty Catch parts, so an empty string is the only sign of failure. The first
    ''' Try resolves the URL from the launch source and jumps to endreadconfig when it is done. The
    ''' second Try runs its fallback only when the first left the result empty.
    ''' </summary>
    Private Function GetPathApplicationUri() As String

        Dim strGetConfigPath As String = ""
        Dim strSegments() As String = Nothing

        Dim strAppPathURL As String = ""
        Dim strServerName As String = ""
        Dim strUseScheme As String = "http"
        Dim strPrefixScheme As String = ""

        Dim strCheckAbsolutePath As String = ""
        Dim strCheckAbsoluteUri As String = ""
        Dim strCheckHost As String = ""
        Dim strCheckAuthority As String = ""

        Dim strCheckHostNameType As String = ""
        Dim strCheckIsAbsoluteUri As String = ""
        Dim strCheckIsDefaultPort As String = ""
        Dim strCheckPathAndQuery As String = ""

        Dim strLoginBkrBySSO As String = ""
        Dim strWriteDebugLog As String = ""

        Try
            Try
                ' The local folders are created first because the proxy branch below saves
                ' ProxyDetail.XML under the CacheProxy folder. A failure here is ignored and the
                ' method carries on.
                MainConfig.LocalRootPath = strAppDataLocalRootPath
                If Not System.IO.Directory.Exists(MainConfig.LocalRootPath) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalRootPath)
                End If
                MainConfig.LocalCacheUserListProxyAuthen = strAppDataLocalRootPath & "\CacheProxy"
                If Not System.IO.Directory.Exists(MainConfig.LocalCacheUserListProxyAuthen) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalCacheUserListProxyAuthen)
                End If

                MainConfig.LocalSecurityProtocolPath = strAppDataLocalRootPath & "\Temp"
                If Not System.IO.Directory.Exists(MainConfig.LocalSecurityProtocolPath) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalSecurityProtocolPath)
                End If
            Catch ex As Exception
            End Try

            ' This is true only for a ClickOnce launch. Every other start, including an installed
            ' EXE, goes to the Else branch.
            If ApplicationDeployment.IsNetworkDeployed Then

                ' The buffer is created once and then kept, so each call appends nine more
                ' diagnostic lines to whatever it already holds.
                If strTempGetStringHttpDomain Is Nothing Then strTempGetStringHttpDomain = New System.Text.StringBuilder


                ' Each ActivationUri property is read under its own null checks and Try, so one
                ' missing or failing part leaves only that value empty instead of stopping the
                ' whole read. The Query, including its leading "?", becomes strPrefixScheme. That
                ' value is later both parsed for options and used as the source of the server
                ' name.
                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri.Query IsNot Nothing) Then
                    Try
                        strPrefixScheme = ApplicationDeployment.CurrentDeployment.ActivationUri.Query
                    Catch ex As Exception

                    End Try
                End If
                If (strPrefixScheme Is Nothing) Then strPrefixScheme = ""
                strPrefixScheme = strPrefixScheme.Trim


                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri.AbsolutePath IsNot Nothing) Then
                    Try
                        strCheckAbsolutePath = ApplicationDeployment.CurrentDeployment.ActivationUri.AbsolutePath
                    Catch ex As Exception

                    End Try
                End If
                If (strCheckAbsolutePath Is Nothing) Then strCheckAbsolutePath = ""
                strCheckAbsolutePath = strCheckAbsolutePath.Trim

                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri.AbsoluteUri IsNot Nothing) Then
                    Try
                        strCheckAbsoluteUri = ApplicationDeployment.CurrentDeployment.ActivationUri.AbsoluteUri
                    Catch ex As Exception

                    End Try
                End If
                If (strCheckAbsoluteUri Is Nothing) Then strCheckAbsoluteUri = ""
                strCheckAbsoluteUri = strCheckAbsoluteUri.Trim


                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri.Host IsNot Nothing) Then
                    Try
                        strCheckHost = ApplicationDeployment.CurrentDeployment.ActivationUri.Host
                    Catch ex As Exception

                    End Try
                End If
                If (strCheckHost Is Nothing) Then strCheckHost = ""
                strCheckHost = strCheckHost.Trim

                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri.Authority IsNot Nothing) Then
                    Try
                        strCheckAuthority = ApplicationDeployment.CurrentDeployment.ActivationUri.Authority
                    Catch ex As Exception

                    End Try
                End If
                If (strCheckAuthority Is Nothing) Then strCheckAuthority = ""
                strCheckAuthority = strCheckAuthority.Trim

                ' HostNameType, IsAbsoluteUri and IsDefaultPort are not strings. Assigning them
                ' here converts them to text, so the Nothing checks that follow only guard the
                ' empty default.
                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) Then
                    Try
                        strCheckHostNameType = ApplicationDeployment.CurrentDeployment.ActivationUri.HostNameType
                    Catch ex As Exception

                    End Try
                End If
                If (strCheckHostNameType Is Nothing) Then strCheckHostNameType = ""
                strCheckHostNameType = strCheckHostNameType.Trim

                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) Then
                    Try
                        strCheckIsAbsoluteUri = ApplicationDeployment.CurrentDeployment.ActivationUri.IsAbsoluteUri
                    Catch ex As Exception

                    End Try
                End If
                If (strCheckIsAbsoluteUri Is Nothing) Then strCheckIsAbsoluteUri = ""
                strCheckIsAbsoluteUri = strCheckIsAbsoluteUri.Trim


                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) Then
                    Try
                        strCheckIsDefaultPort = ApplicationDeployment.CurrentDeployment.ActivationUri.IsDefaultPort
                    Catch ex As Exception

                    End Try
                End If
                If (strCheckIsDefaultPort Is Nothing) Then strCheckIsDefaultPort = ""
                strCheckIsDefaultPort = strCheckIsDefaultPort.Trim

                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.ActivationUri.PathAndQuery IsNot Nothing) Then
                    Try
                        strCheckPathAndQuery = ApplicationDeployment.CurrentDeployment.ActivationUri.PathAndQuery
                    Catch ex As Exception

                    End Try
                End If
                If (strCheckPathAndQuery Is Nothing) Then strCheckPathAndQuery = ""
                strCheckPathAndQuery = strCheckPathAndQuery.Trim

                ' These lines only record the parts of the activation URI for diagnostics; nothing
                ' in this method reads the buffer back.
                strTempGetStringHttpDomain.Append("AbsolutePath=" & strCheckAbsolutePath).Append(vbNewLine)
                strTempGetStringHttpDomain.Append("AbsoluteUri=" & strCheckAbsoluteUri).Append(vbNewLine)
                strTempGetStringHttpDomain.Append("Host=" & strCheckHost).Append(vbNewLine)
                strTempGetStringHttpDomain.Append("Authority=" & strCheckAuthority).Append(vbNewLine)
                strTempGetStringHttpDomain.Append("HostNameType=" & strCheckHostNameType).Append(vbNewLine)
                strTempGetStringHttpDomain.Append("IsAbsoluteUri=" & strCheckIsAbsoluteUri).Append(vbNewLine)
                strTempGetStringHttpDomain.Append("IsDefaultPort=" & strCheckIsDefaultPort).Append(vbNewLine)
                strTempGetStringHttpDomain.Append("Query=" & strPrefixScheme).Append(vbNewLine)
                strTempGetStringHttpDomain.Append("PathAndQuery=" & strCheckPathAndQuery).Append(vbNewLine)

                ' An empty query leaves strGetConfigPath empty, which passes the work to the
                ' update-location fallback after endreadconfig.
                If strPrefixScheme = "" Then
                Else
                    ' With no "&", the query holds only the server name, so option parsing is
                    ' skipped and the Else branch builds the URL.
                    If InStr(strPrefixScheme, "&", CompareMethod.Text) > 0 Then

                        Try

                            ' The first token is "?ServerName=host". It matches none of the keys
                            ' tested below and is used only for the host after the loop.
                            Dim strUriFullTextQuery() As String = strPrefixScheme.Split("&")

                            For i As Integer = 0 To strUriFullTextQuery.Length - 1 Step 1


                                If (strUriFullTextQuery(i) IsNot Nothing) AndAlso (strUriFullTextQuery(i).Trim <> "") Then

                                    ' Matching is a substring test on the lowercased token, and
                                    ' the first matching test wins, so the order of these ElseIf
                                    ' tests decides which key a token counts as. Values are stored
                                    ' lowercased: "&User_ID=AB12" gives UserID "ab12".
                                    If InStr(strUriFullTextQuery(i).ToLower, "use_auto=", CompareMethod.Text) > 0 Then
                                        strAutorun = strUriFullTextQuery(i).ToLower.Replace("use_auto=", "")
                                    ElseIf InStr(strUriFullTextQuery(i).ToLower, "betaversion=", CompareMethod.Text) > 0 Then
                                        MainConfig.BetaVersion = strUriFullTextQuery(i).ToLower.Replace("betaversion=", "")
                                        AddErrorToLog("betaversion = " & MainConfig.BetaVersion)
                                    ElseIf InStr(strUriFullTextQuery(i).ToLower, "session_webid=", CompareMethod.Text) > 0 Then
                                        MainConfig.Session_WebID = strUriFullTextQuery(i).ToLower.Replace("session_webid=", "")
                                        ' The session id is logged only as "***" when it is
                                        ' present, never in clear.
                                        AddErrorToLog("session_webid = " & If(String.IsNullOrEmpty(MainConfig.Session_WebID), "", "***"))
                                    ElseIf InStr(strUriFullTextQuery(i).ToLower, "user_id=", CompareMethod.Text) > 0 Then
                                        ' Double quotes and apostrophes are stripped from the user
                                        ' id before it is stored and logged.
                                        MainConfig.UserID = strUriFullTextQuery(i).ToLower.Replace("user_id=", "").Replace("""", "").Replace("'", "")
                                        AddErrorToLog("user_id = " & MainConfig.UserID)
                                    ElseIf InStr(strUriFullTextQuery(i).ToLower, "session_takerover=", CompareMethod.Text) > 0 Then
                                        MainConfig.Session_takeover = strUriFullTextQuery(i).ToLower.Replace("session_takerover=", "")
                                        AddErrorToLog("session_takerover = " & MainConfig.Session_takeover)
                                    ElseIf InStr(strUriFullTextQuery(i).ToLower, "prefix_uri=", CompareMethod.Text) > 0 Then
                                        ' prefix_uri supplies the scheme, not a path. For example,
                                        ' "prefix_uri=https" replaces the default "http" with
                                        ' "https" in the MainWeb built below.
                                        strAppPathURL = strUriFullTextQuery(i).ToLower.Replace("prefix_uri=", "")
                                        If strAppPathURL <> "" Then
                                            strUseScheme = strAppPathURL.Trim
                                        End If
                                    ElseIf InStr(strUriFullTextQuery(i).ToLower, "login_broker_via_sso=", CompareMethod.Text) > 0 Then
                                        ' The value is trimmed and uppercased before it is copied
                                        ' into the shared strLoginFromBrokerViaSSO.
                                        strLoginBkrBySSO = Trim(strUriFullTextQuery(i).ToLower.Replace("login_broker_via_sso=", "")).ToUpper
                                        AddErrorToLog("login_broker_via_sso = " & strLoginBkrBySSO)
                                        strLoginFromBrokerViaSSO = strLoginBkrBySSO
                                    ElseIf InStr(strUriFullTextQuery(i).ToLower, "write_debug_log=", CompareMethod.Text) > 0 Then
                                        strWriteDebugLog = Trim(strUriFullTextQuery(i).ToLower.Replace("write_debug_log=", "")).ToUpper
                                        AddErrorToLog("write_debug_log = " & strWriteDebugLog)

                                        ' Only the value "Y" (any case, after trimming) turns
                                        ' debug logging on. Any other value leaves bWriteDebugLog
                                        ' as it was rather than setting it to False.
                                        If strWriteDebugLog = "Y" Then
                                            bWriteDebugLog = True
                                        End If
                                    End If
                                End If
                            Next

                        Catch ex As Exception
                        End Try
                        MainConfig.MainWeb = strUseScheme & "://" & strPrefixScheme.Split("&")(0).Replace("?ServerName=", "") & "/"
                        strGetConfigPath = CheckMergeDomainBackslash(MainConfig.MainWeb & "SmartPortal/Config.asp?supportmod=true&version=" & Application.ProductVersion)
                    Else
                        AddErrorToLog("Old Version  " & MainConfig.BetaVersion)
                        ' Without "&", the whole query is the server name, and strUseScheme is
                        ' still the default "http" because no option was parsed.
                        MainConfig.MainWeb = strUseScheme & "://" & strPrefixScheme.Replace("?ServerName=", "") & "/"
                        strGetConfigPath = CheckMergeDomainBackslash(MainConfig.MainWeb & "SmartPortal/Config.asp?supportmod=true&version=" & Application.ProductVersion)
                    End If
                End If
            Else
                AddErrorToLog("EXE Version  " & MainConfig.BetaVersion)

                ' Command() returns the raw argument text after the executable name. The trimmed
                ' copy is also kept in mdlMain for later use.
                Dim strCommandLineArguments As String = Microsoft.VisualBasic.Command()
                If strCommandLineArguments Is Nothing Then strCommandLineArguments = ""
                strCommandLineArguments = strCommandLineArguments.Trim

                mdlMain.strCommandLineArguments = strCommandLineArguments

                ' Before logging, the regex replaces every session_webid value, up to the next
                ' "&", with "***", ignoring case.
                AddErrorToLog("[Check-Re-Login] - พารามิเตอร์ที่ได้จากปุ่ม START = [ " & System.Text.RegularExpressions.Regex.Replace(strCommandLineArguments, "(session_webid=)[^&]*", "$1***", System.Text.RegularExpressions.RegexOptions.IgnoreCase) & " ]")

                If strCommandLineArguments <> "" Then

                    Try

                        Dim strArgument() As String = Nothing
                        Dim strTempArguments As String = strCommandLineArguments.Trim
                        ' Only the text between the first and second "?" is parsed. A command line
                        ' without "?" sets no options, so the default server name below is used.
                        If InStr(strTempArguments, "?", CompareMethod.Text) > 0 Then
                            strArgument = Split(strTempArguments, "?", -1, CompareMethod.Text)

                            strTempArguments = strArgument(1).Trim

                            If strTempArguments <> "" Then
                                strArgument = Split(strTempArguments, "&", -1, CompareMethod.Text)
                                If (strArgument IsNot Nothing) AndAlso (strArgument.Length > 0) Then

                                    For i As Integer = 0 To strArgument.Length - 1 Step 1
                                        If (strArgument(i) IsNot Nothing) AndAlso (strArgument(i).Trim <> "") Then

                                            If InStr(strArgument(i).ToLower, "use_auto=", CompareMethod.Text) > 0 Then
                                                strAutorun = strArgument(i).ToLower.Replace("use_auto=", "")
                                            ElseIf InStr(strArgument(i).ToLower, "betaversion=", CompareMethod.Text) > 0 Then
                                                MainConfig.BetaVersion = strArgument(i).ToLower.Replace("betaversion=", "")
                                                AddErrorToLog("betaversion = " & MainConfig.BetaVersion)
                                            ElseIf InStr(strArgument(i).ToLower, "session_webid=", CompareMethod.Text) > 0 Then
                                                MainConfig.Session_WebID = strArgument(i).ToLower.Replace("session_webid=", "")
                                                AddErrorToLog("session_webid = " & If(String.IsNullOrEmpty(MainConfig.Session_WebID), "", "***"))

                                                AddErrorToLog("[Check-Re-Login] - Session WebId (ได้รับจากปุ่ม START) = [ " & If(String.IsNullOrEmpty(MainConfig.Session_WebID), "", "***") & " ]")

                                            ElseIf InStr(strArgument(i).ToLower, "user_id=", CompareMethod.Text) > 0 Then
                                                MainConfig.UserID = strArgument(i).ToLower.Replace("user_id=", "").Replace("""", "").Replace("'", "")
                                                AddErrorToLog("user_id = " & MainConfig.UserID)

                                                AddErrorToLog("[Check-Re-Login] - UserId (ได้รับจากปุ่ม START) = [ " & MainConfig.UserID & " ]")

                                                strUserIdFromStartButton = MainConfig.UserID

                                            ElseIf InStr(strArgument(i).ToLower, "session_takerover=", CompareMethod.Text) > 0 Then
                                                MainConfig.Session_takeover = strArgument(i).ToLower.Replace("session_takerover=", "")
                                                AddErrorToLog("session_takerover = " & MainConfig.Session_takeover)
                                            ElseIf InStr(strArgument(i).ToLower, "servername", CompareMethod.Text) > 0 Then
                                                strServerName = strArgument(i).Trim.ToLower.Replace("servername=", "")
                                                AddErrorToLog("ServerName = " & strServerName)
                                            ElseIf InStr(strArgument(i).ToLower, "prefix_uri=", CompareMethod.Text) > 0 OrElse
                                                InStr(strArgument(i).ToLower, "scheme=", CompareMethod.Text) > 0 Then
                                                ' Unlike the ClickOnce branch, "scheme=" is accepted
                                                ' as well as "prefix_uri=". Both keys are removed
                                                ' before the remainder becomes the scheme.
                                                strAppPathURL = strArgument(i).ToLower.Replace("prefix_uri=", "")
                                                strAppPathURL = strAppPathURL.Replace("scheme=", "")
                                                If strAppPathURL <> "" Then
                                                    strUseScheme = strAppPathURL.Trim
                                                End If
                                            ElseIf InStr(strArgument(i).ToLower, "login_broker_via_sso=", CompareMethod.Text) > 0 Then
                                                strLoginBkrBySSO = Trim(strArgument(i).ToLower.Replace("login_broker_via_sso=", "")).ToUpper
                                                AddErrorToLog("login_broker_via_sso = " & strLoginBkrBySSO)
                                                strLoginFromBrokerViaSSO = strLoginBkrBySSO
                                            ElseIf InStr(strArgument(i).ToLower, "write_debug_log=", CompareMethod.Text) > 0 Then
                                                strWriteDebugLog = Trim(strArgument(i).ToLower.Replace("write_debug_log=", "")).ToUpper
                                                AddErrorToLog("write_debug_log = " & strWriteDebugLog)

                                                If strWriteDebugLog = "Y" Then
                                                    bWriteDebugLog = True
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' With no server name argument, the fixed default host is used. The
                        ' following test is then always true, so every non-empty command line
                        ' produces a config URL.
                        If strServerName Is Nothing Then strServerName = ""
                        strServerName = strServerName.Trim
                        If strServerName = "" Then
                            strServerName = "www.stockdata.example"
                        End If
                        If strServerName <> "" Then
                            MainConfig.MainWeb = strUseScheme & "://" & strServerName & "/"
                            strGetConfigPath = CheckMergeDomainBackslash(MainConfig.MainWeb & "SmartPortal/Config.asp?supportmod=true&version=" & Application.ProductVersion)
                        End If
                        ' The whole URL is lowercased, then launch hosts are mapped to their site
                        ' hosts. The demolaunch test must come first because the launch host name
                        ' is a substring of the demolaunch one. In the reverse order,
                        ' "demolaunch." would become "demowww.". MainWeb is not rewritten, so it
                        ' keeps the launch host.
                        strGetConfigPath = strGetConfigPath.Trim.ToLower
                        If InStr(strGetConfigPath, "demolaunch.stockdata.example", CompareMethod.Text) > 0 Then
                            strGetConfigPath = Replace(strGetConfigPath, "demolaunch.stockdata.example", "demo.stockdata.example")
                        ElseIf InStr(strGetConfigPath, "launch.stockdata.example", CompareMethod.Text) > 0 Then
                            strGetConfigPath = Replace(strGetConfigPath, "launch.stockdata.example", "www.stockdata.example")
                        End If

                        ' Reaching this line marks the run as an installer-based EXE install. Both
                        ' success and an exception jump past the Config.ini handling, so
                        ' Config.ini is read only when the command line is empty.
                        bIsWixInstallation = True
                        AddErrorToLog("EXE Version (Is Wix Installation) : " & bIsWixInstallation)
                        GoTo endreadconfig
                    Catch ex As Exception
                        GoTo endreadconfig
                    End Try
                End If

                Dim boolUseConfigIni As Boolean = False

                ' Config.ini is looked for in the executable's folder. Without it, the Else branch
                ' uses the fixed default host with scheme http.
                boolUseConfigIni = My.Computer.FileSystem.FileExists(Application.StartupPath & "\Config.ini")

                Dim strValue As String
                Dim dicEnvironment As Dictionary(Of String, String) = Nothing

                If boolUseConfigIni Then
                    dicEnvironment = New Dictionary(Of String, String)
                    Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(Application.StartupPath & "\Config.ini")
                        strValue = MyReader.ReadLine
                        Dim strSplit() As String = Nothing
                        Do While Not MyReader.EndOfData
                            strValue = MyReader.ReadLine
                            strSplit = Nothing
                            If InStr(strValue, "=", CompareMethod.Text) > 0 Then
                                ' Dictionary.Add throws on a repeated key. That exception, like a
                                ' missing "ConfigUrl" key below, lands in the outer Catch with the
                                ' result still empty, which leads to the update-location fallback.
                                strSplit = strValue.Split(New Char() {"="c}, 2)
                                dicEnvironment.Add(strSplit(0), strSplit(1))
                            End If
                        Loop

                    End Using

                    ' ConfigUrl is treated as the site root. "/SmartPortal/Config.asp" and the
                    ' version are appended, and the result is passed through
                    ' CheckMergeDomainBackslash.
                    strGetConfigPath = CheckMergeDomainBackslash(dicEnvironment("ConfigUrl") & "/SmartPortal/Config.asp?supportmod=true&version=" & Application.ProductVersion)

                    ' Proxy settings are taken from Config.ini only when no ProxyDetail.XML exists
                    ' in the CacheProxy folder yet.
                    Dim boolProxyDetail As Boolean = My.Computer.FileSystem.FileExists(MainConfig.LocalCacheUserListProxyAuthen & "\ProxyDetail.XML")

                    If boolProxyDetail = False Then

                        ' The numeric fields go through CDbl, so "UseProxy" and "ProxyType" must
                        ' be numbers, and "1" enables the proxy. ProxyType 0 to 3 map to HTTP,
                        ' HTTPS, SOCKS4 and SOCKS5. Any other number leaves ProxyType unassigned
                        ' here.
                        If CDbl(dicEnvironment("UseProxy")) = 1 Then


                            ' A connection object that already exists is kept and not refilled
                            ' from the file, but the authentication keys below are still applied
                            ' to it.
                            If StartUpProxyConnection Is Nothing Then
                                StartUpProxyConnection = New clsConnectionSetting
                                StartUpProxyConnection.Firewall = "Y"
                                If CDbl(dicEnvironment("ProxyType")) = 0 Then
                                    StartUpProxyConnection.ProxyType = "HTTP"
                                ElseIf CDbl(dicEnvironment("ProxyType")) = 1 Then
                                    StartUpProxyConnection.ProxyType = "HTTPS"
                                ElseIf CDbl(dicEnvironment("ProxyType")) = 2 Then
                                    StartUpProxyConnection.ProxyType = "SOCKS4"
                                ElseIf CDbl(dicEnvironment("ProxyType")) = 3 Then
                                    StartUpProxyConnection.ProxyType = "SOCKS5"
                                End If
                                StartUpProxyConnection.ProxyAddress = dicEnvironment("ProxyAddress")
                                StartUpProxyConnection.ProxyPort = dicEnvironment("ProxyPort")
                            End If

                            ' Any non-empty UseProxyAuthen value turns authentication on. The
                            ' password is read only when ProxyUsername exists, and in that case a
                            ' "ProxyPassword" key is required as well.
                            If (dicEnvironment.ContainsKey("UseProxyAuthen")) AndAlso (dicEnvironment("UseProxyAuthen") <> "") Then
                                StartUpProxyConnection.Authentication = "Y"
                                If (dicEnvironment.ContainsKey("ProxyUsername")) Then
                                    StartUpProxyConnection.ProxyUsername = dicEnvironment("ProxyUsername")
                                    StartUpProxyConnection.ProxyPassword = dicEnvironment("ProxyPassword")
                                End If
                            End If

                        End If

                        ' Config.ini is rewritten from the dictionary without the UseProxyAuthen,
                        ' ProxyUsername and ProxyPassword entries, so those three keys are not
                        ' written back to the file.
                        If (dicEnvironment IsNot Nothing) Then
                            Dim strDicEnvironmentText As String = ""
                            For Each keys As String In dicEnvironment.Keys

                                If keys = "UseProxyAuthen" OrElse keys = "ProxyUsername" OrElse keys = "ProxyPassword" Then

                                Else
                                    strDicEnvironmentText &= keys & "=" & dicEnvironment(keys) & vbCrLf
                                End If
                            Next
                            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\config.ini", strDicEnvironmentText, False)
                        End If

                        ' The connection is cloned into MainProxyConnection and saved with
                        ' Filename set to the ProxyDetail.XML path checked above. strGetConfigPath
                        ' is already set before this point, so an exception here still returns the
                        ' Config.ini URL.
                        MainProxyConnection = StartUpProxyConnection.Clone
                        MainProxyConnection.Filename = MainConfig.LocalCacheUserListProxyAuthen & "\ProxyDetail.XML"
                        MainProxyConnection.Save()
                    End If

                Else
                    strGetConfigPath = CheckMergeDomainBackslash("http://www.stockdata.example/SmartPortal/Config.asp?supportmod=true&version=" & Application.ProductVersion)
                End If
            End If
endreadconfig:
        Catch ex As Exception
        End Try

        Try

            ' The fallback runs only when the first part produced no URL, for example after an
            ' empty activation query or a Config.ini read that failed before the URL was built.
            If strGetConfigPath = "" Then

                Dim strLinkDownloadUpdate As String = ""

                If (ApplicationDeployment.CurrentDeployment IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.UpdateLocation IsNot Nothing) AndAlso (ApplicationDeployment.CurrentDeployment.UpdateLocation.AbsoluteUri IsNot Nothing) Then
                    strLinkDownloadUpdate = ApplicationDeployment.CurrentDeployment.UpdateLocation.AbsoluteUri
                End If

                If strLinkDownloadUpdate Is Nothing Then strLinkDownloadUpdate = ""
                strLinkDownloadUpdate = strLinkDownloadUpdate.Trim.ToLower

                If InStr(strLinkDownloadUpdate, "https://", CompareMethod.Text) > 0 Then
                    strSegments = strLinkDownloadUpdate.Replace("https://", "").Split("/")
                Else
                    strSegments = strLinkDownloadUpdate.Replace("http://", "").Split("/")
                End If

                ' For the four fixed launch and setup hosts, the config URL is built on another
                ' host: demolaunch is sent to the demo host and the other three to the www host.
                ' MainWeb keeps the original host. strUseScheme here is whatever the first part
                ' left, which is "http" unless an option changed it.
                If strSegments(0).Trim.ToLower = "live.stockdata.example".Trim.ToLower OrElse
                    strSegments(0).Trim.ToLower = "setup.stockdata.example".Trim.ToLower OrElse
                    strSegments(0).Trim.ToLower = "demolaunch.stockdata.example".Trim.ToLower OrElse
                    strSegments(0).Trim.ToLower = "launch.stockdata.example".Trim.ToLower Then
                    If strSegments(0).Trim.ToLower = "demolaunch.stockdata.example".Trim.ToLower Then
                        strGetConfigPath = strUseScheme & "://" & "demo.stockdata.example/" & strSegments(1) & "/Config.asp?supportmod=true&version=" & Application.ProductVersion
                    Else
                        strGetConfigPath = strUseScheme & "://" & "www.stockdata.example/" & strSegments(1) & "/Config.asp?supportmod=true&version=" & Application.ProductVersion
                    End If
                    MainConfig.MainWeb = strUseScheme & "://" & strSegments(0) & "/"
                    ' Jumping to condiv only skips the Else, so it has the same effect as falling
                    ' through.
                    GoTo condiv
                Else
                    ' Any other host is used unchanged for both the config URL and MainWeb.
                    strGetConfigPath = strUseScheme & "://" & strSegments(0) & "/" & strSegments(1) & "/Config.asp?supportmod=true&version=" & Application.ProductVersion

                    MainConfig.MainWeb = strUseScheme & "://" & strSegments(0) & "/"
                End If
            End If
condiv:
        Catch ex As Exception
        End Try


        ' The result can be empty when every route failed. MainWeb may still hold a value set by
        ' an earlier step even then.
        Return strGetConfigPath

    End Function


End Class
