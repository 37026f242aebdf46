' Members of the main window for the configuration page and the real-time connection that its
' parts call and that no part declared.

Partial Public Class mdiPortal

#Region "Configuration page"

    Private Sub LoadConfigDocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        RemoveHandler WebBrowserMainConfig.DocumentCompleted, AddressOf LoadConfigDocumentCompleted
        ApplyConfigPage(WebBrowserMainConfig.DocumentText)
    End Sub

    Private Sub oWebBrowserMainConfigNew_NavigationCompleted(ByVal sender As Object, ByVal e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs, ByVal content As String)
        ' Only the navigation to the configuration page, once (the start joins this handler twice).
        If Not bIsNavigateWebBrowserMainConfigNew Then Exit Sub
        bIsNavigateWebBrowserMainConfigNew = False
        RemoveHandler oWebBrowserMainConfigNew.NavigationCompleted, AddressOf oWebBrowserMainConfigNew_NavigationCompleted
        ApplyConfigPage(content)
    End Sub

    ''' <summary>
    ''' The configuration page holds "Name=value" pairs (separated by ";" or new lines), each the
    ''' MainConfig field of that name (WebService, KeyAuth, Customer_ID, DateTimeServer,
    ''' StartUpTemplate, TimeoutWS, KeepAlive, SoapVersion, ProtocalVersion, BroadcastIP,
    ''' BroadcastPort ...). Then the start goes on: folders, user settings, the real-time
    ''' settings and the authorization.
    ''' </summary>
    Private Sub ApplyConfigPage(ByVal strContent As String)
        Try
            If strContent Is Nothing OrElse Not strContent.Contains("=") Then
                ShowConfigHasProblem("no configuration")
                Exit Sub
            End If
            Dim oConfig As ValueType = MainConfig ' not Object: VB would copy the boxed structure on each call
            For Each strPair As String In strContent.Split(New Char() {";"c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim intPos As Integer = strPair.IndexOf("="c)
                If intPos <= 0 Then Continue For
                Dim oField As Reflection.FieldInfo = GetType(MyConfig).GetField(strPair.Substring(0, intPos).Trim)
                If oField Is Nothing Then Continue For
                Dim strValue As String = strPair.Substring(intPos + 1).Trim
                Dim oValue As Object
                If oField.FieldType Is GetType(Version) Then
                    oValue = New Version(strValue)
                ElseIf oField.FieldType.IsEnum Then
                    oValue = [Enum].Parse(oField.FieldType, strValue, True)
                Else
                    oValue = Convert.ChangeType(strValue, oField.FieldType)
                End If
                oField.SetValue(oConfig, oValue)
            Next
            MainConfig = CType(oConfig, MyConfig)
            If MainConfig.UserID = "" Then
                ' Started without a user: the launcher's sign-in is needed first.
                If frmPleaseLogin Is Nothing OrElse frmPleaseLogin.IsDisposed Then frmPleaseLogin = New frmLogineFinSmartPortalF
                frmPleaseLogin.Show()
                Exit Sub
            End If
            CreateApplicationFolder()
            LoadUserSetting()
            InitialSetIpport()
            GetAuthorization()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Real-time connection"

    ''' <summary>Connects the real-time socket to the broadcast server of the configuration.</summary>
    Private Sub SetValueToIpport()
        Try
            If IpportsMain Is Nothing Then IpportsMain = New clsIpport
            If Not IpportsMain.Ipports.Connected AndAlso MainConfig.BroadcastIP <> "" AndAlso IsNumeric(MainConfig.BroadcastPort) Then
                IpportsMain.Ipports.Connect(MainConfig.BroadcastIP, CInt(MainConfig.BroadcastPort))
            End If
            TimerIpport.Start()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The socket's text: each line "TYPE,f1;f2;..." goes to the windows, keyed by its first field;
    ''' the index lines (SET and mai: IU, MIU; TFEX: 38) also to their index bar.
    ''' </summary>
    Private Sub DataIn(ByRef etext As String)
        If etext Is Nothing Then Exit Sub
        For Each strLine As String In etext.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim intComma As Integer = strLine.IndexOf(","c)
            If intComma < 0 Then Continue For
            DataInLoopDict(strLine.Substring(intComma + 1).Split(";"c)(0), strLine)
            Select Case strLine.Substring(0, intComma)
                Case "IU", "MIU" : DataInIndexBoardSET(strLine)
                Case "38" : DataInIndexBoardTFEX(strLine)
            End Select
        Next
    End Sub

    ''' <summary>Counts the bytes received for the connection status window.</summary>
    Private Sub UpdateReceiveData(ByVal TextB As Byte())
        If TextB IsNot Nothing Then value_receive_temp += TextB.Length
    End Sub

    ''' <summary>The status button shows the connection: its colour, ONLINE or OFFLINE.</summary>
    Private Sub UpdateRealtimeColor(ByVal oColor As Color)
        SetControlText(ButtonShowStatus, If(oColor = Color.Red, "OFFLINE", "ONLINE"))
        If ButtonShowStatus.Owner IsNot Nothing AndAlso ButtonShowStatus.Owner.InvokeRequired Then
            ButtonShowStatus.Owner.BeginInvoke(New Action(Sub() ButtonShowStatus.ForeColor = oColor))
        Else
            ButtonShowStatus.ForeColor = oColor
        End If
    End Sub

#End Region

End Class
