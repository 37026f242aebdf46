' Handles the portal form's trade-side wiring. It adds the permitted trade template as a hotkey
' link once the system-trade page loads. It pushes a captured price and side into embedded trade
' pages and one-click bar trade controls, and it fills the services menu from a web service reply.
' It also drives the real-time status indicators: ShowDisplayFlash starts tmFlashRealtimeData,
' which flashes the status button on the UI thread, while tmReceiveData adds the pending
' value_receive_temp into the connection form's totals. Reconnecting runs through a worker thread
' that marshals back to the UI thread, sets AcceptData to False, and re-enables data two seconds
' later through TimerSetValueDataIn.
#Region "Imports"

Imports System.Runtime.CompilerServices

#End Region

Partial Public Class mdiPortal
    Inherits Form

#Region "Varilables"

    ''' <summary>
    ''' Connection status form whose received counters and last-message time are written by
    ''' DoReceiveData.
    ''' </summary>
    Public WithEvents frmConnection As frmConnectionStatus
    ''' <summary>
    ''' Data connection whose Ipports.AcceptData is switched off and back on around the delayed
    ''' SetValueToIpport call.
    ''' </summary>
    Public WithEvents IpportsMain As clsIpport
    ''' <summary>
    ''' One-click bar trade control that SetValueToKETrade feeds with side, symbol and price.
    ''' </summary>
    Public WithEvents BarTrade1 As eFinBarTrade.BarTrade_Horizontal
#End Region

#Region "Handles Events"

    Private Sub webBrowserSystemTrade_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs)

        Try
            ' Host and query are taken from the first completed document that has them; later
            ' navigations never overwrite a cached non-empty value.
            If HostSystemTrade = "" Then
                HostSystemTrade = e.Url.Host
            End If

            If QuerySystemTrade = "" Then
                QuerySystemTrade = e.Url.Query
            End If

            ' doSETeFinTradeTemplate is set only after a non-empty template is linked, so an empty
            ' template value lets the next completed document try again, while a linked template
            ' is never added twice.
            If Not doSETeFinTradeTemplate Then
                If HostSystemTrade <> "" AndAlso QuerySystemTrade <> "" Then
                    If dictPermission.ContainsKey(FeatureType.eFinTradeTemplate) Then
                        Dim strTemplate As String
                        Dim strHotkey As String

                        strTemplate = GetValuePermission(FeatureType.eFinTradeTemplate, "Template")
                        strHotkey = GetValuePermission(FeatureType.eFinTradeTemplate, "HOTKEY")

                        If strTemplate <> "" Then

                            ' Only the all-upper and all-lower extensions are removed, e.g.
                            ' "Trade.XML" and "Trade.xml" both become "Trade", but "Trade.Xml" is
                            ' left unchanged.
                            strTemplate = strTemplate.Replace(".XML", "").Replace(".xml", "")
                            ' A new template gets its own HotKey entry with the permission hotkey
                            ' passed through CheckingHotkey first; a template already known keeps
                            ' its existing hotkey, so the link shows that one instead of the
                            ' permission value.
                            If TemplateList.ContainStandardTemplateHotkey(strTemplate) = False Then
                                Dim oHK As New HotKey
                                oHK.NameTemplate = strTemplate
                                strHotkey = TemplateList.CheckingHotkey(strHotkey)
                                oHK.cb = strHotkey
                                TemplateList.HotKeys.Add(oHK)

                            Else
                                strHotkey = TemplateList.GetHotkeyByNameTemplate(strTemplate)
                            End If
                            AddNewLink(strTemplate, strHotkey, PanelStandard, False)
                            doSETeFinTradeTemplate = True
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
#End Region

#Region "Functions"

    ''' <summary>
    ''' Makes a value usable inside a single-quoted JavaScript string literal, and Nothing becomes
    ''' an empty string. Backslashes are doubled before quotes are escaped: "it's" becomes "it\'s"
    ''' and "a\b" becomes "a\\b". In the reverse order, the backslash added for a quote would itself
    ''' be doubled, leaving "\\'" and ending the literal early.
    ''' </summary>
    Private Function JsSafe(str As String) As String
        If str Is Nothing Then str = ""

        Dim s As String

        s = str.Replace("\", "\\")
        s = s.Replace("'", "\'")
        Return s
    End Function

    ''' <summary>
    ''' Sends a captured symbol and price to every open system-trade page and then to the one-click
    ''' trade controls. Type "BID" means the buy side, and any other Type, including an empty one,
    ''' is treated as the offer or sell side. Failures for a single page or control are swallowed so
    ''' the remaining targets still receive the value.
    ''' </summary>
    Public Sub SetValueToKETrade(ByVal Symbol As String, ByVal Value As String, ByVal Type As String)
        Try

            Dim i As Integer = 0

            Dim strGroupSide = ""


            If Not bIsUseNewWebBrowser Then
                If webBrowserSystemTrade IsNot Nothing Then
                    Try
                        ' With the ConvertSendBuySell permission, the side code comes from its
                        ' TEXT_BID or TEXT_OFFER value; without it, BID maps to 1 and everything
                        ' else to 0, e.g. Type "OFFER" gives i = 0.
                        If dictPermission.ContainsKey(FeatureType.ConvertSendBuySell) Then
                            If Type = "BID" Then
                                i = GetValuePermission(FeatureType.ConvertSendBuySell, "TEXT_BID")
                            Else
                                i = GetValuePermission(FeatureType.ConvertSendBuySell, "TEXT_OFFER")
                            End If
                        Else

                            If Type = "BID" Then
                                i = 1
                            Else
                                i = 0
                            End If

                        End If

                        ' Each legacy browser is called twice, in its top-level document and in
                        ' its "order" frame. The per-browser Try keeps a page that lacks the frame
                        ' or the script from stopping the loop.
                        For Each ocWebBrowserExtend As TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended In webBrowserSystemTrade.Values

                            Try
                                If ocWebBrowserExtend.WebBrowser1.Document IsNot Nothing Then
                                    ocWebBrowserExtend.WebBrowser1.Document.InvokeScript("ActivePriceCapture", New Object() {Symbol, Value, i})
                                    ocWebBrowserExtend.WebBrowser1.Document.Window.Frames("order").Document.InvokeScript("ActivePriceCapture", New Object() {Symbol, Value, i})
                                End If
                            Catch ex As Exception

                            End Try

                        Next

                    Catch ex As Exception

                    End Try
                End If
            ElseIf Not oWebBrowserSystemTradeNew Is Nothing Then
                Try
                    ' Same side-code mapping as the legacy path, so both browser kinds receive
                    ' identical codes for the same Type.
                    If dictPermission.ContainsKey(FeatureType.ConvertSendBuySell) Then
                        If Type = "BID" Then
                            i = GetValuePermission(FeatureType.ConvertSendBuySell, "TEXT_BID")
                        Else
                            i = GetValuePermission(FeatureType.ConvertSendBuySell, "TEXT_OFFER")
                        End If
                    Else

                        If Type = "BID" Then
                            i = 1
                        Else
                            i = 0
                        End If

                    End If
                    Dim sCommand As String = ""

                    ' The WebView2 path builds script text with every argument quoted, e.g. Symbol
                    ' "PTT", Value "35.25" and i = 1 give ActivePriceCapture('PTT','35.25','1');,
                    ' so the page receives the side code as a string here, while the legacy path
                    ' passes a number.
                    For Each ocWebBrowserExtend As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 In oWebBrowserSystemTradeNew.Values

                        Try
                            sCommand = "ActivePriceCapture('" & JsSafe(Symbol) & "','" & JsSafe(Value) & "','" & JsSafe(i) & "');"
                            ocWebBrowserExtend.ExecuteScript(sCommand)
                        Catch ex As Exception

                        End Try

                        ' Kept in its own Try so the frame call still runs when the top-level call
                        ' throws.
                        Try
                            sCommand = "frames['order'].ActivePriceCapture('" & JsSafe(Symbol) & "','" & JsSafe(Value) & "','" & JsSafe(i) & "');"
                            ocWebBrowserExtend.ExecuteScript(sCommand)
                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception

                End Try

            End If

            ' Bar trade updates run only while BarTradeMain exists. BID maps to "B" and every
            ' other Type to "S", and -1L is passed unchanged to every SetSmartOneClick call.
            If BarTradeMain IsNot Nothing Then
                Try
                    If Type = "BID" Then
                        strGroupSide = "B"
                    Else
                        strGroupSide = "S"
                    End If

                    If BarTrade1 IsNot Nothing Then
                        BarTrade1.SetSmartOneClick(strGroupSide, Symbol, Value, -1L)
                    End If

                    If TemplateList IsNot Nothing AndAlso TemplateList.Templates IsNot Nothing Then
                        ' Every window of every template is scanned, and only buy/sell widgets and
                        ' valsaTec windows get the one-click value. A failed cast or call here is
                        ' caught by the outer Try, which ends the scan for all remaining windows.
                        For Each oTemplate In TemplateList.Templates
                            For Each oModule In oTemplate.Windows
                                If oModule.FeatureTypeId = FeatureType.efinTradeBuySellWidget Then
                                    CType(oModule.Form, efinTradeBuySellWidgetF).wcefinBarTrade1.SetSmartOneClick(strGroupSide, Symbol, Value, -1L)
                                ElseIf oModule.FeatureTypeId = FeatureType.valsaTecWindowInfo Then
                                    CType(oModule.Form, valsaTecF).wcAutoTrade1.SetSmartOneClick(strGroupSide, Symbol, Value, -1L)
                                End If
                            Next
                        Next

                    End If

                Catch ex As Exception
                End Try
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Panel bounds are in parent coordinates, so they are converted to screen coordinates before
    ''' comparing with the screen-based mouse position. The form is made visible only when the
    ''' pointer is over the panel at the moment its visibility changes.
    ''' </summary>
    Private Sub PanelMainIR_VisibleChanged(sender As System.Object, e As System.EventArgs)

        Try
            If PanelMainIR.Parent.RectangleToScreen(PanelMainIR.Bounds).Contains(Control.MousePosition.X, Control.MousePosition.Y) Then
                Visible = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' The menu is filled lazily: opening the dropdown requests service list "1011" asynchronously,
    ''' and items are added in the completion handler. CreateServiceComplete is set only there, so
    ''' each opening before a reply arrives sends another request.
    ''' </summary>
    Private Sub ServicesMenuiTem_DropDownOpening(sender As Object, e As System.EventArgs) Handles ServicesMenuiTem.DropDownOpening
        Try

            If CreateServiceComplete = False Then

                Dim ws As New TorneRel.Libraries.WebService.wsRef.Service
                AddHandler ws.ReturnValueCompleted, AddressOf ws_MenuService_ReturnValueCompleted

                ' All connection settings for the request come from MainConfig, so the menu
                ' request follows the same endpoint, proxy, SOAP and timeout settings as the rest
                ' of the portal.
                ws.Url = MainConfig.WebService
                ws.Proxy = MainConfig.Myproxy
                ws.MyKeepAlive = MainConfig.KeepAlive
                ws.SoapVersion = MainConfig.SoapVersion
                ws.Timeout = MainConfig.TimeoutWS
                ws.MyHttpVersion = MainConfig.ProtocalVersion
                ws.ReturnValueAsync(MainConfig.UserID, "1011", "")
                AddLogsTaggingGetWS("1011", ws.Url)


            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ws_MenuService_ReturnValueCompleted(sender As Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
        Try
            ' The guard is repeated here so that, when several requests were in flight, only the
            ' first reply adds items and later replies do nothing.
            If CreateServiceComplete = False Then
                ' The result is a list of entries split by "|", each as name;tag. For example,
                ' "A;a.aspx|B;b.aspx" adds the items A and B. An entry without ";" is skipped.
                Dim strArray1() As String = e.Result.Split("|")
                For i As Integer = 0 To strArray1.Length - 1
                    Dim strArray2() As String = strArray1(i).Split(";")
                    If strArray2.Length < 2 Then Continue For
                    Dim Items = ServicesMenuiTem.DropDownItems.Add(strArray2(0), Nothing, AddressOf ClickSettingServices_Click)
                    Items.Tag = strArray2(1)
                Next
                CreateServiceComplete = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The clicked item's Tag holds a page path. The URL is MainWeb, then the tag, then "?userid="
    ''' with the current user id, e.g. tag "b.aspx" gives MainWeb &amp; "b.aspx?userid=..." before
    ''' CheckMergeDomainBackslash adjusts the join and DetectOpenLinkUrl opens it.
    ''' </summary>
    Private Sub ClickSettingServices_Click(sender As Object, e As EventArgs)
        Try
            If CType(sender, ToolStripMenuItem).Tag IsNot Nothing Then
                DetectOpenLinkUrl(CheckMergeDomainBackslash(MainConfig.MainWeb & CType(sender, ToolStripMenuItem).Tag & "?userid=" & MainConfig.UserID))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Shown modally; nothing happens when the Smart Alert form was never created.
    ''' </summary>
    Private Sub SmartAlertToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SmartAlertToolStripMenuItem.Click
        If frmSAlert IsNot Nothing Then
            frmSAlert.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Retries the Smart Alert connection while it is down, in bursts. The counter runs 0 to 4 with
    ''' ticks 2 seconds apart, and the tick that finds it above 3 sets a 60-second wait and resets
    ''' it to 0, so there are about four quick retries and then a one-minute pause. Once connected,
    ''' the interval is left as it is.
    ''' </summary>
    Private Sub TimerSmartAlert_Tick(sender As System.Object, e As System.EventArgs) Handles TimerSmartAlert.Tick

        Try
            If frmSAlert IsNot Nothing AndAlso frmSAlert.Ipports1.Connected = False Then

                If i_SmartAlert > 3 Then
                    TimerSmartAlert.Interval = 60000
                    i_SmartAlert = 0
                Else
                    i_SmartAlert += 1
                    TimerSmartAlert.Interval = 2000
                End If

                frmSAlert.SetValueIPPORTSmartAlert()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub ToolStripMenu_BlockTrade_Click(sender As Object, e As EventArgs) Handles BlockTradeSummaryToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BlockTradeSummary, 5, 5, 45, 70, False, "", False)
    End Sub

    ''' <summary>
    ''' The worker thread only marshals back through Invoke, so the caller returns at once while the
    ''' timer setup still runs on the UI thread.
    ''' </summary>
    Private Sub frmConnection_SetValueIpport()
        Try
            Dim o As New Threading.Thread(AddressOf SetValueToIpportProcess)
            o.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetValueToIpportCallback()
    Private Sub SetValueToIpportProcess()
        Try
            Me.Invoke(New SetValueToIpportCallback(AddressOf SetValueToIpportTimerProcess))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Incoming data is refused first, and any earlier pending timer is disposed, so only one
    ''' re-enable is ever pending. Because the field is declared WithEvents, assigning the new Timer
    ''' hooks its Tick to TimerSetValueDataIn_Tick. After 2000 ms that tick restores AcceptData and
    ''' calls SetValueToIpport.
    ''' </summary>
    Private Sub SetValueToIpportTimerProcess()
        Try
            IpportsMain.Ipports.AcceptData = False

            If TimerSetValueDataIn IsNot Nothing Then
                TimerSetValueDataIn.Dispose()
            End If
            TimerSetValueDataIn = New Timer
            TimerSetValueDataIn.Interval = 2000
            TimerSetValueDataIn.Start()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private WithEvents TimerSetValueDataIn As Timer
    ''' <summary>
    ''' Stopping after the work makes the timer one-shot; a new reconnect request creates a fresh
    ''' one.
    ''' </summary>
    Private Sub TimerSetValueDataIn_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerSetValueDataIn.Tick
        Try
            IpportsMain.Ipports.AcceptData = True
            SetValueToIpport()
            TimerSetValueDataIn.Stop()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Called for each received block. The payload is processed only while doActivity is True, but
    ''' the flash timer starts either way, so the indicator shows traffic even when processing is
    ''' paused.
    ''' </summary>
    Private Sub ShowDisplayFlash(ByVal TextB As Byte())
        Try
            If doActivity = True Then
                UpdateReceiveData(TextB)
            End If
            tmFlashRealtimeData.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Stops the older indicator timers. It creates the System.Timers replacements only on the
    ''' first call, at 200 ms for the flash and 1000 ms for the receive summary, so handlers are
    ''' attached once however often this runs. Both timers are left stopped.
    ''' </summary>
    Private Sub InitialTimerFlashRealtimeDataIn()
        Try

            TimerFlashRealtime.Stop()
            TimerRecieve.Stop()
            'Flash Indicator Display Timer()
            If tmFlashRealtimeData Is Nothing Then
                tmFlashRealtimeData = New System.Timers.Timer
                tmFlashRealtimeData.Interval = 200
                AddHandler tmFlashRealtimeData.Elapsed, AddressOf tmFlashRealtimeData_Elapsed
            End If
            tmFlashRealtimeData.Stop()
            If tmReceiveData Is Nothing Then
                tmReceiveData = New System.Timers.Timer
                tmReceiveData = New System.Timers.Timer
                tmReceiveData.Interval = 1000

                AddHandler tmReceiveData.Elapsed, AddressOf tmReceiveData_Elapsed
            End If
            tmReceiveData.Stop()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Elapsed runs on a thread-pool thread; stopping first makes each Start produce a single
    ''' summary update.
    ''' </summary>
    Private Sub tmReceiveData_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try

            tmReceiveData.Stop()
            DoReceiveData()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub DoReceiveDataHandler()
    ''' <summary>
    ''' Marshals to the UI thread before touching the connection form. Pending bytes are added to
    ''' the running total and the total is reformatted with thousands separators, e.g. 1200 plus 50
    ''' pending shows "1,250". value_receive_temp is then reset so the next tick counts only new
    ''' data.
    ''' </summary>
    Private Sub DoReceiveData()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New DoReceiveDataHandler(AddressOf DoReceiveData))
            Else
                frmConnection.TotalReceived = Format(CDbl(CInt(frmConnection.TotalReceived) + value_receive_temp), "#,##0")
                frmConnection.Received = value_receive_temp
                frmConnection.SetLastReceiveMsg(FormatDateForDateTimeServer(MainConfig.DateTimeServer, "yyyy-MM-dd HH:mm:ss"))
                value_receive_temp = 0
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub tmFlashRealtimeData_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            DoFlashRealtimeData()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub DoFlagRealtimeDataHandler()
    ''' <summary>
    ''' Each 200 ms tick toggles the status button. If startup has finished, flashing is enabled
    ''' with "Y", and the button is not yet the flash color, it turns the flash color. Otherwise it
    ''' goes black and the timer stops, so one burst of data gives one flash and then black until
    ''' ShowDisplayFlash starts the timer again.
    ''' </summary>
    Private Sub DoFlashRealtimeData()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New DoFlagRealtimeDataHandler(AddressOf DoFlashRealtimeData))
            Else

                If doEndProcessStartUp AndAlso MainGeneral.DisplayFlashRealTime = "Y" AndAlso ButtonShowStatus.BackColor <> MainColor.Flash Then
                    SetControlBackColor(ButtonShowStatus, MainColor.Flash)
                Else
                    SetControlBackColor(ButtonShowStatus, Color.Black)
                    tmFlashRealtimeData.Stop()
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
End Class
