' Hosts a fund-information web page inside a WebView2 browser control and keeps that page in step
' with the symbol the module has saved. Assigning Controller drives loading: when the user is
' authorized, LoadTemplate resolves the page URL, creates the browser once, shows diagnostic
' labels for a few user IDs and navigates. The page reports back through web messages. A
' "loadcompleted" message starts a short timer that sends startSystem parameters built from
' CustomParameterItem, and "webchangesymbol" stores a symbol the page picked under SYMBOLLIST.
' ChangeSymbol works in the other direction, pushing an app-side symbol into the page and saving
' it. Most UI helpers re-invoke themselves on the UI thread, and the activation, focus and hot-key
' steps run from short-lived one-shot timers.
Imports System.Text
Partial Public Class wcFundInfoF
    Inherits SmartPortal.frmMainModule

    ''' <summary>
    ''' Set to True in the Finally of the ItemChanged handler, so it turns True after the first page
    ''' item change even if the caption update fails.
    ''' </summary>
    Public bLoaded As Boolean = False
    ''' <summary>
    ''' The page address that LoadWebBrowser navigates to. SetParameter overwrites it before each
    ''' load, so this initial value is used only if SetParameter throws before its last assignment.
    ''' </summary>
    Private strDefaultUrl As String = "https://www.obvinex.com"
    ''' <summary>
    ''' Counts ticks of the timer started by RegisSpaceBarFromOther. It is reset to 0 on each call,
    ''' and the timer stops itself once the count reaches 2.
    ''' </summary>
    Private intRegisSpacebarNumber As Integer = 0


#Region "Properties"

    ''' <summary>
    ''' The setter is the entry point for loading. The base is assigned first so that LoadTemplate
    ''' and what it calls (SetParameter, and later GetSaveSymbol through Controller.GetParameter)
    ''' see the new controller.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            Else
                ' Unauthorized users get the browser panel hidden, and no URL is resolved or
                ' navigated.
                SetControlVisibled(pnlControls, False)
            End If

        End Set
    End Property

#End Region


    ''' <summary>
    ''' Runs from the Shown handler, after NewControl has added the base context menu. It hides the
    ''' appearance, copy and print entries and three separators that this module does not use.
    ''' </summary>
    Private Sub SetContentMenu()


        Try
            AppearanceToolStripMenuItem.Visible = False
            CopyToolStripMenuItem.Visible = False
            PrintToolStripMenuItem.Visible = False
            ToolStripSeparatorMain2.Visible = False
            ToolStripAlertSplit.Visible = False
            ToolStripSeparatorMain3.Visible = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The base context menu is added before InitializeComponent, and the 1x1
    ''' focus panel is sized before it is positioned, because SetFixBugPanelPosition reads its
    ''' Height.
    ''' </summary>
    Public Overloads Overrides Sub NewControl()
        Try
            MyBase.AddContextMenu()
            InitializeComponent()
            SetControlVisibled(pnlAuthorize, False)


            SetPanelFixBugProperty()
            SetFixBugPanelPosition()


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the four link flags from Controller. Each Link submenu item whose text equals one of
    ''' the four resource strings gets image 3 when its flag is set and no image otherwise. Items
    ''' with any other text are left untouched. The caption is then refreshed.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            For Each oItem As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case oItem.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            oItem.Image = ImageList1.Images(3)
                        Else
                            oItem.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            oItem.Image = ImageList1.Images(3)
                        Else
                            oItem.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            oItem.Image = ImageList1.Images(3)
                        Else
                            oItem.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            oItem.Image = ImageList1.Images(3)
                        Else
                            oItem.Image = Nothing
                        End If

                End Select
            Next

            SetTextForm(GetWindowCaption(FeatureTypeID))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' When called off the UI thread, it re-invokes itself synchronously through
    ''' ChangeSymbolHandler. StartGetWs and LoadComplete receive the symbol as passed, before it is
    ''' trimmed and upper-cased.
    ''' </summary>
    Public Sub ChangeSymbol(ByVal strSymbol As String)
        Dim strMsg As String = ""
        Dim strScript As String = ""

        Dim strPostMsg As String
        Try
            ' Checked before the thread switch, so an unauthorized form does nothing on either
            ' thread.
            If Authorize = False Then Exit Sub
            If Me.InvokeRequired Then
                Dim d As New ChangeSymbolHandler(AddressOf ChangeSymbol)
                Me.Invoke(d, New Object() {strSymbol})
            Else
                StartGetWs(strSymbol, "FUND")
                LoadComplete(strSymbol, "FUND")
                ' Normalizes the symbol, for example " abc " becomes "ABC". Nothing becomes "" and
                ' returns on the next check.
                If strSymbol Is Nothing Then strSymbol = ""
                strSymbol = strSymbol.Trim.ToUpper
                If strSymbol = "" Then Exit Sub
                If IsPageSymbol(strSymbol) = False Then Exit Sub
                ' Stops when the page already shows this symbol, so the same symbol is not posted
                ' or saved twice.
                If strSymbol = GetSaveSymbol() Then Exit Sub

                ' For "ABC" the script becomes receiveAppEvent.changeSymbol('{"key":
                ' "changeSymbol", "symbol": "ABC"}'); with the JSON passed as a single-quoted
                ' string.
                strMsg = "{""key"": ""changeSymbol"", ""symbol"": """ & strSymbol & """}"
                strPostMsg = "receiveAppEvent.changeSymbol('" & strMsg & "');"

                wcWebBrowserWebView2.ExecuteScript(strPostMsg)
                ' The symbol is saved only after the script has been sent, so GetSaveSymbol
                ' returns it from then on.
                Controller.SetParameter("SYMBOLLIST", strSymbol)
                Controller.Save()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' SetParameter must set strDefaultUrl before LoadWebBrowser reads it, and InitialWebBrowser
    ''' must create the browser before it can be navigated. SetFocus runs in Finally, so focus is
    ''' scheduled even when the user is unauthorized or a step throws.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            If Authorize Then

                SetParameter()
                InitialWebBrowser()
                SetControlsProperties()
                LoadWebBrowser()


            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            SetFocus()
        End Try

    End Sub
    ''' <summary>
    ''' Sets Visible for the listed control types only. Any other type is ignored without an error.
    ''' It re-invokes itself when called off the UI thread.
    ''' </summary>
    Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlVisibledHandler(AddressOf SetControlVisibled)

                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                If TypeOf (oitem) Is System.Windows.Forms.Label Then
                    CType(oitem, System.Windows.Forms.Label).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.ToolStripStatusLabel Then
                    CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.Form Then
                    CType(oitem, System.Windows.Forms.Form).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.ToolStripLabel Then
                    CType(oitem, System.Windows.Forms.ToolStripLabel).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.TabPage Then
                    CType(oitem, System.Windows.Forms.TabPage).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.Button Then
                    CType(oitem, System.Windows.Forms.Button).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.Panel Then
                    CType(oitem, System.Windows.Forms.Panel).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.TextBox Then
                    CType(oitem, System.Windows.Forms.TextBox).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.ComboBox Then
                    CType(oitem, System.Windows.Forms.ComboBox).Visible = bRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.DateTimePicker Then
                    CType(oitem, System.Windows.Forms.DateTimePicker).Visible = bRet
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetControlsProperties()
        Try


            ' The diagnostic panel and labels are shown only when the lower-cased, trimmed user ID
            ' contains one of three fixed IDs. For every other user this method changes nothing.
            If InStr(MainConfig.UserID.Trim.ToLower, "98-user01", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "98-user02", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "98-user03", CompareMethod.Text) > 0 Then
                SetControlVisibled(pnlWidthHeight, True)
                SetControlVisibled(lblWebSiteUrl, True)
                SetControlVisibled(lblCloseLink, True)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub


    ''' <summary>
    ''' Shows the form size as a percentage of MainVar.MaxWidth and MainVar.MaxHeight. For example,
    ''' a width of 960 against a maximum of 1920 gives 960*100/1920 = 50, shown as "Width : 960.00
    ''' (50.00%)".
    ''' </summary>
    Private Sub SetDisplayFormWidthHeight()
        Dim dHeightPercent As Double
        Dim dWidthPercent As Double
        Try
            If Me.InvokeRequired Then

                Dim d As New SetDisplayFormWidthHeightHandler(AddressOf SetDisplayFormWidthHeight)
                Me.Invoke(d, New Object() {})
            Else


                dWidthPercent = (Me.Width * 100) / MainVar.MaxWidth
                dHeightPercent = (Me.Height * 100) / MainVar.MaxHeight
                SetControlText(lblDisplayWidth, "Width : " & Me.Width.ToString("#,##0.00") & " (" & dWidthPercent.ToString("###0.00") & "%)")
                SetControlText(lblDisplayHeight, "Height : " & Me.Height.ToString("#,##0.00") & " (" & dHeightPercent.ToString("###0.00") & "%)")

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Creates the browser only when the field is Nothing, so repeated LoadTemplate calls reuse the
    ''' same control. Assigning the field attaches the Handles-clause event handlers of this class
    ''' to the new instance. Toolbar, zoom, right-click and dev tools are turned off, and script
    ''' errors are suppressed before the browser is docked to fill pnlControls.
    ''' </summary>
    Private Sub InitialWebBrowser()
        Try
            If wcWebBrowserWebView2 Is Nothing Then
                With Me
                    .wcWebBrowserWebView2 = New efinTools.Utillities.WebBrowser.ucWebBrowserWebView2
                    .wcWebBrowserWebView2.Dock = DockStyle.Fill
                    .wcWebBrowserWebView2.ShowToolStrip = False
                    .wcWebBrowserWebView2.AllowZoom = False
                    .wcWebBrowserWebView2.AllowRightClick = False
                    .wcWebBrowserWebView2.AllowDevToolsEnabled = False
                    .wcWebBrowserWebView2.AreScriptErrorsSuspended = True
                    pnlControls.Controls.Add(.wcWebBrowserWebView2)
                End With
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the page URL. It takes the decoded DEFAULT_URL permission value. When that value is
    ''' empty or "N" (trimmed, any case), it falls back to MainConfig.MainWeb followed by
    ''' "html5/STP/FundInfo". On an exception strDefaultUrl keeps its previous value.
    ''' </summary>
    Private Sub SetParameter()
        Try
            Dim strUrl As String = "https://www.obvinex.com"

            strUrl = Decode(GetValuePermission(FeatureTypeID, "DEFAULT_URL"))
            If strUrl.Trim.ToUpper = "N" OrElse strUrl = "" Then
                strUrl = MainConfig.MainWeb & "html5/STP/FundInfo"
            End If

            ' Only a numeric Customer_ID equal to 0 converts the URL: for example, "0" converts
            ' it, while "" or "12" leave it unchanged.
            If MainConfig.Customer_ID <> "" AndAlso IsNumeric(MainConfig.Customer_ID) AndAlso CInt(MainConfig.Customer_ID) = 0 Then
                strUrl = ConvertUrlToHttps(strUrl)
            End If

            strDefaultUrl = strUrl
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Sets the browser control's WebView2 property to Nothing. The browser control itself is not
    ''' removed from pnlControls here.
    ''' </summary>
    Public Sub ClearWebView()
        Try
            If Not wcWebBrowserWebView2 Is Nothing Then
                wcWebBrowserWebView2.WebView2 = Nothing
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The text is trimmed and a null text becomes "", while a null control is ignored. A ComboBox
    ''' selects the matching item instead of taking text. A Form is also refreshed so the new
    ''' caption repaints.
    ''' </summary>
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlTextHandler(AddressOf SetControlText)

                Me.Invoke(d, New Object() {oitem, strRet})
            Else
                If oitem Is Nothing Then Exit Sub
                If strRet Is Nothing Then strRet = ""
                strRet = strRet.Trim
                If TypeOf (oitem) Is System.Windows.Forms.Label Then
                    CType(oitem, System.Windows.Forms.Label).Text = strRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.ToolStripStatusLabel Then
                    CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Text = strRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.Form Then
                    CType(oitem, System.Windows.Forms.Form).Text = strRet
                    CType(oitem, System.Windows.Forms.Form).Refresh()
                ElseIf TypeOf (oitem) Is System.Windows.Forms.ToolStripLabel Then
                    CType(oitem, System.Windows.Forms.ToolStripLabel).Text = strRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.TabPage Then
                    CType(oitem, System.Windows.Forms.TabPage).Text = strRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.Button Then
                    CType(oitem, System.Windows.Forms.Button).Text = strRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.TextBox Then
                    CType(oitem, System.Windows.Forms.TextBox).Text = strRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.ComboBox Then
                    CType(oitem, System.Windows.Forms.ComboBox).SelectedItem = strRet
                ElseIf TypeOf (oitem) Is System.Windows.Forms.DateTimePicker Then
                    ' A DateTimePicker takes only text that parses as a date. The value is
                    ' formatted as yyyy-MM-dd with oGlobalCulture and parsed again, which drops
                    ' the time part.
                    If strRet <> "" AndAlso IsDate(strRet) Then
                        CType(oitem, System.Windows.Forms.DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Every new-window link click from the page goes to DetectOpenLinkUrl. The new-window and
    ''' hide-menu flags are not used.
    ''' </summary>
    Private Sub wcWebBrowserWebView2_ClickOpenLinkNewWindow(strUrl As String, IsActionNewWindow As Boolean, IsActionHideTopMenu As Boolean) Handles wcWebBrowserWebView2.ClickOpenLinkNewWindow
        Try
            DetectOpenLinkUrl(strUrl)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Resets the caption to the plain window caption, which replaces the " | Loading..." suffix
    ''' that LoadWebBrowser set.
    ''' </summary>
    Private Sub oWebBrowser_ItemChanged(ByVal strUrl As String, ByVal strTitle As String, ByVal uc As UserControl) Handles wcWebBrowserWebView2.ItemChanged
        Try
            SetTextForm(GetWindowCaption(FeatureTypeID))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bLoaded = True
        End Try

    End Sub
    ''' <summary>
    ''' Posts strTrademanToken to the page, with its [SAVE_SYMBOL] placeholder replaced by the saved
    ''' symbol. It then starts the "FUND" service calls for that same symbol.
    ''' </summary>
    Private Sub PostMessage()

        Dim strMsg As String = ""

        Try
            If Me.InvokeRequired Then
                Dim d As New PostMessageHandler(AddressOf PostMessage)
                Me.Invoke(d, New Object() {})
            Else
                strMsg = "window.postMessage(" & strTrademanToken.Replace("[SAVE_SYMBOL]", GetSaveSymbol()) & ");"
                wcWebBrowserWebView2.ExecuteScript(strMsg)

                ' Logging of this step happens for a single fixed user ID only.
                If MainConfig.UserID.ToLower() = "98-user01" Then
                    AddErrorToLog("Fund Info : Post Message")
                End If
                Dim strOldSymbol As String = GetSaveSymbol()

                StartGetWs(strOldSymbol, "FUND")
                LoadComplete(strOldSymbol, "FUND")

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' Picks the fund in this order: the saved SYMBOLLIST value if the page takes it (IsPageSymbol), else
    ''' strDefaultFundSymbol. The default is returned even when it is not listed. On an exception
    ''' the result is "".
    ''' </summary>
    Public Function GetSaveSymbol() As String
        Dim strSymbolNvdr As String = ""
        ' Starts as strDefaultFundSymbol, so both inner branches below end with the default
        ' symbol.
        Dim strOldSymbolNvdr As String = strDefaultFundSymbol
        Dim strOldSymbolListNvdr As String = ""

        Try
            ' A missing SYMBOLLIST parameter comes back as Nothing and is treated as "".
            strOldSymbolListNvdr = Controller.GetParameter("SYMBOLLIST", Nothing) : If strOldSymbolListNvdr Is Nothing Then strOldSymbolListNvdr = ""

            ' The saved value is returned exactly as stored. Values saved by ChangeSymbol are
            ' upper-cased, while values saved from a webchangesymbol message are stored as the
            ' page sent them.
            If strOldSymbolListNvdr <> "" AndAlso IsPageSymbol(strOldSymbolListNvdr) Then
                strSymbolNvdr = strOldSymbolListNvdr
            Else

                If strOldSymbolNvdr <> "" AndAlso arrSymbolListFund.Contains(strOldSymbolNvdr) Then
                    strSymbolNvdr = strOldSymbolNvdr
                Else
                    strSymbolNvdr = strDefaultFundSymbol
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strSymbolNvdr
    End Function

    ''' <summary>A symbol the page takes: a fund of the fund list (Stock Analysis takes the stocks).</summary>
    Protected Overridable Function IsPageSymbol(ByVal strSymbol As String) As Boolean
        Return arrSymbolListFund.Contains(strSymbol)
    End Function

    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a pool thread, which is why SetFocusProcess marshals
    ''' to the UI thread. Stopping on the first elapse makes the timer one-shot. Clearing sender
    ''' only clears the local parameter.
    ''' </summary>
    Private Sub tmSetFocus_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing
            SetFocusProcess()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Defers focusing through a 1 ms one-shot timer so it runs after the current call, such as
    ''' LoadTemplate, returns. Each call creates its own timer.
    ''' </summary>
    Private Sub SetFocus()
        Try
            Dim tmSetFocus As New System.Timers.Timer
            AddHandler tmSetFocus.Elapsed, AddressOf tmSetFocus_Elapsed
            tmSetFocus.Interval = 1
            tmSetFocus.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Re-registers the spacebar when the form loses activation. The form repaints only when its
    ''' color actually changes.
    ''' </summary>
    Public Overrides Sub Deactive()
        Try

            RegisSpacebar()
            If Me.FormColor <> MainColor.DeActiveFormColor Then
                Me.FormColor = MainColor.DeActiveFormColor
                Me.FontColor = MainColor.TitleFontColor

                Me.Invalidate()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Registers the spacebar now, then again on two more timer ticks about 100 ms apart. The trace
    ''' is: tick 1 sets the count to 1 and registers; tick 2 sets it to 2, stops the timer and still
    ''' registers. Each tick also calls RegisterHotKeyApp with the handle value 200.
    ''' </summary>
    Public Sub RegisSpaceBarFromOther()
        Try
            RegisSpacebar()
            intRegisSpacebarNumber = 0
            Dim Timer As New System.Windows.Forms.Timer
            With Timer
                .Interval = 100
                AddHandler .Tick, AddressOf tmRegisSpacebar_Tick
                .Start()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Unregisters the spacebar while the form is active. The repaint also happens when the active
    ''' and inactive colors are equal, so the focus and repaint step still runs in that case.
    ''' </summary>
    Public Overrides Sub Active()
        Try
            MyBase.Active()
            UnRegisSpacebar()
            If Me.FormColor <> MainColor.ActiveFormColor OrElse MainColor.ActiveFormColor = MainColor.DeActiveFormColor Then
                Me.FormColor = MainColor.ActiveFormColor
                Me.FontColor = MainColor.TitleFontColor
                If Not RefControl Is Nothing Then
                    RefControl.focus()
                End If
                Me.Invalidate()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so this defers activation until after the
    ''' current message is handled. The tick calls MyBase.Active, not this class's Active override.
    ''' </summary>
    Public Sub SetAutoActive()
        Try
            Dim Timer As New System.Windows.Forms.Timer
            With Timer
                .Interval = 1
                AddHandler .Tick, AddressOf tmAutoActive_Tick
                .Start()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The count is checked before registering, so the tick that stops the timer still registers.
    ''' </summary>
    Private Sub tmRegisSpacebar_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            intRegisSpacebarNumber += 1
            If intRegisSpacebarNumber >= 2 Then
                CType(sender, System.Windows.Forms.Timer).Stop()
                sender = Nothing
            End If
            RegisSpacebar()
            frmMainAppRef.RegisterHotKeyApp(New IntPtr(200))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' One-shot timer: it stops on the first tick and then activates through the base class only,
    ''' without the spacebar and color steps of the override.
    ''' </summary>
    Private Sub tmAutoActive_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CType(sender, System.Windows.Forms.Timer).Stop()
            sender = Nothing
            MyBase.Active()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Moves focus to the 1x1 panel and then re-positions it, because the form height may have
    ''' changed since NewControl.
    ''' </summary>
    Private Sub SetFocusProcess()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetFocusHandler(AddressOf SetFocusProcess)
                Me.Invoke(d, New Object() {})
            Else
                pnlForFocusFixBug.Focus()
                SetFixBugPanelPosition()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Pins the panel near the bottom-left corner. For example, a form height of 400 with a panel
    ''' height of 1 gives Top = 400 - 1 - 9 = 390.
    ''' </summary>
    Private Sub SetFixBugPanelPosition()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetFixBugPanelPositionHandler(AddressOf SetFixBugPanelPosition)
                Me.Invoke(d, New Object() {})
            Else

                pnlForFocusFixBug.Left = 1
                pnlForFocusFixBug.Top = Me.Height - pnlForFocusFixBug.Height - 9
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' A 1x1 panel with no docking, so the Left and Top values set in SetFixBugPanelPosition take
    ''' effect.
    ''' </summary>
    Private Sub SetPanelFixBugProperty()
        Try
            pnlForFocusFixBug.BackColor = SystemColors.Control
            pnlForFocusFixBug.Width = 1
            pnlForFocusFixBug.Height = 1
            pnlForFocusFixBug.Dock = DockStyle.None
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' A mouse-down inside the page activates the form through the base class, unregisters the
    ''' spacebar and closes both this module's context menu and the main menu strip.
    ''' </summary>
    Private Sub oWebBrowser_MouseDownCompleted(ByVal sender As Object, ByVal e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles wcWebBrowserWebView2.MouseDownCompleted
        Try
            MyBase.Active()
            UnRegisSpacebar()
            ContextMenuStrip1.Hide()
            frmMainAppRef.CloseMenuStrip()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Forwards error reports raised by the browser control to the application log.
    ''' </summary>
    Private Sub oWebBrowser_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcWebBrowserWebView2.SendErrorMsg
        Try
            AddErrorToLog(SubName & " : " & ErrorMsg)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Re-registers the spacebar on close, as Deactive does.
    ''' </summary>
    Private Sub wcFundInfoF_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            RegisSpacebar()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the size labels current on every resize, even while the diagnostic panel is hidden.
    ''' </summary>
    Private Sub OffensiveStrength_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Try
            SetDisplayFormWidthHeight()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the two-line URL text to the clipboard. The "&amp;&amp;" pairs are turned back into
    ''' "&amp;" so the copied URLs keep single ampersands.
    ''' </summary>
    Private Sub lblWebSiteUrl_Click(sender As Object, e As EventArgs) Handles lblWebSiteUrl.Click
        Dim lblTemp As Label
        Try
            MyBase.Active()
            lblTemp = CType(sender, Label)
            Clipboard.SetText(lblTemp.Text.Replace("&&", "&"))
            MsgBox("Copy url link is successfully.", MsgBoxStyle.Information, "Information")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub lblDisplayWidth_Click(sender As Object, e As EventArgs) Handles lblDisplayWidth.Click, lblDisplayHeight.Click
        Try
            MyBase.Active()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Each load appends a new GUID query value, for example "?t=" followed by the GUID, so every
    ''' navigation URL is distinct. The caption shows " | Loading..." until the ItemChanged handler
    ''' resets it.
    ''' </summary>
    Private Sub LoadWebBrowser()
        Dim strUrl As String = ""
        Dim strTitle As String = ""
        Dim stbHead As New StringBuilder

        Try

            strUrl = strDefaultUrl & "?t=" & Guid.NewGuid.ToString

            If strUrl <> "" Then
                If Not wcWebBrowserWebView2 Is Nothing Then
                    strTitle = GetWindowCaption(FeatureTypeID)
                    SetTextForm(strTitle & " | Loading...")

                    wcWebBrowserWebView2.Navigate(strUrl)
                    ' When booBudistDate is set, switches the current thread's culture to en-GB
                    ' after navigating. This affects later date and number formatting on this
                    ' thread.
                    If booBudistDate = True Then System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")

                    ' The diagnostic label gets the page URL and the fund web service URL on two
                    ' lines.
                    stbHead.Clear()
                    stbHead.Append(strUrl)
                    stbHead.Append(vbCrLf)
                    stbHead.Append(MainConfig.WebServiceFundUrl)

                    SetControlText(lblWebSiteUrl, stbHead.ToString.Trim)


                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' A message containing both braces is parsed as JSON, and its key field selects the action.
    ''' Any other non-empty string is used whole as the key, so a plain "loadcompleted" also works.
    ''' An empty message or "{}" does nothing. Keys are matched after trimming and lower-casing.
    ''' </summary>
    Private Sub wcWebBrowserWebView2_WebMessageReceived(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles wcWebBrowserWebView2.WebMessageReceived
        Dim oRaiseDataItem As AnalysisRaiseDataItemFromWeb = Nothing
        Dim oData As AnalysisRaiseDataItem = Nothing
        Dim strKey As String = ""
        Dim strValue As String = ""
        Dim strReportType As String = ""
        Dim strContent As String = ""

        Try

            strContent = e.TryGetWebMessageAsString().ToString : If strContent Is Nothing Then strContent = ""

            If strContent <> "" Then
                If strContent = "{}" Then Exit Sub
                If strContent <> "" AndAlso InStr(strContent, "}", CompareMethod.Text) > 0 AndAlso InStr(strContent, "{", CompareMethod.Text) > 0 Then
                    oData = Newtonsoft.Json.JsonConvert.DeserializeObject(Of AnalysisRaiseDataItem)(strContent)
                Else
                    strKey = strContent

                End If
                If Not oData Is Nothing Then
                    strKey = oData.key
                End If

                If Not oData Is Nothing AndAlso Not oData.data Is Nothing Then
                    strValue = Newtonsoft.Json.JsonConvert.SerializeObject(oData.data, Newtonsoft.Json.Formatting.Indented)
                End If
                If strKey Is Nothing Then strKey = ""
                strKey = strKey.Trim.ToLower
                Select Case strKey.Trim.ToLower
                    ' The page signals it is ready. A 50 ms one-shot timer then sends startSystem
                    ' parameters, so the script call happens after this handler returns.
                    Case "loadcompleted"
                        Dim oTimer As New System.Windows.Forms.Timer
                        AddHandler oTimer.Tick, AddressOf tmInitializeParam_Tick
                        oTimer.Interval = 50
                        oTimer.Start()
                    Case "externallink"
                        If oData.url <> "" Then
                            strValue = oData.url
                            DetectOpenLinkUrl(strValue)
                        End If

                    ' Hands the fact-sheet URL to the main form together with the currently saved
                    ' symbol, not a symbol taken from the message.
                    Case "clickfactsheet"
                        If oData.url <> "" Then
                            strValue = oData.url
                            frmMainAppRef.DownloadFundFactSheet(GetSaveSymbol(), strValue)
                        End If


                    ' Saves the page's symbol as sent, without trimming, upper-casing or an
                    ' IsPageSymbol check, and does not post it back to the page. Because
                    ' ChangeSymbol compares against GetSaveSymbol, a later app-side change to this
                    ' same symbol is skipped.
                    Case "webchangesymbol"
                        If oData.symbol <> "" Then
                            strValue = oData.symbol


                            Controller.SetParameter("SYMBOLLIST", strValue)
                            Controller.Save()
                            StartGetWs(strValue, "FUND")
                            LoadComplete(strValue, "FUND")
                        End If
                End Select

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sends the start parameters to the page. CustomParameterItem takes its MainConfig values when
    ''' constructed, which happens at method entry. Only symbol is set here, from GetSaveSymbol. The
    ''' JSON is passed in single quotes, for example
    ''' receiveAppEvent.startSystem('{"user_id":...,"symbol":"ABC"}').
    ''' </summary>
    Private Sub InitializeParam()
        Dim oParam As New CustomParameterItem
        Dim strData As String = ""

        Dim strMsg As String
        Try
            If Me.InvokeRequired Then
                Dim d As New InitializeParamHandler(AddressOf InitializeParam)
                Me.Invoke(d, New Object() {})
            Else

                oParam.symbol = GetSaveSymbol()

                strData = Newtonsoft.Json.JsonConvert.SerializeObject(oParam)
                strMsg = "receiveAppEvent.startSystem('" & strData & "');"

                wcWebBrowserWebView2.ExecuteScript(strMsg)
                AddErrorToLog("Fund Info => Param : " & oParam.symbol)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Resends the start parameters on demand, through the same path as the loadcompleted message.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            InitializeParam()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Hides the diagnostic panel and labels that SetControlsProperties shows for the listed user
    ''' IDs.
    ''' </summary>
    Private Sub lblCloseLink_Click(sender As Object, e As EventArgs) Handles lblCloseLink.Click

        Try
            MyBase.Active()
            SetControlVisibled(lblWebSiteUrl, False)
            SetControlVisibled(lblCloseLink, False)
            SetControlVisibled(pnlWidthHeight, False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub frmFundInfoF_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        SetContentMenu()
    End Sub

    ''' <summary>
    ''' One-shot: it stops on the first tick, sends the start parameters, then reports the load
    ''' complete for the saved symbol.
    ''' </summary>
    Private Sub tmInitializeParam_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CType(sender, System.Windows.Forms.Timer).Stop()
            sender = Nothing
            InitializeParam()
            LoadComplete(GetSaveSymbol(), "FUND")

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#Region "Delegate"

    ''' <summary>
    ''' Signatures match the methods that pass themselves to Me.Invoke, so each call can re-run on
    ''' the UI thread with the same arguments.
    ''' </summary>
    Private Delegate Sub ChangeSymbolHandler(ByVal strSymbol As String)
    Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Delegate Sub SetDisplayFormWidthHeightHandler()
    Private Delegate Sub InitializeParamHandler()
    Private Delegate Sub PostMessageHandler()
    Private Delegate Sub SetFocusHandler()
    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    Private Delegate Sub SetFixBugPanelPositionHandler()

#End Region

#Region "Class"
    ''' <summary>
    ''' Newtonsoft serializes these public fields under their own names, which become the JSON
    ''' property names the page receives. The field values are read when an instance is created, so
    ''' a new instance picks up the current configuration.
    ''' </summary>
    Public Class CustomParameterItem
        Public user_id As String = MainConfig.UserID
        Public broker_id As String = MainConfig.Customer_UserID
        Public customer_id As String = MainConfig.Customer_ID
        Public session_webid As String = MainConfig.Session_WebID
        Public session_takeover As String = MainConfig.Session_takeover
        Public api_url As String = MainConfig.WebServiceFundUrl
        Public token As String = strFundApiSecretKey

        Public version As String = Application.ProductVersion


        ''' <summary>
        ''' Empty until InitializeParam sets it from GetSaveSymbol.
        ''' </summary>
        Public symbol As String = ""
    End Class
#End Region
End Class
