''' <summary>
''' Hosts a WebView2-based browser in a resizable form that opens a portal page and reacts to
''' messages the page posts back. ShowForm runs from Load and sizes the window from screen-size
''' percentages. On its first run only, ShowForm also builds the browser, shows the size/URL panel
''' for selected user IDs and navigates to strDefaultUrl plus query parameters. Shown nudges the
''' width by one pixel and restores it on a timer, and a second timer moves focus to a 1x1 panel.
''' Because System.Timers callbacks run off the UI thread, most helpers marshal through Invoke. A
''' page message keyed request_restart_application sets bRestartApplication and DialogResult OK, and
''' activate_success sets bIsActivateSuccess; messages from any other origin are dropped.
''' </summary>
Public Class frmBuyPackageF
    Inherits frmMainModule

#Region "Private Delegate Sub"

    ''' <summary>
    ''' Parameterless and two-argument delegate types used with Control.Invoke, so the same method
    ''' can re-enter itself, or its Process twin, on the UI thread when called from a timer thread.
    ''' </summary>
    Private Delegate Sub SetFocusHandler()
    Private Delegate Sub SetFixBugPanelPositionHandler()
    Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    Private Delegate Sub SetSizeWindowHandler()
    Private Delegate Sub SetDisplayFormWidthHeightHandler()
    Private Delegate Sub DisplayThisFormHandler()

#End Region

#Region "Private ReadOnly Property"

    ''' <summary>
    ''' Created lazily by InitialWebBrowser, so it stays Nothing until ShowForm's first run.
    ''' </summary>
    Friend WithEvents oWebBrowser As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 = Nothing
    ''' <summary>
    ''' Set in ShowForm's Finally, so browser creation and navigation happen at most once per form
    ''' instance, even if that first attempt threw.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Percentages of MainVar.MaxWidth and MaxHeight that SetSizeWindow uses for the window size.
    ''' </summary>
    Private dblFixPercentWidth As Double = 85
    Private dblFixPercentHight As Double = 95
    Private WithEvents tmLoadWebBrowser As Timer
    ''' <summary>
    ''' Serves both as the navigation base in LoadWebBrowser and as the only accepted origin in
    ''' IsMessageFromDefaultSite, so changing it changes both.
    ''' </summary>
    Public strDefaultUrl As String = "https://www.portal.example"
    Private bHaveResized As Boolean = False
    ''' <summary>
    ''' -1 marks "not captured yet"; ResizeForm stores the form's width here on its first run, and
    ''' ResizeFormProcess restores to it.
    ''' </summary>
    Private dblOriginalWidth As Double = -1

    Private Delegate Sub ResizeForProcessHandler()

    Private WithEvents tmResize As Timers.Timer = Nothing
    ''' <summary>
    ''' Public so the caller can read it after the form closes; only a request_restart_application
    ''' web message sets it True, while Load and Shown reset it.
    ''' </summary>
    Public bRestartApplication As Boolean = False

#End Region

#Region "Sub/Function"

    Public Sub New()
        MyBase.New()

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' The authorize panel starts hidden; nothing in this class shows it again.
            SetControlVisibled(Me.pnlAuthorize, False)

            userResizable = True
            FormColor = MainColor.ActiveFormColor
            BorderColor = MainColor.BorderFormColor
            ' The 1x1 focus panel is configured before it is positioned, because
            ' SetFixBugPanelPosition uses its height.
            SetPanelFixBugProperty()
            SetFixBugPanelPosition()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub Active()

    End Sub

    ''' <summary>
    ''' Shrinks pnlForFocusFixBug to one pixel with no docking, so it can take keyboard focus while
    ''' staying practically invisible.
    ''' </summary>
    Private Sub SetPanelFixBugProperty()
        Try
            pnlForFocusFixBug.BackColor = System.Drawing.SystemColors.Control
            pnlForFocusFixBug.Width = 1
            pnlForFocusFixBug.Height = 1
            pnlForFocusFixBug.Dock = System.Windows.Forms.DockStyle.None
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetSizeWindow()
        Try

            ' Assigned before the thread check, so it is set on the calling thread as well as on
            ' the re-entry.
            BuildIn = True
            If Me.InvokeRequired Then
                Invoke(New SetSizeWindowHandler(AddressOf SetSizeWindow))
            Else
                ' Double results are rounded into Integers; with MaxWidth 1920 and MaxHeight 1040
                ' the size is 1632 by 988.
                Dim intWidth As Integer = MainVar.MaxWidth * dblFixPercentWidth / 100
                Dim intHeight As Integer = MainVar.MaxHeight * dblFixPercentHight / 100

                Me.MaximumSize = New Size(MainVar.MaxWidth, MainVar.MaxHeight)
                Me.Width = intWidth
                Me.Height = intHeight

                ' Centres horizontally: (1920 - 1632) / 2 = 144; vertically the form is pinned to
                ' MainVar.TopPos instead of centred.
                Me.Left = ((MainVar.MaxWidth - Me.Width) / 2)
                Me.Top = CDbl(MainVar.TopPos)
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub InitialWebBrowser()
        Try

            ' Guarded so repeated calls never add a second browser to pnlControls.
            If (oWebBrowser Is Nothing) Then
                With Me
                    ' Toolbar, zoom, right-click menu and dev tools are turned off, and script
                    ' errors are suppressed, so the user sees only the page content.
                    .oWebBrowser = New efinTools.Utillities.WebBrowser.ucWebBrowserWebView2
                    .oWebBrowser.Dock = DockStyle.Fill
                    .oWebBrowser.ShowToolStrip = False
                    .oWebBrowser.AllowZoom = False
                    .oWebBrowser.AllowRightClick = False
                    .oWebBrowser.AllowDevToolsEnabled = False
                    .oWebBrowser.AreScriptErrorsSuspended = True
                    Me.pnlControls.Controls.Add(.oWebBrowser)
                End With
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Thread-safe visibility setter: off the UI thread it blocks on Invoke until
    ''' SetControlVisibledProcess has run.
    ''' </summary>
    Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlVisibledHandler(AddressOf SetControlVisibledProcess), New Object() {oitem, bRet})
            Else
                SetControlVisibledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only the listed control types are handled; any other object, including Nothing, is silently
    ''' ignored.
    ''' </summary>
    Private Sub SetControlVisibledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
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
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Normalises input before marshalling: a Nothing target is ignored, and Nothing text becomes
    ''' an empty string. Text is always trimmed, so leading or trailing spaces never reach a
    ''' control.
    ''' </summary>
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If (oitem Is Nothing) Then
                Exit Sub
            End If
            If (strRet Is Nothing) Then
                strRet = ""
            End If
            strRet = strRet.Trim

            If Me.InvokeRequired Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Form Then
                ' Forms are refreshed right away so the new caption is painted even while the UI
                ' thread stays busy.
                CType(oitem, System.Windows.Forms.Form).Text = strRet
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
                ' For a ComboBox the text picks a SelectedItem rather than setting typed text, so
                ' a value not in the list selects nothing.
                CType(oitem, System.Windows.Forms.ComboBox).SelectedItem = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.DateTimePicker Then
                ' Empty or unparsable text leaves the picker unchanged. A valid value is formatted
                ' as yyyy-MM-dd and parsed again, which drops the time part, so the picker holds
                ' midnight of that day.
                If (strRet <> "") AndAlso (IsDate(strRet)) Then
                    CType(oitem, System.Windows.Forms.DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlsProperties()
        Try
            ' The size panel is hidden by default; only the user IDs matched below get it and the
            ' URL label.
            SetControlVisibled(pnlWidthHeight, False)

            ' Each test is a case-insensitive substring match on the trimmed user ID, so any ID
            ' containing one of these fragments qualifies, not only an exact match.
            If (InStr(MainConfig.UserID.Trim.ToLower, "98-usera", CompareMethod.Text) > 0) OrElse _
            (InStr(MainConfig.UserID.Trim.ToLower, "98-userb", CompareMethod.Text) > 0) OrElse _
            (InStr(MainConfig.UserID.Trim.ToLower, "98-userc", CompareMethod.Text) > 0) OrElse _
            (InStr(MainConfig.UserID.Trim.ToLower, "98-userd", CompareMethod.Text) > 0) OrElse _
            (InStr(MainConfig.UserID.Trim.ToLower, "98-usere", CompareMethod.Text) > 0) OrElse _
            (InStr(MainConfig.UserID.Trim.ToLower, "88-sp01", CompareMethod.Text) > 0) OrElse _
            (InStr(MainConfig.UserID.Trim.ToLower, "98-userf", CompareMethod.Text) > 0) OrElse _
            (InStr(MainConfig.UserID.Trim.ToLower, "98-userg", CompareMethod.Text) > 0) Then
                SetControlVisibled(pnlWidthHeight, True)
                SetControlVisibled(lblWebSiteUrl, True)
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs the registration counterparts of the UnRegis calls made in Shown, so closing restores
    ''' what showing suspended. When a restart is pending (bIsRestartApplication), the form exits
    ''' without re-registering.
    ''' </summary>
    Private Sub frmBuyPackageF_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If bIsRestartApplication Then
                Exit Sub
            End If

            RegisSpacebar()
            RegisterHotKeyForWebBrowser()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Clears any earlier restart request before showing, so a reused form instance does not report
    ''' a stale one.
    ''' </summary>
    Private Sub frmRestartApplicationF_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            bRestartApplication = False
            ShowForm()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the window is sized and made visible first. Then, only on the first call, the
    ''' browser is created before SetControlsProperties and LoadWebBrowser, since navigation needs
    ''' oWebBrowser to exist. Focus is moved last, after Show.
    ''' </summary>
    Public Sub ShowForm()
        Try
            SetSizeWindow()
            DisplayThisForm()

            If Not bLoaded Then
                InitialWebBrowser()
                SetControlsProperties()
                LoadWebBrowser()
            End If

            Me.Show()
            SetFocus()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' In Finally so a failure in the first load still counts as loaded; later calls will
            ' not retry building or navigating.
            bLoaded = True
        End Try
    End Sub

    ''' <summary>
    ''' Defers focusing with a 1 ms one-shot timer so it runs after the current UI work finishes.
    ''' The timer stops itself in tmSetFocus_Elapsed, and each call creates a new timer.
    ''' </summary>
    Private Sub SetFocus()
        Try
            Dim tmSetFocus As New System.Timers.Timer()
            AddHandler tmSetFocus.Elapsed, AddressOf tmSetFocus_Elapsed
            tmSetFocus.Interval = 1
            tmSetFocus.Start()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a timer thread first, so it re-invokes itself onto the UI thread. Focus goes to the
    ''' 1x1 panel rather than the browser, and the panel is then re-anchored.
    ''' </summary>
    Private Sub SetFocusProcess()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetFocusHandler(AddressOf SetFocusProcess))
            Else
                pnlForFocusFixBug.Focus()
                SetFixBugPanelPosition()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the focus panel at the bottom-left corner: x = 1 and y = Height - 1 - 9, so a
    ''' 988-pixel form puts it at 978. The URL label is centred horizontally.
    ''' </summary>
    Private Sub SetFixBugPanelPosition()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetFixBugPanelPositionHandler(AddressOf SetFixBugPanelPosition))
            Else
                pnlForFocusFixBug.Left = 1
                pnlForFocusFixBug.Top = Me.Height - pnlForFocusFixBug.Height - 9
                lblWebSiteUrl.Left = (Me.Width - lblWebSiteUrl.Width) / 2
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub tmSetFocus_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        Try
            ' Stopped before anything else so the 1 ms timer fires only once.
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing

            SetFocusProcess()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Makes the form visible and brings it to the front before the browser is built, marshalled
    ''' like the other helpers.
    ''' </summary>
    Private Sub DisplayThisForm()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New DisplayThisFormHandler(AddressOf DisplayThisForm))
            Else
                Me.Visible = True
                Me.BringToFront()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub LoadWebBrowser()
        ' Second guard beside the one in ShowForm: once bLoaded is set, navigation never repeats.
        If bLoaded Then
            Exit Sub
        End If
        Dim strUrl As String = ""

        Dim sb As New System.Text.StringBuilder

        Try
            strUrl = strDefaultUrl

            ' Every load appends the parameters from InitialParamForWebobviNex, via_form=STP and a
            ' new GUID as refreshToken, so no two loads share the same address.
            strUrl = strUrl & InitialParamForWebobviNex(strUrl, False) & "&via_form=STP&refreshToken=" & System.Guid.NewGuid.ToString
            ' The concatenation always yields non-empty text, so in practice this branch always
            ' runs.
            If strUrl <> "" Then
                oWebBrowser.Navigate(strUrl)


                sb.Clear()
                ' A Label treats a single & as a mnemonic marker, so each & is doubled to display
                ' literally; a=1&b=2 is stored as a=1&&b=2 but shows as a=1&b=2.
                ' lblWebSiteUrl_Click undoes this.
                sb.Append(strUrl.Replace("&", "&&"))

                SetControlText(lblWebSiteUrl, sb.ToString.Trim)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current size as pixels and as a share of the screen. A 1632-pixel width on a
    ''' 1920-pixel screen gives 1632 * 100 / 1920 = 85, displayed as "Width : 1,632 (85%)".
    ''' </summary>
    Private Sub SetDisplayFormWidthHeight()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetDisplayFormWidthHeightHandler(AddressOf SetDisplayFormWidthHeight))
            Else

                Dim dblPercentWidth As Double = (Me.Width * 100) / MainVar.MaxWidth
                Dim dblPercentHeight As Double = (Me.Height * 100) / MainVar.MaxHeight

                SetControlText(lblDisplayWidth, "Width : " & Me.Width.ToString("#,##0") & " (" & dblPercentWidth.ToString("###0") & "%)")
                SetControlText(lblDisplayHeight, "Height : " & Me.Height.ToString("#,##0") & " (" & dblPercentHeight.ToString("###0") & "%)")

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every resize, including the one-pixel nudge from ResizeForm and its undo, so the
    ''' size labels stay current.
    ''' </summary>
    Private Sub frmBuyPackageF_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Try
            SetDisplayFormWidthHeight()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets the caption to the lower-cased user ID and a fixed title; the browser later replaces it
    ''' through ItemChanged. The UnRegis calls suspend input handling while the form is up, and
    ''' FormClosing restores it.
    ''' </summary>
    Private Sub frmBuyPackageF_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Try

            bRestartApplication = False
            bIsActivateSuccess = False

            Me.Text = " [" & MainConfig.UserID.Trim.ToLower & "] - Upgrade Package"
            ResizeForm()
            UnRegisSpacebar()
            UnRegisterHotKeyForWebBrowser()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread 50 ms after ResizeForm. It stops its own timer, restores the
    ''' width on the UI thread and then re-anchors the focus panel to the restored height.
    ''' </summary>
    Private Sub tmResize_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        Try
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing

            If Me.InvokeRequired Then
                Me.Invoke(New ResizeForProcessHandler(AddressOf ResizeFormProcess))
            Else
                ResizeFormProcess()
            End If

            SetFixBugPanelPosition()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ResizeFormProcess()
        Try
            ' Undoes ResizeForm's +1. The original width was captured before the nudge, so a
            ' 1632-pixel form goes 1632 to 1633 and back to 1632.
            Me.Width = dblOriginalWidth

            SetDisplayFormWidthHeight()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Nudges the width once per form instance, guarded by bHaveResized. This raises two Resize
    ''' passes after the form is first shown, so layout and the size labels are recomputed at the
    ''' final size.
    ''' </summary>
    Private Sub ResizeForm()
        Try

            If bHaveResized Then
                Exit Sub
            End If
            bHaveResized = True

            If dblOriginalWidth = -1 Then
                dblOriginalWidth = Me.Width
            End If

            Me.Width = dblOriginalWidth + 1

            ' A local one-shot timer; tmResize_Elapsed stops it on its first tick.
            Dim tmResizeOnce As New Timers.Timer()
            tmResizeOnce.Interval = 50
            AddHandler tmResizeOnce.Elapsed, AddressOf tmResize_Elapsed
            tmResizeOnce.Start()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only the URL is passed on to DetectOpenLinkUrl; the new-window and hide-menu flags are
    ''' ignored.
    ''' </summary>
    Private Sub oWebBrowser_ClickOpenLinkNewWindow(ByVal strUrl As String, ByVal IsActionNewWindow As Boolean, ByVal IsActionHideTopMenu As Boolean) Handles oWebBrowser.ClickOpenLinkNewWindow
        Try
            DetectOpenLinkUrl(strUrl)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each navigation or title change updates both the caption and the URL label. The URL gets the
    ''' same &amp; doubling as in LoadWebBrowser, so the label reads correctly and copies back
    ''' correctly.
    ''' </summary>
    Private Sub oWebBrowser_ItemChanged(ByVal url As String, ByVal title As String, ByVal uc As System.Windows.Forms.UserControl) Handles oWebBrowser.ItemChanged
        Try
            SetControlText(Me, " [" & MainConfig.UserID.Trim.ToLower & "] - " & title.Trim)
            SetControlText(lblWebSiteUrl, url.Replace("&", "&&"))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub lblWebSiteUrl_Click(sender As Object, e As EventArgs) Handles lblWebSiteUrl.Click
        Try
            ' Reverses the && doubling so the clipboard gets the real URL; on failure the error is
            ' logged and the success message is not shown.
            Clipboard.SetText(CType(sender, Label).Text.Replace("&&", "&"))
            MsgBox("Copy url link is successfully.", MsgBoxStyle.Information, "Information")
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Sets the same flag as the activate_success web message, without any message from the
        ' page.
        bIsActivateSuccess = True
    End Sub

    Private Sub oWebBrowser_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles oWebBrowser.SendErrorMsg
        Try
            ' Navigation-start and process-failure errors are logged only for user IDs containing
            ' "98-", tagged as debug output. Every other browser error is always logged.
            If (InStr(SubName, "_NavigationStarting", CompareMethod.Text) > 0) OrElse (InStr(SubName, "_ProcessFailed", CompareMethod.Text) > 0) Then
                If InStr(MainConfig.UserID, "98-", CompareMethod.Text) > 0 Then
                    AddErrorToLog("DebugLog (Only 98-xxx) : " & Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & SubName & " : " & ErrorMsg)
                End If
            Else
                AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & SubName & " : " & ErrorMsg)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub webview2_WebMessageReceived(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles oWebBrowser.WebMessageReceived
        Try
            ' Origin check comes first, so messages from pages outside strDefaultUrl's site are
            ' ignored before any parsing.
            If Not IsMessageFromDefaultSite(e.Source) Then
                Exit Sub
            End If

            ' A message that is not a plain string makes this call throw, which ends in the catch
            ' and is logged.
            Dim strReceivedWebMessageAsString As String = e.TryGetWebMessageAsString()
            Dim objItem As TemplateDataItem = Nothing

            ' Only text containing both braces is parsed as JSON. Malformed JSON still throws into
            ' the catch, and other text leaves objItem as Nothing, so strCmd stays empty.
            If strReceivedWebMessageAsString <> "" AndAlso InStr(strReceivedWebMessageAsString, "}", CompareMethod.Text) > 0 AndAlso InStr(strReceivedWebMessageAsString, "{", CompareMethod.Text) > 0 Then
                objItem = Newtonsoft.Json.JsonConvert.DeserializeObject(Of TemplateDataItem)(strReceivedWebMessageAsString)
            End If

            Dim strCmd As String = ""
            If objItem IsNot Nothing Then
                strCmd = objItem.key
            End If
            If strCmd Is Nothing Then
                strCmd = ""
            End If
            ' Keys are matched trimmed and lower-cased, so " Activate_Success " is treated like
            ' activate_success; unknown keys do nothing.
            strCmd = strCmd.Trim.ToLower
            If strCmd = "request_restart_application" Then
                bRestartApplication = True
                ' Setting DialogResult ends the form when it is shown modally; the caller then
                ' reads bRestartApplication as True.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Exit Sub
            ElseIf strCmd = "activate_success" Then
                bIsActivateSuccess = True
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Compares only scheme, host and port, case-insensitively; path and query are ignored. A
    ''' message from a path under the default host passes, while one from another scheme, host or
    ''' port fails, as does any source or default URL that is not absolute.
    ''' </summary>
    Private Function IsMessageFromDefaultSite(ByVal strSource As String) As Boolean
        Dim oSource As Uri = Nothing
        Dim oDefault As Uri = Nothing
        If Not Uri.TryCreate(strSource, UriKind.Absolute, oSource) Then
            Return False
        End If
        If Not Uri.TryCreate(strDefaultUrl, UriKind.Absolute, oDefault) Then
            Return False
        End If
        Return Uri.Compare(oSource, oDefault, UriComponents.SchemeAndServer, UriFormat.Unescaped, StringComparison.OrdinalIgnoreCase) = 0
    End Function

    ''' <summary>
    ''' One-shot handler: it stops its Windows Forms timer and then calls LoadWebBrowser, which does
    ''' nothing once bLoaded is set.
    ''' </summary>
    Private Sub tmLoadWebBrowser_Tick(sender As Object, e As EventArgs)
        Try
            CType(sender, Timer).Stop()
            sender = Nothing

            LoadWebBrowser()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
