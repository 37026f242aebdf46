Imports System.Reflection
Imports System.Threading
Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's own jobs (templates, themes, alerts, work offline), from the
''' program's start against the stand-in, through its menus and dialogs.
''' </summary>
<Collection("SmartWS")>
Public Class MainWindowJobTests

    Private ReadOnly oServer As ServerFixture
    Private ReadOnly oAnswer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly lstMessages As New List(Of String)
    ''' <summary>What the user does in the next dialog of each type that opens.</summary>
    Private ReadOnly dictInDialog As New Dictionary(Of Type, Action(Of Form))
    Private oInJob As Form

    Public Sub New(ByVal oServer As ServerFixture)
        Me.oServer = oServer
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        AddHandler oAnswer.Tick, AddressOf AnswerDialogs
    End Sub

    ''' <summary>A dialog the test is given a job for gets it once; a message box is read and answered; another dialog is closed.</summary>
    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            Dim oText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If oText IsNot Nothing Then
                lstMessages.Add(CStr(oText.GetValue(oForm)))
                oForm.DialogResult = DialogResult.OK
            ElseIf dictInDialog.ContainsKey(oForm.GetType()) AndAlso oForm.Visible Then
                Dim oDo As Action(Of Form) = dictInDialog(oForm.GetType())
                dictInDialog.Remove(oForm.GetType())
                oInJob = oForm
                ' After this tick, so that the message boxes the job opens are answered by the next ones.
                oForm.BeginInvoke(New Action(Sub()
                                                 Try
                                                     oDo(oForm)
                                                 Catch ex As Exception
                                                     lstMessages.Add(oForm.Text & ": " & ex.Message)
                                                     oForm.Close()
                                                 End Try
                                             End Sub))
            ElseIf oForm.Modal AndAlso oForm IsNot oInJob AndAlso Not dictInDialog.ContainsKey(oForm.GetType()) Then
                ' Another dialog of the start (What's New) is closed.
                oForm.Close()
            End If
        Next
    End Sub

    ''' <summary>A menu item that shows a dialog, and what the user does in it.</summary>
    Friend Sub ClickWithDialog(Of T As Form)(ByVal oItem As ToolStripItem, ByVal oDo As Action(Of T))
        dictInDialog(GetType(T)) = Sub(f) oDo(CType(f, T))
        oItem.PerformClick()
    End Sub

    ''' <summary>
    ''' The program's start for a user of the command line: its main window (the default instance)
    ''' on the screen, its config web view loading the stand-in's configuration page.
    ''' </summary>
    Friend Function Start(ByVal strUser As String) As mdiPortal
        SmartPortal.My.MyProject.Forms.mdiPortal = Nothing
        dictTemplateInfoDetail = Nothing
        TemplateList.Templates.Clear()
        TemplateList.ActiveTemplate = Nothing
        MainConfig = New MyConfig
        MainConfig.UserID = strUser
        Dim oMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        oMain.TimerStartApplication.Interval = Integer.MaxValue
        oMain.Show()
        oAnswer.Start()
        oMain.oWebBrowserMainConfigNew = New draveVo.Utillities.WebBrowser.ucWebBrowserWebView2
        Dim oEvent As EventInfo = GetType(tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2).GetEvent("NavigationCompleted")
        oEvent.AddEventHandler(oMain.oWebBrowserMainConfigNew, [Delegate].CreateDelegate(oEvent.EventHandlerType, oMain, "oWebBrowserMainConfigNew_NavigationCompleted"))
        GetType(mdiPortal).GetMethod("NavigateWebBrowserMainConfigNew", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oMain, New Object() {"http://127.0.0.1:" & oServer.Port & "/SmartPortal/Config.asp?supportmod=true", True})
        Assert.True(PumpUntil(Function() TemplateList.ActiveTemplate IsNot Nothing AndAlso TemplateList.ActiveTemplate.Name = "Stockquote", 60000), "the start template did not open")
        Return oMain
    End Function

    Friend Sub Close(ByVal oMain As mdiPortal)
        oAnswer.Stop()
        If oMain.IpportsMain IsNot Nothing AndAlso oMain.IpportsMain.Ipports.Connected Then oMain.IpportsMain.Ipports.Disconnect()
        SmartPortal.My.MyProject.Forms.mdiPortal = Nothing
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            oForm.Dispose()
        Next
        MainConfig = New MyConfig
        TemplateList.Templates.Clear()
        TemplateList.ActiveTemplate = Nothing
    End Sub

    <Fact>
    Public Sub AUserSavesATemplateSeesItsTabOpensItAgainAndByTheHotKeyGivenIt()
        Dim oMain As mdiPortal = Start("main-window-job-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Try
            ' The start template's tab is on the main window the user sees.
            Assert.Same(oMain, frmMainAppRef)
            Assert.True(oMain.TabControlTemplate.TabPages.ContainsKey("Stockquote"))
            Assert.True(oMain.TabControlTemplate.Visible, "the template tab bar is hidden")

            ' File > Template...: the layout saved under a new name gets its tab and its button.
            ClickWithDialog(Of frmDialogTemplate)(oMain.TemplateToolStripMenuItem, Sub(d)
                                                                                      d.TextBoxTemplateName.Text = "SavedTemplate"
                                                                                      d.buttonSave.PerformClick()
                                                                                  End Sub)
            Assert.True(PumpUntil(Function() oMain.TabControlTemplate.TabPages.ContainsKey("SavedTemplate"), 30000), "the saved template has no tab")
            Assert.Equal("SavedTemplate", TemplateList.ActiveTemplate.Name)
            Assert.Empty(lstMessages)

            ' Back on the start template, File > Template... lists it and opens it again.
            oMain.LoadTemplateByClick("Stockquote")
            ClickWithDialog(Of frmDialogTemplate)(oMain.TemplateToolStripMenuItem, Sub(d)
                                                                                      d.ListViewTemplate.Items("SavedTemplate").Selected = True
                                                                                      d.buttonLoad.PerformClick()
                                                                                  End Sub)
            Assert.Equal("SavedTemplate", TemplateList.ActiveTemplate.Name)

            ' Settings > Hotkeys...: F2 (code 2) given to it; back on the start template, F2 opens it.
            ClickWithDialog(Of frmHotkeySetting)(oMain.HotKeySettingsMenu, Sub(d)
                                                                               CType(d.FrmDialogHotkey1.Controls.Find("ListViewHotkey", True)(0), ListView).Items.Cast(Of ListViewItem).First(Function(i) i.Text = "SavedTemplate").Selected = True
                                                                               d.FrmDialogHotkey1.PressHotKey(2)
                                                                               CType(d.FrmDialogHotkey1.Controls.Find("Assing_Button", True)(0), Button).PerformClick()
                                                                               d.Close()
                                                                           End Sub)
            Assert.Equal({"Assign Hotkey [F2] to SavedTemplate is successfully."}, lstMessages)
            oMain.LoadTemplateByClick("Stockquote")
            GetType(mdiPortal).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oMain, New Object() {New Message, Keys.F2})
            Assert.Equal("SavedTemplate", TemplateList.ActiveTemplate.Name)
        Finally
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub OptionsListTheStandardThemesAndAColourChangedInOneIsUsed()
        Dim oMain As mdiPortal = Start("main-window-job-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim lstThemes As New List(Of String)
        Try
            ' File > Settings > Options...: the Theme node lists the standard themes; Blue, clicked,
            ' comes from the server into the colour grid; its MDI background set to gold, Use Theme.
            ClickWithDialog(Of frmDialogSetting)(oMain.OptionsSettingsMenu, Sub(d)
                                                                                Dim oNode As TreeNode = d.TreeView1.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = SmartPortal.My.Resources.resSettingMenu.TEXT_SETTING_THEME)
                                                                                lstThemes.AddRange(oNode.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                                                                                GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d.TreeView1, New Object() {New TreeNodeMouseClickEventArgs(oNode.Nodes("Blue"), MouseButtons.Left, 1, 0, 0)})
                                                                                CType(d.PropertyGridColor.SelectedObject, clsColorSetting).MdiBackgroundColor = Color.Gold
                                                                                d.BtUseTheme2.PerformClick()
                                                                                d.Close()
                                                                            End Sub)
            Assert.Equal({"Blue", "Pink", "Dark", "Green", "Yellow"}, lstThemes)
            Assert.Empty(lstMessages)
            Assert.Equal("Blue", MainColor.NameOfTheme)
            Assert.True(PumpUntil(Function() oMain.PanelMdi.BackColor.ToArgb = Color.Gold.ToArgb, 10000), "the colour was not used")
        Finally
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub ARuleTheFeedMeetsShowsInTheAlertPopup()
        ' The user holds the alerts and has kept the rule PTT Price >= 34 (their Alert.xml).
        Dim strUser As String = "main-window-job-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.Add("AlertNormal")
        SmartWS.Entitlements.SetFor(strUser, oBought)
        Dim strConfig As String = IO.Directory.CreateDirectory(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "tordanoStockPickUp", "Templates", "User", strUser, "Config")).FullName
        Dim oRules As New TorneRel.Windows.Forms.AlertSettings.ConditionCollection With {.AlertPopup = True}
        Dim oRule As New TorneRel.Windows.Forms.AlertSettings.Condition With {.Symbol = "PTT", .AlertType = TorneRel.Windows.Forms.AlertSettings.Condition.AlertTypes.Price, .UserOperator = ">=", .UserValue = "34", .MsgType = "LE", .Active = True}
        oRule.BuildExpression()
        oRules.Conditions.Add(oRule)
        oRules.Save(IO.Path.Combine(strConfig, "Alert.xml"))
        ' A server whose day runs (the shared one's day is over).
        Dim oDay As New ServerFixture(False)
        Dim oStart As New MainWindowJobTests(oDay)
        Dim oMain As mdiPortal = oStart.Start(strUser)
        Try
            ' PTT trades at 34.50: View > Alert Popup lists it.
            oMain.ViewMenu_AlertPopup.PerformClick()
            Assert.True(PumpUntil(Function() frmAlertPopupWindow.wcPopup.oGridList.TextMatrix(2, 1).Trim = "PTT", 60000), "no alert")
            Assert.Contains("PRICE >= 34", frmAlertPopupWindow.wcPopup.oGridList.TextMatrix(2, 2))
        Finally
            oStart.Close(oMain)
            oDay.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AnAlertPopupKeptInThePanelOpensInsideTheMainWindow()
        ' The user has kept the alert popup in the main window's panel (their Alert.xml).
        Dim strUser As String = "main-window-job-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim strConfig As String = IO.Directory.CreateDirectory(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "tordanoStockPickUp", "Templates", "User", strUser, "Config")).FullName
        Dim oRules As New TorneRel.Windows.Forms.AlertSettings.ConditionCollection With {.AlertPopUpStyle = TorneRel.Windows.Forms.AlertSettings.PopupStyle.Panel}
        oRules.Save(IO.Path.Combine(strConfig, "Alert.xml"))
        Dim oMain As mdiPortal = Start(strUser)
        Try
            ' View > Alert Popup: it shows in the panel, not as a window of its own.
            oMain.ViewMenu_AlertPopup.PerformClick()
            Assert.Same(oMain.PanelMdi, frmAlertPopupWindow.Parent)
            Assert.False(frmAlertPopupWindow.TopLevel)
        Finally
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub WorkOfflineShowsOfflineAndStopsTheRealtimeDataUntilClearedAgain()
        ' A server whose day runs (the shared one's day is over).
        Dim oDay As New ServerFixture(False)
        Dim oStart As New MainWindowJobTests(oDay)
        Dim oMain As mdiPortal = oStart.Start("main-window-job-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim oMsg As TorneRel.Libraries.BroadcastMsg.Message = CType(GetType(mdiPortal).GetField("oMsg3P", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oMain), TorneRel.Libraries.BroadcastMsg.Message)
        Try
            Assert.True(PumpUntil(Function() oMain.ButtonShowStatus.Text = "ONLINE", 30000))
            ' File > Work Offline: the status says OFFLINE and no real-time line reaches the windows.
            oMain.WorkOfflineToolStripMenuItem.PerformClick()
            Assert.Equal("OFFLINE", oMain.ButtonShowStatus.Text)
            PumpUntil(Function() False, 1000)
            oMsg.DataInMsg("NONE,-")
            PumpUntil(Function() False, 8000)
            Assert.Equal("NONE", oMsg.MsgType)
            ' Cleared: ONLINE, and the lines come again.
            oMain.WorkOfflineToolStripMenuItem.PerformClick()
            Assert.Equal("ONLINE", oMain.ButtonShowStatus.Text)
            Assert.True(PumpUntil(Function() oMsg.MsgType <> "NONE", 60000), "no real-time line after going online")
        Finally
            oStart.Close(oMain)
            oDay.Dispose()
        End Try
    End Sub

End Class
