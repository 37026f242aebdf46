' Hosts a WebView2 template-gallery page inside a form and answers the messages that page posts
' back. ShowForm sizes the window from a decoded permission value. On the first call only, it
' builds the browser and navigates to a URL built from that permission data. When the page reports
' "loadcompleted", webview2_WebMessageReceived sends it account parameters as JSON, then handles
' keyed messages that open a template on the main form, sync the favorite lists held in mdlMain,
' delete custom templates, or raise buy/restart events. A close request is turned into HideForm,
' so the same instance and browser are reused, and bLoaded stops setup from running twice. Timer
' callbacks arrive on pool threads, so UI work is marshalled with Invoke through the small
' delegate types declared beside each method.
Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.VisualBasic.Logging
Imports System.Windows.Forms
Imports System.Timers

Imports efinTools.Utillities.WebBrowser
Imports Newtonsoft.Json

Public Class frmStandardTemplateNewF
    ''' <summary>
    ''' Serialized to JSON and handed to the page's receiveAppEvent.setAccount when the page reports
    ''' "loadcompleted"; each public field name becomes a JSON property name, so renaming a field
    ''' changes the payload the page reads.
    ''' </summary>
    Private class ParamForWebStandardTemplate
        Public Package As String = ""
        Public sUserId As String = ""
        Public sSessionId As String = ""
        Public iBrokerId As Integer = 0
        ''' <summary>
        ''' Default of 100 is overwritten with CalculateZoomScreenFactor, which returns a percentage
        ''' such as 150 for a display scaled to one and a half times.
        ''' </summary>
        Public Resolution As Integer = 100
        Public templateApi As String = ""
        Public CustomerId As Integer = 0
        Public StockAnalysis As Boolean = False
        Public GroupId As String = ""
        Public ValidLocation As String = ""
        Public Domain As String = ""
        ''' <summary>
        ''' Filled from Application.ProductVersion when the parameter object is created, so the page
        ''' is told the running application version.
        ''' </summary>
        Public Version As String = Application.ProductVersion
        Public UrlActivateMemberApi As String = ""
    End Class

    ''' <summary>
    ''' Created lazily by InitialWebBrowser; declared WithEvents so the Handles clauses below attach
    ''' as soon as the control is assigned.
    ''' </summary>
    Friend WithEvents webBrowserTemplate As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 = Nothing
    ''' <summary>
    ''' Set in ShowForm's Finally block even when setup throws, so browser creation and navigation
    ''' are attempted on the first ShowForm only.
    ''' </summary>
    Private bLoaded As Boolean = False
    Private IsDelateTemplate As Boolean
    ''' <summary>
    ''' Set after a refresh-after-save script has run and cleared by HideForm; RefreshSaveData
    ''' repeats the refresh only while this and bLoaded are both true.
    ''' </summary>
    Private bRefreshData As Boolean = False
    Public Event RequestBuyPackage(ByVal strUrl As String)
    Public Event RequestRestartApplication()
    ''' <summary>
    ''' One-shot 500 ms timer created on first use by RefreshAfterSaveTemplate; its Elapsed handler
    ''' stops it before doing any work.
    ''' </summary>
    Private WithEvents tmRefreshTemplates As TaggedTimer = Nothing
    ''' <summary>
    ''' Decoded "W|H" size string cached by GetStandardTemplateParam; while it stays empty, each
    ''' call reads the permission value again.
    ''' </summary>
    Private strTempStandardTemplateSize As String = ""
    ''' <summary>
    ''' Decoded query text appended to the page URL in LoadWebBrowser; cached in the same way as the
    ''' size string.
    ''' </summary>
    Private strTempStandardTemplateParam As String = ""

    ''' <summary>
    ''' Time of the last "deletetemplate" message in yyyy-MM-dd HH:mm:ss.fff form; an "addfavorite"
    ''' message arriving within one second of it is dropped.
    ''' </summary>
    Private strDeleteTemplateTimestamp As String = ""
    ''' <summary>
    ''' Set whenever a favorite list changes; HideForm then pushes the changes with
    ''' SaveUpdateToServer(True). HideForm does not clear it.
    ''' </summary>
    Public _bSendSaveFavorite As Boolean = False
    ''' <summary>
    ''' -1 means not read yet. The first web message loads it, and a missing or non-numeric value
    ''' becomes 0, which sends every later "addfavorite" down the limit-reached branch because no
    ''' count is below 0.
    ''' </summary>
    Private intLimitFavoriteNumber As Integer = -1

    ''' <summary>
    ''' Applies the shared main colors and prepares the one-pixel focus panel; any exception is
    ''' logged and the form is still created.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.

        ' Add any initialization after the InitializeComponent() call.
        Try
            InitializeComponent()
            Me.FormColor = MainColor.ActiveFormColor
            Me.BorderColor = MainColor.BorderFormColor
            SetPanelFixBugProperty()
            SetFixBugPanelPosition()
        Catch ex As Exception
        ' Every handler logs the same way: the declaring type, the method signature, the exception
        ' message and the line number from GetErrorLineNumber. The exception is then swallowed.
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub Active()

    End Sub

    ''' <summary>
    ''' Shrinks pnlForFocusFixBug to an undocked 1x1 panel in the control color so it can hold
    ''' keyboard focus while barely visible; SetFixBugPanelPosition places it.
    ''' </summary>
    Private Sub SetPanelFixBugProperty()
        Try
            pnlForFocusFixBug.BackColor = SystemColors.Control
            pnlForFocusFixBug.Width = 1
            pnlForFocusFixBug.Height = 1
            pnlForFocusFixBug.Dock = DockStyle.None
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetSizeWindowHandler()
    ''' <summary>
    ''' Width and height are percentages of MainVar.MaxWidth/MaxHeight. The default is 65% by 99%,
    ''' with the top at MainVar.TopPos. A cached "W|H" string replaces both values and centers the
    ''' form vertically, so with MaxWidth 1920, MaxHeight 1000 and "80|90" the form becomes 1536 by
    ''' 900, with left 192 and top 50 + TopPos.
    ''' </summary>
    Private Sub SetSizeWindow()
        Dim dblWHeightPercent As Double
        Dim dblWidthPercent As Double
        Dim intWNewWidth As Integer
        Dim intWNewHeight As Integer
        Dim bHavePosTopForm As Boolean
        Try
            BuildIn = True

            If Me.InvokeRequired Then
                ' Re-enters this method on the UI thread; the real work runs only in the Else
                ' branch.
                Me.Invoke(New SetSizeWindowHandler(AddressOf SetSizeWindow))
            Else
                dblWHeightPercent = 99
                dblWidthPercent = 65

                bHavePosTopForm = False

                ' Loads the size string from permissions before it is parsed; the string stays
                ' cached for later calls.
                GetStandardTemplateParam()

                If Me.strTempStandardTemplateSize <> "" Then
                    Dim aryStrTemp() As String = Split(strTempStandardTemplateSize, "|", -1, CompareMethod.Text)
                    ' At least two parts are required. Extra parts are ignored, and a string
                    ' without "|" keeps the defaults.
                    If Not aryStrTemp Is Nothing AndAlso aryStrTemp.Length >= 2 Then
                        ' Implicit string-to-Double conversion; non-numeric text throws before any
                        ' size is applied, so the form keeps its current bounds and the error is
                        ' logged.
                        dblWidthPercent = aryStrTemp(0).Trim
                        dblWHeightPercent = aryStrTemp(1).Trim
                        bHavePosTopForm = True
                    End If
                End If

                ' The Double result is rounded into an Integer, so with the default 65% of 1920
                ' the width is 1248.
                intWNewWidth = dblWidthPercent * MainVar.MaxWidth / 100
                intWNewHeight = dblWHeightPercent * MainVar.MaxHeight / 100

                ' Caps later growth, including ResizeForm's one-pixel nudge, at the available
                ' area.
                Me.MaximumSize = New Size(MainVar.MaxWidth, MainVar.MaxHeight)

                Me.Width = intWNewWidth
                Me.Height = intWNewHeight
                ' Centers horizontally; with a width of 1248 inside 1920 the left edge is at 336.
                Me.Left = (MainVar.MaxWidth - Me.Width) / 2

                ' Without a stored size the form is pinned to TopPos, because 99% height leaves no
                ' room to center.
                If Not bHavePosTopForm Then
                    Me.Top = MainVar.TopPos
                Else
                    Me.Top = (MainVar.MaxHeight - Me.Height) / 2 + MainVar.TopPos
                End If
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Creates the browser once, with the tool strip, zoom, right-click and dev tools turned off
    ''' and script errors suppressed. Dev tools are turned back on for user IDs that contain "98-"
    ''' (case-insensitive) or that equal one of three fixed IDs after trimming and lowering.
    ''' </summary>
    Private Sub InitialWebBrowser()
        Try
            If webBrowserTemplate Is Nothing Then
                With Me
                    .webBrowserTemplate = New ucWebBrowserWebView2
                    .webBrowserTemplate.Dock = DockStyle.Fill
                    .webBrowserTemplate.ShowToolStrip = False
                    .webBrowserTemplate.AllowZoom = False
                    .webBrowserTemplate.AllowRightClick = False

                    .webBrowserTemplate.AllowDevToolsEnabled = False
                    .webBrowserTemplate.AreScriptErrorsSuspended = True

                    If InStr(MainConfig.UserID, "98-", vbTextCompare) > 0 OrElse MainConfig.UserID.Trim.ToLower = "88-tester01" OrElse MainConfig.UserID.Trim.ToLower = "01-tester02" OrElse MainConfig.UserID.Trim.ToLower = "15-tester03" Then
                        .webBrowserTemplate.AllowDevToolsEnabled = True
                    End If


                    ' Docked to fill pnlControls, so the page resizes with the form.
                    pnlControls.Controls.Add(.webBrowserTemplate)
                End With
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Thread-safe wrapper: from a worker thread it invokes SetControlVisibledProcess on the UI
    ''' thread, otherwise it calls it directly.
    ''' </summary>
    Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlVisibledHandler(AddressOf SetControlVisibledProcess), oitem, bRet)
            Else
                SetControlVisibledProcess(oitem, bRet)
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the 500 ms delay. It marks bRefreshData so RefreshSaveData can
    ''' repeat the page refresh later.
    ''' </summary>
    Private Sub RefreshAfterSaveTemplateProcess()
        Try
            If Not webBrowserTemplate Is Nothing Then

                ' Skipped when the browser has not been created, so a refresh requested before the
                ' first ShowForm does nothing.
                ExcuteJavaScriptRefreshData()

                bRefreshData = True

            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Asks the page to reload its template data through receiveAppEvent.refreshTemplate(true); the
    ''' script text is also written to the log as a trace.
    ''' </summary>
    Private Sub ExcuteJavaScriptRefreshData()
        Try
            Dim convertJs As String = "receiveAppEvent.refreshTemplate(true);"
            Me.webBrowserTemplate.ExecuteScript(convertJs)

            mdlFunctions.AddErrorToLog("Standard Template Excute Script : " & convertJs)
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point for refreshing after a save. The refresh is deferred by 500 ms on a
    ''' shared timer, and the Elapsed handler performs it on the UI thread.
    ''' </summary>
    Public Sub RefreshAfterSaveTemplate()
        Try
            If tmRefreshTemplates Is Nothing Then
                tmRefreshTemplates = New TaggedTimer(500)
            End If

            tmRefreshTemplates.Start()
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only the control types tested below are handled; any other object is ignored without error.
    ''' Each branch exits after the first match.
    ''' </summary>
    Private Sub SetControlVisibledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is ToolStripStatusLabel Then
                CType(oitem, ToolStripStatusLabel).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is Form Then
                CType(oitem, Form).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is Button Then
                CType(oitem, Button).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is System.Windows.Forms.Panel Then
                CType(oitem, System.Windows.Forms.Panel).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Visible = bRet
                Exit Sub
            End If

            If TypeOf oitem Is DateTimePicker Then
                CType(oitem, DateTimePicker).Visible = bRet
                Exit Sub
            End If

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' A null control is ignored, and a null text becomes an empty string; the text is trimmed
    ''' before being marshalled to the UI thread.
    ''' </summary>
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If oitem Is Nothing Then Exit Sub

            If strRet Is Nothing Then strRet = ""
            strRet = strRet.Trim

            If Me.InvokeRequired Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), oitem, strRet)
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Text = strRet
                Exit Sub
            End If

            If TypeOf oitem Is ToolStripStatusLabel Then
                CType(oitem, ToolStripStatusLabel).Text = strRet
                Exit Sub
            End If

            If TypeOf oitem Is Form Then
                CType(oitem, Form).Text = strRet
                Exit Sub
            End If

            If TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Text = strRet
                Exit Sub
            End If

            If TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Text = strRet
                Exit Sub
            End If

            If TypeOf oitem Is Button Then
                CType(oitem, Button).Text = strRet
                Exit Sub
            End If

            If TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Text = strRet
                Exit Sub
            End If

            If TypeOf oitem Is ComboBox Then
                ' For a ComboBox the text selects a matching item rather than being written into
                ' the edit box.
                CType(oitem, ComboBox).SelectedItem = strRet
                Exit Sub
            End If

            If TypeOf oitem Is DateTimePicker Then
                ' Empty or unparsable text leaves the picker unchanged.
                If strRet <> "" AndAlso IsDate(strRet) Then
                    ' Round-trips the date through "yyyy-MM-dd" to drop the time of day before it
                    ' is assigned.
                    CType(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                End If
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Hides the close label and the size panel for everyone, then shows them, together with the
    ''' URL label, for user IDs that contain one of nine fixed staff IDs. Runs only on the first
    ''' ShowForm.
    ''' </summary>
    Private Sub SetControlsProperties()
        Try

            SetControlVisibled(Me.lblClose, False)

            SetControlVisibled(Me.pnlWidthHeight, False)

            If InStr(MainConfig.UserID.Trim.ToLower, "98-staff01", vbTextCompare) > 0 OrElse
                InStr(MainConfig.UserID.Trim.ToLower, "98-staff02", vbTextCompare) > 0 OrElse
                InStr(MainConfig.UserID.Trim.ToLower, "98-staff03", vbTextCompare) > 0 OrElse
                InStr(MainConfig.UserID.Trim.ToLower, "98-staff04", vbTextCompare) > 0 OrElse
                InStr(MainConfig.UserID.Trim.ToLower, "98-staff05", vbTextCompare) > 0 OrElse
                InStr(MainConfig.UserID.Trim.ToLower, "98-staff06", vbTextCompare) > 0 OrElse
                InStr(MainConfig.UserID.Trim.ToLower, "98-staff07", vbTextCompare) > 0 OrElse
                InStr(MainConfig.UserID.Trim.ToLower, "98-staff08", vbTextCompare) > 0 OrElse
                InStr(MainConfig.UserID.Trim.ToLower, "98-staff09", vbTextCompare) > 0 Then

                SetControlVisibled(Me.pnlWidthHeight, True)
                SetControlVisibled(Me.lblWebSiteUrl, True)
                SetControlVisibled(Me.lblClose, True)

            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Unless the application is restarting, closing is cancelled and the form is hidden, so the
    ''' browser and its loaded page survive for the next ShowForm.
    ''' </summary>
    Private Sub frmStandardTemplateF_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If bIsRestartApplication Then Exit Sub

            HideForm()

            e.Cancel = True
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Hides the form and undoes what ShowForm changed. It clears bRefreshData, requests an
    ''' application restart when an activation succeeded while the form was visible, saves changed
    ''' favorites, and re-registers the spacebar and the hotkeys that ShowForm unregistered.
    ''' </summary>
    Public Sub HideForm()
        Try

            Me.bRefreshData = False

            If Me.Visible AndAlso bIsActivateSuccess Then
                ' The flag is cleared before the restart request, so a second hide does not
                ' request another restart.
                bIsActivateSuccess = False
                frmMainAppRef.RequestRestartApplication()
            End If

            If _bSendSaveFavorite Then
                mdlFunctions.SaveUpdateToServer(True)
            End If

            Me.Hide()

            RegisSpacebar()

            RegisterHotKeyForWebBrowser()

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Load runs ShowForm the first time the form is shown; later displays call ShowForm directly.
    ''' </summary>
    Private Sub frmStandardTemplateF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowForm()
    End Sub

    ''' <summary>
    ''' Sizing and visibility come first. On the first call only, the browser is built before
    ''' SetControlsProperties and LoadWebBrowser, because both work on controls that must already
    ''' exist. Hotkeys are released while the form is up, and focus is set later through a timer.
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

            UnRegisSpacebar()

            UnRegisterHotKeyForWebBrowser()

            SetFocus()
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' In Finally so a failed first setup is not retried on later calls.
            bLoaded = True
        End Try
    End Sub

    ''' <summary>
    ''' A 1 ms System.Timers.Timer delays focusing until after Show has returned. Each call creates
    ''' a new timer, and the handler stops it after one tick.
    ''' </summary>
    Private Sub SetFocus()
        Try
            Dim tm As System.Timers.Timer = New System.Timers.Timer
            AddHandler tm.Elapsed, AddressOf tmSetFocus_Elapsed
            tm.Interval = 1
            tm.Start()
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetFocusHandler()
    Private Sub SetFocusProcess()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetFocusHandler(AddressOf SetFocusProcess))
            Else
                ' Focus goes to the hidden 1x1 panel rather than to the browser control.
                Me.pnlForFocusFixBug.Focus()

                SetFixBugPanelPosition()
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetFixBugPanelPositionHandler()
    ''' <summary>
    ''' Keeps the focus panel at the bottom-left corner and centers the URL label. With a form
    ''' height of 990 and a panel height of 1, the panel top is 980.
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
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub tmSetFocus_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing
            SetFocusProcess()

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub DisplayThisFormHandler()
    ''' <summary>
    ''' Makes the form visible and raises it in the z-order, marshalling to the UI thread when
    ''' needed.
    ''' </summary>
    Private Sub DisplayThisForm()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New DisplayThisFormHandler(AddressOf DisplayThisForm))
            Else
                Me.Visible = True
                BringToFront()
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Called from Shown; the refresh script runs only after setup has finished and a save refresh
    ''' has already happened since the last hide.
    ''' </summary>
    Public Sub RefreshSaveData()
        Try
            If bLoaded AndAlso bRefreshData Then
                ExcuteJavaScriptRefreshData()
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reads the two cached values only when the permission dictionary holds KeepTemplateServer.
    ''' Each value is decoded and cached, and an empty result is fetched again on the next call.
    ''' </summary>
    Private Sub GetStandardTemplateParam()
        Dim strRet As String = ""
        Try
            If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) Then
                If Me.strTempStandardTemplateParam = "" Then
                    strRet = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "STANDARD_TEMPLATE_VERSION_PARAM"))
                    strTempStandardTemplateParam = strRet
                End If

                If Me.strTempStandardTemplateSize = "" Then
                    strRet = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "STANDARD_TEMPLATE_SIZE"))
                    strTempStandardTemplateSize = strRet
                End If

            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Guarded by bLoaded so the browser navigates once per form instance.
    ''' </summary>
    Private Sub LoadWebBrowser()
        If bLoaded Then Exit Sub

        Dim strUrl As String = ""
        Dim strTmp As String = ""
        Dim strBuilder As New System.Text.StringBuilder
        Try

            GetStandardTemplateParam()

            ' A new GUID is appended as "t", so every load requests a distinct URL.
            strUrl = GetWebStandardTemplateUrl() & Me.strTempStandardTemplateParam & "&t=" & Guid.NewGuid.ToString

            If strUrl <> "" Then
                webBrowserTemplate.Navigate(strUrl)

                strBuilder.Clear()
                ' "&" is doubled because a Label treats a single "&" as a mnemonic prefix;
                ' lblWebSiteUrl_Click undoes the doubling before copying.
                strBuilder.Append("Web : " & strUrl.Replace("&", "&&")).Append(vbNewLine)
                strBuilder.Append("Api : " & mdlMain._strWebSiteStandardTemplateUrlAPi).Append(vbNewLine)
                strBuilder.Append("Api (ActivateMember) : " & mdlMain.strUrlActivateMemberAPI)

                strTmp = strBuilder.ToString.Trim

                SetControlText(Me.lblWebSiteUrl, strTmp)

            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes, in place, every entry that is not a key in dictTemplateInfoDetail and marks
    ''' favorites for saving when anything is removed. Names are collected first because removing
    ''' inside the For Each would break the enumeration. Duplicates are collected once per
    ''' occurrence, so ["A","X","X"] with X unknown ends as ["A"].
    ''' </summary>
    Private Sub CheckFavoriteTemplateIsExists(ByRef oFavorites As List(Of String))
        Dim oRemovedList As New List(Of String)
        Try

            If Not oFavorites Is Nothing Then
                For Each strItem In oFavorites
                    If Not mdlMain.dictTemplateInfoDetail.ContainsKey(strItem) Then
                        oRemovedList.Add(strItem)
                    End If
                Next

                If oRemovedList.Count > 0 Then

                    For Each strRemoveTemplate In oRemovedList
                        oFavorites.Remove(strRemoveTemplate)
                        _bSendSaveFavorite = True
                    Next

                End If
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Links the page opens as new windows go to DetectOpenLinkUrl; the new-window and hide-menu
    ''' flags are not used.
    ''' </summary>
    Private Sub webBrowserTemplate_ClickOpenLinkNewWindow(strUrl As String, IsActionNewWindow As Boolean, IsActionHideTopMenu As Boolean) Handles webBrowserTemplate.ClickOpenLinkNewWindow
        Try
            mdlFunctions.DetectOpenLinkUrl(strUrl)
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards errors reported by the browser control to the log, tagged with the control's own
    ''' method name.
    ''' </summary>
    Private Sub oWebBrowser_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles webBrowserTemplate.SendErrorMsg
        Try

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & SubName & " : " & ErrorMsg)

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Central dispatcher for page messages. "{}" is ignored. Text containing both braces is parsed
    ''' as a TemplateDataItem, except that any text containing "purchasPackage" yields an item
    ''' carrying only that key. Any other text is used as the key itself. Keys are compared
    ''' case-insensitively.
    ''' </summary>
    Private Sub webview2_WebMessageReceived(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles webBrowserTemplate.WebMessageReceived
        Try
            Dim intBrokerId As Integer = 0
            Dim arrUserIdParts() As String = Nothing

            Dim strCallFunction As String = ""
            Dim strSenderKey As String = ""
            Dim oResult As TemplateDataItem = Nothing
            Dim strTemplate As String = ""
            Dim strStandardAir As String = ""

            ' The favorite limit is read once per form instance, on the first message.
            If Me.intLimitFavoriteNumber = -1 Then
                strStandardAir = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "LIMIT_FAVORITE_TEMPLATE_NUMBER"))
                If strStandardAir <> "" AndAlso IsNumeric(strStandardAir) Then
                    Me.intLimitFavoriteNumber = CInt(strStandardAir)
                Else
                    Me.intLimitFavoriteNumber = 0
                End If
            End If

            strCallFunction = e.TryGetWebMessageAsString()

            If strCallFunction Is Nothing Then strCallFunction = ""

            If strCallFunction = "{}" Then
                Exit Sub
            End If

            oResult = Nothing

            strSenderKey = ""
            strTemplate = ""

            ' For example, "loadcompleted" has no braces and becomes the key directly, while
            ' {"key":"sendtemplate","data":{"template":"T1"}} is deserialized and its key field is
            ' used.
            If strCallFunction <> "" AndAlso InStr(strCallFunction, "}", vbTextCompare) > 0 AndAlso InStr(strCallFunction, "{", vbTextCompare) > 0 Then
                If InStr(strCallFunction, "purchasPackage", vbTextCompare) > 0 Then
                    oResult = New TemplateDataItem With {.key = "purchasPackage"}
                Else
                    ' Malformed JSON throws here; the error is logged and no action is taken.
                    oResult = JsonConvert.DeserializeObject(Of TemplateDataItem)(strCallFunction)
                End If
            Else
                strSenderKey = strCallFunction
            End If

            If Not oResult Is Nothing Then
                strSenderKey = oResult.key
            End If


            If strSenderKey.Trim.ToLower = "request_buy_package" Then
                ' Plain-string messages have no oResult, so a bare "request_buy_package" raises
                ' nothing.
                If Not oResult Is Nothing AndAlso oResult.url <> "" Then
                    RaiseEvent RequestBuyPackage(oResult.url)
                End If
            ElseIf strSenderKey.Trim.ToLower = "request_restart_application" Then
                RaiseEvent RequestRestartApplication()
            ElseIf strSenderKey.Trim.ToLower = "activate_success" Then
                bIsActivateSuccess = True
            Else

                If strSenderKey.ToLower.Trim = "loadcompleted".Trim.ToLower Then

                    ' The broker id is the text before the first "-" in the user ID, converted
                    ' implicitly to Integer, so "15-abc" gives 15. A non-numeric prefix throws,
                    ' and setAccount is then never sent.
                    If MainConfig.UserID <> "" AndAlso InStr(MainConfig.UserID, "-", vbTextCompare) > 0 Then
                        arrUserIdParts = MainConfig.UserID.Split("-")
                        intBrokerId = arrUserIdParts(0)
                    End If

                    Dim strParamJson As String = ""
                    Dim oParamObj As New ParamForWebStandardTemplate

                    With oParamObj
                        .sUserId = MainConfig.UserID.Trim.ToLower
                        .Package = strPackageCode
                        .sSessionId = MainConfig.Session_WebID
                        .iBrokerId = intBrokerId

                        .Resolution = CalculateZoomScreenFactor()
                        .templateApi = mdlMain._strWebSiteStandardTemplateUrlAPi
                        .GroupId = mdlMain.strGroupId
                        .ValidLocation = mdlMain.strValidLocation
                        ' Any "http:" in the main web address is replaced with "https:" before it
                        ' is sent.
                        .Domain = MainConfig.MainWeb.Replace("http:", "https:")
                        .UrlActivateMemberApi = mdlMain.strUrlActivateMemberAPI

                        .CustomerId = MainConfig.Customer_ID
                        .StockAnalysis = mdlFunctions.CheckPermissionStockAnalysis
                    End With

                    strParamJson = Newtonsoft.Json.JsonConvert.SerializeObject(oParamObj)

                    ' Serialized twice: first the object, then that JSON as a JavaScript string
                    ' literal, so the page receives one escaped string argument that it must parse
                    ' itself.
                    Dim convertJs As String = "receiveAppEvent.setAccount(" & Newtonsoft.Json.JsonConvert.SerializeObject(strParamJson) & ");"
                    Me.webBrowserTemplate.ExecuteScript(convertJs)

                    ' The logged copy has the session id blanked; the page has already received
                    ' the real value.
                    oParamObj.sSessionId = ""
                    strParamJson = Newtonsoft.Json.JsonConvert.SerializeObject(oParamObj)
                    mdlFunctions.AddErrorToLog("Standard Template => Param : " & strParamJson)
                ElseIf strSenderKey.ToLower.Trim = "sendtemplate".Trim.ToLower Then
                    ' A null data field throws and is logged. Only the first request for a
                    ' template name is stored, and the main form then loads that template and this
                    ' form hides.
                    strTemplate = oResult.data.template
                    If Not mdlMain.dictRequestTemplateData.ContainsKey(oResult.data.template) Then
                        mdlMain.dictRequestTemplateData.Add(oResult.data.template, oResult)
                    End If
                    frmMainAppRef.LoadTemplateByClick(oResult.data.template)

                    HideForm()

                ElseIf strSenderKey.ToLower.Trim = "allfavorite".Trim.ToLower Then

                    ' Each mdlMain list is replaced only when the page sends that list; entries
                    ' with no known template are filtered out before the copy.
                    If Not oResult.favoriteStandard Is Nothing Then
                        mdlMain.oFavoriteStandardTemplates.Clear()

                        CheckFavoriteTemplateIsExists(oResult.favoriteStandard)

                        mdlMain.oFavoriteStandardTemplates.AddRange(oResult.favoriteStandard.ToArray())
                    End If

                    If Not oResult.favoriteCustom Is Nothing Then
                        mdlMain.oFavoriteCustomTemplates.Clear()

                        CheckFavoriteTemplateIsExists(oResult.favoriteCustom)

                        mdlMain.oFavoriteCustomTemplates.AddRange(oResult.favoriteCustom.ToArray())
                    End If
                ElseIf strSenderKey.ToLower.Trim = "addfavorite".Trim.ToLower Then

                    ' An add arriving within one second of a delete is dropped. A delete at
                    ' 10:00:00.400 followed by an add at 10:00:01.100 differs by 0.7 s, so the add
                    ' is ignored.
                    If strDeleteTemplateTimestamp <> "" Then

                        Dim myDate As DateTime = Now
                        Dim strDatetimeNow As String = myDate.ToString("yyyy-MM-dd HH:mm:ss.fff")

                        ' Both times go through a millisecond-precision string and CDate, so they
                        ' are compared as parsed dates.
                        Dim diff As TimeSpan = CDate(strDatetimeNow) - CDate(strDeleteTemplateTimestamp)
                        If diff.TotalSeconds < 1 Then
                            Exit Sub
                        End If

                    End If

                    ' Cleared after the check, so only the first add after a delete is compared
                    ' with it.
                    strDeleteTemplateTimestamp = ""

                    ' The count is taken before anything is added. With a limit of 10 and 9
                    ' favorites held, the message is accepted and every entry it carries is
                    ' appended, without removing duplicates.
                    Dim intFavoriteCount As Integer = mdlMain.oFavoriteCustomTemplates.Count + mdlMain.oFavoriteStandardTemplates.Count
                    If intFavoriteCount < intLimitFavoriteNumber Then

                        Me._bSendSaveFavorite = True

                        If Not oResult.favoriteStandard Is Nothing Then
                            CheckFavoriteTemplateIsExists(oResult.favoriteStandard)

                            mdlMain.oFavoriteStandardTemplates.AddRange(oResult.favoriteStandard.ToArray())
                        End If

                        If Not oResult.favoriteCustom Is Nothing Then
                            CheckFavoriteTemplateIsExists(oResult.favoriteCustom)

                            mdlMain.oFavoriteCustomTemplates.AddRange(oResult.favoriteCustom.ToArray())
                        End If

                    Else

                        ' Tells the page the list is full, showing the count and the limit with
                        ' thousands separators inside a single-quoted JavaScript string.
                        Dim convertJs As String = "receiveAppEvent.favoriteFull('" & "Your favorite template number usage is limit (" & CInt(intFavoriteCount).ToString("#,##0") & " / " & CInt(intLimitFavoriteNumber).ToString("#,##0") & ") !" & "');"
                        Me.webBrowserTemplate.ExecuteScript(convertJs)

                    End If

                ElseIf strSenderKey.ToLower.Trim = "delfavorite".Trim.ToLower Then
                    ' Only the first element of each list sent is removed, and only its first
                    ' occurrence in the mdlMain list; a list sent with no elements throws at index
                    ' 0.
                    Me._bSendSaveFavorite = True

                    If Not oResult.favoriteStandard Is Nothing Then
                        mdlMain.oFavoriteStandardTemplates.Remove(oResult.favoriteStandard(0))
                    End If

                    If Not oResult.favoriteCustom Is Nothing Then
                        mdlMain.oFavoriteCustomTemplates.Remove(oResult.favoriteCustom(0))
                    End If
                ElseIf strSenderKey.Trim.ToLower = "deletetemplate" Then

                    ' Records the delete time used by the "addfavorite" guard.
                    IsDelateTemplate = True
                    Me.strDeleteTemplateTimestamp = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")

                    strTemplate = oResult.deleteCustomTemplate
                    ' A new, non-empty name is dropped from custom favorites and queued. The whole
                    ' queue is then passed to the main form and emptied, so each message sends at
                    ' most the pending names.
                    If strTemplate <> "" AndAlso Not mdlMain.oDeleteTemplates.Contains(strTemplate) Then

                        If mdlMain.oFavoriteCustomTemplates.Contains(strTemplate) Then
                            mdlMain.oFavoriteCustomTemplates.Remove(strTemplate)
                        End If

                        mdlMain.oDeleteTemplates.Add(strTemplate)
                    End If

                    If Not mdlMain.oDeleteTemplates Is Nothing AndAlso mdlMain.oDeleteTemplates.Count > 0 Then
                        frmMainAppRef.DeleteTemplateFromWebSite(mdlMain.oDeleteTemplates)
                        mdlMain.oDeleteTemplates.Clear()
                    End If

                    ' Brings the form back on top after the main form has processed the deletion.
                    Me.BringToFront()

                ElseIf strSenderKey.Trim.ToLower = "closeform" Then
                    ' The page's close request hides the form through the same path as closing the
                    ' window.
                    HideForm()
                End If
            End If

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hdc As IntPtr,
    ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' Standard GDI GetDeviceCaps indices for the desktop's physical vertical and horizontal
    ''' resolution.
    ''' </summary>
    Private Const DESKTOPVERTRES As Int32 = 117
    Private Const DESKTOPHORZRES As Int32 = 118

    ''' <summary>
    ''' Divides the physical horizontal resolution from GetDeviceCaps by the primary screen's bounds
    ''' width, rounds to two decimals and returns a percentage. For example, 2880 / 1920 = 1.5
    ''' returns 150. On failure the default of 1 gives 100.
    ''' </summary>
    Private Function CalculateZoomScreenFactor() As Double
        Dim dblRet As Double = 1

        Try

            Dim hdcDisplay As IntPtr
            Dim DisplaySize As Size
            Using myGraphics As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                hdcDisplay = myGraphics.GetHdc
                DisplaySize = New Size(GetDeviceCaps(hdcDisplay, DESKTOPHORZRES),
                GetDeviceCaps(hdcDisplay, DESKTOPVERTRES))

                dblRet = Math.Round((DisplaySize.Width / Screen.PrimaryScreen.Bounds.Width), 2)

            End Using
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return dblRet * 100
    End Function

    Private Sub webview2_NavigationCompleted(ByVal sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs, ByVal content As String) Handles webBrowserTemplate.NavigationCompleted
        Try
            If e.IsSuccess Then
            Else

            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Ensures the one-pixel width nudge runs once per form instance.
    ''' </summary>
    Private bHaveResized As Boolean = False
    ''' <summary>
    ''' -1 means the width before the nudge has not been recorded yet.
    ''' </summary>
    Private dblOriginalWidth As Double = -1
    Private WithEvents tmResize As Timers.Timer = Nothing

    Private Delegate Sub ResizeForProcessHandler()
    ''' <summary>
    ''' Runs on a pool thread after 50 ms. It stops its own timer, restores the width on the UI
    ''' thread, then repositions the focus panel, which marshals on its own.
    ''' </summary>
    Private Sub tmResize_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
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
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ResizeFormProcess()
        Try
            ' Puts back the width recorded before the nudge, then refreshes the size labels.
            Me.Width = dblOriginalWidth

            SetDisplayFormWidthHeight()

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Widens the form by one pixel and restores it 50 ms later through tmResize_Elapsed, forcing a
    ''' layout pass on first display. A width of 1248 goes to 1249 and back to 1248.
    ''' </summary>
    Private Sub ResizeForm()
        Try

            If bHaveResized Then Exit Sub
            bHaveResized = True

            If dblOriginalWidth = -1 Then dblOriginalWidth = Me.Width

            Me.Width = dblOriginalWidth + 1

            Dim tm As Timers.Timer = New Timers.Timer
            tm.Interval = 50

            AddHandler tm.Elapsed, AddressOf tmResize_Elapsed
            tm.Start()

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetDisplayFormWidthHeightHandler()
    ''' <summary>
    ''' Shows the size in pixels and as a share of the available area. A width of 1248 inside 1920
    ''' displays "Width : 1,248 (65%)".
    ''' </summary>
    Private Sub SetDisplayFormWidthHeight()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetDisplayFormWidthHeightHandler(AddressOf SetDisplayFormWidthHeight))
            Else
                Dim dblWidthPercent As Double = (Me.Width * 100) / MainVar.MaxWidth
                Dim dblHeightPercent As Double = (Me.Height * 100) / MainVar.MaxHeight

                SetControlText(Me.lblDisplayWidth, "Width : " & Me.Width.ToString("#,##0") & " (" & dblWidthPercent.ToString("###0") & "%)")
                SetControlText(Me.lblDisplayHeight, "Height : " & Me.Height.ToString("#,##0") & " (" & dblHeightPercent.ToString("###0") & "%)")
            End If
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the size labels current on every resize, including the nudge and its restore.
    ''' </summary>
    Private Sub frmStandardTemplateF_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            SetDisplayFormWidthHeight()
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' On first display this clears any earlier activation, titles the window with the user ID,
    ''' applies the resize nudge and repeats a pending refresh.
    ''' </summary>
    Private Sub frmStandardTemplateF_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            bIsActivateSuccess = False

            Me.Text = " [" & MainConfig.UserID.Trim.ToLower & "] - Templates"
            ResizeForm()

            RefreshSaveData()

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub RefreshAfterSaveTemplateHandler()

    ''' <summary>
    ''' Stops the shared timer first, so each Start gives exactly one refresh, then runs it on the
    ''' UI thread.
    ''' </summary>
    Private Sub tmRefreshTemplates_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmRefreshTemplates.Elapsed
        Try
            tmRefreshTemplates.Stop()

            If Me.InvokeRequired Then
                Me.Invoke(New RefreshAfterSaveTemplateHandler(AddressOf RefreshAfterSaveTemplateProcess))
            Else
                RefreshAfterSaveTemplateProcess()
            End If

        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Raises the form again whenever it loses activation, keeping it above its siblings.
    ''' </summary>
    Private Sub frmStandardTemplateNewF_Deactivate(sender As Object, e As EventArgs) Handles MyBase.Deactivate
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Sets the same flag as an "activate_success" message, so the next HideForm while visible
    ''' requests a restart.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        bIsActivateSuccess = True

    End Sub

    ''' <summary>
    ''' Copies the label text with "&amp;&amp;" turned back into "&amp;", so the clipboard holds the
    ''' real URLs.
    ''' </summary>
    Private Sub lblWebSiteUrl_Click(sender As System.Object, e As System.EventArgs) Handles lblWebSiteUrl.Click
        Try
            Clipboard.SetText(CType(sender, Label).Text.Replace("&&", "&"))
            MsgBox("Copy url link is successfully.", MsgBoxStyle.Information, "Information")
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Navigates the browser to a fixed address, replacing the template page.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Me.webBrowserTemplate.Navigate("https://demo.portal.example/admin")
    End Sub

    ''' <summary>
    ''' A mouse press inside the page closes the main form's open menu strip.
    ''' </summary>
    Private Sub webBrowserTemplate_MouseDownCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles webBrowserTemplate.MouseDownCompleted
        Try
            frmMainAppRef.CloseMenuStrip()
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Hides the size panel, the URL label and this label. They reappear only through
    ''' SetControlsProperties, which runs on the first ShowForm only.
    ''' </summary>
    Private Sub lblClose_Click(sender As System.Object, e As System.EventArgs) Handles lblClose.Click
        Try
            SetControlVisibled(Me.pnlWidthHeight, False)
            SetControlVisibled(Me.lblWebSiteUrl, False)
            SetControlVisibled(Me.lblClose, False)
        Catch ex As Exception
        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
