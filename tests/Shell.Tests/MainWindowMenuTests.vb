Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's own jobs (first half): its menu items open their windows on the
''' active template, the quick bar's hit reaches its action, the File menu's template members.
''' </summary>
Public Class MainWindowMenuTests

    Private Shared Function NewMainWindow() As mdiPortal
        ' The user's colours and fonts as the start sets them when the user has none saved.
        If MainColor Is Nothing Then MainColor = New clsColorSetting
        If MainFont Is Nothing Then MainFont = New clsFontSetting
        Dim oMain As New mdiPortal
        oMain.CreateBlankTemplate()
        Return oMain
    End Function

    <Fact>
    Public Sub MarketAndRankingMenuItemsOpenTheirWindowsOnTheActiveTemplate()
        dictPermission(FeatureType.SectorIndex) = New clsPermission With {.FeaturesType = FeatureType.SectorIndex}
        dictPermission(FeatureType.MostActiveMainBoardValue) = New clsPermission With {.FeaturesType = FeatureType.MostActiveMainBoardValue}
        Using oMain As mdiPortal = NewMainWindow()
            ' A handler that the index-bar menu shares, and an item known only by its Tag.
            oMain.SectorIndexToolStripMenuItem.PerformClick()
            oMain.ValueToolStripMenuItem3.PerformClick()

            Dim oWindows = TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).ToList
            Assert.IsType(Of SectorIndex)(oWindows.Single(Function(w) w.FeatureTypeId = FeatureType.SectorIndex).Form)
            Assert.IsType(Of Ranking)(oWindows.Single(Function(w) w.FeatureTypeId = FeatureType.MostActiveMainBoardValue).Form)
        End Using
    End Sub

    <Fact>
    Public Sub TheQuickBarsTemplateHitTogglesTheTemplatePanel()
        Using oMain As mdiPortal = NewMainWindow()
            oMain.FlagReadyLoadTemplate = True
            ' The quick bar raises Hit with the button's caption (052 QuickBar.MouseHit).
            Dim oBefore As mdiPortal.StatePanelEnumeration = oMain.StatePanel
            Dim oHit = CType(GetType(TorneRel.Windows.Forms.QuickBar.QuickBar).GetField("HitEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oMain.QuickBarMenu), [Delegate])
            oHit.DynamicInvoke("Template.")

            Assert.NotEqual(oBefore, oMain.StatePanel)
            Assert.True(oMain.TimerPanelTemplate.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ClearScreenHidesTheWindowsOfTheActiveTemplate()
        dictPermission(FeatureType.SectorIndex) = New clsPermission With {.FeaturesType = FeatureType.SectorIndex}
        Using oMain As mdiPortal = NewMainWindow()
            oMain.SectorIndexToolStripMenuItem.PerformClick()
            Dim oWindow As ModuleController = TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Last
            oWindow.Form.Visible = True
            oMain.CloseAllToolStripMenuItem1.PerformClick()

            Assert.False(oWindow.Form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub WorkOfflineDropsRealTimeDataUntilUnchecked()
        Using oMain As mdiPortal = NewMainWindow()
            oMain.WorkOfflineToolStripMenuItem.PerformClick()
            Assert.True(MainVar.WorkOfflineStatus)
            oMain.WorkOfflineToolStripMenuItem.PerformClick()
            Assert.False(MainVar.WorkOfflineStatus)
        End Using
    End Sub

End Class
