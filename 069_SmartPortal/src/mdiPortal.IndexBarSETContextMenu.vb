' Builds the index bar's right-click menu, CMIndexBoardSET, by copying each entry's Enabled state
' from a matching main-menu item, so the context menu offers only what the main menu allows.
' LoadContextMenuToIndexBarSET adds entries in a fixed order: graph and news, the market, industry
' and sector windows, a block of price-by-group entries, then the Ranking, Analysis and Scan
' submenus and the beta-view entry. Enabled states are read once, when the menu is built. Many
' price entries are added hidden and given a Name so other code can look them up.
' ToolStripMenuItem_EnabledChanged is attached to the Impact and beta-view entries and pushes the
' parent's Enabled onto its direct children. Any exception is logged rather than thrown, so a
' failure partway through leaves the menu holding only the entries added before it.
Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region " Thread Functions"
    ''' <summary>
    ''' Each Items.Add(text, image, handler) call returns the created item, so Enabled can be set on
    ''' the same line. Order of the Add calls is the order shown to the user.
    ''' </summary>
    Private Sub LoadContextMenuToIndexBarSET()
        Try
            With CMIndexBoardSET
                ' The graph entry is always enabled. The news entry follows GraphMenuNew, not a
                ' news-specific menu item.
                .Items.Add(My.Resources.resWindow.TEXT_WND_GRAPH, My.Resources.Resources.graphhs, AddressOf OpenGraphWith).Enabled = True
                .Items.Add(My.Resources.resWindow.TEXT_WND_NEWS, Nothing, AddressOf OpenNewsWith).Enabled = GraphMenuNew.Enabled
                ' Passing "-" to Items.Add creates a separator rather than a menu item.
                .Items.Add("-")
                .Items.Add(My.Resources.resWindow.TEXT_WND_MARKET_INFO, Nothing, AddressOf MarketMenuItem_Click).Enabled = SETToolStripMenuItem.Enabled
                .Items.Add(My.Resources.resWindow.TEXT_WND_INDUSTRY_INDEX, Nothing, AddressOf IndustryMenuItem_Click).Enabled = IndustryIndexToolStripMenuItem.Enabled
                .Items.Add(My.Resources.resWindow.TEXT_WND_SECTOR_INDEX, Nothing, AddressOf SectorMenuItem_Click).Enabled = SectorIndexToolStripMenuItem.Enabled
                .Items.Add("-")

                Dim sectorMenuItem As ToolStripMenuItem
                Dim subPriceMenuItem As ToolStripMenuItem
                Dim item As ToolStripMenuItem
                Dim i As Integer

                'Price By Sector
                sectorMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SECTOR)
                ' This entry gets no click handler. Its dropdown is filled with sector names
                ' further down, and only if it is enabled at this point.
                sectorMenuItem.Enabled = ToolStripSectorMenuItem.Enabled
                sectorMenuItem.Name = "SET"
                sectorMenuItem.Visible = False

                'Price By MAI
                subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_MAI.Replace(" ", " by '") & "'", Nothing, AddressOf PriceMai_Click)
                subPriceMenuItem.Enabled = PriceMai.Enabled
                subPriceMenuItem.Visible = False
                subPriceMenuItem.Name = "MAI"


                'PriceBySet50
                subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SET50.Replace(" ", " by '") & "'", Nothing, AddressOf PriceSET50_Click)
                subPriceMenuItem.Enabled = PriceSET50.Enabled
                subPriceMenuItem.Visible = False
                subPriceMenuItem.Name = "SET50"
                ' The free-float SET50 entry exists only when bIsSupportSET50FF is set. Its Name
                ' comes from strSET50FFUseName instead of a fixed string.
                If bIsSupportSET50FF Then
                    subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SET50FF.Replace(" ", " by '") & "'", Nothing, AddressOf SET50FFToolStripMenuItem_Click)
                    subPriceMenuItem.Enabled = SET50FFToolStripMenuItem.Enabled
                    subPriceMenuItem.Visible = False
                    subPriceMenuItem.Name = strSET50FFUseName
                End If

                'PriceBySet100
                subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SET100.Replace(" ", " by '") & "'", Nothing, AddressOf PriceSET100_Click)
                subPriceMenuItem.Enabled = PriceSET100.Enabled
                subPriceMenuItem.Visible = False
                subPriceMenuItem.Name = "SET100"
                ' Same pattern as the SET50 free-float entry: added only when supported, and named
                ' from strSET100FFUseName.
                If bIsSupportSET100FF Then
                    subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SET100FF.Replace(" ", " by '") & "'", Nothing, AddressOf SET100FFToolStripMenuItem_Click)
                    subPriceMenuItem.Enabled = SET100FFToolStripMenuItem.Enabled
                    subPriceMenuItem.Visible = False
                    subPriceMenuItem.Name = strSET100FFUseName
                End If

                'PriceBysSet
                subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_sSET.Replace(" ", " by '") & "'", Nothing, AddressOf sSETToolStripMenuItem_Click)
                subPriceMenuItem.Enabled = SSETToolStripMenuItem.Enabled
                subPriceMenuItem.Visible = False
                subPriceMenuItem.Name = "sSET"

                'Price By SETCLMV
                subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SETCLMV.Replace(" ", " by '") & "'", Nothing, AddressOf SETCLMVToolStripMenuItem_Click)
                subPriceMenuItem.Enabled = SETCLMVToolStripMenuItem.Enabled
                subPriceMenuItem.Visible = False
                subPriceMenuItem.Name = "SETCLMV"

                'PriceSetHD
                subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SETHD.Replace(" ", " by '") & "'", Nothing, AddressOf SETHDToolStripMenuItem_Click)
                subPriceMenuItem.Enabled = SETHDToolStripMenuItem.Enabled
                subPriceMenuItem.Visible = False
                subPriceMenuItem.Name = "SETHD"


                'PriceSETTHSI
                If bIsSupportSETTHSIChangeName Then
                    ' With the rename flag set, the text is built literally from strSETTHSIUseName
                    ' instead of reshaping the resource text. The Name below follows the same
                    ' flag, so text and Name stay consistent.
                    subPriceMenuItem = .Items.Add("Price by '" & strSETTHSIUseName & "'", Nothing, AddressOf SETTHSIToolStripMenuItem_Click)
                Else
                    subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SETTHSI, Nothing, AddressOf SETTHSIToolStripMenuItem_Click)
                End If
                subPriceMenuItem.Enabled = SETTHSIToolStripMenuItem.Enabled
                subPriceMenuItem.Visible = False
                If bIsSupportSETTHSIChangeName Then
                    subPriceMenuItem.Name = strSETTHSIUseName
                Else
                    subPriceMenuItem.Name = "SETTHSI"
                End If

                'PriceBySETWB
                subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_PRICE_SETWB.Replace(" ", " by '") & "'", Nothing, AddressOf SETWBToolStripMenuItem_Click)
                subPriceMenuItem.Enabled = SETWBToolStripMenuItem.Enabled
                subPriceMenuItem.Visible = False
                subPriceMenuItem.Name = "SETWB"

                'PriceByDR
                subPriceMenuItem = .Items.Add("Price by '" & strDRGroupName & "'", My.Resources.Resources.Ellipse5, AddressOf DRToolStripMenuItem_Click)
                subPriceMenuItem.ImageScaling = ToolStripItemImageScaling.None
                subPriceMenuItem.Enabled = DRToolStripMenuItem.Enabled
                subPriceMenuItem.Visible = True
                subPriceMenuItem.Name = strDRGroupName

                'PriceByETF
                subPriceMenuItem = .Items.Add("Price by '" & str1L_ETFName & "'", My.Resources.Resources.Ellipse5, AddressOf ETFToolStripMenuItem_Click)
                subPriceMenuItem.ImageScaling = ToolStripItemImageScaling.None
                subPriceMenuItem.Enabled = ETFToolStripMenuItem.Enabled
                subPriceMenuItem.Visible = True
                subPriceMenuItem.Name = str1L_ETFName


                ' The doubled ampersand shows as a single "&" in menu text. The Name keeps both
                ' characters, so any lookup by Name must use "L&&I ETF". The entry has no click
                ' handler; it only groups the three ETF entries below, and all of them follow
                ' ETFToolStripMenuItem.Enabled.
                subPriceMenuItem = .Items.Add("Price by 'L&&I ETF'", My.Resources.Resources.Ellipse5, Nothing)
                subPriceMenuItem.ImageScaling = ToolStripItemImageScaling.None
                subPriceMenuItem.Enabled = ETFToolStripMenuItem.Enabled
                subPriceMenuItem.Visible = True
                subPriceMenuItem.Name = "L&&I ETF"

                item = subPriceMenuItem.DropDown.Items.Add("Price by '" & str2L_ETFName & "'", My.Resources.Resources.Ellipse5, AddressOf LeverageETFToolStripMenuItem_Click)
                item.ImageScaling = ToolStripItemImageScaling.None
                item.Enabled = ETFToolStripMenuItem.Enabled
                item.Visible = True
                item.Name = str2L_ETFName

                item = subPriceMenuItem.DropDown.Items.Add("Price by '" & str1R_ETFName & "'", My.Resources.Resources.Ellipse5, AddressOf InverseETFToolStripMenuItem_Click)
                item.ImageScaling = ToolStripItemImageScaling.None
                item.Enabled = ETFToolStripMenuItem.Enabled
                item.Visible = True
                item.Name = str1R_ETFName

                item = subPriceMenuItem.DropDown.Items.Add("Price by '" & str2R_ETFName & "'", My.Resources.Resources.Ellipse5, AddressOf LeveragedInverseETFToolStripMenuItem_Click)
                item.ImageScaling = ToolStripItemImageScaling.None
                item.Enabled = ETFToolStripMenuItem.Enabled
                item.Visible = True
                item.Name = str2R_ETFName

                'Add Stock on List
                If sectorMenuItem.Enabled Then
                    ' Runs after the price entries are added, so the sector names land in the
                    ' dropdown created at the top. An empty arrSymbolListSector leaves the
                    ' dropdown empty. Each name opens through ClickMenuItemSector.
                    For i = 0 To arrSymbolListSector.ToArray.Length - 1
                        sectorMenuItem.DropDown.Items.Add(arrSymbolListSector(i), Nothing, AddressOf ClickMenuItemSector)
                    Next
                End If

                ' Separates the price block from the Ranking submenu.
                .Items.Add("-")

                'Ranking
                Dim subRankingMenuItem As New ToolStripMenuItem With {
                    .Text = "Ranking",
                    .Name = "Ranking"
                }
                ' Ranking is attached to the menu before its children are added. Analysis and Scan
                ' are attached only after theirs.
                .Items.Add(subRankingMenuItem)

                'Impact
                item = subRankingMenuItem.DropDown.Items.Add("Impact")
                item.Name = "Impact"
                ' Each Impact child takes its Enabled from a different main-menu item.
                item.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_IMPACT_SECTOR, Nothing, AddressOf ImpactSectorMenuItem_Click).Enabled = SectorToolStripMenuItem.Enabled
                item.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_IMPACT_GAINER, Nothing, AddressOf ImpactGainerMenuItem_Click).Enabled = GainerToolStripMenuItem3.Enabled
                item.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_IMPACT_LOSER, Nothing, AddressOf ImpactLoserMenuItem_Click).Enabled = LoserToolStripMenuItem3.Enabled
                ' The handler is attached after the children's states are set, so it does not
                ' change them now. A later change to Impact's Enabled overwrites all three with
                ' one value.
                AddHandler item.EnabledChanged, AddressOf ToolStripMenuItem_EnabledChanged

                'Top Active
                subRankingMenuItem.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_TOPACTIVE, Nothing, AddressOf OpenTop30With).Enabled = Top30ActiveToolStripMenuItem.Enabled
                ' The Projected Open and Compare AVG Vol5 groups get no EnabledChanged handler.
                ' Their children keep their own states regardless of the parent.
                item = subRankingMenuItem.DropDown.Items.Add("Projected Open")
                item.Name = "Projected Open"
                item.DropDown.Items.Add("Gainer", Nothing, AddressOf ProjectOpenGainer_Click).Enabled = GainerToolStripMenuItem8.Enabled
                item.DropDown.Items.Add("Loser", Nothing, AddressOf ProjectOpenLoser_Click).Enabled = LoserToolStripMenuItem8.Enabled

                item = subRankingMenuItem.DropDown.Items.Add("Compare AVG Vol5")
                item.Name = "Compare AVG Vol5"
                item.DropDown.Items.Add("Vertical", Nothing, AddressOf CompareAVGVertical_Click).Enabled = VerticalToolStripMenuItem.Enabled
                item.DropDown.Items.Add("Horizontal", Nothing, AddressOf CompareAVGHorizontal_Click).Enabled = HorizontalToolStripMenuItem.Enabled
                ' This separator goes in before the Analysis submenu, which is attached further
                ' down.
                .Items.Add("-")

                'Analysis
                Dim subAnalysisMenuItem As New ToolStripMenuItem With {
                    .Text = "Analysis",
                    .Name = "Analysis"
                }
                'Probability Analysis
                item = subAnalysisMenuItem.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_PROBABILITY_ANALYSIS, Nothing, AddressOf ProbabilityAnalysisToolStripMenuItem_Click)
                ' The Name is the same resource text as the label, so a lookup by Name depends on
                ' the current resource text.
                item.Name = My.Resources.resWindow.TEXT_WND_PROBABILITY_ANALYSIS
                item.Enabled = ProbabilityAnalysisToolStripMenuItem.Enabled


                subAnalysisMenuItem.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_RETURNANALYSIS, Nothing, AddressOf OpenReturnAnalysisWith).Enabled = ReturnAnalysisToolStripMenuItem1.Enabled
                item = subAnalysisMenuItem.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_SPREADPRICE_ANALYSIS, Nothing, AddressOf SpreadPriceMenuItem_Click)
                item.Name = My.Resources.resWindow.TEXT_WND_SPREADPRICE_ANALYSIS
                item.Enabled = SpreadPriceAnalysisToolStripMenuItem.Enabled
                .Items.Add(subAnalysisMenuItem)

                'Scan
                Dim subcanMenuItem As New ToolStripMenuItem With {
                        .Text = "Scan"
                    }
                ' The Scan submenu is given no Name, unlike Ranking and Analysis.
                subcanMenuItem.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_SCAN_BUY_SELL_TREND, Nothing, AddressOf OpenScanBuySellWith).Enabled = ScanBuySellTrendToolStripMenuItem.Enabled
                subcanMenuItem.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_SCAN_TOP_FUNDAMENTAL, Nothing, AddressOf OpenScanTopFundamentalWith).Enabled = ScanTopFundamentalToolStripMenuItem.Enabled
                subcanMenuItem.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_TECHNICAL_ANALYSIS, Nothing, AddressOf OpenAdvanceTechnicalWith).Enabled = AdvanceTechnicalToolStripMenuItem.Enabled
                subcanMenuItem.DropDown.Items.Add(My.Resources.resWindow.TEXT_WND_TOTALSCAN, Nothing, AddressOf OpenTotalScanWith).Enabled = TotalScanToolStripMenuItem.Enabled

                .Items.Add(subcanMenuItem)

                'BETAVIEW
                subPriceMenuItem = .Items.Add(My.Resources.resWindow.TEXT_WND_BETAVIEW_SECTOR)
                ' The beta-view entry is reused through subPriceMenuItem. Like the sector entry
                ' above, it has no handler of its own.
                subPriceMenuItem.Name = My.Resources.resWindow.TEXT_WND_BETAVIEW_SECTOR
                subPriceMenuItem.Enabled = BetaViewBySectorlToolStripMenuItem.Enabled
                ' Attached after Enabled is set, so the initial state reaches the children only
                ' because they are added while it is enabled.
                AddHandler subPriceMenuItem.EnabledChanged, AddressOf ToolStripMenuItem_EnabledChanged
                ' The sector names are added only when the entry is enabled at build time. Each
                ' name opens through OpenBetaViewBySector.
                If subPriceMenuItem.Enabled Then
                    For i = 0 To arrSymbolListSector.ToArray.Length - 1
                        subPriceMenuItem.DropDown.Items.Add(arrSymbolListSector(i), Nothing, AddressOf OpenBetaViewBySector)
                    Next
                End If
            End With
        Catch ex As Exception
            ' Writes the declaring type, method signature, exception message and
            ' GetErrorLineNumber's result as one line to the log.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Handles EnabledChanged for entries that group others. It copies the parent's Enabled onto
    ''' each direct child; deeper levels are not touched. If sender is not a ToolStripMenuItem, the
    ''' cast throws and the exception is logged instead.
    ''' </summary>
    Public Sub ToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs)
        Try
            Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            For Each subMenu As ToolStripItem In item.DropDownItems
                subMenu.Enabled = item.Enabled
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region


End Class
