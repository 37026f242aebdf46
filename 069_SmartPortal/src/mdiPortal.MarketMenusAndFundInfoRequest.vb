' Connects the portal form's navigation tree, menu items and timers to panels, embedded browsers
' and web service calls. Clicking a tree node raises its panel and, the first time, loads a page
' into the panel's single browser control: the older extended browser or a WebView2 wrapper,
' chosen by bIsUseNewWebBrowser. For tooltips that carry a path token, loading is deferred. The
' browser is stored by node text, a Service request is mapped to that same node text in
' ListWSTrade, and the completion handler uses both maps to build the final URL. Other handlers
' open client forms, advance a server clock, sync menu states, set up a usage-log timer from
' permission parameters, cache a timestamp setting and start a fund-symbol request.
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports efinTools.Utillities.WebBrowser

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown at the cursor by menunametfex_MouseDown when one of its three TFEX index menu items is
    ''' right-clicked.
    ''' </summary>
    Public WithEvents CMIndexBoardTFEX As System.Windows.Forms.ContextMenuStrip

    ''' <summary>
    ''' Each node's Tag must hold a Panel; any other Tag makes the cast fail, and the outer Catch
    ''' logs it. Loading happens only when the panel holds exactly one control of the browser type
    ''' that matches bIsUseNewWebBrowser and that browser's Url is still empty. Clicking a node that
    ''' is already loaded therefore only brings its panel to the front.
    ''' </summary>
    Private Sub TreeViewNewBars_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeViewNewBars.NodeMouseClick

        Try
            e.Node.SelectedImageIndex = 1    'เพื่อไม่ให้สีฟ้าของ Node
            Dim mdiPanel = CType(e.Node.Tag, System.Windows.Forms.Panel)
            mdiPanel.BringToFront()
            ' This inner Try swallows any error from the extra service request, so the
            ' browser-loading steps below still run.
            Try
                ' The request is sent only with the trade-window permission, only for
                ' Paneli2TradeWindow, and only while that panel has no controls, so clicks after
                ' it is filled send nothing.
                If dictPermission.ContainsKey(FeatureType.i2TradeWindow) AndAlso mdiPanel Is Paneli2TradeWindow Then
                    If mdiPanel.Controls.Count = 0 Then
                        Dim oService As New Service
                        AddHandler oService.ReturnValueCompleted, AddressOf ws_Seti2Trade_ReturnValueCompleted
                        oService.Url = MainConfig.WebService
                        oService.MyKeepAlive = MainConfig.KeepAlive
                        oService.SoapVersion = MainConfig.SoapVersion
                        oService.Timeout = MainConfig.TimeoutWS
                        oService.MyHttpVersion = MainConfig.ProtocalVersion
                        oService.Proxy = MainConfig.Myproxy
                        ' The third argument is the user ID and Customer_UserID joined by "|". The
                        ' result arrives in ws_Seti2Trade_ReturnValueCompleted.
                        oService.ReturnValueAsync(MainConfig.UserID, "0093N", MainConfig.UserID & "|" & MainConfig.Customer_UserID)
                        AddLogsTaggingGetWS("0093N", oService.Url)
                    End If
                End If
            Catch ex As Exception
            End Try
            If mdiPanel.Controls.Count = 1 Then
                ' If the control's type does not match the current browser mode, the rest is
                ' skipped and nothing is loaded.
                If (bIsUseNewWebBrowser = False AndAlso mdiPanel.Controls(0).GetType Is GetType(wcWebBrowserExtended)) OrElse
                            (bIsUseNewWebBrowser AndAlso mdiPanel.Controls(0).GetType Is GetType(ucWebBrowserWebView2)) Then
                    Dim wb As wcWebBrowserExtended = Nothing

                    Dim wbWebView2 As ucWebBrowserWebView2 = Nothing
                    If bIsUseNewWebBrowser = False Then
                        wb = CType(mdiPanel.Controls(0), wcWebBrowserExtended)
                    Else
                        wbWebView2 = CType(mdiPanel.Controls(0), ucWebBrowserWebView2)
                    End If
                    ' An empty Url means the browser has never been navigated; this check is what
                    ' limits loading to the first click.
                    If (bIsUseNewWebBrowser = False AndAlso wb.Url = "") OrElse (bIsUseNewWebBrowser AndAlso wbWebView2.Url = "") Then

                        ' The tooltip holds the target address. Either token sends the node down
                        ' the deferred path, where the URL is built only after service code "1006"
                        ' answers.
                        If InStr(e.Node.ToolTipText, "PATH_EFIN") > 0 OrElse InStr(e.Node.ToolTipText, "%PATH_I2TRADE%") > 0 Then

                            ' Only a PATH_EFIN tooltip is copied into the browser's Tag, because
                            ' the completion handler reads the Tag and replaces that token. A
                            ' nonzero InStr position converts to True.
                            If InStr(e.Node.ToolTipText, "PATH_EFIN") Then
                                If bIsUseNewWebBrowser = False Then
                                    wb.WebBrowser1.Tag = e.Node.ToolTipText
                                Else
                                    wbWebView2.WebView2.Tag = e.Node.ToolTipText
                                End If
                            End If

                            If bIsUseNewWebBrowser = False Then
                                ' The map is created on first use, and every path that navigates
                                ' later looks its browser up here.
                                If webBrowserSystemTrade Is Nothing Then
                                    webBrowserSystemTrade = New Dictionary(Of String, wcWebBrowserExtended)
                                End If
                                ' The handler is attached and the entry added only if the node
                                ' text is not already mapped to this same browser. Dictionary.Add
                                ' throws if the key exists with a different browser; the outer
                                ' Catch logs that and the request below is not sent.
                                If Not (webBrowserSystemTrade.ContainsKey(e.Node.Text) AndAlso webBrowserSystemTrade(e.Node.Text) Is wb) Then
                                    AddHandler wb.WebBrowser1.DocumentCompleted, AddressOf webBrowserSystemTrade_DocumentCompleted

                                    webBrowserSystemTrade.Add(e.Node.Text, wb)
                                End If
                            Else
                                If oWebBrowserSystemTradeNew Is Nothing Then
                                    oWebBrowserSystemTradeNew = New Dictionary(Of String, ucWebBrowserWebView2)
                                End If

                                If Not (oWebBrowserSystemTradeNew.ContainsKey(e.Node.Text) AndAlso oWebBrowserSystemTradeNew(e.Node.Text) Is wbWebView2) Then
                                    AddHandler wbWebView2.ItemChanged, AddressOf oWebBrowserSystemTradeNew_ItemChanged
                                    AddHandler wbWebView2.SendErrorMsg, AddressOf oWebBrowserNew_SendErrorMsg
                                    wbWebView2.IsActionNewWindow = True 'เพื่อป้องกันดัก event new window
                                    oWebBrowserSystemTradeNew.Add(e.Node.Text, wbWebView2)
                                End If
                            End If

                            ' Each deferred load creates its own Service and maps it to the node
                            ' text. The completion handler receives that Service as sender and
                            ' resolves sender, then node text, then browser. Entries are not
                            ' removed here.
                            Dim oService As New Service
                            If ListWSTrade Is Nothing Then ListWSTrade = New Dictionary(Of Service, String)
                            ListWSTrade.Add(oService, e.Node.Text)

                            AddHandler oService.ReturnValueCompleted, AddressOf ws_SetFlagZallaVan_ReturnValueCompleted
                            oService.Url = MainConfig.WebService
                            oService.MyKeepAlive = MainConfig.KeepAlive
                            oService.SoapVersion = MainConfig.SoapVersion
                            oService.Timeout = MainConfig.TimeoutWS
                            oService.MyHttpVersion = MainConfig.ProtocalVersion
                            oService.Proxy = MainConfig.Myproxy
                            ' The completion handler never reads the returned value. Completion
                            ' alone triggers navigation.
                            oService.ReturnValueAsync(MainConfig.UserID, "1006", MainConfig.UserID)
                            AddLogsTaggingGetWS("1006", oService.Url)
                        Else

                            ' Only https tooltips get event handlers here. The map is created
                            ' first so the Add below runs.
                            If e.Node.ToolTipText.Contains("https:") Then
                                If bIsUseNewWebBrowser = False Then
                                    If webBrowserSystemTrade Is Nothing Then
                                        webBrowserSystemTrade = New Dictionary(Of String, wcWebBrowserExtended)
                                    End If
                                    AddHandler wb.WebBrowser1.DocumentCompleted, AddressOf webBrowserSystemTrade_DocumentCompleted
                                Else
                                    If oWebBrowserSystemTradeNew Is Nothing Then
                                        oWebBrowserSystemTradeNew = New Dictionary(Of String, ucWebBrowserWebView2)
                                    End If

                                    AddHandler wbWebView2.ItemChanged, AddressOf oWebBrowserSystemTradeNew_ItemChanged
                                    AddHandler wbWebView2.SendErrorMsg, AddressOf oWebBrowserNew_SendErrorMsg
                                End If
                            End If
                            If InStr(e.Node.ToolTipText.ToUpper, "THEME=") = False Then
                                If InStr(e.Node.ToolTipText.ToUpper, "?") = False Then
                                    e.Node.ToolTipText &= "?THEME=" & MainColor.NameOfTheme
                                Else
                                    e.Node.ToolTipText &= "&THEME=" & MainColor.NameOfTheme
                                End If
                            End If
                            ' For a non-https tooltip the map may still be Nothing, and then the
                            ' browser is not recorded. If another node created the map earlier, it
                            ' is recorded, and a duplicate node text makes Add throw before
                            ' navigation.
                            If bIsUseNewWebBrowser = False Then
                                If Not webBrowserSystemTrade Is Nothing Then
                                    webBrowserSystemTrade.Add(e.Node.Text, wb)
                                End If

                                ' Script error dialogs are suppressed before the page loads.
                                wb.WebBrowser1.ScriptErrorsSuppressed = True
                                wb.Navigate(e.Node.ToolTipText)

                            Else
                                If Not oWebBrowserSystemTradeNew Is Nothing Then
                                    oWebBrowserSystemTradeNew.Add(e.Node.Text, wbWebView2)
                                End If

                                wbWebView2.AreScriptErrorsSuspended = True
                                wbWebView2.Navigate(e.Node.ToolTipText)

                            End If
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            ' The log line holds the declaring type, the method signature, the message and the
            ' line number; every Catch in this file uses this same pattern.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub
    ''' <summary>
    ''' Runs when a Service from the deferred node path completes. sender is that Service,
    ''' ListWSTrade turns it into node text, and the browser map turns the node text into the
    ''' browser. If the current theme is not a standard one, eStandardTheme.Blue is used. The local
    ''' IP is looked up once and then cached in MainConfig.
    ''' </summary>
    Private Sub ws_SetFlagZallaVan_ReturnValueCompleted(ByVal sender As Object,
                                               ByVal e As ReturnValueCompletedEventArgs)
        Try
            Dim themeName As String = ""
            If CheckStandardTheme(MainColor.NameOfTheme) Then themeName = MainColor.NameOfTheme Else themeName = eStandardTheme.Blue
            If Not bIsUseNewWebBrowser Then
                Dim wb As wcWebBrowserExtended = webBrowserSystemTrade(ListWSTrade(sender))
                If MainConfig.LocalIP = "" Then MainConfig.LocalIP = GetIPAddress()
                wb.WebBrowser1.ScriptErrorsSuppressed = True
                wb.Navigate(CStr(wb.WebBrowser1.Tag).Replace("PATH_EFIN", MainConfig.MainWeb.Split("/")(2)) & "?theme=" & themeName & "&session_webid=" & MainConfig.Session_WebID & "&localip=" & MainConfig.LocalIP)
                ' Logs the same URL but with the session id masked as ***.
                AddErrorToLog(CStr(wb.WebBrowser1.Tag).Replace("PATH_EFIN", MainConfig.MainWeb.Split("/")(2)) & "?theme=" & themeName & "&session_webid=***" & "&localip=" & MainConfig.LocalIP)
                wb.WebBrowser1.IsWebBrowserContextMenuEnabled = False
            Else
                Dim wbNavi As String = ""
                Dim webView2 As ucWebBrowserWebView2 = Nothing
                webView2 = oWebBrowserSystemTradeNew(ListWSTrade(sender))
                If MainConfig.LocalIP = "" Then MainConfig.LocalIP = GetIPAddress()
                webView2.AreScriptErrorsSuspended = True
                ' Builds the same URL as the other branch, this time from the WebView2 control's
                ' Tag.
                wbNavi = CStr(webView2.WebView2.Tag).Replace("PATH_EFIN", MainConfig.MainWeb.Split("/")(2)) & "?theme=" & themeName & "&session_webid=" & MainConfig.Session_WebID & "&localip=" & MainConfig.LocalIP
                webView2.Navigate(wbNavi)
                AddErrorToLog(CStr(webView2.WebView2.Tag).Replace("PATH_EFIN", MainConfig.MainWeb.Split("/")(2)) & "?theme=" & themeName & "&session_webid=***" & "&localip=" & MainConfig.LocalIP)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' These four menu handlers differ only in the feature type and the numeric size arguments
    ''' passed to CreateClientForm.
    ''' </summary>
    Private Sub MainToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles MainToolStripMenuItem1.Click

        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostSwingMainboard, 5, 5, 80, 45, False, "", False)

    End Sub

    Private Sub MAIToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles MaiToolStripMenuItem1.Click

        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostSwingMAI, 5, 5, 80, 45, False, "", False)

    End Sub

    Private Sub ForeignToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ForeignToolStripMenuItem1.Click

        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostSwingForeign, 5, 5, 80, 45, False, "", False)

    End Sub

    Private Sub CombinationSeriesToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles CombinationSeriesToolStripMenuItem1.Click

        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.CombinationSeries, 5, 5, 50, 50, False, "", False)
    End Sub

    ''' <summary>
    ''' Advances the stored server time string by 30 seconds each tick; for example, a time part of
    ''' 12:00:00 becomes 12:00:30. The first attempt parses with the current culture. If that fails,
    ''' the string is parsed exactly with the invariant pattern and formatted with oGlobalCulture.
    ''' If both fail, the value is left unchanged.
    ''' </summary>
    Private Sub TmTimer_Tick(sender As System.Object, e As System.EventArgs)
        Dim strPattern As String = "yyyy-MM-dd HH:mm:ss"
        Dim strTime As String = ""
        Dim dtServerDate As DateTime = Nothing
        Dim strServerDate As String = ""

        Try
            Try
                MainConfig.DateTimeServer = DateTime.Parse(MainConfig.DateTimeServer).AddSeconds(30).ToString("yyyy-MM-dd HH:mm:ss")
            Catch ex As Exception
                strTime = MainConfig.DateTimeServer
                If DateTime.TryParseExact(strTime, strPattern, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtServerDate) Then
                    dtServerDate = dtServerDate.AddSeconds(30)
                    If strPattern <> "" Then
                        strServerDate = dtServerDate.ToString(strPattern, oGlobalCulture)
                    Else
                        strServerDate = dtServerDate.ToString
                    End If
                    MainConfig.DateTimeServer = strServerDate
                End If
            End Try
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Once templates are ready, the banner panel follows the menu bar's visibility, but only with
    ''' TopBanner permission and while the banner splitter is visible.
    ''' </summary>
    Private Sub MenuBarPanel_VisibleChanged(sender As Object, e As System.EventArgs) Handles MenuBarPanel.VisibleChanged
        Try
            If FlagReadyLoadTemplate = True Then
                If dictPermission.ContainsKey(FeatureType.TopBanner) AndAlso SplitterBanner.Visible = True Then
                    PanelBannerBrowser.Visible = MenuBarPanel.Visible
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the menu's Enabled state onto each direct child of its dropdown; deeper levels are
    ''' not changed.
    ''' </summary>
    Private Sub BankRateMenu_EnabledChanged(sender As System.Object, e As System.EventArgs) Handles BankRateMenu.EnabledChanged
        Try
            For Each mnuChild As ToolStripItem In BankRateMenu.DropDownItems
                mnuChild.Enabled = BankRateMenu.Enabled
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ScanTopFundamentalToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ScanTopFundamentalToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.ScanTopFundamental, 5, 5, 80, 80, False, "", False)
    End Sub
    Private Sub AdvanceTechnicalToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AdvanceTechnicalToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TechnicalAnalysis, 5, 5, 90, 60, False, "", False)
    End Sub
    ''' <summary>
    ''' A right-click on any of the three SET index items opens CMIndexBoardSET at the cursor's
    ''' screen position. Other mouse buttons are ignored.
    ''' </summary>
    Private Sub menunameset_MouseDown(ByVal sender As System.Object, ByVal e As MouseEventArgs) Handles menuchgset.MouseDown, _
                                                                                                  menulastset.MouseDown, _
                                                                                                  menunameset.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            CMIndexBoardSET.Show(MousePosition)
        End If
    End Sub
    Private Sub menunametfex_MouseDown(ByVal sender As System.Object, ByVal e As MouseEventArgs) Handles menunametfex.MouseDown, _
                                                                                                  menudealtfex.MouseDown, _
                                                                                                  menuvoltfex.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Then
            CMIndexBoardTFEX.Show(MousePosition)
        End If
    End Sub

    ''' <summary>
    ''' Does its work only once: the Finally block sets the guard flag even after an error or when
    ''' permission is missing. Parameter names are matched after Trim and ToUpper. The timer starts
    ''' only when both values are above zero. Its interval is 60000 ms times the minutes, so 5
    ''' minutes gives 300000 ms. The record count is kept in dblRecordNumberLogUsageGraphIndicator.
    ''' </summary>
    Public Sub InitialTimerKeepLogUsageGraphIndicatorToWebService() '//2018-03-02
        Const strTimeIntervalMinuteDefault As String = "0" '//MN
        Const strRecordNumberPerIntervalDefault As String = "0" '//REC NO
        Dim oPermission As clsPermission = Nothing
        Dim strRecordNumberPerInterval As String = strRecordNumberPerIntervalDefault '//REC NO
        Dim strTimeIntervalMinute As String = strTimeIntervalMinuteDefault '//MN
        Try
            If bInitialTimerKeepLogUsageGraphIndicatorToWebService = False Then

                If dictPermission.ContainsKey(FeatureType.KeepLogUsageGraphIndicator) Then
                    oPermission = dictPermission(FeatureType.KeepLogUsageGraphIndicator)
                    If Not oPermission Is Nothing Then
                        Dim oParam As clsParameters
                        Dim strParamName As String
                        For Each oParam In oPermission.ParamList
                            strParamName = oParam.Name.ToString.Trim.ToUpper
                            If strParamName = "RECORD_NUMBER_PER_INTERVAL" Then
                                strRecordNumberPerInterval = oParam.Value
                                If strRecordNumberPerInterval Is Nothing Then strRecordNumberPerInterval = ""
                                strRecordNumberPerInterval = strRecordNumberPerInterval.Trim
                                If strRecordNumberPerInterval <> "" Then
                                    If IsNumeric(strRecordNumberPerInterval) Then
                                        ' Assigning the Double back to the String variable
                                        ' normalises the text, so " 05 " becomes "5".
                                        strRecordNumberPerInterval = CDbl(strRecordNumberPerInterval)
                                    End If
                                End If

                            ElseIf strParamName = "TIME_INTERVAL_MINUTE" Then
                                strTimeIntervalMinute = oParam.Value
                                If strTimeIntervalMinute Is Nothing Then strTimeIntervalMinute = ""
                                strTimeIntervalMinute = strTimeIntervalMinute.Trim
                                If strTimeIntervalMinute <> "" Then
                                    If IsNumeric(strTimeIntervalMinute) Then
                                        strTimeIntervalMinute = CDbl(strTimeIntervalMinute)
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' AndAlso prevents CDbl from being called on an empty string. A non-numeric
                    ' value throws here, the Catch logs it, and the timer stays off.
                    If strTimeIntervalMinute <> "" AndAlso CDbl(strTimeIntervalMinute) > 0 _
                        AndAlso strRecordNumberPerInterval <> "" AndAlso CDbl(strRecordNumberPerInterval) > 0 Then
                        TimerSendIndiToMonGODB.Interval = 60000 * CDbl(strTimeIntervalMinute)
                        TimerSendIndiToMonGODB.Enabled = True
                        TimerSendIndiToMonGODB.Start()

                        dblRecordNumberLogUsageGraphIndicator = CDbl(strRecordNumberPerInterval)
                    End If

                    ' With the default "0" values this logs "0 record(s) / 0 minute(s)". An empty
                    ' value makes CDbl throw, so the Catch entry is logged instead.
                    AddErrorToLog("Keep log usage graph indicator config : Y [ " & CDbl(strRecordNumberPerInterval).ToString("#,##0") & " record(s) / " & CDbl(strTimeIntervalMinute).ToString("#,##0") & " minute(s) ]")
                Else
                    ' Without the permission the timer is only disabled; it is checked for Nothing
                    ' first.
                    If Not TimerSendIndiToMonGODB Is Nothing Then TimerSendIndiToMonGODB.Enabled = False
                    AddErrorToLog("Keep log usage graph indicator config : N")
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bInitialTimerKeepLogUsageGraphIndicatorToWebService = True
        End Try

    End Sub

    ''' <summary>
    ''' Returns a time-of-day text and caches it in strTimestampCheckTradeNextDate. The first call
    ''' reads and decodes a permission parameter, and "18:15" is used when that is empty. Because
    ''' the cached value is then never empty, later calls skip the permission read. If an exception
    ''' occurs, the result is "".
    ''' </summary>
    Private Function GetCheckTimestampDRx() As String
        Dim strTimestampCheck As String = ""
        Dim strTemp As String = ""
        Try
            If strTimestampCheckTradeNextDate = "" Then
                strTemp = Decode(GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_TIMESTAMP_CHECK_TRADE_NEXT_DATE"))
            Else
                strTemp = strTimestampCheckTradeNextDate
            End If
            If strTemp = "" Then strTemp = "18:15"
            If strTemp <> "" AndAlso strTimestampCheckTradeNextDate = "" Then strTimestampCheckTradeNextDate = strTemp
            strTimestampCheck = strTemp
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strTimestampCheck
    End Function

    Private WithEvents wsGetFundInforData As RefAPI '//2020-02-14
    ''' <summary>
    ''' The client is created and configured once, then reused. Each call increments
    ''' intGetWsMaxFundInforNumber and sends an asynchronous GET with empty arguments to the
    ''' FundSymbols URL. The response is handled in wsGetFundInforData_GetDataValueAsyncCompleted.
    ''' </summary>
    Private Sub GetWebServiceFundInforData()
        Try
            If wsGetFundInforData Is Nothing Then
                wsGetFundInforData = New RefAPI
                AddHandler wsGetFundInforData.GetDataValueAsyncCompleted, AddressOf wsGetFundInforData_GetDataValueAsyncCompleted
                With wsGetFundInforData
                    .Proxy = MainConfig.Myproxy
                    .KeepAlive = MainConfig.KeepAlive
                    .Url = CheckMergeDomainBackslash(MainConfig.WebServiceFundUrl & "/FundSymbols")
                    .Timeout = MainConfig.TimeoutWS
                    .UserAgent = strTempKeyUserAgent
                End With

            End If
            Dim strProgramVersion = Application.ProductVersion
            intGetWsMaxFundInforNumber += 1
            wsGetFundInforData.GetDataValueAsync("", "", RestSharp.Method.GET)
            AddLogsTaggingGetWS("", wsGetFundInforData.Url)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
