Imports System.Globalization
Imports SmartPortal
Imports Xunit

''' <summary>
''' Windows whose feature carries its parameters, as the stand-in's #109
''' gives a feature bought by name (its line of data/features.txt), each opened from its menu after a
''' start of the program as TypedSymbolWindowTests starts it.
''' </summary>
<Collection("SmartWS")>
Public Class BoughtFeatureWindowTests

    Private ReadOnly oServer As ServerFixture
    Private ReadOnly oShell As TypedSymbolWindowTests

    Public Sub New(ByVal oServer As ServerFixture)
        Me.oServer = oServer
        oShell = New TypedSymbolWindowTests(oServer)
    End Sub

    ''' <summary>The program started for a user who bought the feature, its menu item clicked: the window it opened.</summary>
    Private Function OpenBought(ByVal strFeature As String, ByVal fnItem As Func(Of mdiPortal, ToolStripItem), ByRef frm As mdiPortal, Optional ByVal oOn As TypedSymbolWindowTests = Nothing) As frmMainModule
        Call If(oOn, oShell).Start("bought-" & strFeature, frm, strFeature)
        Dim oItem As ToolStripItem = fnItem(frm)
        ' Once the start has enabled the menu item (by the features bought).
        Assert.True(PumpUntil(Function() oItem.Enabled), strFeature & ": its menu item stays disabled")
        oItem.PerformClick()
        ' (The start template's windows may still be coming in after it.)
        Return TemplateList.ActiveTemplate.Windows.Last(Function(w) w.FeatureTypeId.ToString() = strFeature).Form
    End Function

    ''' <summary>The texts of a window and of all the controls in it (a web window's page text among them).</summary>
    Private Shared Function Texts(ByVal oControl As Control) As String
        Return oControl.Text & vbLf & String.Join(vbLf, oControl.Controls.Cast(Of Control).Select(AddressOf Texts))
    End Function

    Private Shared Sub KeyDown(ByVal oControl As Control, ByVal oKey As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oControl, {New KeyEventArgs(oKey)})
    End Sub

    ''' <summary>The average of a term's rates over the banks of data/rates.txt that quote it, as the page shows it.</summary>
    Private Shared Function AverageRate(ByVal strType As String, ByVal strTerm As String) As String
        Return SmartWS.DataStore.Rows("rates.txt").Where(Function(r) r(0) = strType AndAlso r(2) = strTerm).Average(Function(r) Double.Parse(r(3), CultureInfo.InvariantCulture)).ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Market > Bank Rate > Interbank Rates: its page (the feature's TEXT_URL), the banks' rates and each term's average.</summary>
    <Fact>
    Public Sub InterbankRatesShowsTheRatesOfTheBanks()
        Dim frm As mdiPortal = Nothing
        Try
            Dim oWindow As frmMainModule = OpenBought("InterBankRates", Function(f) f.ToolStripMenuItem73, frm)
            Assert.True(PumpUntil(Function() Texts(oWindow).Contains("Interbank Rates (% a year)")), Texts(oWindow))
            Assert.Contains("Average   " & AverageRate("Interbank", "O/N").PadRight(10) & AverageRate("Interbank", "1W"), Texts(oWindow))
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Market > Analysis > Stock Analysis: its own page (the feature's DEFAULT_URL), not Fund Info's.</summary>
    <Fact>
    Public Sub StockAnalysisShowsItsPage()
        Dim frm As mdiPortal = Nothing
        Try
            Dim oWindow As frmMainModule = OpenBought("StockAnalysisWeb", Function(f) f.StockAnalysisToolStripMenuItem, frm)
            Assert.True(PumpUntil(Function() Texts(oWindow).Contains("A listed stock's price")), Texts(oWindow))
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Market > Report > Trade Report Summary: its periods offered, today's special trades listed and its tool bar usable again.</summary>
    <Fact>
    Public Sub TradeReportSummaryListsTodaysSpecialTrades()
        Dim frm As mdiPortal = Nothing
        Try
            Dim oControl As Object = CType(OpenBought("TradeReportSummary", Function(f) f.TradeReportSummaryToolStripMenuItem1, frm), TradeReportSummary).wcTradeReportSummary1
            Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = CType(ModuleWindowTests.FieldOf(oControl, "oGridlist"), TorneRel.Libraries.StockGridView.StockGridList)
            Dim fnSymbols = Function() Enumerable.Range(1, oGrid.Rows).Select(Function(r) oGrid.TextMatrix(r, 1)).ToList()
            ' data/special_trades.txt: the trades of today (0 days ago).
            Dim lstToday As List(Of String) = SmartWS.DataStore.Rows("special_trades.txt").Where(Function(r) r(0) = "0").Select(Function(r) r(4)).Distinct().ToList()
            Assert.True(PumpUntil(Function() lstToday.All(Function(s) fnSymbols().Contains(s)), 20000), String.Join(",", fnSymbols()))
            Assert.True(CType(ModuleWindowTests.FieldOf(oControl, "tsTopMenu"), ToolStrip).Enabled)
            Assert.Equal("1 Day(s)", CType(ModuleWindowTests.FieldOf(oControl, "cmbPeriod"), ToolStripComboBox).Text)
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Market > Analysis > Probability Analysis: the rows of its permitted groupings (the market first), not "No Data.".</summary>
    <Fact>
    Public Sub ProbabilityAnalysisShowsItsGroupings()
        Dim frm As mdiPortal = Nothing
        Try
            Dim oControl As Object = CType(OpenBought("ProbabilityAnalysis", Function(f) f.ProbabilityAnalysisToolStripMenuItem, frm), ProbabilityAnalysis).wcProbabilityAnalysis1
            Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = CType(ModuleWindowTests.FieldOf(oControl, "oGridList"), TorneRel.Libraries.StockGridView.StockGridList)
            Assert.True(PumpUntil(Function() oGrid.Rows >= 3 AndAlso oGrid.TextMatrix(3, 1) <> "", 20000), "no rows")
            Assert.Equal({"SET", "mai"}, {oGrid.TextMatrix(3, 1), oGrid.TextMatrix(4, 1)})
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Scan > Buy Sell Trend Scan: its symbol groups offered, the scan's rows listed, and its filter boxes wide enough to type in.</summary>
    <Fact>
    Public Sub BuySellTrendScanOffersItsGroupsAndScans()
        Dim frm As mdiPortal = Nothing
        Try
            Dim oControl As Object = CType(OpenBought("ScanBuySellTrend", Function(f) f.ScanBuySellTrendToolStripMenuItem, frm), ScanBuySellTrend).wcScanBuySellTrend1
            Dim oGrid As clsGridList.clsGridList = CType(ModuleWindowTests.FieldOf(oControl, "oGridList"), clsGridList.clsGridList)
            Assert.True(PumpUntil(Function() oGrid.Rows >= 2 AndAlso oGrid.TextMatrix(2, 1) <> "", 20000), "no rows")
            Dim oTypes As ToolStripComboBox = CType(ModuleWindowTests.FieldOf(oControl, "ComboBox_SymbolType"), ToolStripComboBox)
            Assert.Equal({"ALL", "SET", "SET50", "SET100", "MAI", "INDUSTRY", "SECTOR", "WARRANT"}, oTypes.Items.Cast(Of String))
            Assert.Equal(80, CType(ModuleWindowTests.FieldOf(oControl, "txtAccVol"), ToolStripTextBox).Width)
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Price > Ticker > TFEX > Normal: each trade of the feed shows its side (B/S).</summary>
    <Fact>
    Public Sub TfexTickerShowsTheSideOfEachTrade()
        Dim frm As mdiPortal = Nothing
        ' A server whose day runs (the shared one's day is over).
        Dim oDay As New ServerFixture(False)
        Dim oDayShell As New TypedSymbolWindowTests(oDay)
        Try
            Dim oWindow As Ticker = CType(OpenBought("TickerTFEX", Function(f) f.NormalToolStripMenuItem, frm, oDayShell), Ticker)
            Dim oGrid As clsGridList.clsGridList = CType(ModuleWindowTests.FieldOf(oWindow.wcTickerSET1, "oGridlist"), clsGridList.clsGridList)
            Dim intSide As Integer = Enumerable.Range(1, oGrid.Cols).First(Function(c) oGrid.TextMatrix(1, c) = "B/S")
            Assert.True(PumpUntil(Function() Enumerable.Range(2, Math.Max(0, oGrid.Rows - 1)).Any(Function(r) {"B", "S"}.Contains(oGrid.TextMatrix(r, intSide))), 90000), "no trade with its side")
        Finally
            oDayShell.oStart.Close(frm)
            oDay.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Ranking > Most Active Main > Gainer: its AvgVal5 filter button usable, and Prev, clicked on
    ''' the window's title band, steps to the trading day before (Cmd 0077's second day), which its
    ''' rows are then of.
    ''' </summary>
    <Fact>
    Public Sub MostActiveGainerFiltersByAvgVal5AndStepsToThePastDay()
        Dim frm As mdiPortal = Nothing
        Try
            Dim oWindow As Ranking = CType(OpenBought("MostActiveMainBoardGainer", Function(f) f.GainerToolStripMenuItem4, frm), Ranking)
            Dim oRanking As prjRanking.wcRanking = oWindow.wcRanking1
            Assert.True(PumpUntil(Function() oRanking.ListOfHistoricalDay.Count > 1 AndAlso oRanking.oGridList.TextMatrix(2, 1) <> "", 20000), "no past days or rows")
            Dim oFilter As ButtonItem = CType(ModuleWindowTests.FieldOf(oWindow, "ToolButton"), ButtonItem)
            ' (Its buttons are made when the window is shown.)
            Assert.True(PumpUntil(Function() oFilter.Visible AndAlso oFilter.Enable), "the AvgVal5 filter is hidden or off")
            Dim oPrev As ButtonItem = CType(ModuleWindowTests.FieldOf(oWindow, "ToolButtonPrev"), ButtonItem)
            Assert.True(PumpUntil(Function() oPrev.Enable), "Prev stays off")
            ' Clicked as a user does: on the title band, where the window draws it above its control.
            oWindow.Refresh()
            Assert.True(Not oPrev.Rect.IsEmpty AndAlso oPrev.Rect.Bottom <= oWindow.pnlControl.Top, oPrev.Rect.ToString() & " " & oWindow.pnlControl.Bounds.ToString())
            Dim ptPrev As New Point(oPrev.Rect.X + oPrev.Rect.Width \ 2, oPrev.Rect.Y + oPrev.Rect.Height \ 2)
            GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oWindow, {New MouseEventArgs(MouseButtons.Left, 1, ptPrev.X, ptPrev.Y, 0)})
            Dim oDay As ButtonItem = CType(ModuleWindowTests.FieldOf(oWindow, "ToolButtonTextDay"), ButtonItem)
            Assert.True(PumpUntil(Function() oDay.Text = oRanking.ListOfHistoricalDay(1) AndAlso oRanking.oGridList.TextMatrix(2, 1) <> ""), oDay.Text)
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Ranking > Top Ranking > Top 30 P/E: its symbol group and AvgVal5 filters shown (advance mode), the box wide enough to type in.</summary>
    <Fact>
    Public Sub Top30PEShowsItsFilters()
        Dim frm As mdiPortal = Nothing
        Try
            Dim oControl As TorneRel.Windows.Forms.Top30PE.wcTop30PE = CType(OpenBought("Top30PE", Function(f) f.Top30PEToolStripMenuItem1, frm), Top30PE).wcTop30PE1
            ' Once its rows are in (the mode is applied to the tool bar with them).
            Assert.True(PumpUntil(Function() oControl.oGridList.Rows >= 2 AndAlso oControl.oGridList.TextMatrix(2, 1) <> "", 20000), "no rows")
            Dim oBox As ToolStripTextBox = CType(ModuleWindowTests.FieldOf(oControl, "tstxtAvgVal5"), ToolStripTextBox)
            Assert.True(oBox.Visible AndAlso CType(ModuleWindowTests.FieldOf(oControl, "tscmbSymbolType"), ToolStripComboBox).Visible, "the filters are hidden")
            Assert.Equal(80, oBox.Width)
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>File > Smart Browser: an address typed in its address box and Enter opens that page.</summary>
    <Fact>
    Public Sub SmartBrowserGoesToTheAddressTyped()
        Dim frm As mdiPortal = Nothing
        Try
            Dim oView As tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2 = CType(OpenBought("SmartBrowser", Function(f) f.SmartBrownserToolStripMenuItem, frm), WebBrowser).wcWebBrowserNew
            oView.cmbUrl.Text = "http://127.0.0.1:" & oServer.Port & "/html5/STP/BankRate/Rates.asp?type=Loan"
            KeyDown(oView.cmbUrl.ComboBox, Keys.Enter)
            Assert.True(PumpUntil(Function() oView.WebView2.Text.Contains("Loan Rates (% a year)")), oView.WebView2.Text)
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

End Class
