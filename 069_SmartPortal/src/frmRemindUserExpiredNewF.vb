' Shows an expiry reminder as a web page inside a WebView2 control and turns the page's messages
' into dialog results and events for the caller. The caller assigns oParamRemindUserExpired before
' showing the form. Load then sizes the form from it, creates the browser and navigates to its
' notify_url or a default renewal page. When the page posts loadcompleted, the same object is
' stamped with the user ID and package code, serialized and pushed back into the page through
' setAccount. Later messages close the form with Cancel, raise RequestBuyPackage and close with
' Yes, or raise CheckedNotRemindAgain and leave the form open.
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Text
Imports Microsoft.Web.WebView2.Core

Public Class frmRemindUserExpiredNewF

    ''' <summary>
    ''' Guard checked at the top of LoadWebBrowser; while it is True, a call returns without
    ''' navigating.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Must be set before the form loads. Load reads width and height from it, and the message
    ''' handler reads and writes its fields without a null check.
    ''' </summary>
    Public oParamRemindUserExpired As RemindUserExpiredItem = Nothing

    ''' <summary>
    ''' Carries the purchase URL, taken from the page's message or from top_menu_url. The form sets
    ''' DialogResult to Yes right after raising it.
    ''' </summary>
    Public Event RequestBuyPackage(ByVal strUrl As String)
    ''' <summary>
    ''' Arguments come from oParamRemindUserExpired, except bChecked, which is parsed from the
    ''' page's message value.
    ''' </summary>
    Public Event CheckedNotRemindAgain(ByVal intDayNumber As Integer, ByVal bChecked As Boolean, ByVal intSubscribeId As Integer, ByVal strTempValue As String)

    Private Sub InitialWebBrowser()
        Try
            ' The browser is created only once, so repeated calls do not add a second control to
            ' the panel.
            If (oWebBrowser Is Nothing) Then
                oWebBrowser = New efinTools.Utillities.WebBrowser.ucWebBrowserWebView2()
                oWebBrowser.Dock = DockStyle.Fill
                oWebBrowser.SetBackColor(Color.Black)
                oWebBrowser.ShowToolStrip = False
                oWebBrowser.AllowZoom = False
                oWebBrowser.AllowRightClick = False
                oWebBrowser.AllowDevToolsEnabled = False
                oWebBrowser.AreScriptErrorsSuspended = True

                ' The InStr test is case-insensitive, so developer tools open for any user ID
                ' containing "98-" and for one exact account.
                If (InStr(MainConfig.UserID, "98-", vbTextCompare) > 0 OrElse MainConfig.UserID = "88-tester.d") Then
                    oWebBrowser.AllowDevToolsEnabled = True
                End If

                Me.pnlMainCenter.Controls.Add(oWebBrowser)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The new-window and hide-menu flags are ignored; only the URL is passed on to
    ''' DetectOpenLinkUrl.
    ''' </summary>
    Private Sub oWebBrowser_ClickOpenLinkNewWindow(strUrl As String,
                                                   IsActionNewWindow As Boolean,
                                                   IsActionHideTopMenu As Boolean) Handles oWebBrowser.ClickOpenLinkNewWindow
        Try
            Call DetectOpenLinkUrl(strUrl)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub LoadWebBrowser()
        If (bLoaded = True) Then
            Exit Sub
        End If

        Dim sb As New StringBuilder
        Dim sUrl As String = ""

        Try
            sUrl = oParamRemindUserExpired.notify_url
            ' An empty notify_url falls back to a default page whose host is a {0} placeholder.
            If (sUrl = "") Then
                sUrl = "https://{0}/SmartPortal/efinStockPickUpLauncher/RequestRenewal.asp"
            End If
            If (sUrl <> "") Then
                If (InStr(sUrl, "{0}", vbTextCompare) > 0) Then
                    sUrl = String.Format(sUrl, MainConfig.MainWeb.Replace("http://", "").Replace("https://", "").Replace("/", ""))
                End If
            End If
            ' The refreshToken is joined with "&", so it follows whatever
            ' InitialParamForWebobviNex returns. A new GUID on each load makes every URL differ.
            sUrl = sUrl & InitialParamForWebobviNex(sUrl, True)
            sUrl = sUrl & "&refreshToken=" & System.Guid.NewGuid.ToString

            If (sUrl <> "") Then
                ' Navigation only starts the load. The account data reaches the page later, when
                ' the page posts loadcompleted to webview2_WebMessageReceived.
                oWebBrowser.Navigate(sUrl)

                sb.Clear()
                sb.Append("Web : " + sUrl)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Custom Code Working with Other Form Control"

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If (oitem Is Nothing) Then Exit Sub
            ' Nothing becomes an empty string so that Trim and the control assignments below
            ' cannot fail on null.
            If (strRet Is Nothing) Then strRet = ""
            strRet = strRet.Trim
            ' InvokeRequired required compares the thread ID of the
            ' calling thread to the thread ID of the creating thread.
            ' If these threads are different, it returns true.
            If Me.InvokeRequired Then
                ' Re-enters this same method on the form's UI thread with the already trimmed
                ' text, which then takes the Else branch.
                Dim d As New SetControlTextHandler(AddressOf SetControlText)
                Me.Invoke(d, New Object() {oitem, strRet})
            Else
                If (TypeOf oitem Is System.Windows.Forms.Label) Then
                    CType(oitem, System.Windows.Forms.Label).Text = strRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel) Then
                    CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Text = strRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.Form) Then
                    CType(oitem, System.Windows.Forms.Form).Text = strRet
                    CType(oitem, System.Windows.Forms.Form).Refresh()
                ElseIf (TypeOf oitem Is System.Windows.Forms.ToolStripLabel) Then
                    CType(oitem, System.Windows.Forms.ToolStripLabel).Text = strRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.TabPage) Then
                    CType(oitem, System.Windows.Forms.TabPage).Text = strRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.Button) Then
                    CType(oitem, System.Windows.Forms.Button).Text = strRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.TextBox) Then
                    CType(oitem, System.Windows.Forms.TextBox).Text = strRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.ComboBox) Then
                    CType(oitem, System.Windows.Forms.ComboBox).SelectedItem = strRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.DateTimePicker) Then
                    ' The value is re-parsed through a yyyy-MM-dd string in oGlobalCulture, so any
                    ' time part is dropped. Text that IsDate rejects leaves the picker unchanged.
                    If (strRet <> "" AndAlso IsDate(strRet)) Then CType(oitem, System.Windows.Forms.DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            ' Same UI-thread marshalling as SetControlText. Types not listed below are silently
            ' ignored.
            If Me.InvokeRequired Then
                Dim d As New SetControlVisibledHandler(AddressOf SetControlVisibled)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                If (TypeOf oitem Is System.Windows.Forms.Label) Then
                    CType(oitem, System.Windows.Forms.Label).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel) Then
                    CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.Form) Then
                    CType(oitem, System.Windows.Forms.Form).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.ToolStripLabel) Then
                    CType(oitem, System.Windows.Forms.ToolStripLabel).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.TabPage) Then
                    CType(oitem, System.Windows.Forms.TabPage).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.Button) Then
                    CType(oitem, System.Windows.Forms.Button).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.Panel) Then
                    CType(oitem, System.Windows.Forms.Panel).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.TextBox) Then
                    CType(oitem, System.Windows.Forms.TextBox).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.ComboBox) Then
                    CType(oitem, System.Windows.Forms.ComboBox).Visible = bRet
                ElseIf (TypeOf oitem Is System.Windows.Forms.DateTimePicker) Then
                    CType(oitem, System.Windows.Forms.DateTimePicker).Visible = bRet
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Private Sub webview2_WebMessageReceived(ByVal sender As Object, ByVal e As CoreWebView2WebMessageReceivedEventArgs) Handles oWebBrowser.WebMessageReceived
        Try
            Dim _item As TemplateDataItem = Nothing
            Dim strResp As String = e.TryGetWebMessageAsString
            Dim strKey As String = ""
            Dim strMsg As String = ""

            ' A null result is treated like an empty message, so the string tests below are safe.
            ' An empty message matches no key.
            If (strResp Is Nothing) Then strResp = ""
            ' An empty JSON object carries no key and is dropped before parsing.
            If (strResp = "{}") Then Exit Sub

            _item = Nothing
            strKey = ""
            strMsg = ""

            ' A message containing both braces is parsed as a TemplateDataItem whose key selects
            ' the action. Anything else is used as the key itself, so plain text "CloseForm "
            ' matches closeform after Trim and ToLower.
            If (strResp <> "" AndAlso InStr(strResp, "}", vbTextCompare) > 0 AndAlso InStr(strResp, "{", vbTextCompare) > 0) Then
                _item = JsonConvert.DeserializeObject(Of TemplateDataItem)(strResp)
            Else
                strKey = strResp
            End If

            If (_item IsNot Nothing) Then strKey = _item.key
            If (strKey.Trim.ToLower = "closeform") Then
                ' Setting DialogResult closes a modally shown form and returns Cancel to the
                ' caller.
                Me.DialogResult = DialogResult.Cancel
                Exit Sub
            ElseIf (strKey.Trim.ToLower = "loadcompleted") Then

                Dim strJson As String = ""
                Dim strScript As String = ""

                ' user_id and package are overwritten on every loadcompleted, so a reloaded page
                ' receives current values.
                oParamRemindUserExpired.user_id = MainConfig.UserID
                oParamRemindUserExpired.package = strPackageCode
                strJson = JsonConvert.SerializeObject(oParamRemindUserExpired)

                ' The serialized JSON is wrapped in single quotes, so setAccount receives it as
                ' one string argument.
                strScript = "setAccount('" & strJson & "');"
                Call oWebBrowser.ExecuteScript(strScript)

                ' Writes the full script to the error log for tracing, not because anything
                ' failed.
                AddErrorToLog("Param สำหรับ แสดงในหน้าแจ้งเตือน=" & strScript)
            ElseIf (strKey.Trim.ToLower = "request_buy_package") Then
                ' A missing item or empty value does nothing and leaves the form open.
                If (_item IsNot Nothing AndAlso _item.value <> "") Then
                    RaiseEvent RequestBuyPackage(_item.value)
                    Me.DialogResult = Windows.Forms.DialogResult.Yes
                    Exit Sub
                End If

            ElseIf (strKey.Trim.ToLower = "checked_not_remind_again") Then
                ' The flag is converted with CBool, so the page may send text such as "true" or
                ' "false" or a number. The form stays open afterwards.
                RaiseEvent CheckedNotRemindAgain(oParamRemindUserExpired.remain_day,
                                                CBool(_item.value),
                                                oParamRemindUserExpired.subscribe_id, oParamRemindUserExpired.temp_value)
                Exit Sub
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlsProperties()
        Try
            SetControlVisibled(Me.lblUrlInfo, False)
            ' The URL label stays hidden unless the lowercased user ID contains one of seven
            ' listed account strings.
            If (InStr(MainConfig.UserID.Trim.ToLower, "98-tester.a", vbTextCompare) > 0 OrElse
                                                    InStr(MainConfig.UserID.Trim.ToLower, "98-tester.b", vbTextCompare) > 0 OrElse
                                                    InStr(MainConfig.UserID.Trim.ToLower, "98-tester.c", vbTextCompare) > 0 OrElse
                                                    InStr(MainConfig.UserID.Trim.ToLower, "88-tester.d", vbTextCompare) > 0 OrElse
                                                    InStr(MainConfig.UserID.Trim.ToLower, "88-tester.e", vbTextCompare) > 0 OrElse
                                                    InStr(MainConfig.UserID.Trim.ToLower, "98-tester.f", vbTextCompare) > 0 OrElse
                                                    InStr(MainConfig.UserID.Trim.ToLower, "98-tester.g", vbTextCompare) > 0) Then
                SetControlVisibled(Me.lblUrlInfo, True)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmRemindUserExpiredNewF_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Size comes from the caller's parameter object, so it must be filled in before the
            ' form is shown.
            Me.Width = oParamRemindUserExpired.width
            Me.Height = oParamRemindUserExpired.height

            Call SetControlText(Me, "efin StockPickUp" & GetApplicationSpecialName())
            Call SetControlText(Me.lblUrlInfo, "")

            ' Runs before the browser exists, so the label's visibility is settled before the
            ' first ItemChanged update.
            Call SetControlsProperties()

            ' Must precede LoadWebBrowser, which calls Navigate on the browser created here.
            Call InitialWebBrowser()
            Call LoadWebBrowser()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub oWebBrowser_ItemChanged(url As String, title As String, uc As UserControl) Handles oWebBrowser.ItemChanged
        Try
            ' A Label treats a single & as a mnemonic prefix, so each one is doubled. "a=1&b=2" is
            ' stored as "a=1&&b=2" and displays as the original text.
            Call SetControlText(Me.lblUrlInfo, url.Replace("&", "&&"))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub lblUrlInfo_Click(sender As Object, e As EventArgs) Handles lblUrlInfo.Click
        Try
            ' Undoes the doubling from ItemChanged so the clipboard gets the real URL.
            Clipboard.SetText(CType(sender, Label).Text.Replace("&&", "&"))
            MsgBox("Copy url link is successfully.", MsgBoxStyle.Information, "Information")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Gives the same result as the page's request_buy_package message, but uses top_menu_url as
    ''' the purchase URL.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        RaiseEvent RequestBuyPackage(oParamRemindUserExpired.top_menu_url)
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub
End Class
