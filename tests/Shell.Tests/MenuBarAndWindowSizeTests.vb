Imports SmartPortal
Imports Xunit

''' <summary>
''' Once the start is done the menu bar opens and the start template's windows take
''' their sizes from the work area, again when the main window is resized; the menu items that
''' opened the wrong window or none open their own.
''' </summary>
<Collection("SmartWS")>
Public Class MenuBarAndWindowSizeTests

    Private ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal oServer As ServerFixture)
        oStart = New ProgramStartTests(oServer)
    End Sub

    <Fact>
    Public Sub AfterTheStartTheMenusAreEnabledAndTheStartWindowsSizedByTheWorkArea()
        Dim frm As mdiPortal = oStart.StartAtConfigPage("menu-bar-start", oStart.ConfigPage())
        Try
            Assert.True(PumpUntil(Function() frm.FlagReadyLoadTemplate AndAlso TemplateList.ActiveTemplate IsNot Nothing AndAlso TemplateList.ActiveTemplate.Windows.Count = 3 AndAlso frm.MarketMenu.Enabled, 60000), "the start did not finish with its template and its menus")
            ' The user has bought nothing: the template items stay off.
            Assert.False(frm.ImportToolStripMenuItem.Enabled)
            ' Stockquote.xml: the ticker is 40% wide and 90% high of the work area.
            Dim oTicker As ModuleController = TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Single(Function(w) w.FeatureTypeId = FeatureType.TickerBigLotBSSet)
            Assert.True(MainVar.MaxWidth > 100)
            Assert.InRange(oTicker.Form.Width, 40 * MainVar.MaxWidth \ 100 - 1, 40 * MainVar.MaxWidth \ 100 + 1)
            Assert.InRange(oTicker.Form.Height, 90 * MainVar.MaxHeight \ 100 - 1, 90 * MainVar.MaxHeight \ 100 + 1)
            ' A smaller main window lays the windows out again.
            Dim intWidth As Integer = oTicker.Form.Width
            frm.WindowState = FormWindowState.Normal
            frm.Size = New Size(frm.Width - 400, frm.Height)
            Assert.True(PumpUntil(Function() oTicker.Form.Width < intWidth, 10000), "the windows were not laid out again")
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    <Fact>
    Public Sub MenuItemsThatOpenedAnotherWindowOpenTheirOwn()
        If MainColor Is Nothing Then MainColor = New clsColorSetting
        If MainFont Is Nothing Then MainFont = New clsFontSetting
        Using oMain As New mdiPortal
            oMain.CreateBlankTemplate()
            ' The Graph menu is an item itself, enabled as the start leaves it.
            oMain.GraphMenuNew.Enabled = True
            For Each oItem As ToolStripItem In New ToolStripItem() {oMain.BestBidOfferToolStripMenuItem1, oMain.FeatureAnalysisToolStripMenuItem, oMain.ObviNexTVToolStripMenuItem, oMain.ToolStripMenuItem26, oMain.GraphMenuNew}
                oItem.PerformClick()
            Next
            Dim oTypes = TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Select(Function(w) w.Form.GetType()).ToList
            Assert.Equal({GetType(BidOfferTFEX), GetType(FuturesAnalysis), GetType(eInvestorChannel), GetType(Fundamental), GetType(StockChart)}, oTypes)
        End Using
    End Sub

End Class
