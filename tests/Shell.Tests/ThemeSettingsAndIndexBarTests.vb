Imports System.Net
Imports System.Reflection
Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's own jobs (the theme, the general settings, the index
''' bar, the alert popup, the trade-line terms), from the program's start as MainWindowJobTests starts it.
''' </summary>
<Collection("SmartWS")>
Public Class ThemeSettingsAndIndexBarTests

    Private ReadOnly oServer As ServerFixture
    Private ReadOnly oStart As MainWindowJobTests

    Public Sub New(ByVal oServer As ServerFixture)
        Me.oServer = oServer
        oStart = New MainWindowJobTests(oServer)
    End Sub

    ''' <summary>A node of the Options tree clicked: its page is shown.</summary>
    Private Shared Sub ClickNode(ByVal d As frmDialogSetting, ByVal oNode As TreeNode)
        GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d.TreeView1, New Object() {New TreeNodeMouseClickEventArgs(oNode, MouseButtons.Left, 1, 0, 0)})
    End Sub

    Private Shared Function NewUser() As String
        Return "theme-settings-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    <Fact>
    Public Sub AThemePickedAndAppliedShowsItsPictureAndRestoreAppliesTheDefaultSettings()
        Dim oMain As mdiPortal = oStart.Start(NewUser())
        Try
            frmLoggingWindow = New frmLogging
            Dim oBefore As Image = oMain.MenuBarPanel.BackgroundImage
            ' Settings > Options...: the Blue theme picked (its picture comes from the server), Apply.
            oStart.ClickWithDialog(Of frmDialogSetting)(oMain.OptionsSettingsMenu, Sub(d)
                                                                                      ClickNode(d, d.TreeView1.Nodes(SmartPortal.My.Resources.resSettingMenu.TEXT_SETTING_THEME).Nodes("Blue"))
                                                                                      d.Button2.PerformClick()
                                                                                      d.Close()
                                                                                  End Sub)
            Assert.True(PumpUntil(Function() oMain.MenuBarPanel.BackgroundImage IsNot oBefore, 10000), "the theme's picture was not drawn: " & ModuleWindowTests.Logs())
            Assert.DoesNotContain("OutOfMemory", ModuleWindowTests.Logs())
            Assert.DoesNotContain("SetColorFormClients", ModuleWindowTests.Logs())

            ' The quick bar hidden (View > Smart Bar), then Options' Restore: the default settings apply.
            oMain.QuickBarToolStripMenuItem.PerformClick()
            Assert.False(oMain.PanelLeft.Visible)
            oStart.ClickWithDialog(Of frmDialogSetting)(oMain.OptionsSettingsMenu, Sub(d)
                                                                                      ClickNode(d, d.TreeView1.Nodes(SmartPortal.My.Resources.resSettingMenu.TEXT_SETTING_DEFAULT))
                                                                                      d.ButtonRestoreGeneral.PerformClick()
                                                                                      d.Close()
                                                                                  End Sub)
            Assert.True(PumpUntil(Function() oMain.PanelLeft.Visible, 10000), "Restore did not apply: " & ModuleWindowTests.Logs())
        Finally
            oStart.Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub AGeneralSettingSavedAtOneStartHoldsAtTheNext()
        Dim strUser As String = NewUser()
        Dim oMain As mdiPortal = oStart.Start(strUser)
        Try
            oMain.QuickBarToolStripMenuItem.PerformClick()
        Finally
            oStart.Close(oMain)
        End Try
        ' A new run of the program holds no settings until it reads them.
        MainGeneral = Nothing
        oMain = oStart.Start(strUser)
        Try
            Assert.Equal("N", MainGeneral.QuickBar)
            Assert.False(oMain.PanelLeft.Visible)
        Finally
            oStart.Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub TheIndexBarsShowTheMarketsIndicesAndTheirRealtimeLines()
        Dim strUser As String = NewUser()
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.AddRange({"IndexBarSET", "IndexBarTFEX"})
        SmartWS.Entitlements.SetFor(strUser, oBought)
        Dim oMain As mdiPortal = oStart.Start(strUser)
        Dim fnRows = Function(oBoard As TorneRel.Windows.Forms.IndexBoard) String.Join(vbLf, CType(GetType(TorneRel.Windows.Forms.IndexBoard).GetField("dictRows", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oBoard), SortedDictionary(Of String, KeyValuePair(Of String, Integer))).Values.Select(Function(r) r.Key))
        Try
            ' The stand-in's SET index (moved by its members' trades), as Market Info shows it, in the theme's colours.
            Assert.True(PumpUntil(Function() fnRows(oMain.IndexBoardSET).Contains("SET  1388.71  3.29 (0.24%)"), 30000), fnRows(oMain.IndexBoardSET))
            Assert.Contains("mai  346.23", fnRows(oMain.IndexBoardSET))
            Assert.True(PumpUntil(Function() fnRows(oMain.IndexBoardTFEX).StartsWith("TFEX  "), 10000))
            Assert.False(oMain.IndexBoardSET.UpColor.IsEmpty)
            ' A real-time IU line moves the SET bar, and the TFEX bar takes none.
            GetType(mdiPortal).GetMethod("DataIn", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oMain, New Object() {"IU,1391.00;5.58;0.40;26000000;900;400000;;;;120;80;40;;;;12:31:00"})
            Assert.Contains("SET  1391.00  5.58 (0.40%)", fnRows(oMain.IndexBoardSET))
            Assert.DoesNotContain("1391.00", fnRows(oMain.IndexBoardTFEX))
        Finally
            oStart.Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub TheAlertPopupShowsTheTradesSideAndItsRise()
        ' The user holds the alerts and has kept the rule PTT Price >= 34.5 (their Alert.xml).
        Dim strUser As String = NewUser()
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.Add("AlertNormal")
        SmartWS.Entitlements.SetFor(strUser, oBought)
        Dim strConfig As String = IO.Directory.CreateDirectory(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "tordanoStockPickUp", "Templates", "User", strUser, "Config")).FullName
        Dim oRules As New TorneRel.Windows.Forms.AlertSettings.ConditionCollection With {.AlertPopup = True}
        Dim oRule As New TorneRel.Windows.Forms.AlertSettings.Condition With {.Symbol = "PTT", .AlertType = TorneRel.Windows.Forms.AlertSettings.Condition.AlertTypes.Price, .UserOperator = ">=", .UserValue = "34.5", .MsgType = "LE", .Active = True}
        oRule.BuildExpression()
        oRules.Conditions.Add(oRule)
        oRules.Save(IO.Path.Combine(strConfig, "Alert.xml"))
        ' A server whose day runs (the shared one's day is over).
        Dim oDay As New ServerFixture(False)
        Dim oDayStart As New MainWindowJobTests(oDay)
        Dim oMain As mdiPortal = oDayStart.Start(strUser)
        Try
            ' PTT's trades at 34.50 and 34.75 (data/trades.txt) are buys, up on 34.25.
            oMain.ViewMenu_AlertPopup.PerformClick()
            With frmAlertPopupWindow.wcPopup.oGridList
                Assert.True(PumpUntil(Function() .TextMatrix(2, 1).Trim = "PTT", 60000), "no alert")
                Assert.Equal("B", .TextMatrix(2, 3))
                Assert.StartsWith("+", .TextMatrix(2, 5))
                ' The change is drawn whole: its column holds it.
                Using oFont As New Font(.FontName, .FontSize)
                    Assert.True(TextRenderer.MeasureText(.TextMatrix(2, 5), oFont).Width + .PaddingColumn <= .ColumnWidth(5), "the Chg column cuts " & .TextMatrix(2, 5))
                End Using
            End With
        Finally
            oDayStart.Close(oMain)
            oDay.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheTradeLineOrderTermsPageIsServed()
        ' The portal's address as the command line's server name gives it (GetPathApplicationUri).
        MainConfig.UserID = NewUser()
        MainConfig.MainWeb = "http://127.0.0.1:" & oServer.Port & "/"
        Try
            ' View > Terms and Conditions (Graph: Trade Line Order) opens this address.
            Using oClient As New WebClient
                Dim strPage As String = oClient.DownloadString(GetTradeLineOrderTermsAndConditionsUrl())
                Assert.Contains("Terms and Conditions", strPage)
                Assert.Contains(MainConfig.UserID, strPage)
            End Using
        Finally
            MainConfig = New MyConfig
        End Try
    End Sub

End Class
