' Shows a web page inside a portal module window, using either a legacy WebBrowser-based control
' or a WebView2-based control. The choice follows mdlMain.bIsUseNewWebBrowser: NewControl creates
' one of the two, and later code branches on the same flag. LoadTemplate runs when an authorized
' Controller is assigned. It picks the starting URL from Controller.InitialValue, the TEXT_URL
' parameter, the feature permission or the main web address, and for trade windows it can rebuild
' the URL against mdlMain.HostSystemTrade using values from mdlMain.QuerySystemTrade. Browser
' events write the current URL and title back to the Controller, and a URL containing "forbidden"
' can trigger the same rebuild, which doNewGenerateTrade allows at most once per window.
Imports System.Globalization
Imports System.Reflection
Imports Newtonsoft.Json

Public Class WebBrowser
    Inherits frmMainModule

#Region "Members"

    ''' <summary>
    ''' WebView2-based browser, created by NewControl only when bIsUseNewWebBrowser is True;
    ''' otherwise it stays Nothing. It is declared WithEvents so the Handles clauses below attach to
    ''' it.
    ''' </summary>
    Friend WithEvents wcWebBrowserNew As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 = Nothing
    ''' <summary>
    ''' Legacy browser control, created by NewControl only when bIsUseNewWebBrowser is False. Its
    ''' toolbar, status strip, combo box and inner WebBrowser1 are reached directly by LoadTemplate
    ''' and the event handlers.
    ''' </summary>
    Friend WithEvents wcWebBrowserOld As TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended = Nothing
    ''' <summary>
    ''' When False, LoadTemplate hides the legacy toolbar and status strip, and clears
    ''' Controller.InitialValue after taking a trade URL from it, so a later load does not reuse
    ''' that URL.
    ''' </summary>
    Public RealAuthurize As Boolean
    Public TagObj As Object = Nothing
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, which is why its handler
    ''' marshals to the UI thread before touching the browser.
    ''' </summary>
    Private WithEvents tmTimer As Timers.Timer = Nothing
    ''' <summary>
    ''' Re-entrancy guard for tmTimer_Elapsed. A tick that arrives while the previous one is still
    ''' running returns at once.
    ''' </summary>
    Private bExcuteJavaScript As Boolean = False
    ''' <summary>
    ''' Set when the page sends a request_restart_application message. It is reset to False each
    ''' time the window is shown.
    ''' </summary>
    Public bRestartApplication As Boolean = False

#End Region

#Region "Properties"

    ''' <summary>
    ''' Assigning a controller loads the page at once, but only if Authorize is True; an
    ''' unauthorized window keeps its controller without navigating.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property
    Public Overrides Sub UpdateFont()
    End Sub

#End Region

#Region "Function"

#Region "BrowserFunction"

    ''' <summary>
    ''' Becomes True the first time a trade URL rebuild starts, in LoadTemplate or either
    ''' ItemChanged handler. Every rebuild path checks it first, so the rebuild happens at most once
    ''' per window even if a later page is "forbidden" again.
    ''' </summary>
    Dim doNewGenerateTrade As Boolean

    ''' <summary>
    ''' Chooses a URL in priority order and navigates whichever browser exists. The order is:
    ''' rebuilt trade URL, then InitialValue, then the TEXT_URL parameter, then the TEXT_URL of the
    ''' feature permission, then (WebView2 only) the main web address. Every exception is logged and
    ''' not rethrown.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim strUrl As String
        Try
            strUrl = ""
            ' Toolbar and status bar stay visible on the legacy control only for a SmartBrowser
            ' window that is really authorized.
            If Controller.FeatureTypeId <> FeatureType.SmartBrowser OrElse RealAuthurize = False Then
                If Not mdlMain.bIsUseNewWebBrowser Then
                    wcWebBrowserOld.ToolStripBrowser.Visible = False
                    wcWebBrowserOld.StatusStripBrowser.Visible = False
                End If
            End If
            If Controller.InitialValue <> "" Then
                ' The markers are matched case-insensitively because InitialValue is upper-cased
                ' first. Such pages also get no toolbar or status bar.
                If InStr(Controller.InitialValue.ToUpper, "DESCUPDATESMARTPORTAL") > 0 OrElse InStr(Controller.InitialValue.ToUpper, "SMARTALERT") > 0 Then
                    If Not mdlMain.bIsUseNewWebBrowser Then
                        wcWebBrowserOld.ToolStripBrowser.Visible = False
                        wcWebBrowserOld.StatusStripBrowser.Visible = False
                    End If
                End If
                ' A rebuild is attempted only for a trade window, with a system trade query
                ' present, that has not rebuilt yet.
                If mdlMain.QuerySystemTrade <> "" AndAlso FeatureTypeID = FeatureType.eFinTrade AndAlso Not doNewGenerateTrade Then
                    ' The Customer_UserID value selects which query shape is expected. This branch
                    ' uses accountid, acc and theme; the Else branch uses userid, sid and theme.
                    If mdlMain.MainConfig.Customer_UserID = "27" Then
                        Try
                            ' These are substring tests on the lowered URL, so "accountid" also
                            ' satisfies the "acc" test. A URL without "?" skips the rebuild and
                            ' falls through to loading InitialValue unchanged.
                            If InStr(Controller.InitialValue, "?", CompareMethod.Text) > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "acc", CompareMethod.Text) > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "accountid", CompareMethod.Text) > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "theme", CompareMethod.Text) > 0 Then
                                Dim strQuerySystemTradeExisting As String = mdlMain.QuerySystemTrade
                                If strQuerySystemTradeExisting <> "" Then
                                    ' The flag is set before parsing, so a parse failure that the
                                    ' empty Catch swallows still counts as the one allowed
                                    ' rebuild.
                                    doNewGenerateTrade = True
                                    Dim accountId As String = ""
                                    Dim Id As String = ""
                                    Dim theme As String = ""
                                    ' Splits the stored query into key=value pairs. "?" is
                                    ' stripped from the key for ACCOUNTID and ID but not for
                                    ' THEME. For example, "?accountId=A1&id=P9&theme=dark" yields
                                    ' accountId "A1", Id "P9", theme "dark". A pair without "="
                                    ' throws and ends the rebuild.
                                    Dim vars As String() = strQuerySystemTradeExisting.Split("&")
                                    Dim pair As String()
                                    For i As Integer = 0 To vars.Length - 1
                                        pair = vars(i).Split("=")
                                        If pair(0).ToUpper.Replace("?", "") = "ACCOUNTID" Then
                                            accountId = pair(1)
                                        ElseIf pair(0).ToUpper.Replace("?", "") = "ID" Then
                                            Id = pair(1)
                                        ElseIf pair(0).ToUpper = "THEME" Then
                                            theme = pair(1)
                                        End If
                                    Next
                                    Dim NewUrl As String = ""
                                    Dim arrUrl As String() = Controller.InitialValue.Split("?")(0).Split("/")
                                    NewUrl = "https://" & mdlMain.HostSystemTrade & "/" & arrUrl(3) & "/" & arrUrl(4)
                                    Dim strQueryStringNext As String = "?"
                                    ' Rebuilds the query in the original parameter order. Only
                                    ' THEME, ACCOUNTID, ID and ACC produce values here. Session
                                    ' values in mdlMain (filled by wcWebBrowserOld_NewWindow) win
                                    ' over those parsed from QuerySystemTrade.
                                    Dim arrParam As String() = Controller.InitialValue.Split("?")(1).Split("&")
                                    Dim paramList As String()
                                    For i As Integer = 0 To arrParam.Length - 1
                                        paramList = arrParam(i).Split("=")
                                        ' An "&" is written before every parameter after the first
                                        ' one, so the result starts as "?name=value".
                                        If strQueryStringNext <> "?" Then
                                            strQueryStringNext &= "&"
                                        End If
                                        If paramList(0).ToUpper = "THEME" Then
                                            strQueryStringNext &= paramList(0) & "=" & theme
                                        ElseIf paramList(0).ToUpper = "ACCOUNTID" Then
                                            ' Example: with m_AccountID "B7" and accountId "A1",
                                            ' "accountId=old" becomes "accountId=B7". With
                                            ' m_AccountID empty it becomes "accountId=A1".
                                            If mdlMain.m_AccountID <> "" Then
                                                strQueryStringNext &= paramList(0) & "=" & mdlMain.m_AccountID
                                            Else
                                                strQueryStringNext &= paramList(0) & "=" & accountId
                                            End If
                                        ElseIf paramList(0).ToUpper = "ID" Then
                                            If mdlMain.m_idPortfolio <> "" Then
                                                strQueryStringNext &= paramList(0) & "=" & mdlMain.m_idPortfolio
                                            Else
                                                strQueryStringNext &= paramList(0) & "=" & Id
                                            End If
                                        ElseIf paramList(0).ToUpper = "ACC" Then
                                            If mdlMain.m_acc <> "" Then
                                                strQueryStringNext &= paramList(0) & "=" & mdlMain.m_acc
                                            Else
                                                strQueryStringNext &= paramList(0) & "=" & accountId
                                            End If
                                        End If
                                    Next
                                    NewUrl &= strQueryStringNext
                                    If Not mdlMain.bIsUseNewWebBrowser Then
                                        wcWebBrowserOld.Navigate(NewUrl)
                                    Else
                                        wcWebBrowserNew.Navigate(NewUrl)
                                    End If

                                    ' Returning here also skips the trade context-menu setup at
                                    ' the end of the method.
                                    Exit Sub
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        Try
                            ' The non-"27" shape needs "?", userid, sid and theme, all matched as
                            ' substrings of the lowered URL.
                            If InStr(Controller.InitialValue, "?", CompareMethod.Text) > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "userid", CompareMethod.Text) > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "sid", CompareMethod.Text) > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "theme", CompareMethod.Text) > 0 Then
                                Dim strQuerySystemTradeExisting As String = mdlMain.QuerySystemTrade
                                If strQuerySystemTradeExisting <> "" Then
                                    doNewGenerateTrade = True
                                    Dim N_id As String = ""
                                    Dim theme As String = ""
                                    ' Only SID and THEME are read, compared upper-cased with no
                                    ' "?" stripping, so a first key written as "?sid" is not
                                    ' matched.
                                    Dim vars As String() = strQuerySystemTradeExisting.Split("&")
                                    Dim pair As String()
                                    For i As Integer = 0 To vars.Length - 1
                                        pair = vars(i).Split("=")
                                        If pair(0).ToUpper = "SID" Then
                                            N_id = pair(1)
                                        ElseIf pair(0).ToUpper = "THEME" Then
                                            theme = pair(1)
                                        End If
                                    Next
                                    Dim NewUrl As String = ""
                                    Dim arrUrl As String() = Controller.InitialValue.Split("?")(0).Split("/")
                                    NewUrl = "https://" & mdlMain.HostSystemTrade & "/" & arrUrl(3) & "/" & arrUrl(4)
                                    Dim strQueryStringNext As String = "?"
                                    Dim arrParam As String() = Controller.InitialValue.Split("?")(1).Split("&")
                                    Dim paramList As String()
                                    For i As Integer = 0 To arrParam.Length - 1
                                        paramList = arrParam(i).Split("=")
                                        If strQueryStringNext <> "?" Then
                                            strQueryStringNext &= "&"
                                        End If
                                        If paramList(0).ToUpper = "THEME" Then
                                            strQueryStringNext &= paramList(0) & "=" & theme
                                        ElseIf paramList(0).ToUpper = "SID" Then
                                            ' If the URL already carries the stored session id,
                                            ' Exit Try drops the rebuild and InitialValue is
                                            ' loaded unchanged. doNewGenerateTrade still stays
                                            ' True.
                                            If N_id = paramList(1) Then
                                                Exit Try
                                            End If
                                            strQueryStringNext &= paramList(0) & "=" & N_id
                                        ElseIf paramList(0).ToUpper = "D" Then
                                            ' The D parameter is replaced by the server date,
                                            ' parsed with CDate and written as two-digit day and
                                            ' month plus a four-digit year, separated by slashes,
                                            ' in en-GB form.
                                            strQueryStringNext &= paramList(0) & "=" & CDate(mdlMain.MainConfig.DateTimeServer).ToString("dd/MM/yyyy", New CultureInfo("en-GB"))
                                        Else
                                            ' Any other parameter is copied unchanged. A parameter
                                            ' with no "=" throws here, which abandons the rebuild.
                                            strQueryStringNext &= paramList(0) & "=" & paramList(1)
                                        End If
                                    Next
                                    NewUrl &= strQueryStringNext
                                    If Not mdlMain.bIsUseNewWebBrowser Then
                                        wcWebBrowserOld.Navigate(NewUrl)
                                    Else
                                        wcWebBrowserNew.Navigate(NewUrl)
                                    End If

                                    Exit Sub
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                    ' Reached when no rebuild navigated: the trade window loads its InitialValue
                    ' as given.
                    strUrl = Controller.InitialValue
                    If Not RealAuthurize Then
                        Controller.InitialValue = ""
                    End If
                ElseIf Controller.InitialValue <> "" Then
                    ' A window that is not a rebuild candidate loads its InitialValue directly.
                    strUrl = Controller.InitialValue
                Else
                    strUrl = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_URL, Nothing)
                End If
            Else
                ' With no InitialValue, the URL last saved by an ItemChanged handler is reused.
                strUrl = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_URL, Nothing)
            End If
            ' A window that has no page of its own yet (opened from the menu) opens its feature's
            ' page, the TEXT_URL parameter of the feature's permission.
            If strUrl = "" Then strUrl = Decode(GetValuePermission(FeatureTypeID, My.Resources.resModuleProperty.TEXT_URL))
            ' Only the WebView2 path falls back to the main web address, converted to https. On
            ' the legacy path an empty URL means no navigation at all.
            If mdlMain.bIsUseNewWebBrowser AndAlso strUrl = "" Then
                strUrl = ConvertUrlToHttps(mdlMain.MainConfig.MainWeb)
            End If
            If strUrl <> "" Then
                ' Clears Link1 and shows "Loading..." before navigating. Refresh repaints the
                ' title right away instead of waiting for the page.
                Controller.Link1 = False
                Controller.WebTitle = "Loading..."
                SetTextForm(Controller.WebTitle)
                Me.Refresh()
                ' IsNumeric is tested before CInt, and AndAlso short-circuits, so a non-numeric
                ' Customer_ID never reaches the conversion.
                If mdlMain.bIsUseNewWebBrowser AndAlso IsNumeric(mdlMain.MainConfig.Customer_ID) AndAlso CInt(mdlMain.MainConfig.Customer_ID) = 0 AndAlso InStr(strUrl.ToLower(), "/stockfocus/", CompareMethod.Text) > 0 Then strUrl = ConvertUrlToHttps(strUrl)
                If Not mdlMain.bIsUseNewWebBrowser Then
                    wcWebBrowserOld.Navigate(strUrl)
                Else
                    wcWebBrowserNew.Navigate(strUrl)
                End If
            End If
            ' For trade windows on the legacy control, the browser's built-in context menu is
            ' turned off and the form's ContextMenuStrip1 is shown instead.
            If FeatureTypeID = FeatureType.eFinTrade Then
                If Not mdlMain.bIsUseNewWebBrowser Then
                    wcWebBrowserOld.WebBrowser1.IsWebBrowserContextMenuEnabled = False
                    wcWebBrowserOld.WebBrowser1.ContextMenuStrip = ContextMenuStrip1
                End If
            End If
        Catch ex As Exception
            ' Errors are written to the log with type, method, message and line, and the window
            ' stays open.
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Creates the timer once with a 3000 ms interval and starts it. Because AutoReset defaults to
    ''' True, it keeps firing until ExcuteJavaScriptProcess stops it.
    ''' </summary>
    Private Sub InitialTimer()
        Try
            If tmTimer Is Nothing Then
                tmTimer = New Timers.Timer()
                tmTimer.Interval = 3000
            End If
            tmTimer.Start()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Each tick tries to run a script in the page. The guard flag is cleared in Finally, so an
    ''' error in one tick does not block later ticks.
    ''' </summary>
    Private Sub tmTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmTimer.Elapsed
        If bExcuteJavaScript Then Exit Sub
        bExcuteJavaScript = True
        Dim dataObj = "{""userId"":""user-0001"",""sessionWebId"":""mobile_session_example"",""packageId"":""silver""}"
        Dim strCallback = "receiveAppEvent.appInfoMessage('" & dataObj & "');"
        strCallback = "alert('xxxx');"
        Try
            Try
                ' Invoke blocks until the UI thread has run the script. That keeps the guard set
                ' for the whole call.
                If Me.InvokeRequired Then
                    Dim d As New ExcuteJavaScriptHandler(AddressOf ExcuteJavaScriptProcess)
                    Me.Invoke(d, New Object() {strCallback})
                Else
                    ExcuteJavaScriptProcess(strCallback)
                End If
            Catch ex As Exception
                AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        Finally
            bExcuteJavaScript = False
        End Try
    End Sub
    Private Delegate Sub ExcuteJavaScriptHandler(ByVal strScript As String)
    ''' <summary>
    ''' On the legacy control the script runs only once the document is complete; otherwise the
    ''' timer stays on and the next tick retries. On WebView2 it runs at once and the timer stops.
    ''' </summary>
    Private Sub ExcuteJavaScriptProcess(ByVal strScript As String)
        Try
            If Not mdlMain.bIsUseNewWebBrowser Then
                If wcWebBrowserOld.WebBrowser1.ReadyState = WebBrowserReadyState.Complete AndAlso wcWebBrowserOld.WebBrowser1.Document IsNot Nothing Then
                    wcWebBrowserOld.WebBrowser1.Document.InvokeScript("eval", New Object() {strScript})
                    tmTimer.Stop()
                End If
            Else
                wcWebBrowserNew.ExecuteScript(strScript)
                tmTimer.Stop()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "General Template"
    ''' <summary>
    ''' Creates only the browser selected by bIsUseNewWebBrowser, docks it to fill the form and
    ''' shares ContextMenuStrip1 with it. It then records the browser as RefControl, which Active
    ''' focuses.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                If Not bIsUseNewWebBrowser Then
                    .wcWebBrowserOld = New TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended
                    .wcWebBrowserOld.Name = "wcWebBrowserOld"
                    .wcWebBrowserOld.ContextMenuStrip = Me.ContextMenuStrip1
                    .wcWebBrowserOld.Dock = DockStyle.Fill
                    .AddControl(wcWebBrowserOld)
                    .wcWebBrowserOld.BringToFront()
                    .AddContextMenu()
                    RefControl = .wcWebBrowserOld
                    .AllowDrop = False
                Else
                    .wcWebBrowserNew = New efinTools.Utillities.WebBrowser.ucWebBrowserWebView2
                    .wcWebBrowserNew.ShowToolStrip = True
                    .wcWebBrowserNew.Name = "wcWebBrowserNew"
                    .wcWebBrowserNew.ContextMenuStrip = Me.ContextMenuStrip1
                    .wcWebBrowserNew.Dock = DockStyle.Fill
                    .AddControl(wcWebBrowserNew)
                    .wcWebBrowserNew.BringToFront()
                    .AddContextMenu()
                    RefControl = .wcWebBrowserNew
                    .AllowDrop = False
                End If
            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Adds "bring to front" and "send to back" with the first two ImageList1 images, then the
    ''' community and online-help entries. ImageList1 must hold at least two images.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        Try
            With ContextMenuStrip1
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_BRING_TO_FRONT, ImageList1.Images.Item(0))
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_SEND_TO_BACK, ImageList1.Images.Item(1))
                CreateCommunity()
                CreateMenuHelpOnline()
            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#End Region

#Region "sub"

#Region "BrowserEvent"

    ''' <summary>
    ''' Runs after each page change in the legacy control. It saves the URL and title to the
    ''' Controller and can start the one-time trade rebuild.
    ''' </summary>
    Private Sub wcWebBrowserOld_ItemChanged(ByVal Url As String, ByVal Title As String) Handles wcWebBrowserOld.ItemChanged
        Try
            If Controller Is Nothing = False Then
                ' The saved URL comes from the toolbar combo box, not from the Url argument.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_URL, wcWebBrowserOld.ToolStripComboBox1.Text)
                If FeatureTypeID = FeatureType.eFinTrade Then
                    ' Click handling is attached again for each new trade page.
                    wcWebBrowserOld.AddEventClick()
                End If
                UpdateController()
                If Title <> "" Then
                    Controller.WebTitle = Title
                    mdiPortal.SetNameToolStripBrowser(Controller)
                End If
                ' A "forbidden" URL is not stored, so InitialValue keeps the last allowed URL,
                ' which the rebuild below starts from.
                If InStr(wcWebBrowserOld.ToolStripComboBox1.Text, "forbidden") = 0 Then
                    Controller.InitialValue = wcWebBrowserOld.ToolStripComboBox1.Text
                Else
                    If mdlMain.QuerySystemTrade <> "" AndAlso FeatureTypeID = FeatureType.eFinTrade AndAlso Not doNewGenerateTrade Then
                        ' Same rebuild as the userid/sid branch of LoadTemplate, without the
                        ' same-session check. Errors go to the outer Catch and are logged.
                        If InStr(Controller.InitialValue, "?") > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "userid") > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "sid") > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "theme") > 0 Then
                            Dim strQuerySystemTradeExisting As String = mdlMain.QuerySystemTrade
                            If strQuerySystemTradeExisting <> "" Then
                                doNewGenerateTrade = True
                                Dim N_id As String = ""
                                Dim theme As String = ""
                                Dim vars As String() = strQuerySystemTradeExisting.Split("&")
                                Dim pair As String()
                                For i As Integer = 0 To vars.Length - 1
                                    pair = vars(i).Split("=")
                                    If pair(0).ToUpper = "SID" Then
                                        N_id = pair(1)
                                    ElseIf pair(0).ToUpper = "THEME" Then
                                        theme = pair(1)
                                    End If
                                Next
                                Dim NewUrl As String = ""
                                Dim arrUrl As String() = Controller.InitialValue.Split("?")(0).Split("/")
                                NewUrl = "https://" & mdlMain.HostSystemTrade & "/" & arrUrl(3) & "/" & arrUrl(4)
                                Dim strQueryStringNext As String = "?"
                                Dim arrParam As String() = Controller.InitialValue.Split("?")(1).Split("&")
                                Dim paramList As String()
                                For i As Integer = 0 To arrParam.Length - 1
                                    paramList = arrParam(i).Split("=")
                                    If strQueryStringNext <> "?" Then
                                        strQueryStringNext &= "&"
                                    End If
                                    If paramList(0).ToUpper = "THEME" Then
                                        strQueryStringNext &= paramList(0) & "=" & theme
                                    ElseIf paramList(0).ToUpper = "SID" Then
                                        strQueryStringNext &= paramList(0) & "=" & N_id
                                    ElseIf paramList(0).ToUpper = "D" Then
                                        strQueryStringNext &= paramList(0) & "=" & CDate(mdlMain.MainConfig.DateTimeServer).ToString("dd/MM/yyyy", New CultureInfo("en-GB"))
                                    Else
                                        strQueryStringNext &= paramList(0) & "=" & paramList(1)
                                    End If
                                Next
                                NewUrl &= strQueryStringNext
                                wcWebBrowserOld.Navigate(NewUrl)
                            End If
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Reads a string message from the page. It is deserialized only if it contains both braces,
    ''' and its key is compared trimmed and lower-cased. A message that is not a string, or is
    ''' malformed JSON, throws and is logged.
    ''' </summary>
    Private Sub wcWebBrowserNew_WebMessageReceived(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles wcWebBrowserNew.WebMessageReceived
        Try
            Dim strItemJson As String = e.TryGetWebMessageAsString

            Dim objResponse As TemplateDataItem = Nothing
            If strItemJson <> "" AndAlso InStr(strItemJson, "}", CompareMethod.Text) > 0 AndAlso InStr(strItemJson, "{", CompareMethod.Text) > 0 Then
                objResponse = JsonConvert.DeserializeObject(Of TemplateDataItem)(strItemJson)
            End If
            Dim strKey As String = ""
            If Not objResponse Is Nothing Then strKey = objResponse.key
            If strKey Is Nothing Then strKey = ""
            strKey = strKey.Trim.ToLower
            ' A restart request asks the main form to restart, hides this window and skips any
            ' further key handling.
            If strKey = "request_restart_application" Then
                bRestartApplication = True
                frmMainAppRef.RequestRestartApplicationFromWebBrowser()
                Me.Hide()
                Exit Sub
            End If
            ' Remembered for FormClosing, which turns a successful activation into a restart
            ' request.
            If strKey = "activate_success" Then
                bIsActivateSuccess = True
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' WebView2 counterpart of the legacy ItemChanged. The form title is set even when no
    ''' Controller is bound, and the url argument itself is saved.
    ''' </summary>
    Private Sub wcWebBrowserNew_ItemChanged(url As String, title As String, sender As System.Windows.Forms.UserControl) Handles wcWebBrowserNew.ItemChanged
        Try
            SetTextForm(title)
            If Controller Is Nothing = False Then
                Controller.WebTitle = title
                frmMainAppRef.SetNameToolStripBrowser(Controller)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_URL, url)
                ' As with the legacy control, a "forbidden" URL leaves InitialValue unchanged and
                ' can trigger the one-time rebuild, which navigates the WebView2 control.
                If InStr(url, "forbidden") = 0 Then
                    Controller.InitialValue = url
                Else
                    If mdlMain.QuerySystemTrade <> "" AndAlso FeatureTypeID = FeatureType.eFinTrade AndAlso Not doNewGenerateTrade Then
                        If InStr(Controller.InitialValue, "?") > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "userid") > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "sid") > 0 AndAlso InStr(Controller.InitialValue.ToLower(), "theme") > 0 Then
                            Dim strQuerySystemTradeExisting As String = mdlMain.QuerySystemTrade
                            If strQuerySystemTradeExisting <> "" Then
                                doNewGenerateTrade = True
                                Dim N_id As String = ""
                                Dim theme As String = ""
                                Dim vars As String() = strQuerySystemTradeExisting.Split("&")
                                Dim pair As String()
                                For i As Integer = 0 To vars.Length - 1
                                    pair = vars(i).Split("=")
                                    If pair(0).ToUpper = "SID" Then
                                        N_id = pair(1)
                                    ElseIf pair(0).ToUpper = "THEME" Then
                                        theme = pair(1)
                                    End If
                                Next
                                Dim NewUrl As String = ""
                                Dim arrUrl As String() = Controller.InitialValue.Split("?")(0).Split("/")
                                NewUrl = "https://" & mdlMain.HostSystemTrade & "/" & arrUrl(3) & "/" & arrUrl(4)
                                Dim strQueryStringNext As String = "?"
                                Dim arrParam As String() = Controller.InitialValue.Split("?")(1).Split("&")
                                Dim paramList As String()
                                For i As Integer = 0 To arrParam.Length - 1
                                    paramList = arrParam(i).Split("=")
                                    If strQueryStringNext <> "?" Then
                                        strQueryStringNext &= "&"
                                    End If
                                    If paramList(0).ToUpper = "THEME" Then
                                        strQueryStringNext &= paramList(0) & "=" & theme
                                    ElseIf paramList(0).ToUpper = "SID" Then
                                        strQueryStringNext &= paramList(0) & "=" & N_id
                                    ElseIf paramList(0).ToUpper = "D" Then
                                        strQueryStringNext &= paramList(0) & "=" & CDate(mdlMain.MainConfig.DateTimeServer).ToString("dd/MM/yyyy", New CultureInfo("en-GB"))
                                    Else
                                        strQueryStringNext &= paramList(0) & "=" & paramList(1)
                                    End If
                                Next
                                NewUrl &= strQueryStringNext
                                wcWebBrowserNew.Navigate(NewUrl)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A mouse-down inside the page runs the base Active, releases the spacebar registration and
    ''' closes the main menu strip. The window's own Active override is not used here, so colors and
    ''' focus are left as they are.
    ''' </summary>
    Private Sub wcWebBrowserNew_MouseDownCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles wcWebBrowserNew.MouseDownCompleted
        Try
            MyBase.Active()
            Me.UnRegisSpacebar()
            frmMainAppRef.CloseMenuStrip()

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Re-registers the spacebar on every close. On WebView2, a visible window that saw
    ''' activate_success asks for a restart and hides. The flag is cleared first so the request is
    ''' made only once.
    ''' </summary>
    Private Sub wcWebBrowser1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Me.RegisSpacebar()
            If mdlMain.bIsUseNewWebBrowser AndAlso Me.Visible AndAlso bIsActivateSuccess Then
                bIsActivateSuccess = False
                frmMainAppRef.RequestRestartApplicationFromWebBrowser()
                Me.Hide()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "General Template"
    ''' <summary>
    ''' Clears all four link flags on both the Controller and the form.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            Controller.Link1 = False
            Controller.Link2 = False
            Controller.Link3 = False
            Controller.Link4 = False
            Me.FormLink = False
            Me.FormLink2 = False
            Me.FormLink3 = False
            Me.FormLink4 = False
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateFlash()
    End Sub
    Public Overrides Sub UpdateAutoComplete()

    End Sub
    Public Overrides Sub UpdateColor()

    End Sub
    ''' <summary>
    ''' Activation from either browser control activates the window, but only when a Controller is
    ''' bound.
    ''' </summary>
    Private Sub wcWebBrowser_Activated() Handles wcWebBrowserNew.Activated, wcWebBrowserOld.Activated
        If Controller Is Nothing = False Then
            Me.Active()
        End If
    End Sub
    ''' <summary>
    ''' An in-window action goes to DetectOpenLinkUrl. A new-window action opens the URL in a new
    ''' SmartBrowser client form on the active template.
    ''' </summary>
    Private Sub wcWebBrowserWebView2_ClickOpenLinkNewWindow(strUrl As String, IsActionNewWindow As Boolean, IsActionHideTopMenu As Boolean) Handles wcWebBrowserNew.ClickOpenLinkNewWindow
        Try
            If Not IsActionNewWindow Then
                DetectOpenLinkUrl(strUrl)
            Else
                CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 3, 80, 90, False, strUrl, False)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Re-registers the spacebar and repaints only when the color actually changes.
    ''' </summary>
    Public Overrides Sub Deactive()
        Try
            RegisSpacebar()
            If FormColor <> MainColor.DeActiveFormColor Then
                FormColor = MainColor.DeActiveFormColor
                FontColor = MainColor.TitleFontColor
                Me.Invalidate()
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The second condition forces the update, including focusing RefControl, when the active and
    ''' inactive colors are equal, because the first condition alone could never be True in that
    ''' case.
    ''' </summary>
    Public Overrides Sub Active()
        Try
            MyBase.Active()
            UnRegisSpacebar()
            If FormColor <> MainColor.ActiveFormColor OrElse MainColor.ActiveFormColor = MainColor.DeActiveFormColor Then
                FormColor = MainColor.ActiveFormColor
                FontColor = MainColor.TitleFontColor
                If RefControl IsNot Nothing Then
                    RefControl.focus()
                End If
                Me.Invalidate()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Handles links that the legacy page opens in a new window. Depending on the feature and
    ''' customer, the link loads a trade template, reuses an existing trade window, opens news, or
    ''' goes to DetectOpenLinkUrl.
    ''' </summary>
    Private Sub wcWebBrowserOld_NewWindow(ByVal Url As String, ByVal UrlContext As String) Handles wcWebBrowserOld.NewWindow
        ' For trade windows with Customer_UserID "27" and the trade template permission, view and
        ' portfolio links set the session account, acc and portfolio ids. LoadTemplate prefers
        ' these values when rebuilding.
        If FeatureTypeID = FeatureType.eFinTrade AndAlso mdlMain.MainConfig.Customer_UserID = "27" Then
            If dictPermission.ContainsKey(FeatureType.eFinTradeTemplate) Then
                If InStr(Url.ToUpper, "VIEWPAGE.ASPX") > 0 OrElse InStr(Url.ToUpper, "PORTFOLIOPAGE.ASPX") > 0 Then
                    Dim strTemplateFile As String = Decode(GetValuePermission(FeatureType.eFinTradeTemplate, "Template"))
                    If strTemplateFile <> "" Then
                        ' Strips ".XML" or ".xml" from the file name; mixed-case extensions are
                        ' left as they are.
                        strTemplateFile = strTemplateFile.Replace(".XML", "").Replace(".xml", "")
                        Dim vars As String() = Nothing
                        Dim pair As String() = Nothing
                        Dim arrUrl As String() = Nothing
                        arrUrl = Url.Split("?")
                        arrUrl = arrUrl(1).Split("&")
                        Dim i As Integer
                        For i = 0 To arrUrl.Length - 1
                            pair = arrUrl(i).Split("=")
                            If pair(0).ToUpper.Replace("?", "") = "ACCOUNTID" Then
                                m_AccountID = pair(1)
                            ElseIf pair(0).ToUpper.Replace("?", "") = "ACC" Then
                                m_acc = pair(1)
                            ElseIf pair(0).ToUpper.Replace("?", "") = "ID" Then
                                m_idPortfolio = pair(1)
                            End If
                        Next
                        ' Loads the template in the background unless the worker is already busy,
                        ' in which case the request is dropped.
                        If Not mdiPortal.bgWorkerLoadTemplate.IsBusy Then mdiPortal.bgWorkerLoadTemplate.RunWorkerAsync(strTemplateFile)
                    End If
                    ' Leaves even when the template file is empty, so such links never open a
                    ' window.
                    Exit Sub
                End If
            End If
        End If
        Try
            ' A trade link whose path appears, case-insensitively, within an open trade window's
            ' path is loaded into that window, which is then activated instead of opening a new
            ' one. This window is included in the search.
            If FeatureTypeID = FeatureType.eFinTrade Then
                For Each frm As ModuleController In TemplateList.ActiveTemplate.Windows
                    If frm.FeatureTypeId = FeatureType.eFinTrade Then
                        If InStr(Url, "?") > 0 AndAlso InStr(frm.InitialValue, "?") > 0 Then
                            If InStr(frm.InitialValue.Split("?")(0).ToUpper, Url.Split("?")(0).ToUpper) > 0 Then
                                DirectCast(frm.Form.RefControl, TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended).Navigate(Url)
                                frm.Form.Active()
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            End If
            ' Insight file links open the news detail view. Other insight links open in a new
            ' client form of the same feature.
            If FeatureTypeID = FeatureType.StockInsightNews Then
                If InStr(Url.ToLower(), "/stockinsight/file/", CompareMethod.Text) > 0 Then
                    mdiPortal.OpenNewsDetailInsight(Url)
                Else
                    mdlFunctions.CreateClientForm(TemplateList.ActiveTemplate, FeatureTypeID, 0, 0, 80, 50, False, Url, False)
                End If
            Else
                DetectOpenLinkUrl(Url)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The title button hides the window instead of minimizing it.
    ''' </summary>
    Private Sub MinimunClick(ByVal sneder As Object, ByVal e As EventArgs)
        Me.Visible = False
    End Sub
    ''' <summary>
    ''' Clears the restart and activation flags. A SmartBrowser window gets a "-" title-bar button
    ''' wired to MinimunClick, and Invalidate draws it.
    ''' </summary>
    Private Sub WebBrowser_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            bRestartApplication = False
            bIsActivateSuccess = False
            If FeatureTypeID = FeatureType.SmartBrowser Then
                Dim objBtn As New ButtonItem
                With objBtn
                    .Text = "-"
                    .BackColor = Color.Black
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("Arial", 6)
                    .ForeColor = Color.White
                End With
                ListButtons.Add(objBtn)
                AddHandler objBtn.Click, AddressOf MinimunClick
                Me.Invalidate()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Clicks reported by either browser activate the window, but only when a Controller is bound.
    ''' </summary>
    Private Sub wcWebBrowser1_ObjClick() Handles wcWebBrowserNew.ObjClick, wcWebBrowserOld.ObjClick
        If Controller Is Nothing = False Then
            Me.Active()
        End If
    End Sub
    ''' <summary>
    ''' Forwards spacebar registration requests from the legacy control to the form.
    ''' </summary>
    Private Sub wcWebBrowser1_RegisSpacebar() Handles wcWebBrowserOld.RegisSpacebar
        RegisSpacebar()
    End Sub
    Private Sub wcWebBrowser1_UnRegisSpacebar() Handles wcWebBrowserOld.UnRegisSpacebar
        UnRegisSpacebar()
    End Sub
    ''' <summary>
    ''' Errors raised inside either browser control are forwarded to the form's error handler.
    ''' </summary>
    Private Sub wcWebBrowser1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcWebBrowserNew.SendErrorMsg, wcWebBrowserOld.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Empty titles are ignored, so the last non-empty title remains shown.
    ''' </summary>
    Private Sub wcWebBrowser1_TitleDocChanged(ByVal Str As String) Handles wcWebBrowserOld.TitleDocChanged
        Try
            If Controller Is Nothing = False AndAlso Str <> "" Then
                Controller.WebTitle = Str
                SetTextForm(Controller.WebTitle)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A close request from the page closes the form only when it is bound to a Controller.
    ''' </summary>
    Private Sub wcWebBrowser1_WantToClose() Handles wcWebBrowserOld.WantToClose
        If Controller Is Nothing = False Then
            Me.Close()
        End If
    End Sub
#End Region
#End Region
End Class
