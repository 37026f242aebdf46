Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's own jobs of issue 27 (first half): its menu items open their windows on the
''' active template, the quick bar's hit reaches its action, the File menu's template members.
''' </summary>
Public Class Issue27MenuTests

    Private Shared Function NewMainWindow() As mdiPortal
        Dim oMain As New mdiPortal
        oMain.CreateBlankTemplate()
        Return oMain
    End Function

    Private Shared Function OpenFeatures() As List(Of FeatureType)
        Return TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Select(Function(w) w.FeatureTypeId).ToList
    End Function

    <Fact>
    Public Sub MarketAndRankingMenuItemsOpenTheirWindowsOnTheActiveTemplate()
        dictPermission(FeatureType.SectorIndex) = New clsPermission With {.FeaturesType = FeatureType.SectorIndex}
        dictPermission(FeatureType.MostActiveMainBoardValue) = New clsPermission With {.FeaturesType = FeatureType.MostActiveMainBoardValue}
        Using oMain As mdiPortal = NewMainWindow()
            ' A handler that the index-bar menu shares, and an item known only by its Tag.
            oMain.SectorIndexToolStripMenuItem.PerformClick()
            oMain.ValueToolStripMenuItem3.PerformClick()

            Assert.Contains(FeatureType.SectorIndex, OpenFeatures())
            Assert.Contains(FeatureType.MostActiveMainBoardValue, OpenFeatures())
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
    Public Sub ClearScreenClosesTheWindowsOfTheActiveTemplate()
        dictPermission(FeatureType.SectorIndex) = New clsPermission With {.FeaturesType = FeatureType.SectorIndex}
        Using oMain As mdiPortal = NewMainWindow()
            oMain.SectorIndexToolStripMenuItem.PerformClick()
            oMain.CloseAllToolStripMenuItem1.PerformClick()

            Assert.Empty(OpenFeatures())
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
