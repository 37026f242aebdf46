' Shows an RSS item's web page in an embedded browser control that is created once and docked into
' the center panel. Callers pass a URL to OpenRSS, which makes sure the browser exists, puts
' loading text in both labels and the caption, then navigates. When the browser reports a changed
' item, the caption and Label2 take the page title and Label1 is cleared. A user close only hides
' the form, so the same instance and its browser serve later OpenRSS calls. Every label and
' caption update goes through SetControlText, which moves the work onto the form's thread.
Imports System.Windows.Forms

Public Class frmShowDetailRSS
    Private strMyUrl As String = ""
    ''' <summary>
    ''' Set in the Finally of Load, so it becomes True after the first Load even if browser setup
    ''' failed; OpenRSS only builds the browser itself before that point.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so the ClickOpenLinkNewWindow and ItemChanged handlers attach as soon as
    ''' InitialWebBrowser assigns the control.
    ''' </summary>
    Friend WithEvents oWebBrowser As tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2 = Nothing

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub frmShowDetailRSS_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only user-initiated closes are turned into a hide; other close reasons, such as
            ' application exit, let the form close normally.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Safe to call from both Load and OpenRSS because the Nothing check makes every call after the
    ''' first do nothing.
    ''' </summary>
    Private Sub InitialWebBrowser()
        Try
            If Me.oWebBrowser Is Nothing Then
                With Me
                    .oWebBrowser = New tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2()
                    .oWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill

                    .oWebBrowser.ShowToolStrip = False
                    .oWebBrowser.AllowZoom = False
                    .oWebBrowser.AllowRightClick = False
                    .oWebBrowser.AllowDevToolsEnabled = False
                    .oWebBrowser.AreScriptErrorsSuspended = True
                    ' InStr with text comparison returns a 1-based position or 0, so developer
                    ' tools are enabled only when the user ID contains the marker, ignoring case.
                    If InStr(MainConfig.UserID, "98-", CompareMethod.Text) > 0 Then
                        .oWebBrowser.AllowDevToolsEnabled = True
                    End If

                    pnlMainCenter.Controls.Add(.oWebBrowser)
                End With
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If oitem Is Nothing Then Exit Sub
            ' Nothing becomes an empty string before trimming, so every branch below receives a
            ' non-null, trimmed value.
            If strRet Is Nothing Then strRet = ""
            strRet = strRet.Trim
            If Me.InvokeRequired Then
                ' When called from another thread, the method re-enters itself through a
                ' synchronous Invoke with the already trimmed text, so the type checks below
                ' always run on the form's thread.
                Dim d As New SetControlTextHandler(AddressOf SetControlText)
                Me.Invoke(d, New Object() {oitem, strRet})
                Exit Sub
            End If

            If TypeOf oitem Is Label Then
                DirectCast(oitem, Label).Text = strRet
            ElseIf TypeOf oitem Is ToolStripStatusLabel Then
                DirectCast(oitem, ToolStripStatusLabel).Text = strRet
            ElseIf TypeOf oitem Is Form Then
                DirectCast(oitem, Form).Text = strRet
                ' Refresh repaints at once, so the new caption appears before a following
                ' navigation starts.
                DirectCast(oitem, Form).Refresh()
            ElseIf TypeOf oitem Is ToolStripLabel Then
                DirectCast(oitem, ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is TabPage Then
                DirectCast(oitem, TabPage).Text = strRet
            ElseIf TypeOf oitem Is Button Then
                DirectCast(oitem, Button).Text = strRet
            ElseIf TypeOf oitem Is TextBox Then
                DirectCast(oitem, TextBox).Text = strRet
            ElseIf TypeOf oitem Is ComboBox Then
                ' A ComboBox gets its selected item set to the string rather than its text.
                DirectCast(oitem, ComboBox).SelectedItem = strRet
            ElseIf TypeOf oitem Is DateTimePicker Then
                If strRet <> "" AndAlso IsDate(strRet) = True Then
                    ' Formatting to yyyy-MM-dd and parsing again drops the time of day, so a value
                    ' with a time becomes midnight of that day; text that is not a date leaves the
                    ' picker unchanged.
                    DirectCast(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)

    ''' <summary>
    ''' If called before the form has loaded, the browser is built here; Load later calls
    ''' InitialWebBrowser again but finds the control already present.
    ''' </summary>
    Public Sub OpenRSS(ByVal URL As String)
        Try
            If Not bLoaded Then
                InitialWebBrowser()
            End If
            ' The URL is kept so Shown and ItemChanged can repeat it in their loading text.
            strMyUrl = URL
            SetControlText(Me.Label1, "Loading..." & strMyUrl.ToLower.Trim & "...")
            SetControlText(Me.Label2, "[tordano Stock PickUp : RSS Feeds] - Loading...")
            SetControlText(Me, "[tordano Stock PickUp : RSS Feeds] - Loading...")
            oWebBrowser.Navigate(URL)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmShowDetailRSS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            InitialWebBrowser()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bLoaded = True
        End Try
    End Sub
    Private Sub frmShowDetailRSS_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' Centers Button1 in Panel1, for example a 400-wide panel and 80-wide button give 200
            ' - 40 = 160 for Left.
            Me.Button1.Left = Me.Panel1.Width / 2 - Me.Button1.Width / 2
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub frmShowDetailRSS_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            SetControlText(Me, "[tordano Stock PickUp : RSS Feeds] - Loading..." & strMyUrl.ToLower.Trim & "...")
            ' Applies the same centering once at first display, before any later Resize.
            Me.Button1.Left = Me.Panel1.Width / 2 - Me.Button1.Width / 2
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub oWebBrowser_ClickOpenLinkNewWindow(strUrl As String, IsActionNewWindow As Boolean, IsActionHideTopMenu As Boolean) Handles oWebBrowser.ClickOpenLinkNewWindow
        Try
            ' Only the URL is passed on; the new-window and hide-menu flags are not used here.
            DetectOpenLinkUrl(strUrl)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub oWebBrowser_ItemChanged(url As String, title As String, uc As System.Windows.Forms.UserControl) Handles oWebBrowser.ItemChanged
        Try
            Dim strTitle As String = title
            strTitle = strTitle.Trim
            ' With an empty title the caption falls back to the loading text with the stored URL,
            ' while Label2 still shows the prefix with the empty title.
            If strTitle <> "" Then
                SetControlText(Me, "[tordano Stock PickUp : RSS Feeds] - " & strTitle)
            Else
                SetControlText(Me, "[tordano Stock PickUp : RSS Feeds] - Loading..." & strMyUrl.ToLower.Trim & "...")
            End If
            SetControlText(Me.Label1, "")
            SetControlText(Me.Label2, "[tordano Stock PickUp : RSS Feeds] - " & strTitle)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
