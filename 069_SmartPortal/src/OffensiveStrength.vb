' Hosts a WebView2-based browser control inside a module form and points it at a portal page whose
' address and options come from per-feature permission values. When a Controller is assigned and
' the user is authorized, LoadTemplate reads those values, builds the browser once with its
' request headers, adjusts visibility for certain user IDs, then starts a short timer whose
' handler navigates on the UI thread. Browser events feed back into the URL label and the window
' caption, while a 1x1 panel is kept near the bottom-left to take focus. Each Sub and Function
' catches its own exceptions and logs type, method, message and line number instead of rethrowing.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Text
Imports System.Threading
Imports System.Timers
Imports System.Web
Imports efinSELECTOR.Business.Utillities
Imports efinTools.Utillities.WebBrowser
Imports Microsoft.Web.WebView2.Core

Partial Public Class OffensiveStrength

    ''' <summary>
    ''' Read only inside InitialWebBrowser when the browser is first created; SetParameter can only
    ''' switch it to True, so once a permission value of Y is seen it stays True for the life of the
    ''' form.
    ''' </summary>
    Public bDisplayRefreshButton As Boolean = False
    ''' <summary>
    ''' Set to True only in the ItemChanged handler's Finally block, so it turns True after the
    ''' first page change is reported even if that handler fails.
    ''' </summary>
    Public bLoaded As Boolean = False
    ''' <summary>
    ''' Replaced by the DEFAULT_URL permission value in SetParameter only when that value is
    ''' non-empty, so an empty permission keeps whatever address was here before.
    ''' </summary>
    Public strDefaultUrl As String = "https://www.portal.example"

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return (MyBase.Controller)
        End Get
        Set(ByVal Value As ModuleController)

            ' The base Controller must be assigned before LoadTemplate runs, because authorization
            ' and the FeatureTypeID-based permission lookups rely on the controller being in
            ' place.
            MyBase.Controller = Value

            'To Set Property for Layout by User
            If Me.Authorize Then
                LoadTemplate()
            Else
                ' Unauthorized users keep the form but lose the whole browser area, since the
                ' browser control is later added into pnlControls.
                SetControlVisibled(pnlControls, False)
            End If

        End Set
    End Property

    Public Overrides Sub NewControl()
        Try
            '<----- Initialize Control
            '* InitializeComponent() is required by the Windows Form Designer 
            InitializeComponent()

            ' The authorization panel starts hidden; nothing in this class shows it again.
            SetControlVisibled(pnlAuthorize, False)

            ' The focus panel must be shrunk to 1x1 and undocked first, otherwise the Left and Top
            ' values set by SetFixBugPanelPosition would be overridden by docking.
            SetPanelFixBugProperty()
            SetFixBugPanelPosition()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            ' Clears all four controller link flags and the matching form flags so this module
            ' offers no link actions; the caption is then rebuilt from FeatureTypeID.
            Controller.Link1 = False
            Controller.Link2 = False
            Controller.Link3 = False
            Controller.Link4 = False

            Me.FormLink = False
            Me.FormLink2 = False
            Me.FormLink3 = False
            Me.FormLink4 = False

            '<----- Set Window Caption Form
            SetTextForm(GetWindowCaption(Me.FeatureTypeID))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub LoadTemplate()

        Try

            If Me.Authorize Then

                ' Order matters: SetParameter fills bDisplayRefreshButton and strDefaultUrl,
                ' InitialWebBrowser reads the flag, and LoadWebBrowser needs the browser control
                ' created just before it.
                SetParameter()
                InitialWebBrowser()
                SetControlsProperties()
                LoadWebBrowser()

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' When LoadTemplate runs on the UI thread, the timer-driven navigation can only run
            ' after this method returns, so the label is cleared here before the navigated URL is
            ' written into it.
            SetControlText(lblWebSiteUrl, "")

            SetFocus()
        End Try

    End Sub

    Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Marshals to the UI thread through Invoke when called from another thread, then sets Visible
    ''' only for the listed control types; any other type is ignored without error.
    ''' </summary>
    Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlVisibledHandler(AddressOf SetControlVisibled)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                If TypeOf oitem Is System.Windows.Forms.Label Then
                    CType(oitem, System.Windows.Forms.Label).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                    CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.Form Then
                    CType(oitem, System.Windows.Forms.Form).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                    CType(oitem, System.Windows.Forms.ToolStripLabel).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                    CType(oitem, System.Windows.Forms.TabPage).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                    CType(oitem, System.Windows.Forms.Button).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.Panel Then
                    CType(oitem, System.Windows.Forms.Panel).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                    CType(oitem, System.Windows.Forms.TextBox).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.ComboBox Then
                    CType(oitem, System.Windows.Forms.ComboBox).Visible = bRet
                ElseIf TypeOf oitem Is System.Windows.Forms.DateTimePicker Then
                    CType(oitem, System.Windows.Forms.DateTimePicker).Visible = bRet
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlsProperties()
        Try

            ' The trimmed, lower-cased user ID is searched with InStr, so a match anywhere inside
            ' the ID, not only an exact match, makes the URL label visible.
            If InStr(MainConfig.UserID.Trim.ToLower, "98-staff01", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "98-staff02", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "98-staff03", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "98-staff04", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "98-staff05", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "88-staff06", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "98-staff07", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.Trim.ToLower, "98-staff08", CompareMethod.Text) > 0 Then
                SetControlVisibled(lblWebSiteUrl, True)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetDisplayFormWidthHeightHandler()
    Private Sub SetDisplayFormWidthHeight()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetDisplayFormWidthHeightHandler(AddressOf SetDisplayFormWidthHeight)
                Me.Invoke(d, New Object() {})
            Else
                ' Reports size as a percentage of MainVar.MaxWidth and MaxHeight; for example a
                ' width of 960 against a maximum of 1920 gives 96000 / 1920 = 50, shown as "Width
                ' : 960.00 (50.00%)".
                Dim dWidthPercent As Double = ((Me.Width * 100) / MainVar.MaxWidth)
                Dim dHeightPercent As Double = ((Me.Height * 100) / MainVar.MaxHeight)
                SetControlText(Me.lblDisplayWidth, "Width : " & Me.Width.ToString("#,##0.00") & " (" & dWidthPercent.ToString("###0.00") & "%)")
                SetControlText(Me.lblDisplayHeight, "Height : " & Me.Height.ToString("#,##0.00") & " (" & dHeightPercent.ToString("###0.00") & "%)")
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub InitialWebBrowser()
        Try
            ' Initialize web browser control 
            If wcWebBrowserWebView2 Is Nothing Then
                wcWebBrowserWebView2 = New ucWebBrowserWebView2
                ' web browser
                With wcWebBrowserWebView2
                    .Dock = DockStyle.Fill
                    .ShowToolStrip = False
                    .AllowZoom = False
                    .AllowRightClick = False
                    .AllowDevToolsEnabled = False
                    ' Script errors are suppressed and zoom, right-click and developer tools are
                    ' turned off for normal users before any page loads.
                    .AreScriptErrorsSuspended = True

                    SetControlVisibled(btnRefresh, bDisplayRefreshButton)

                    ' Unlike the substring check in SetControlsProperties, this needs an exact
                    ' match of the trimmed, lower-cased user ID, and then overrides the
                    ' permission-driven refresh button choice and shows the size panel.
                    If MainConfig.UserID.Trim.ToLower = "98-staff02" OrElse MainConfig.UserID.Trim.ToLower = "98-staff01" OrElse MainConfig.UserID.Trim.ToLower = "88-staff06" OrElse MainConfig.UserID.Trim.ToLower = "98-staff09" Then
                        .AllowDevToolsEnabled = True
                        SetControlVisibled(btnRefresh, True)
                        SetControlVisibled(pnlWidthHeight, True)
                    End If

                    ' Headers are added before the control is placed in pnlControls and before any
                    ' navigation, so the first request already carries them.
                    AddCustomHeaders()

                    pnlControls.Controls.Add(Me.wcWebBrowserWebView2)
                End With
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetParameter()
        Try
            Dim strDisplayRefreshButton As String = ""
            Dim strUrl As String = "https://www.portal.example"

            ' Each permission value is passed through Decode before use; the URL literal above is
            ' overwritten here at once, so strDefaultUrl changes only through the non-empty check.
            strUrl = Decode(GetValuePermission(Me.FeatureTypeID, "DEFAULT_URL"))
            If strUrl <> "" Then
                strDefaultUrl = strUrl
            End If
            strDisplayRefreshButton = Decode(GetValuePermission(Me.FeatureTypeID, "DISPLAY_REFRESH_BUTTON"))
            ' Only Y, after trimming and ignoring case, turns the refresh button on; any other
            ' value leaves the flag as it was.
            If strDisplayRefreshButton.Trim.ToUpper = "Y" Then
                bDisplayRefreshButton = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Marshals to the UI thread through Invoke when needed; a null control is ignored and a null
    ''' text becomes an empty string, and the text is always trimmed before use.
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
                If TypeOf oitem Is System.Windows.Forms.Label Then
                    CType(oitem, System.Windows.Forms.Label).Text = strRet
                ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                    CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Text = strRet
                ElseIf TypeOf oitem Is System.Windows.Forms.Form Then
                    CType(oitem, System.Windows.Forms.Form).Text = strRet
                    ' Forms are repainted at once so the new caption shows even while the UI
                    ' thread stays busy.
                    CType(oitem, System.Windows.Forms.Form).Refresh()
                ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                    CType(oitem, System.Windows.Forms.ToolStripLabel).Text = strRet
                ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                    CType(oitem, System.Windows.Forms.TabPage).Text = strRet
                ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                    CType(oitem, System.Windows.Forms.Button).Text = strRet
                ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                    CType(oitem, System.Windows.Forms.TextBox).Text = strRet
                ElseIf TypeOf oitem Is System.Windows.Forms.ComboBox Then
                    ' A ComboBox receives the text as its selected item rather than as free text.
                    CType(oitem, System.Windows.Forms.ComboBox).SelectedItem = strRet
                ElseIf TypeOf oitem Is System.Windows.Forms.DateTimePicker Then
                    If strRet <> "" AndAlso IsDate(strRet) Then
                        ' The parsed value is reformatted as year-month-day with oGlobalCulture
                        ' and parsed again, which drops any time of day; text that IsDate rejects
                        ' leaves the picker unchanged.
                        CType(oitem, System.Windows.Forms.DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub AddCustomHeaders()
        Try
            ' Clearing first keeps the header set free of duplicates if this method is ever called
            ' again on the same control.
            Me.wcWebBrowserWebView2.CustomHeaders.Clear()

            Me.wcWebBrowserWebView2.CustomHeaders.Add("UserId", MainConfig.UserID)
            Me.wcWebBrowserWebView2.CustomHeaders.Add("SessionWebId", MainConfig.Session_WebID)
            Me.wcWebBrowserWebView2.CustomHeaders.Add("PackageCode", strPackageCode)
            ' Uses the same GetDisplayLimitParam value that LoadWebBrowserProcess puts into the
            ' query string, so header and URL agree.
            Me.wcWebBrowserWebView2.CustomHeaders.Add("LimitDisplayData", GetDisplayLimitParam())

            ' The Authorization header is sent only when a token exists. The token goes only
            ' here, never into the URL.
            If strJwtToken <> "" Then
                Me.wcWebBrowserWebView2.CustomHeaders.Add("Authorization", strJwtToken)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Function GetDisplayLimitParam() As String
        Dim strRet As String = ""

        Try
            strRet = Decode(GetValuePermission(Me.FeatureTypeID, "LIMIT_DISPLAY_DATA"))
            ' An empty or missing permission value falls back to 3_YEAR; if Decode or the lookup
            ' throws, the empty string initialised above is returned instead.
            If strRet = "" Then
                strRet = "3_YEAR"
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return strRet
    End Function

    Private Sub tmLoadWebBrowser_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            ' Stopping the timer in its own handler makes it fire once; the handler runs on a
            ' thread-pool thread, which is why LoadWebBrowserProcess marshals to the UI thread.
            CType(sender, Timers.Timer).Stop()
            sender = Nothing

            LoadWebBrowserProcess()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub LoadWebBrowserProcessHandler()
    ''' <summary>
    ''' Builds the address as strDefaultUrl plus "?PackageCode=" and the package code plus
    ''' "&amp;LimitDisplayData=" and the limit, for example ending in
    ''' "?PackageCode=P1&amp;LimitDisplayData=3_YEAR" when no limit permission is set.
    ''' </summary>
    Private Sub LoadWebBrowserProcess()
        Dim strUrlName As String = ""
        Dim sb As New StringBuilder

        Try
            If Me.InvokeRequired Then
                Dim d As New LoadWebBrowserProcessHandler(AddressOf LoadWebBrowserProcess)
                Me.Invoke(d, New Object() {})
            Else

                strUrlName = Me.strDefaultUrl

                ' An empty strDefaultUrl skips both the navigation and the caption update.
                If strUrlName <> "" Then

                    strUrlName = strUrlName & "?PackageCode=" & strPackageCode & "&LimitDisplayData=" & GetDisplayLimitParam()

                    SetTextForm(GetWindowCaption(Me.FeatureTypeID))

                    ' wcWebBrowserWebView2 must already exist from InitialWebBrowser; otherwise
                    ' this throws and the error is only logged.
                    Me.wcWebBrowserWebView2.Navigate(strUrlName)

                    sb.Clear()
                    sb.Append(strUrlName)
                    SetControlText(Me.lblWebSiteUrl, sb.ToString.Trim)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcWebBrowserWebView2_ClickOpenLinkNewWindow(ByVal strUrl As String, ByVal IsActionNewWindow As Boolean, ByVal IsActionHideTopMenu As Boolean) Handles wcWebBrowserWebView2.ClickOpenLinkNewWindow

        Try
            ' Every link that the browser asks to open in a new window is handed to
            ' DetectOpenLinkUrl with only its URL; the new-window and hide-menu flags are not used
            ' here.
            DetectOpenLinkUrl(strUrl)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub oWebBrowser_ItemChanged(ByVal strUrl As String, ByVal strTitle As String, ByVal uc As UserControl) Handles wcWebBrowserWebView2.ItemChanged
        Try
            ' Labels treat a single & as a mnemonic marker, so each one is doubled to display
            ' literally; lblWebSiteUrl_Click reverses this when copying.
            SetControlText(Me.lblWebSiteUrl, strUrl.Replace("&", "&&"))

            Dim strTitleUrl As String = ""

            ' A page titled "Web", after trimming and ignoring case, counts as having no title:
            ' WebTitle becomes empty and the caption gets no " | title" suffix.
            If strTitle.Trim.ToLower = "Web".Trim.ToLower Then
                strTitle = ""
            Else
                strTitleUrl = " | " & strTitle
            End If

            ' The controller receives the title untrimmed, while the caption gets the same title
            ' after " | ".
            Me.Controller.WebTitle = strTitle
            SetTextForm(GetWindowCaption(Me.FeatureTypeID) & strTitleUrl)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            Me.bLoaded = True
        End Try
    End Sub

#Region "    "

    Private Delegate Sub SetFocusHandler()
    Private Sub tmSetFocus_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            CType(sender, Timers.Timer).Stop()
            sender = Nothing

            SetFocusProcess()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The 1 ms timer defers focusing until the current call returns, and its Elapsed handler then
    ''' goes back to the UI thread through SetFocusProcess.
    ''' </summary>
    Private Sub SetFocus()
        Try
            Dim tm As New Timers.Timer
            tm.Interval = 1
            AddHandler tm.Elapsed, AddressOf tmSetFocus_Elapsed
            tm.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetFocusProcess()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetFocusHandler(AddressOf SetFocusProcess)
                Me.Invoke(d, New Object() {})
            Else
                ' Focus moves to the 1x1 placeholder panel, and the panel is then moved back to
                ' its corner in case the form size has changed.
                Call Me.pnlForFocusFixBug.Focus()

                SetFixBugPanelPosition()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetFixBugPanelPositionHandler()
    Private Sub SetFixBugPanelPosition()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetFixBugPanelPositionHandler(AddressOf SetFixBugPanelPosition)
                Me.Invoke(d, New Object() {})
            Else
                With Me.pnlForFocusFixBug
                    .Left = 1
                    ' Places the panel 9 pixels above the form's bottom edge; for a form height of
                    ' 600 and a panel height of 1, Top = 600 - 1 - 9 = 590.
                    .Top = Me.Height - .Height - 9
                End With

                ' Keeps the URL label 1 pixel to the right of the refresh button, whether or not
                ' that button is visible.
                Me.lblWebSiteUrl.Left = Me.btnRefresh.Left + Me.btnRefresh.Width + 1
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetPanelFixBugProperty()
        Try
            With Me.pnlForFocusFixBug
                .BackColor = System.Drawing.SystemColors.Control
                .Width = 1
                .Height = 1
                ' Undocking lets the explicit Left and Top positions take effect.
                .Dock = DockStyle.None
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub oWebBrowser_MouseDownCompleted(ByVal sender As Object, ByVal e As CoreWebView2WebMessageReceivedEventArgs) Handles wcWebBrowserWebView2.MouseDownCompleted
        Try
            ' A mouse press inside the web page marks this module as active and closes the main
            ' application's menu strip, since the browser consumes the click itself.
            Call MyBase.Active()
            Call frmMainAppRef.CloseMenuStrip()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub oWebBrowser_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcWebBrowserWebView2.SendErrorMsg
        Try
            ' Errors raised inside the browser control are logged in the same way as this form's
            ' own errors.
            AddErrorToLog(SubName & " : " & ErrorMsg)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Call MyBase.Active()

            ' A click already runs on the UI thread, so this navigates straight away with the
            ' current strDefaultUrl and limit value, without the timer delay.
            Me.LoadWebBrowserProcess()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub OffensiveStrength_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Any resize refreshes the width and height labels, which are only visible when
            ' pnlWidthHeight has been shown.
            SetDisplayFormWidthHeight()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub lblWebSiteUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblWebSiteUrl.Click
        Try
            Call MyBase.Active()

            ' Turns the doubled && back into & so the clipboard holds the real URL rather than the
            ' label's display form.
            System.Windows.Forms.Clipboard.SetText(CType(sender, Label).Text.Replace("&&", "&"))
            MsgBox("Copy url link is successfully.", MsgBoxStyle.Information, "Information")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub lblDisplayWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDisplayHeight.Click, lblDisplayWidth.Click
        Try
            ' Clicking either size label only activates the module.
            Call MyBase.Active()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Private Sub LoadWebBrowser()
        Try
            ' A 10 ms single-shot timer defers navigation until the current call chain has
            ' returned; tmLoadWebBrowser_Elapsed stops it and calls LoadWebBrowserProcess.
            Dim tm As New System.Timers.Timer
            tm.Interval = 10
            AddHandler tm.Elapsed, AddressOf tmLoadWebBrowser_Elapsed
            tm.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


End Class
