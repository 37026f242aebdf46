' Handlers of the main window's Settings and View items, its status button and browser items, which
' no part of mdiPortal declared; and the keyboard way to the hot keys where the system refuses
' RegisterHotKey (under Mono there is no user32: the form's own key handling reaches PressHotKey).

Partial Public Class mdiPortal

    ''' <summary>Settings > Options...: general, theme, font, connection and default settings.</summary>
    Private Sub OptionsSettingsMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsSettingsMenu.Click
        Using oDialog As New frmDialogSetting
            oDialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>Settings > Alert...: the alert rules (the AlertNormal feature), as the quick bar's Alert opens them.</summary>
    Private Sub AlertSettingsMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AlertSettingsMenu.Click
        If Not dictPermission.ContainsKey(FeatureType.AlertNormal) Then Exit Sub
        If frmAlert Is Nothing Then frmAlert = New frmAlertSetting
        If Not frmAlert.Visible Then frmAlert.ShowDialog()
    End Sub

    ''' <summary>Settings > Hotkeys...: assign, clear and reset the templates' hot keys.</summary>
    Private Sub HotKeySettingsMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HotKeySettingsMenu.Click
        If frmHotKey Is Nothing OrElse frmHotKey.IsDisposed Then frmHotKey = New frmHotkeySetting
        frmHotKey.ShowDialog(Me)
    End Sub

    ''' <summary>View > Hotkeys List: the templates and reports with their keys.</summary>
    Private Sub ViewMenu_HotKeyList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewMenu_HotKeyList.Click
        If frmHotKeyListView Is Nothing OrElse frmHotKeyListView.IsDisposed Then frmHotKeyListView = New frmHotkeyList
        frmHotKeyListView.Show()
        frmHotKeyListView.RefreshListView()
        frmHotKeyListView.Activate()
    End Sub

    ''' <summary>View > Alert Popup: the list of alerts raised.</summary>
    Private Sub ViewMenu_AlertPopup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewMenu_AlertPopup.Click
        If frmAlertPopupWindow Is Nothing OrElse frmAlertPopupWindow.IsDisposed Then frmAlertPopupWindow = New frmAlertPopup
        frmAlertPopupWindow.Show()
        frmAlertPopupWindow.Activate()
    End Sub

    ''' <summary>View > Symbol: the tree of all symbols.</summary>
    Private Sub SymbolToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SymbolToolStripMenuItem.Click
        ShowListSymbol()
    End Sub

    ''' <summary>View > Error List: the errors logged while it is open.</summary>
    Private Sub TerToolStripMenuLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TerToolStripMenuLog.Click
        If frmLoggingWindow Is Nothing OrElse frmLoggingWindow.IsDisposed Then frmLoggingWindow = New frmLogging
        frmLoggingWindow.Show()
        frmLoggingWindow.Activate()
    End Sub

    ''' <summary>The status button (OFFLINE/ONLINE): the real-time counters.</summary>
    Private Sub ButtonShowStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonShowStatus.Click
        If frmConnection Is Nothing OrElse frmConnection.IsDisposed Then frmConnection = New frmConnectionStatus
        frmConnection.Show()
        frmConnection.Activate()
    End Sub

    ''' <summary>Smart Browser and New Web Browser: a web browser window in the active template.</summary>
    Private Sub SmartBrowser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonWebBrowser.ButtonClick, SmartBrownserToolStripMenuItem.Click, NewBrowsermenu.Click, NewWebBrowserToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 3, 85, 92, False, "", False)
    End Sub

    ''' <summary>
    ''' A key pressed in the portal that is one of its registered hot-key codes: where
    ''' RegisterHotKey failed (no user32), the key goes to PressHotKey as WM_HOTKEY would, Space
    ''' and Esc too (Space opens the active window's symbol box, as the 3 best bids/offers asks).
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As Keys) As Boolean
        If bHotKeyNotRegistered Then
            Dim id As Integer = GetHotKeyCodeOfKeys(keyData)
            If id > 0 Then
                PressHotKey(New IntPtr(id))
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>A trade-system page (web view) that has loaded: as its IE page's DocumentCompleted, it gives the host and query of the trade site.</summary>
    Private Sub oWebBrowserSystemTradeNew_ItemChanged(ByVal strUrl As String, ByVal strTitle As String, ByVal uc As UserControl)
        Dim oUri As Uri = Nothing
        If Uri.TryCreate(strUrl, UriKind.Absolute, oUri) Then webBrowserSystemTrade_DocumentCompleted(uc, New WebBrowserDocumentCompletedEventArgs(oUri))
    End Sub

End Class
