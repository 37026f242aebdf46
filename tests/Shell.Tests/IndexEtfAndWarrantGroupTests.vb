Imports SmartPortal
Imports Xunit

''' <summary>
''' The stand-in's groups as the program opens them: the index and L&amp;I ETF
''' boards of the Price menu and the Smart Ranking of the derivative warrants, each opened from its
''' menu after a start of the program as TypedSymbolWindowTests starts it.
''' </summary>
<Collection("SmartWS")>
Public Class IndexEtfAndWarrantGroupTests

    Private ReadOnly oWindows As TypedSymbolWindowTests

    Public Sub New(ByVal oServer As ServerFixture)
        oWindows = New TypedSymbolWindowTests(oServer)
    End Sub

    ''' <summary>The symbols a price board (049) shows on its first page, once its rows came.</summary>
    Private Shared Function BoardSymbols(ByVal oWindow As PriceSET) As String()
        Dim oGrid As clsGridList.clsGridList = oWindow.wcPriceSET1.oGridList
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, TorneRel.Windows.Forms.PriceSetMultiPage.idx.Last) <> "", 20000), "no rows")
        Return Enumerable.Range(2, 10).Select(Function(r) oGrid.TextMatrix(r, 1)).Where(Function(s) s <> "").ToArray()
    End Function

    <Fact>
    Public Sub TheIndexAndLeveragedEtfBoardsShowTheirMembers()
        Dim frm As mdiPortal = Nothing
        oWindows.Start("index-boards", frm, "PriceSETHD", "PriceNormal")
        Try
            ' Price > Price List > SET > SETHD: the members of index_members.txt's SETHD.
            frm.SETHDToolStripMenuItem.PerformClick()
            Assert.Equal({"PTT", "KBANK", "ADVANC", "SCC"}, BoardSymbols(CType(TemplateList.ActiveTemplate.Windows.Last().Form, PriceSET)))
            ' > L&I ETF > Leveraged ETF: listed_others.txt's ETF of type 2L.
            frm.LeverageETFToolStripMenuItem.PerformClick()
            Assert.Equal({"S50L2X"}, BoardSymbols(CType(TemplateList.ActiveTemplate.Windows.Last().Form, PriceSET)))
        Finally
            oWindows.oStart.Close(frm)
        End Try
    End Sub

    <Fact>
    Public Sub SmartRankingOfTheDerivativeWarrantCallsTakesTheirSymbols()
        Dim frm As mdiPortal = Nothing
        oWindows.Start("smart-ranking", frm, "SmartRankingSET", "PriceSETAdvance")
        Try
            ' Ranking > Smart Ranking > DW Call: the call DWs of warrants.txt (their quotes come
            ' from #092_C, RankingBoardAndScanReplyTests of Server.Tests).
            frm.DerivativeSmartRankingWarrantCallToolStripMenuItem.PerformClick()
            Dim oBoard As TorneRel.Windows.Forms.PriceSETAdvance.wcPriceSETAdvance = CType(TemplateList.ActiveTemplate.Windows.Last().Form, PriceSETAdvance).wcPriceSETAdvance1
            Assert.Equal("KBANK13C2409A;DELTA13C2410B;CPALL13C2408A", oBoard.SymbolList)
        Finally
            oWindows.oStart.Close(frm)
        End Try
    End Sub

End Class
