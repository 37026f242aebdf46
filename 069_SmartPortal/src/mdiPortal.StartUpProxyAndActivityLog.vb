' Works out how the main window reaches its web service at start-up, then loads the configuration
' page. StartUpApplication, run by the start timer once the window is shown, builds the service
' address and calls DetectSecurityProtocol, which tries each TLS setting, records the accepted
' ones on wsAuthen and writes a report file through a BackgroundWorker. It then runs
' CheckingConfigProxy, which falls back to a saved proxy profile only when a direct probe of the
' service fails. The proxy dialog's save and remove events keep the profile XML and password text
' files under CacheProxy in step with its list.
Imports System.ComponentModel
Imports System.IO
Imports TorneRel.Libraries.WebService

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses of the profile save and remove handlers below
    ''' bind to whichever dialog instance this field holds.
    ''' </summary>
    Private WithEvents frmSetDetailProxy As frmDialogSetProxy
    ''' <summary>
    ''' Created on demand by StartUpApplication and given a DocumentCompleted handler even when the
    ''' WebView2 control does the navigating; it navigates only when bIsUseNewWebBrowser is False.
    ''' </summary>
    Public WithEvents WebBrowserMainConfig As System.Windows.Forms.WebBrowser
    ''' <summary>
    ''' Built only when bIsUseNewWebBrowser is set; its SendErrorMsg event goes to
    ''' ShowConfigHasProblem in the main window's start code.
    ''' </summary>
    Public WithEvents oWebBrowserMainConfigNew As draveVo.Utillities.WebBrowser.ucWebBrowserWebView2
    ''' <summary>
    ''' Replaced by a new service object on each StartUpApplication call; it carries the security
    ''' protocols and proxy worked out during start-up.
    ''' </summary>
    Public WithEvents wsAuthen As wsRef.Service

    ''' <summary>
    ''' Call order matters here. wsAuthen must exist before DetectSecurityProtocol writes its
    ''' protocol fields, and KeyAuth must be set while CheckingConfigProxy sends its synchronous
    ''' probe. Any exception stops the remaining steps and is only logged.
    ''' </summary>
    Public Sub StartUpApplication()
        Try

            strUrlConfig = GetPathApplicationUri()
            strUrlConfig = ConvertUrlToHttps(strUrlConfig)
            ' Splitting on "/" gives the scheme with its colon at index 0, empty text at index 1
            ' and the host at index 2, so the service address is that scheme and host plus
            ' /SmartWS/Service.asmx, lower-cased. Any path or query in the configuration address
            ' is dropped.
            strUrlWS = Trim(strUrlConfig.Split("/"c)(0)).ToLower & "//" & Trim(strUrlConfig).ToLower.Split("/"c)(2) & "/SmartWS/Service.asmx"
            strUrlWS = ConvertUrlToHttps(strUrlWS)
            wsAuthen = New wsRef.Service
            ' Runs before the Url is set and before the probe so that ServicePointManager already
            ' holds the chosen protocol when CheckingConfigProxy makes its first request.
            DetectSecurityProtocol()
            wsAuthen.Url = strUrlWS
            ' KeyAuth holds this value only for the duration of the probe and is emptied straight
            ' afterwards, so no later request inherits it.
            MainConfig.KeyAuth = "YOUR_KEY_AUTH"
            Call CheckingConfigProxy()
            MainConfig.KeyAuth = ""

            If (WebBrowserMainConfig Is Nothing) Then
                WebBrowserMainConfig = New System.Windows.Forms.WebBrowser
            End If

            If (bIsUseNewWebBrowser AndAlso oWebBrowserMainConfigNew Is Nothing) Then
                oWebBrowserMainConfigNew = New draveVo.Utillities.WebBrowser.ucWebBrowserWebView2
                oWebBrowserMainConfigNew.ShowToolStrip = False
                oWebBrowserMainConfigNew.Dock = DockStyle.Fill
                pnlWebBrowserMainConfig.Controls.Add(oWebBrowserMainConfigNew)
                oWebBrowserMainConfigNew.Parent = pnlWebBrowserMainConfig
                AddHandler oWebBrowserMainConfigNew.NavigationCompleted, AddressOf oWebBrowserMainConfigNew_NavigationCompleted
            End If

            AddHandler WebBrowserMainConfig.DocumentCompleted, AddressOf LoadConfigDocumentCompleted
            WebBrowserMainConfig.ScriptErrorsSuppressed = True

            Dim strUrlConfigAdd As String
            ' The fresh GUID gives every start a distinct refreshToken value. It is joined with
            ' "&", so strUrlConfig is expected to carry a query already.
            strUrlConfigAdd = strUrlConfig & "&refreshToken=" & Guid.NewGuid.ToString

            If (bIsUseNewWebBrowser = False) Then
                WebBrowserMainConfig.Navigate(strUrlConfigAdd)
                AddErrorToLog("WebBrowserMainConfig : Navigate : " & strUrlConfigAdd)
            End If

            If (bIsUseNewWebBrowser) Then
                ' The WebView2 path keeps the address in strTempMainConfigUrl, where its
                ' navigation-completed handling can read it again.
                strTempMainConfigUrl = strUrlConfigAdd
                RemoveHandler oWebBrowserMainConfigNew.NavigationCompleted, AddressOf oWebBrowserMainConfigNew_NavigationCompleted
                AddHandler oWebBrowserMainConfigNew.NavigationCompleted, AddressOf oWebBrowserMainConfigNew_NavigationCompleted
                Call NavigateWebBrowserMainConfigNew(strUrlConfigAdd, True)
            End If

            ' Runs on both browser paths; navigation is asynchronous, so the template bar's
            ' context menu is built before the configuration page has finished loading.
            CreateContextMenuTemplateBar()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    '-----------------------------------------------------------------------------------------
    Private Sub DetectSecurityProtocol()
        Try
            ' Keys and values are the same protocol. The sorted dictionary only supplies an
            ' ascending order for the trial loop below.
            Dim oSecurityProtocolSorteds As New SortedDictionary(Of Net.SecurityProtocolType, Net.SecurityProtocolType)
            Dim intSecurityProtocolCode As Integer
            Dim strSecurityProtocolSuccessIDs, strSecurityProtocolErrorIDs, strSecurityProtocolIDsType As String
            Dim oSecurityProtocolIDs, oSuccessSecurityProtocols, oSecurityProtocolType As System.Text.StringBuilder
            Dim strRetLogging, strFullName, strFilePath, strNameFile As String
            Dim strErrorMessage As String = ""
            oSuccessSecurityProtocols = New System.Text.StringBuilder
            strSecurityProtocolErrorIDs = ""
            intSecurityProtocolCode = 0
            oSecurityProtocolIDs = New System.Text.StringBuilder
            strSecurityProtocolSuccessIDs = ""
            oSecurityProtocolType = New System.Text.StringBuilder
            strSecurityProtocolIDsType = ""

            strRetLogging = ""
            Dim strBreakLine As String = "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -"

            '--- Check Security Protocols Config
            oSecurityProtocolSorteds.Add(Net.SecurityProtocolType.Tls12, Net.SecurityProtocolType.Tls12) '3072
            oSecurityProtocolSorteds.Add(Net.SecurityProtocolType.Tls11, Net.SecurityProtocolType.Tls11) '768
            ' The two flags are combined, giving one key of 48 Or 192 = 240, which
            ' GetSecurityProtocolName reports as "Default".
            oSecurityProtocolSorteds.Add(Net.SecurityProtocolType.Ssl3 Or Net.SecurityProtocolType.Tls, Net.SecurityProtocolType.Ssl3 Or Net.SecurityProtocolType.Tls) '240
            oSecurityProtocolSorteds.Add(Net.SecurityProtocolType.Tls, Net.SecurityProtocolType.Tls) '192
            oSecurityProtocolSorteds.Add(Net.SecurityProtocolType.Ssl3, Net.SecurityProtocolType.Ssl3) '48
            oSecurityProtocolSorteds.Add(CType(12, Net.SecurityProtocolType), CType(12, Net.SecurityProtocolType)) '12
            oSecurityProtocolSorteds.Add(Net.SecurityProtocolType.SystemDefault, Net.SecurityProtocolType.SystemDefault) '0

            ' Keys come out ascending: 0, 12, 48, 192, 240, 768, 3072. Each accepted assignment
            ' overwrites the process-wide setting, so the last success stays in force; if 3072 is
            ' accepted, that is the value the process keeps. A rejected value is added to the
            ' error list, and only the most recent exception message is kept.
            For Each oSecurityProtocol As Net.SecurityProtocolType In oSecurityProtocolSorteds.Keys
                intSecurityProtocolCode = oSecurityProtocol

                ' Every protocol tried is listed here, accepted or not; this list feeds the "ALL"
                ' line of the report.
                oSecurityProtocolIDs.Append(GetSecurityProtocolName(intSecurityProtocolCode) & "(" & intSecurityProtocolCode & "), ")

                Try
                    Net.ServicePointManager.SecurityProtocol = oSecurityProtocol

                    oSuccessSecurityProtocols.Append(GetSecurityProtocolName(intSecurityProtocolCode) & "(" & intSecurityProtocolCode & "), ")
                    oSecurityProtocolType.Append(intSecurityProtocolCode & "|")
                Catch ex As Exception
                    strSecurityProtocolErrorIDs &= GetSecurityProtocolName(intSecurityProtocolCode) & "(" & intSecurityProtocolCode & "), "
                    strErrorMessage = ex.Message.ToString.Trim
                End Try
            Next

            strSecurityProtocolIDsType = oSecurityProtocolType.ToString.Trim
            If (strSecurityProtocolIDsType <> "") Then
                strSecurityProtocolIDsType = Trim(strSecurityProtocolIDsType.Substring(0, strSecurityProtocolIDsType.Length - 1))
            End If

            ' With at least one accepted code, wsAuthen is told to use this list instead of
            ' testing protocols itself. If none is accepted, both of its fields are left
            ' unchanged.
            If (strSecurityProtocolIDsType <> "") Then
                wsAuthen.IsTestSecurityProtocal = False
                wsAuthen.SecurityProtocol = strSecurityProtocolIDsType
            End If

            '----------------------------------------
            strSecurityProtocolSuccessIDs = oSecurityProtocolIDs.ToString.Trim
            If (strSecurityProtocolSuccessIDs <> "") Then
                ' Drops the trailing comma; the trailing space was already removed by Trim.
                ' "Auto(0), Ssl3(48), " therefore becomes "Auto(0), Ssl3(48)".
                strSecurityProtocolSuccessIDs = Trim(strSecurityProtocolSuccessIDs.Substring(0, strSecurityProtocolSuccessIDs.Length - 1))
            End If

            AddErrorToLog(strBreakLine)
            strRetLogging &= Now.ToString("yyyy-MM-dd HH:mm:ss", oGlobalCulture) & " - " & strBreakLine & vbNewLine
            strFullName = "ALL SECURITY PROTOCOL (Client) : " & strSecurityProtocolSuccessIDs
            AddErrorToLog(strFullName)
            strRetLogging &= Now.ToString("yyyy-MM-dd HH:mm:ss", oGlobalCulture) & " - " & strFullName & vbNewLine

            strSecurityProtocolSuccessIDs = oSuccessSecurityProtocols.ToString.Trim
            If (strSecurityProtocolSuccessIDs <> "") Then
                strSecurityProtocolSuccessIDs = Trim(strSecurityProtocolSuccessIDs.Substring(0, strSecurityProtocolSuccessIDs.Length - 1))
            End If
            ' An empty list is written as "-" so the report line never ends in a bare colon.
            If (strSecurityProtocolSuccessIDs = "") Then
                strSecurityProtocolSuccessIDs = "-"
            End If
            strFullName = "SUCCESS SECURITY PROTOCOL (Client) : " & strSecurityProtocolSuccessIDs
            AddErrorToLog(strFullName)
            strRetLogging &= Now.ToString("yyyy-MM-dd HH:mm:ss", oGlobalCulture) & " - " & strFullName & vbNewLine

            strSecurityProtocolErrorIDs = strSecurityProtocolErrorIDs.Trim
            If (strSecurityProtocolErrorIDs <> "") Then
                strSecurityProtocolErrorIDs = Trim(strSecurityProtocolErrorIDs.Substring(0, strSecurityProtocolErrorIDs.Length - 1))
            End If
            If (strSecurityProtocolErrorIDs = "") Then
                strSecurityProtocolErrorIDs = "-"
            Else
                ' Only the last exception message is appended, so when several protocols fail the
                ' text explains just the final one.
                If (strErrorMessage <> "") Then
                    strSecurityProtocolErrorIDs &= " - " & strErrorMessage
                End If
            End If
            strFullName = "ERROR SECURITY PROTOCOL (Client) : " & strSecurityProtocolErrorIDs
            AddErrorToLog(strFullName)
            strRetLogging &= Now.ToString("yyyy-MM-dd HH:mm:ss", oGlobalCulture) & " - " & strFullName & vbNewLine

            ' The report goes to Connection.ini in LocalSecurityProtocolPath. Each line is
            ' timestamped with oGlobalCulture and mirrors a line already sent to AddErrorToLog.
            strFilePath = MainConfig.LocalSecurityProtocolPath
            strNameFile = "Connection.ini"
            strFilePath = Path.Combine(strFilePath, strNameFile)
            strFullName = "REPORT SECURITY PROTOCOL : " & strFilePath
            AddErrorToLog(strFullName)
            strRetLogging &= Now.ToString("yyyy-MM-dd HH:mm:ss", oGlobalCulture) & " - " & strFullName & vbNewLine
            AddErrorToLog(strBreakLine)
            strRetLogging &= Now.ToString("yyyy-MM-dd HH:mm:ss", oGlobalCulture) & " - " & strBreakLine & vbNewLine

            '-- write logging
            Call WriteLogActivity(strRetLogging.Trim, strFilePath, strNameFile)

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------
    Public Sub WriteLogActivity(ByVal strRet As String, ByVal strPath As String, ByVal strName As String)
        Dim bgWrite As BackgroundWorker
        Dim oItem As WriteLogFileItem

        Try
            oItem = New WriteLogFileItem
            With oItem
                .path = strPath
                .data = strRet
                .name = strName
            End With

            bgWrite = New BackgroundWorker
            AddHandler bgWrite.DoWork, AddressOf bgWriteLogActivity_DoWork
            AddHandler bgWrite.RunWorkerCompleted, AddressOf bgWriteLogActivity_RunWorkerCompleted
            bgWrite.RunWorkerAsync(oItem)

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub bgWriteLogActivity_DoWork(sender As Object, e As DoWorkEventArgs)
        Dim TmpItem As WriteLogFileItem = Nothing
        Try
            TmpItem = CType(e.Argument, WriteLogFileItem)

            ' DoWork runs on a pool thread, so the write is marshalled to the window's thread with
            ' Invoke. The worker thread waits there until the file work is finished.
            If InvokeRequired Then
                Invoke(New WriteLogActivityHandler(AddressOf WriteLogActivityProcess), New Object() {TmpItem})
            Else
                WriteLogActivityProcess(TmpItem)
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub bgWriteLogActivity_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            ' Disposing the sender releases the worker created in WriteLogActivity. Clearing the
            ' local parameter afterwards does not affect any other reference.
            CType(sender, BackgroundWorker).Dispose()
            sender = Nothing

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Creates the report folder if needed and deletes any earlier file. The append flag on
    ''' WriteAllText then writes to an empty file, so it ends up holding only this start's report.
    ''' </summary>
    Private Sub WriteLogActivityProcess(ByVal oitem As WriteLogFileItem)
        Try
            If Not IO.Directory.Exists(MainConfig.LocalSecurityProtocolPath) Then
                IO.Directory.CreateDirectory(MainConfig.LocalSecurityProtocolPath)
            End If

            ' DeleteFile(file) deletes permanently with error dialogs only, as the three-argument form
            ' does; under Mono that form deletes a directory ("Could not find directory ...").
            If System.IO.File.Exists(oitem.path) Then
                My.Computer.FileSystem.DeleteFile(oitem.path)
            End If
            My.Computer.FileSystem.WriteAllText(oitem.path, oitem.data, True)

            ' A file with the same name under LocalCacheUserListProxyAuthen is removed as well,
            ' leaving the Connection.ini in LocalSecurityProtocolPath as the only one.
            Dim strPathFileStatus As String = System.IO.Path.Combine(MainConfig.LocalCacheUserListProxyAuthen, oitem.name)
            If strPathFileStatus <> "" Then
                If System.IO.File.Exists(strPathFileStatus) Then
                    My.Computer.FileSystem.DeleteFile(strPathFileStatus)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------
    Private Function GetSecurityProtocolName(ByVal intSecurityProtocol As Integer) As String
        Dim strSecurityProtocolName As String
        strSecurityProtocolName = ""
        Try
            Select Case intSecurityProtocol
                Case 0
                    strSecurityProtocolName = "Auto"
                Case 12
                    strSecurityProtocolName = "Ssl2"
                Case 48
                    strSecurityProtocolName = "Ssl3"
                Case 192
                    strSecurityProtocolName = "Tls1"
                Case 240
                    strSecurityProtocolName = "Default"
                Case 768
                    strSecurityProtocolName = "Tls11"
                Case 3072
                    strSecurityProtocolName = "Tls12"
                Case 4032
                    strSecurityProtocolName = "TlsAuto"
                Case 12288
                    strSecurityProtocolName = "Tls13"
                Case Else
                    strSecurityProtocolName = "Unknown"
            End Select
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strSecurityProtocolName
    End Function
    '--------------------------------------------------------------------------------------------------
    Private Sub InitialXMLConfigProxy()
        Dim myPath As String = ""

        Try
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().ToString)
            Dim bIsExists = System.IO.Directory.Exists(MainConfig.LocalRootPath & "\CacheProxy")
            If bIsExists Then
                myPath = MainConfig.LocalRootPath & "\CacheProxy\" & FileProxyXMLName
                Dim exists = System.IO.File.Exists(myPath)
                If exists Then
                    LoadFileConfigProxy()
                    ' A profile with both an authentication value and a password is forced to
                    ' Firewall and Authentication "Y".
                    If MainProxyConnection IsNot Nothing AndAlso MainProxyConnection.Authentication <> "" AndAlso MainProxyConnection.ProxyPassword <> "" Then
                        MainProxyConnection.Firewall = "Y"
                        MainProxyConnection.Authentication = "Y"
                    End If
                    '---------------------------------------------
                    MainConfig.Myproxy = New System.Net.WebProxy(MainProxyConnection.ProxyAddress, CInt(MainProxyConnection.ProxyPort))
                    Dim strUserName As String = ""
                    ' The web service credential takes the plain user name or the optional one, as
                    ' the profile's WebServiceDomain selects. The realtime choice is stored
                    ' separately as RealtimeDomain.
                    If (MainProxyConnection.WebServiceDomain = clsConnectionSetting.DomainAuthenTypes.username) Then
                        strUserName = MainProxyConnection.ProxyUsername
                    Else
                        strUserName = MainProxyConnection.ProxyUsernameOptional
                    End If
                    MainConfig.Myproxy.Credentials = New Net.NetworkCredential(strUserName, MainProxyConnection.ProxyPassword)
                    wsAuthen.Proxy = MainConfig.Myproxy
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes the profile into MainProxyConnection and settles where its password lives. The
    ''' password comes from the encrypted .txt beside the XML when that file exists; otherwise, when
    ''' the XML still holds one, it is moved into a new .txt.
    ''' </summary>
    Private Sub LoadFileConfigProxy()
        Try
            AddErrorToLog("LoadFileConfigProxy")
            Dim myPath As String = MainConfig.LocalRootPath & "\CacheProxy\" & FileProxyXMLName
            MainProxyConnection = CType(TorneRel.Libraries.Serialization.SerializeProvider.Load(myPath, GetType(clsConnectionSetting)), clsConnectionSetting)

            If MainProxyConnection.Filename <> "" AndAlso MainProxyConnection.ProxyUsername <> "" Then
                ' Only an upper-case ".XML" matches once the path is upper-cased, so a profile
                ' file "Work.xml" gives "WORK.txt" in the same folder.
                Dim fileName As String = MainProxyConnection.Filename.ToUpper.Replace(".XML", ".txt")
                Dim bIsFileExists = My.Computer.FileSystem.FileExists(fileName)
                If bIsFileExists Then
                    MainProxyConnection.ProxyPassword = MainProxyConnection.Decrypt(fileName)
                ElseIf MainProxyConnection.ProxyPassword <> "" Then
                    ' The password is written to the .txt and blanked before Save so the XML is
                    ' stored without it. It is then restored so the proxy built in
                    ' InitialXMLConfigProxy can still use it.
                    Dim strPassword = MainProxyConnection.ProxyPassword
                    MainProxyConnection.Encrypt(fileName, MainProxyConnection.ProxyPassword)
                    MainProxyConnection.ProxyPassword = ""
                    MainProxyConnection.Save()
                    MainProxyConnection.ProxyPassword = strPassword
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Removing a profile takes it out of the dialog's list and deletes its .txt and .xml
    ''' permanently. The file names are built from the profile's Name.
    ''' </summary>
    Private Sub frmSetDetailProxy_RemoveProfileProxy(NameProfile As clsConnectionSetting) Handles frmSetDetailProxy.RemoveProfileProxy
        Try
            frmSetDetailProxy.ComboBox1.Items.Remove(NameProfile)
            FileIO.FileSystem.DeleteFile(MainConfig.LocalRootPath & "\CacheProxy\" & NameProfile.Name & ".txt", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
            FileIO.FileSystem.DeleteFile(MainConfig.LocalRootPath & "\CacheProxy\" & NameProfile.Name & ".xml", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Builds a profile from the dialog's fields with Firewall and Authentication always "Y". The
    ''' password goes only to NameProfile.txt through Encrypt, and Save runs before ProxyPassword is
    ''' set, so NameProfile.xml is written without it.
    ''' </summary>
    Private Sub frmSetDetailProxy_SaveProfileProxy(NameProfile As String) Handles frmSetDetailProxy.SaveProfileProxy
        Dim newConnectionSetting As New clsConnectionSetting
        Dim isExists As Boolean
        Try
            With newConnectionSetting
                .Firewall = "Y"
                .Authentication = "Y"
                .Name = NameProfile
                .ProxyType = frmSetDetailProxy.ComboBox_ProxyType.Text
                .ProxyAddress = frmSetDetailProxy.tbIP.Text
                .ProxyPort = frmSetDetailProxy.tbPort.Text
                .ProxyUsername = frmSetDetailProxy.tbUsername.Text
                .ProxyUsernameOptional = frmSetDetailProxy.tbDomain.Text
                If (frmSetDetailProxy.rb_ws_1.Checked) Then
                    .WebServiceDomain = clsConnectionSetting.DomainAuthenTypes.username
                Else
                    .WebServiceDomain = clsConnectionSetting.DomainAuthenTypes.username_optional
                End If
                If (frmSetDetailProxy.rb_bc_1.Checked) Then
                    .RealtimeDomain = clsConnectionSetting.DomainAuthenTypes.username
                Else
                    .RealtimeDomain = clsConnectionSetting.DomainAuthenTypes.username_optional
                End If

                .Encrypt(MainConfig.LocalRootPath & "\CacheProxy\" & NameProfile & ".txt", frmSetDetailProxy.tbPassword.Text)
                .Filename = MainConfig.LocalRootPath & "\CacheProxy\" & NameProfile & ".xml"
                .Save()
                .ProxyPassword = frmSetDetailProxy.tbPassword.Text
            End With
            ' Names are compared case-insensitively, so saving "office" replaces an existing
            ' "Office" entry. The loop exits at once because it has just removed an item from the
            ' collection it iterates.
            For Each ProxyConnection As clsConnectionSetting In frmSetDetailProxy.ComboBox1.Items
                If ProxyConnection.Name.ToUpper = newConnectionSetting.Name.ToUpper Then
                    frmSetDetailProxy.ComboBox1.Items.Remove(ProxyConnection)
                    isExists = True
                    Exit For
                End If

            Next
            ' Either way the new profile is added; only a profile with a new name also becomes the
            ' selected item.
            If isExists Then
                frmSetDetailProxy.ComboBox1.Items.Add(newConnectionSetting)
            Else
                frmSetDetailProxy.ComboBox1.Items.Add(newConnectionSetting)
                frmSetDetailProxy.ComboBox1.SelectedItem = newConnectionSetting
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A synchronous command 1000 call serves as a reachability probe. On success the jump to
    ''' complete skips all proxy setup; on any exception the message goes to
    ''' strErrorCheckingConfigProxy and the proxy branch runs instead.
    ''' </summary>
    Private Sub CheckingConfigProxy()
        AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().ToString)
        Try
            AddLogsTaggingGetWS("1000", wsAuthen.Url)
            Dim strData As String
            strData = wsAuthen.ReturnValue(MainConfig.KeyAuth, "1000", "")
        Catch ex As Exception
            strErrorCheckingConfigProxy = ex.Message
            GoTo configProxy
        End Try
        GoTo complete

configProxy:
        Try
            ' Proxy profiles are read from strAppDataLocalRootPath, which becomes LocalRootPath
            ' from here on and is created if it is missing, because InitialXMLConfigProxy builds
            ' its CacheProxy paths from it.
            MainConfig.LocalRootPath = strAppDataLocalRootPath
            If Not System.IO.Directory.Exists(MainConfig.LocalRootPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalRootPath)
            End If

            InitialXMLConfigProxy()
            ' CheckProxyAuthen runs after InitialXMLConfigProxy, so it sees any proxy that has
            ' just been placed on MainConfig and wsAuthen.
            Call CheckProxyAuthen()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
complete:
    End Sub

End Class
