' The Open-With items of the module menu (frmMainModule.Components.Designer.vb) that no part of
' frmMainModule handled: each opens the window of its feature for the symbol the hosted control
' last reported (OpenWithSymbol), in the form of InitialValue that the window reads.

Partial Public Class frmMainModule

    ''' <summary>
    ''' Each menu item here that opens its own window comes through this one call: the window goes
    ''' to position 5, 5 with the given size, which is 60 by 70 unless the caller passes another,
    ''' and its InitialValue is the string the caller built, passed on unchanged.
    ''' </summary>
    Private Sub OpenWith(ByVal oFeature As FeatureType, ByVal InitialValue As String, Optional ByVal Width As Single = 60, Optional ByVal Height As Single = 70)
        CreateClientForm(TemplateList.ActiveTemplate, oFeature, 5, 5, Width, Height, False, InitialValue, False)
    End Sub

    ''' <summary>The symbol as the analysis windows read it (they decode their InitialValue).</summary>
    Private Function EncodedOpenWithSymbol() As String
        ' Only some handlers use this form: Dividend, Volume, PE/PBV average, per-net-profit and
        ' beta analysis, and the second half of the price board's value. The others pass
        ' OpenWithSymbol as plain text, so when changing a handler keep the form its window reads.
        Return oEncryptDecrypt.Encode(OpenWithSymbol)
    End Function

    ''' <summary>
    ''' The graph is opened by mdiPortal, not through OpenWith, so this item gets none of OpenWith's
    ''' position or size.
    ''' </summary>
    Private Sub GraphToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GraphToolStripMenuItem.Click
        mdiPortal.OpenGraph(OpenWithSymbol)
    End Sub

    Private Sub NewsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewsToolStripMenuItem.Click
        ' News takes the plain symbol in a window wider than it is high (70 by 60), the reverse of
        ' OpenWith's default.
        OpenWith(FeatureType.News, OpenWithSymbol, 70, 60)
    End Sub

    Private Sub IRWebSiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IRWebSiteToolStripMenuItem.Click
        ' The IR web site link comes from mdiPortal.SetLinkIR for the symbol; this window builds
        ' no address of its own.
        mdiPortal.SetLinkIR(OpenWithSymbol)
    End Sub

#Region "Stock Focus (the company pages of the program's web site)"

    ''' <summary>
    ''' In Visual Basic, = "" is also true when OpenWithSymbol is Nothing, so an empty or unset
    ''' symbol opens nothing. Worked example: the page "overview" and the symbol PTT give MainWeb
    ''' &amp; "stockfocus/overview.aspx?userid=" &amp; UserID &amp; "&amp;symbol=PTT".
    ''' </summary>
    Private Sub OpenStockFocusPage(ByVal strPage As String)
        If OpenWithSymbol = "" Then Exit Sub
        DetectOpenLinkUrl(MainConfig.MainWeb & "stockfocus/" & strPage & ".aspx?userid=" & MainConfig.UserID & "&symbol=" & OpenWithSymbol)
    End Sub

    ''' <summary>
    ''' Each Stock Focus item differs only in the page name, which becomes the name of the .aspx
    ''' file under stockfocus/.
    ''' </summary>
    Private Sub OverViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OverViewToolStripMenuItem.Click
        OpenStockFocusPage("overview")
    End Sub

    Private Sub DirectorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DirectorToolStripMenuItem.Click
        OpenStockFocusPage("director")
    End Sub

    Private Sub HolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HolderToolStripMenuItem.Click
        OpenStockFocusPage("holder")
    End Sub

    Private Sub FinancialToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FinancialToolStripMenuItem.Click
        OpenStockFocusPage("financial")
    End Sub

    Private Sub InvestmentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InvestmentToolStripMenuItem.Click
        OpenStockFocusPage("investment")
    End Sub

    ''' <summary>Also the chart's par-change marker (StockChart sets OpenWithSymbol first).</summary>
    Protected Sub PaidUpCapitalParChangeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PaidUpCapitalParChangeToolStripMenuItem.Click
        OpenStockFocusPage("paidup_capital")
    End Sub

    ''' <summary>Also the chart's right-benefit marker (StockChart sets OpenWithSymbol first).</summary>
    Protected Sub RightBenefitsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RightBenefitsToolStripMenuItem.Click
        OpenStockFocusPage("right_benefit")
    End Sub

    Private Sub SignHistoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SignHistoryToolStripMenuItem.Click
        OpenStockFocusPage("history")
    End Sub

    Private Sub SecurityStatisticToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SecurityStatisticToolStripMenuItem.Click
        OpenStockFocusPage("security_statistic")
    End Sub

    Private Sub FactSheetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FactSheetToolStripMenuItem.Click
        OpenStockFocusPage("factsheet")
    End Sub

#End Region

#Region "Bid-offer, warrants and price boards"

    Private Sub BestBidOfferToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BestBidOfferToolStripMenuItem.Click
        ' A symbol found in arrSymbolListTfex gets the TFEX version of the window, and any other
        ' symbol the stock version. The same test picks the window in the volume, price, trade-log
        ' and volume-analysis items.
        OpenWith(If(arrSymbolListTfex.Contains(OpenWithSymbol), FeatureType.ThreeBestBidOfferTFEX, FeatureType.ThreeBestBidOffer), OpenWithSymbol, 40, 60)
    End Sub

    Private Sub VolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VolToolStripMenuItem.Click
        ' The value here is the plain symbol, as in the best bid-offer item above, and only the
        ' window size differs.
        OpenWith(If(arrSymbolListTfex.Contains(OpenWithSymbol), FeatureType.BidOfferVolumeTFEX, FeatureType.BidOfferVolume), OpenWithSymbol, 50, 50)
    End Sub

    Private Sub WarrantToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WarrantToolStripMenuItem.Click
        ' The warrant window's value is the symbol twice, joined by the literal text "&166;". For
        ' PTT that is "PTT&166;PTT".
        OpenWith(FeatureType.Warrant, OpenWithSymbol & "&166;" & OpenWithSymbol, 70, 90)
    End Sub

    ''' <summary>The derivative warrants on the symbol: the price board of those whose name starts with it and carries the side's letter (C or P).</summary>
    Private Sub OpenCoverWarrant(ByVal strSide As String)
        ' With no symbol there is no prefix to match, so nothing opens.
        If OpenWithSymbol = "" Then Exit Sub
        ' The symbol is upper-cased before it is matched against the dicSET keys; the sector items
        ' further down look it up as given.
        Dim strPrefix As String = OpenWithSymbol.ToUpper
        ' A key qualifies when it starts with the prefix, has more than two characters after it,
        ' and has the side letter somewhere after those two. Worked example: prefix PTT and key
        ' PTT13C2401A give Substring(5) = "C2401A", which contains "C", so the key is on the call
        ' list. Any letter among the two characters right after the prefix is not counted.
        Dim lstDW As List(Of String) = dicSET.Keys.Where(Function(s) s.StartsWith(strPrefix) AndAlso s.Length > strPrefix.Length + 2 AndAlso s.Substring(strPrefix.Length + 2).Contains(strSide)).ToList()
        ' The value is "DW " plus the prefix, then "#", then the encoded list of matching symbols,
        ' for example "DW PTT#" followed by EncodeSymbols of the list.
        OpenWith(FeatureType.PriceWarrant, "DW " & strPrefix & "#" & EncodeSymbols(lstDW), 80, 70)
    End Sub

    Private Sub CoverWarrantToolStripMenuItemCall_Click(sender As Object, e As EventArgs) Handles CoverWarrantToolStripMenuItemCall.Click
        ' The call side looks for "C" after the prefix and its two following characters.
        OpenCoverWarrant("C")
    End Sub

    Private Sub CoverWarrantToolStripMenuItemPut_Click(sender As Object, e As EventArgs) Handles CoverWarrantToolStripMenuItemPut.Click
        ' The put side looks for "P" in the same place.
        OpenCoverWarrant("P")
    End Sub

    Private Sub PriceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceToolStripMenuItem.Click
        ' The price board gets the plain symbol, a "#", then the same symbol encoded, so the one
        ' value carries both forms.
        OpenWith(If(arrSymbolListTfex.Contains(OpenWithSymbol), FeatureType.PriceTFEX, FeatureType.PriceNormal), OpenWithSymbol & "#" & EncodedOpenWithSymbol(), 80, 70)
    End Sub

    Private Sub PriceBySectorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceBySectorToolStripMenuItem.Click
        ' Nothing happens unless the symbol is a dicSET key exactly as given. Its sector name is
        ' turned into a price-form name, which mdiPortal.OpenPrice opens.
        If dicSET.ContainsKey(OpenWithSymbol) Then mdiPortal.OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(dicSET(OpenWithSymbol).SectorName))
    End Sub

    Private Sub PriceMAIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceMAIToolStripMenuItem.Click
        ' Each group board uses one pattern: the group label, a "#", then the group's symbols from
        ' GetAllSymbol (MAI, SET50, SET100) or from EncodeSymbols over a kept list (sSET, SETHD,
        ' SETWB).
        OpenWith(FeatureType.PriceMAI, "MAI#" & m_MAI.GetAllSymbol, 80, 70)
    End Sub

    Private Sub PriceSET50ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceSET50ToolStripMenuItem.Click
        OpenWith(FeatureType.PriceSET50, "SET50#" & m_SET.SET50.GetAllSymbol, 80, 70)
    End Sub

    Private Sub PriceBySET50FFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceBySET50FFToolStripMenuItem.Click
        ' The free-float boards and the CLMV and THSI boards are opened by mdiPortal's own menu
        ' handlers, which get this item's sender and e as they are.
        mdiPortal.SET50FFToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub PriceSET100ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceSET100ToolStripMenuItem.Click
        OpenWith(FeatureType.PriceSET100, "SET100#" & m_SET.SET100.GetAllSymbol, 80, 70)
    End Sub

    Private Sub PriceBySET100FFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceBySET100FFToolStripMenuItem.Click
        mdiPortal.SET100FFToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub PriceSSETToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceSSETToolStripMenuItem.Click
        OpenWith(FeatureType.PricesSET, "SSET#" & EncodeSymbols(strListsSET), 80, 70)
    End Sub

    Private Sub PriceSETCLMVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceSETCLMVToolStripMenuItem.Click
        mdiPortal.SETCLMVToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub PriceSETHDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceSETHDToolStripMenuItem.Click
        OpenWith(FeatureType.PriceSETHD, "SETHD#" & EncodeSymbols(strListSETHD), 80, 70)
    End Sub

    Private Sub PriceSETTHSIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceSETTHSIToolStripMenuItem.Click
        mdiPortal.SETTHSIToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub PriceSETWBToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceSETWBToolStripMenuItem.Click
        OpenWith(FeatureType.PriceSETWB, "SETWB#" & EncodeSymbols(strListSETWB), 80, 70)
    End Sub

#End Region

#Region "Analysis, beta, fundamental"

    Private Sub DividendAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DividendAnalysisToolStripMenuItem.Click
        OpenWith(FeatureType.DividendAnalysis, EncodedOpenWithSymbol())
    End Sub

    Private Sub NetProfitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NetProfitToolStripMenuItem.Click
        OpenWith(FeatureType.NetProfileAnalysis, OpenWithSymbol)
    End Sub

    Private Sub ReturnAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReturnAnalysisToolStripMenuItem.Click
        OpenWith(FeatureType.ReturnAnalysis, OpenWithSymbol)
    End Sub

    Private Sub TradeLogAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TradeLogAnalysisToolStripMenuItem.Click
        ' The trade log takes the plain symbol, while the volume analysis below takes the encoded
        ' one, though both choose the TFEX window the same way.
        OpenWith(If(arrSymbolListTfex.Contains(OpenWithSymbol), FeatureType.TradLogTFEX, FeatureType.TradeLog), OpenWithSymbol)
    End Sub

    Private Sub VolumeAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VolumeAnalysisToolStripMenuItem.Click
        OpenWith(If(arrSymbolListTfex.Contains(OpenWithSymbol), FeatureType.VolumeAnalysisTFEX, FeatureType.VolumeAnalysis), EncodedOpenWithSymbol())
    End Sub

    Private Sub PEPBVAVGAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PEPBVAVGAnalysisToolStripMenuItem.Click
        OpenWith(FeatureType.PePbvAvgAnalysis, EncodedOpenWithSymbol(), 65, 50)
    End Sub

    Private Sub PerNetProfitToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles PerNetProfitToolStripMenuItem1.Click
        OpenWith(FeatureType.PerNetProfitMarginAnalysis, EncodedOpenWithSymbol())
    End Sub

    ''' <summary>The beta of the symbol over the last six months (BetaView reads "symbol;start;end").</summary>
    Private Sub BetaViewByToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BetaViewByToolStripMenuItem.Click
        ' CDate throws if MainConfig.DateTimeServer cannot be read as a date, and the method then
        ' stops before any window opens. The server's date, not the local clock, is the end of the
        ' range.
        Dim dtmEnd As Date = CDate(MainConfig.DateTimeServer)
        ' AddMonths(-6) keeps the day of the month where it can, and uses the month's last day
        ' when that day does not exist, so the 31st of a month can give the 30th six months
        ' before. Both dates are written as yyyy-MM-dd after the encoded symbol, with ";" between
        ' the parts.
        OpenWith(FeatureType.BetaViewBySymbol, EncodedOpenWithSymbol() & ";" & dtmEnd.AddMonths(-6).ToString("yyyy-MM-dd") & ";" & dtmEnd.ToString("yyyy-MM-dd"))
    End Sub

    Private Sub BetaViewBySectorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BetaViewBySectorToolStripMenuItem.Click
        ' The sector beta window gets the sector name as plain text and opens only when the symbol
        ' is an exact dicSET key.
        If dicSET.ContainsKey(OpenWithSymbol) Then OpenWith(FeatureType.BetaViewBySector, dicSET(OpenWithSymbol).SectorName)
    End Sub

    Private Sub Form246ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Form246ToolStripMenuItem.Click
        ' Form 246 is opened by mdiPortal for the symbol, outside OpenWith.
        mdiPortal.OpenForm246(OpenWithSymbol)
    End Sub

    Private Sub PriceFundamentalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceFundamentalToolStripMenuItem.Click
        ' Price and fundamental takes the plain symbol in a narrow, tall window (30 by 70).
        OpenWith(FeatureType.PriceANDFundamental, OpenWithSymbol, 30, 70)
    End Sub

    Private Sub ShortFinancialToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShortFinancialToolStripMenuItem.Click
        OpenWith(FeatureType.ShortFinancialAnalysis, OpenWithSymbol)
    End Sub

    ''' <summary>A web window's address of a page for the symbol: the page, the symbol its query (none without the page).</summary>
    Private Function SymbolPage(ByVal strPage As String) As String
        ' Worked example: the page "x.aspx" and the symbol PTT give "x.aspx?symbol=PTT". An empty
        ' page gives an empty value whatever the symbol is.
        Return If(strPage = "", "", strPage & "?symbol=" & OpenWithSymbol)
    End Function

    ''' <summary>The feature's page (its TEXT_URL permission, as the web window opens it) for the symbol.</summary>
    Private Sub AnnualRegistrationStatementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnnualRegistrationStatementToolStripMenuItem.Click
        ' The address is the feature's TEXT_URL permission value, decoded by Decode and then given
        ' the symbol's query by SymbolPage.
        OpenWith(FeatureType.AnnualRegistrationStatement, SymbolPage(Decode(GetValuePermission(FeatureType.AnnualRegistrationStatement, My.Resources.resModuleProperty.TEXT_URL))), 85, 92)
    End Sub

    ''' <summary>The SAA Consensus page (PathSAAConsensus) for the symbol.</summary>
    Private Sub SAAConsensusToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SAAConsensusToolStripMenuItem.Click
        ' Unlike the registration statement item, this page comes from PathSAAConsensus with no
        ' permission lookup or decoding.
        OpenWith(FeatureType.SAAConsensus, SymbolPage(PathSAAConsensus), 85, 92)
    End Sub

#End Region

#Region "Scans and rankings"

    Private Sub ScanBuySellTrendToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ScanBuySellTrendToolStripMenuItem.Click
        ' The scan and ranking windows do not use the menu's symbol: each gets an empty
        ' InitialValue and only their sizes differ.
        OpenWith(FeatureType.ScanBuySellTrend, "", 80, 70)
    End Sub

    Private Sub ScanTopFundamentalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ScanTopFundamentalToolStripMenuItem.Click
        OpenWith(FeatureType.ScanTopFundamental, "", 80, 70)
    End Sub

    Private Sub AdvanceTechnicalScanToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdvanceTechnicalScanToolStripMenuItem.Click
        OpenWith(FeatureType.TechnicalAnalysis, "", 80, 70)
    End Sub

    Private Sub TotalScanToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TotalScanToolStripMenuItem.Click
        OpenWith(FeatureType.TotalScan, "", 80, 70)
    End Sub

    Private Sub ImpactSectorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImpactSectorToolStripMenuItem.Click
        OpenWith(FeatureType.ImpactSector, "", 80, 70)
    End Sub

    Private Sub ImpactGainerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImpactGainerToolStripMenuItem.Click
        OpenWith(FeatureType.ImpactGainer, "", 40, 70)
    End Sub

    Private Sub ImpactLoserToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImpactLoserToolStripMenuItem.Click
        OpenWith(FeatureType.ImpactLoser, "", 40, 70)
    End Sub

    Private Sub Top30ActiveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Top30ActiveToolStripMenuItem.Click
        OpenWith(FeatureType.TopActive, "", 80, 90)
    End Sub

    Private Sub ProjectedOpenGainerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProjectedOpenGainerToolStripMenuItem.Click
        OpenWith(FeatureType.ProjectOpenGainer, "", 40, 70)
    End Sub

    Private Sub ProjectedOpenLoserToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProjectedOpenLoserToolStripMenuItem.Click
        OpenWith(FeatureType.ProjectOpenLoser, "", 40, 70)
    End Sub

    Private Sub VerticalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerticalToolStripMenuItem.Click
        ' Both average-volume comparisons open at 90 by 90, and only their feature type tells the
        ' vertical layout from the horizontal one.
        OpenWith(FeatureType.CompareAvgVol5Vertical, "", 90, 90)
    End Sub

    Private Sub HorizontalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HorizontalToolStripMenuItem.Click
        OpenWith(FeatureType.CompareAvgVol5Horizontal, "", 90, 90)
    End Sub

#End Region

End Class
