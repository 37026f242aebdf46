' Drives the program's start through saving a template, giving it F2 in the hot key dialog and
' reading it back from the Hotkeys List. Each dialog is worked by the action ClickWithDialog
' registers, which the class's dialog timer runs once the dialog shows; answered message boxes
' land in lstMessages.
Imports SmartPortal
Imports Xunit

''' <summary>The main window's template bar and hot keys as a user sees them (with MainWindowJobTests' start).</summary>
Partial Public Class MainWindowJobTests

    <Fact>
    Public Sub TheHotkeysListShowsTheKeyAUserGaveATemplate()
        ' The GUID suffix gives each run a user name of its own, so templates and keys kept for an
        ' earlier run's user do not show here.
        Dim oMain As mdiPortal = Start("hotkeys-list-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Try
            ' A template saved (File > Template...) and given F2 (Settings > Hotkeys...).
            ClickWithDialog(Of frmDialogTemplate)(oMain.TemplateToolStripMenuItem, Sub(d)
                                                                                      d.TextBoxTemplateName.Text = "ListedTemplate"
                                                                                      d.buttonSave.PerformClick()
                                                                                  End Sub)
            ' The tab may come after the dialog closes, so messages are pumped for up to 30
            ' seconds.
            Assert.True(PumpUntil(Function() oMain.TabControlTemplate.TabPages.ContainsKey("ListedTemplate"), 30000), "the saved template has no tab")
            ClickWithDialog(Of frmHotkeySetting)(oMain.HotKeySettingsMenu, Sub(d)
                                                                               CType(d.FrmDialogHotkey1.Controls.Find("ListViewHotkey", True)(0), ListView).Items.Cast(Of ListViewItem).First(Function(i) i.Text = "ListedTemplate").Selected = True
                                                                               ' Code 2 stands for F2, as the list's "F2" later
                                                                               ' shows.
                                                                               d.FrmDialogHotkey1.PressHotKey(2)
                                                                               CType(d.FrmDialogHotkey1.Controls.Find("Assing_Button", True)(0), Button).PerformClick()
                                                                               d.Close()
                                                                           End Sub)
            Assert.Equal({"Assign Hotkey [F2] to ListedTemplate is successfully."}, lstMessages)

            ' View > Hotkeys List: the template with its key.
            oMain.ViewMenu_HotKeyList.PerformClick()
            Dim oList As ListView = frmHotKeyListView.ListViewHotkeyList
            Dim oRow As Func(Of ListViewItem) = Function() oList.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = "ListedTemplate")
            ' The list may fill after the menu click, so rows are polled for up to 10 seconds.
            Assert.True(PumpUntil(Function() oRow() IsNot Nothing, 10000), "the template is not listed")
            Assert.Equal("F2", oRow().SubItems(1).Text)
        Finally
            ' Close stops the dialog timer and disposes every open form, so the next test starts
            ' with no main window.
            Close(oMain)
        End Try
    End Sub

End Class
