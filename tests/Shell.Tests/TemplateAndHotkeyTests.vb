' As part of MainWindowJobTests, these tests work the main window's templates and hot keys through
' its menus and dialogs. Each test starts a main window for a new user name with Start and usually
' saves the active template under a new name with SaveTemplateAs. It then drives a dialog in one
' of two ways: ClickWithDialog with a job, or ShowWithJob, which registers the job under the
' dialog's type before the blocking ShowDialog. The results are read back from TemplateList,
' lstMessages, the chart lists or the server's template list, and Finally closes the main window
' after deleting any temporary folder.
Imports System.Reflection
Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's templates and hot keys as a user works them (with
''' MainWindowJobTests' start and dialogs).
''' </summary>
Partial Public Class MainWindowJobTests

    ''' <summary>File > Template...: the active template saved under the name (its tab comes up).</summary>
    Private Sub SaveTemplateAs(ByVal oMain As mdiPortal, ByVal strName As String)
        ' The job fills in the name and presses Save inside the template dialog that the menu item
        ' opens.
        ClickWithDialog(Of frmDialogTemplate)(oMain.TemplateToolStripMenuItem, Sub(d)
                                                                                  d.TextBoxTemplateName.Text = strName
                                                                                  d.buttonSave.PerformClick()
                                                                              End Sub)
        ' The tab is the sign that the save went through; PumpUntil keeps the message loop running
        ' and fails after 30 s.
        Assert.True(PumpUntil(Function() oMain.TabControlTemplate.TabPages.ContainsKey(strName), 30000), "the saved template has no tab")
    End Sub

    ''' <summary>A dialog of the File menu shown on a folder; the user's job in it once it is up.</summary>
    Private Sub ShowWithJob(ByVal frm As Form, ByVal oDo As Action(Of Form))
        ' The job is stored before ShowDialog because ShowDialog blocks until the dialog closes.
        ' The indexer replaces an earlier job for the same dialog type.
        dictInDialog(frm.GetType()) = oDo
        ' Each job passed here ends with Close, which is what lets ShowDialog return.
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Eight hex digits of a GUID ("N" format has no hyphens) keep the folders of repeated runs
    ''' apart; callers delete them recursively.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "TemplateAndHotkeyTests-" & Guid.NewGuid().ToString("N").Substring(0, 8))).FullName
    End Function

    <Fact>
    Public Sub ATemplateTabClickedAgainShowsThatTemplatesWindows()
        ' A new user name for each run, so no test meets a name another test used.
        Dim oMain As mdiPortal = Start("template-hotkey-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Try
            ' Held before the save so the templates can be compared by reference after the tab
            ' clicks.
            Dim oStart As Template = TemplateList.ActiveTemplate
            SaveTemplateAs(oMain, "TabTemplate")
            Dim oSaved As Template = TemplateList.GetTemplateByName("TabTemplate")
            Dim oClick As Action(Of String) = Sub(strName)
                                                  ' GetTabRect gives the tab's bounds from its key's
                                                  ' index; clicking 2 px inside, e.g. (2,2) for a tab
                                                  ' at (0,0), makes the control's own hit test pick
                                                  ' that tab.
                                                  Dim oTab As Rectangle = oMain.TabControlTemplate.GetTabRect(oMain.TabControlTemplate.TabPages.IndexOfKey(strName))
                                                  ' OnMouseUp is protected, so reflection calls it;
                                                  ' the tab switch is handled on mouse-up, not on a
                                                  ' selection change.
                                                  GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oMain.TabControlTemplate, New Object() {New MouseEventArgs(MouseButtons.Left, 1, oTab.X + 2, oTab.Y + 2, 0)})
                                              End Sub
            ' Both templates are loaded: a click on a tab shows its windows and hides the other's.
            oClick("Stockquote")
            ' Same compares references, so a different template with the same name would fail.
            Assert.Same(oStart, TemplateList.ActiveTemplate)
            ' Each window's title is the failure message, naming the window that is out of state.
            Assert.All(oStart.Windows, Sub(w) Assert.True(w.Form.Visible, w.Form.Text))
            Assert.All(oSaved.Windows, Sub(w) Assert.False(w.Form.Visible, w.Form.Text))
            oClick("TabTemplate")
            Assert.Same(oSaved, TemplateList.ActiveTemplate)
            Assert.All(oSaved.Windows, Sub(w) Assert.True(w.Form.Visible, w.Form.Text))
            Assert.All(oStart.Windows, Sub(w) Assert.False(w.Form.Visible, w.Form.Text))
        Finally
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub TheImportDialogTellsATemplateTheProgramSavedFromABrokenFile()
        Dim oMain As mdiPortal = Start("template-hotkey-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim strFolder As String = NewFolder()
        Dim lstRows As New List(Of String)
        Try
            SaveTemplateAs(oMain, "ImportTemplate")
            ' Copying from LocalTemplatePath also proves the save wrote the file there.
            IO.File.Copy(MainConfig.LocalTemplatePath & "\ImportTemplate.xml", IO.Path.Combine(strFolder, "ImportTemplate.xml"))
            ' Cut-off XML that can't be parsed is the case the dialog reports as not complete.
            IO.File.WriteAllText(IO.Path.Combine(strFolder, "Broken.xml"), "<Template><Name>cut")
            ' File > Import Template... on the folder: each file listed with its state.
            ShowWithJob(New frmImportFile(MainConfig.LocalTemplatePath, strFolder), Sub(d)
                                                                                        Dim oList As ListView = CType(d, frmImportFile).ListView1
                                                                                        ' The result is ignored; a listing that falls short
                                                                                        ' shows up later as a wrong lstRows.
                                                                                        PumpUntil(Function() oList.Items.Count = 2, 30000)
                                                                                        ' Each row becomes file name (column 1) and state
                                                                                        ' (column 3); sorting makes the assertion
                                                                                        ' independent of the listing order.
                                                                                        lstRows.AddRange(oList.Items.Cast(Of ListViewItem).Select(Function(r) IO.Path.GetFileName(r.SubItems(1).Text) & ":" & r.SubItems(3).Text).OrderBy(Function(s) s))
                                                                                        d.Close()
                                                                                    End Sub)
            ' Checked after ShowWithJob returns, because the rows are gathered inside the dialog's
            ' job.
            Assert.Equal({"Broken.xml:File not complete", "ImportTemplate.xml:File complete"}, lstRows)
        Finally
            ' The folder goes first, so a failing Close can't leave it behind.
            IO.Directory.Delete(strFolder, True)
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub AnImportedChartIsInTheGraphToolbarsChartList()
        Dim oMain As mdiPortal = Start("template-hotkey-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim strFolder As String = NewFolder()
        Try
            ' A chart file as a graph window's Export Template writes it.
            Call New ModuleController With {.FeatureTypeId = FeatureType.Graph}.Save(IO.Path.Combine(strFolder, "ImportedChart.xml"))
            ' File > Import Chart... on the folder: the chart checked and imported.
            ShowWithJob(New frmImportChart(MainConfig.LocalTemplatePath, strFolder), Sub(d)
                                                                                         Dim frm As frmImportChart = CType(d, frmImportChart)
                                                                                         ' The import button is pressed only once the single
                                                                                         ' file is listed and the button is enabled.
                                                                                         PumpUntil(Function() frm.ListView1.Items.Count = 1 AndAlso frm.ButtonImport.Enabled, 30000)
                                                                                         frm.ListView1.Items(0).Checked = True
                                                                                         frm.ButtonImport.PerformClick()
                                                                                         ' The dialog hides itself after the import; Close
                                                                                         ' then ends ShowDialog.
                                                                                         PumpUntil(Function() Not frm.Visible, 30000)
                                                                                         frm.Close()
                                                                                     End Sub)
            ' The list must hold exactly this one message, so any other message box in the test
            ' fails it.
            Assert.Equal({"Import chart is successfully."}, lstMessages)
            Assert.Contains("ImportedChart", oMain.ComboBoxChart.Items.Cast(Of String))
            ' An imported chart must reach both the toolbar's combo box and dictChartTemplates.
            Assert.True(dictChartTemplates.ContainsKey("ImportedChart"))
        Finally
            IO.Directory.Delete(strFolder, True)
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub ATemplateUploadedInTheTemplateDialogIsOnTheServer()
        ' The user holds the upload of templates (its parameters as the stand-in gives them).
        Dim strUser As String = "template-hotkey-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The entitlement is set before Start, as the start reads the user's features.
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.Add("UploadDownloadTemplate")
        SmartWS.Entitlements.SetFor(strUser, oBought)
        Dim oMain As mdiPortal = Start(strUser)
        Try
            SaveTemplateAs(oMain, "UploadTemplate")
            ' File > Template...: the template chosen, the upload arrow to the User list.
            ClickWithDialog(Of frmDialogTemplate)(oMain.TemplateToolStripMenuItem, Sub(d)
                                                                                      ' Up to 30 s for the upload button to be enabled
                                                                                      ' before the template is chosen.
                                                                                      PumpUntil(Function() d.btnUpload.Enabled, 30000)
                                                                                      d.ListViewTemplate.Items("UploadTemplate").Selected = True
                                                                                      d.btnUpload.PerformClick()
                                                                                      ' A control appearing in the User panel is taken as
                                                                                      ' the upload's end.
                                                                                      PumpUntil(Function() d.pnlUser.Controls.Count > 0, 30000)
                                                                                      d.Close()
                                                                                  End Sub)
            ' The server's list of the user's templates (0032, as the dialog and the export read it).
            Assert.Contains(";UploadTemplate;", oServer.NewService().ReturnValue(strUser, "0032", "|" & strUser & "|20"))
        Finally
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub AKeyPressedInTheHotkeyDialogIsTheKeyAssigned()
        Dim oMain As mdiPortal = Start("template-hotkey-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Try
            SaveTemplateAs(oMain, "KeyTemplate")
            ' Settings > Hotkeys...: the template chosen, F3 pressed (the key's message at the list), Assign.
            ClickWithDialog(Of frmHotkeySetting)(oMain.HotKeySettingsMenu, Sub(d)
                                                                               ' Find searches nested controls, since the list sits
                                                                               ' inside FrmDialogHotkey1.
                                                                               Dim oList As ListView = CType(d.FrmDialogHotkey1.Controls.Find("ListViewHotkey", True)(0), ListView)
                                                                               PumpUntil(Function() oList.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = "KeyTemplate"))
                                                                               oList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "KeyTemplate").Selected = True
                                                                               ' &H100 is WM_KEYDOWN with F3's key code as wParam;
                                                                               ' sent straight to WndProc, it runs the list's own
                                                                               ' key handling without needing focus.
                                                                               Dim oKey As Message = Message.Create(oList.Handle, &H100, New IntPtr(Keys.F3), IntPtr.Zero)
                                                                               GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oList, New Object() {oKey})
                                                                               ' The button is found by its name exactly as the
                                                                               ' dialog spells it.
                                                                               CType(d.FrmDialogHotkey1.Controls.Find("Assing_Button", True)(0), Button).PerformClick()
                                                                               d.Close()
                                                                           End Sub)
            ' Exactly one message: the assignment, with no other message box.
            Assert.Equal({"Assign Hotkey [F3] to KeyTemplate is successfully."}, lstMessages)
        Finally
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub TheHotkeysListShowsItsOwnKeyUnderOthers()
        Dim oMain As mdiPortal = Start("template-hotkey-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Try
            ' View > Hotkeys List: the report keys (Others) hold the list's own, F1.
            oMain.ViewMenu_HotKeyList.PerformClick()
            ' Rows are compared as "text:key" from the first two columns, so the list must hold
            ' only its own F1 entry.
            Assert.Equal({"HotKeys List:F1"}, frmHotKeyListView.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ":" & i.SubItems(1).Text))
        Finally
            Close(oMain)
        End Try
    End Sub

End Class
