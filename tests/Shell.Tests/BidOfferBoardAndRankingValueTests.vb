Imports SmartPortal
Imports TorneRel.Libraries.StockGridView
Imports Xunit

''' <summary>
''' Bid/offer, price boards and rankings that showed wrong or no values: each window
''' opened as the program opens it (ModuleWindowTests.Open, or the menus of a started program), given
''' its input as a user gives it and read as its screen shows it.
''' </summary>
<Collection("SmartWS")>
Public Class BidOfferBoardAndRankingValueTests

    Private ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal fixture As ServerFixture)
        ' The program's settings and lists pointed at the stand-in, as for ModuleWindowTests' windows.
        Dim oSetUp As New ModuleWindowTests(fixture)
        oStart = New ProgramStartTests(fixture)
        arrSymbolListSet = New List(Of String) From {"PTT", "AOT", "KBANK"}
    End Sub

    ''' <summary>The pixels of a grid cell, as its box paints it, in another colour than the cell's background.</summary>
    Private Shared Function InkIn(ByVal oGrid As StockGridList, ByVal intRow As Integer, ByVal intCol As Integer) As Integer
        Dim oItem As clsItem = oGrid.GetItemMatrix(intRow, intCol)
        Dim intBack As Integer = If(oItem.BackColorMatrix.IsEmpty, oGrid.BackColor, oItem.BackColorMatrix).ToArgb()
        Using oBitmap As New Bitmap(oGrid.PictureBox.Width, oGrid.PictureBox.Height)
            oGrid.PictureBox.DrawToBitmap(oBitmap, New Rectangle(Point.Empty, oGrid.PictureBox.Size))
            ' Where the paint just put the cell.
            Dim r As Rectangle = oItem.RectTemp
            Return (From x In Enumerable.Range(r.Left + 2, r.Width - 4) From y In Enumerable.Range(r.Top + 2, r.Height - 4)
                    Where oBitmap.GetPixel(x, y).ToArgb() <> intBack).Count()
        End Using
    End Function

    ''' <summary>The feature bought with the parameters the stand-in's #109 gives it (its line of data/features.txt).</summary>
    Private Shared Function Bought(ByVal oFeature As FeatureType) As clsPermission
        Dim oBought As New clsPermission With {.FeaturesType = oFeature}
        For Each strParam As String In SmartWS.DataStore.Rows("features.txt").First(Function(r) r(0) = oFeature.ToString()).Skip(1)
            oBought.ParamList.Add(New clsParameters With {.Name = strParam.Split("="c)(0), .Value = strParam.Split("="c)(1)})
        Next
        Return oBought
    End Function

    ''' <summary>A left click of the user on a grid cell (the box's mouse down and up at its middle).</summary>
    Private Shared Sub ClickCell(ByVal oGrid As StockGridList, ByVal intRow As Integer, ByVal intCol As Integer)
        Assert.True(PumpUntil(Function() Not oGrid.GetItemMatrix(intRow, intCol).RectTemp.IsEmpty), "the cell was never painted")
        Dim r As Rectangle = oGrid.GetItemMatrix(intRow, intCol).RectTemp
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.Left + r.Width \ 2, r.Top + r.Height \ 2, 0)
        For Each strEvent As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(strEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oGrid.PictureBox, {e})
        Next
    End Sub

    ''' <summary>Best Bid Offer: the best bid and offer volumes are drawn, and a changed one flashes and comes back.</summary>
    <Fact>
    Public Sub BestBidOfferDrawsItsBestVolumesAndEndsTheirFlash()
        Dim oWindow As BidOfferSET = CType(ModuleWindowTests.Open(FeatureType.ThreeBestBidOffer, "PTT").Form, BidOfferSET)
        ' At a module window's size, as a user leaves it.
        oWindow.Size = New Size(900, 500)
        Dim oGrid As StockGridList = oWindow.wcBidOfferSET1.oGridList
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 5) <> "" AndAlso oGrid.TextMatrix(2, 8) <> ""), ModuleWindowTests.Logs())
        ' PTT's best bid volume goes from 1,520,000 to 50,000 shares.
        oWindow.DataInText("TPB,PTT;34.60;500;34.50;1800;34.25;3200;1101;10:50:00;34.00;4100;33.75;950", "TPB", "PTT")
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 5) = "50,000"), ModuleWindowTests.Logs())
        Assert.True(PumpUntil(Function() oGrid.GetItemMatrix(2, 5).BackColorMatrix = oGrid.BackColor, 3000), "the flash stayed: " & ModuleWindowTests.Logs())
        Assert.NotEqual(0, InkIn(oGrid, 2, 5))
        Assert.NotEqual(0, InkIn(oGrid, 2, 8))
    End Sub

    ''' <summary>Best 10 Bid Offer: the BigLot cell shows PTT's (special_trades.txt: 1,500,000 + 1,000,000 shares) and the feed's bid changes take.</summary>
    <Fact>
    Public Sub Best10BidOfferShowsTheBigLotAndTakesTheFeed()
        Dim oWindow As frmBidOfferSet10 = CType(ModuleWindowTests.Open(FeatureType.BidOffer10Spread, "PTT").Form, frmBidOfferSet10)
        Dim oGrid As StockGridList = oWindow.wcBidOfferSET10.oGridList
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(14, 4) <> ""), ModuleWindowTests.Logs())
        Assert.Equal("2,500,000", oGrid.TextMatrix(14, 4))
        oWindow.DataInText("TPB,PTT;34.60;500;34.50;1800;34.25;3200;1101;10:50:00;34.00;4100;33.75;950", "TPB", "PTT")
        PumpUntil(Function() False, 1000)
        Assert.DoesNotContain("Interval", ModuleWindowTests.Logs())
        Assert.DoesNotContain("Conversion from string", ModuleWindowTests.Logs())
    End Sub

    ''' <summary>Top 30 Active by volume lists the most active first (data/trades.txt: PTT 380,000 shares, SCC 1,500).</summary>
    <Fact>
    Public Sub Top30ActiveListsTheMostActiveFirst()
        Dim oWindow As TopActive = CType(ModuleWindowTests.Open(FeatureType.TopActive, "", Bought(FeatureType.TopActive)).Form, TopActive)
        Dim oGrid As StockGridList = ModuleWindowTests.FieldOf(oWindow.wcTopActive1, "oGridlist")
        Assert.True(PumpUntil(Function() oGrid.Columns.Count > 0 AndAlso oGrid.Rows > 1 AndAlso oGrid.TextMatrix(1, 1) <> ""), ModuleWindowTests.Logs())
        Dim lstShown As List(Of String) = oGrid.ItemsSort.Select(Function(i) oGrid.TextMatrix(i + oGrid.StepFirstRow, 1)).Where(Function(s) s <> "").ToList()
        Assert.Equal("PTT", lstShown.First())
        Assert.Equal("SCC", lstShown.Last())
    End Sub

    ''' <summary>The AvgVal5 filter box of XD Ranking and Top 30 Active is as wide as designed once laid out.</summary>
    <Theory>
    <InlineData(FeatureType.XDRanking)>
    <InlineData(FeatureType.TopActive)>
    Public Sub TheAvgVal5BoxIsWideEnoughToTypeIn(ByVal oFeature As FeatureType)
        Dim oWindow As frmMainModule = ModuleWindowTests.Open(oFeature, "", If(oFeature = FeatureType.TopActive, Bought(oFeature), Nothing)).Form
        Dim oBox As ToolStripTextBox = If(oFeature = FeatureType.XDRanking, CType(oWindow, XDRanking).wcXDRanking.ToolStripTextBox, CType(oWindow, TopActive).wcTopActive1.cTextBox)
        PumpUntil(Function() False, 500)
        oBox.Owner.PerformLayout()
        Assert.True(oBox.TextBox.Width >= 100, oBox.TextBox.Width.ToString())
    End Sub

    ''' <summary>Beta View by Symbol loads a second symbol; the Beta View by Sector item opens no window of its own.</summary>
    <Fact>
    Public Sub BetaViewTakesASecondSymbolAndItsSectorMenuOpensNoEmptyWindow()
        Dim oWindow As BetaView = CType(ModuleWindowTests.Open(FeatureType.BetaViewBySymbol, "").Form, BetaView)
        Dim oBeta As TorneRel.Windows.Forms.BetaView.wcBetaView = oWindow.wcBetaView1
        ' The symbols the start lists for it.
        AutoCPCustomSourceStockInfo.AddRange({"PTT", "KBANK"})
        oBeta.AutoComplete = True
        For Each strSymbol As String In {"PTT", "KBANK"}
            Assert.True(PumpUntil(Function() CBool(ModuleWindowTests.FieldOf(oBeta, "FlagGetWS"))), ModuleWindowTests.Logs())
            TypedSymbolWindowTests.Enter(oBeta.ComboBox, strSymbol)
            Assert.True(PumpUntil(Function() oBeta.SymbolList = strSymbol AndAlso CBool(ModuleWindowTests.FieldOf(oBeta, "FlagGetWS"))), ModuleWindowTests.Logs())
        Next
        Assert.DoesNotContain("DateTime", ModuleWindowTests.Logs())
        Dim intWindows As Integer = TemplateList.ActiveTemplate.Windows.Count
        SmartPortal.My.MyProject.Forms.mdiPortal.BetaViewBySectorlToolStripMenuItem.PerformClick()
        Assert.Equal(intWindows, TemplateList.ActiveTemplate.Windows.Count)
    End Sub

    ''' <summary>Price List SET High-Low of a started program takes a symbol typed in its symbol box.</summary>
    <Fact>
    Public Sub PriceHighLowTakesATypedSymbol()
        Dim frm As mdiPortal = oStart.StartBought("price-high-low", "PriceHighLow")
        Try
            ' The main window the windows open in, once the start's template is in (as TypedSymbolWindowTests start).
            Dim frmParent As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
            frmParent.Show()
            PumpUntil(Function() frmParent.TimerStartApplication.Enabled, 3000)
            frmParent.TimerStartApplication.Stop()
            Assert.True(PumpUntil(Function() TemplateList.ActiveTemplate IsNot Nothing AndAlso TemplateList.ActiveTemplate.Name = "Stockquote", 60000), "no template")
            frm.HighLowToolStripMenuItem.PerformClick()
            Dim oWindow As PriceHighLow = CType(TemplateList.ActiveTemplate.Windows.Last().Form, PriceHighLow)
            Dim oBoard As prjPriceHL.wcPriceHL = oWindow.wcPriceHL1
            Assert.True(PumpUntil(Function() oBoard.ComBoBox.AutoCompleteCustomSource.Count > 0), "no symbols to take")
            oBoard.OnSpacebar()
            TypedSymbolWindowTests.Enter(oBoard.ComBoBox, "PTT")
            Assert.True(PumpUntil(Function() Enumerable.Range(2, oBoard.oGridList.Rows - 1).Any(Function(r) oBoard.oGridList.TextMatrix(r, 1) = "PTT")), "PTT was refused")
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Price List Warrant: a click on the Symbol cell opens its box, and the warrant typed there is shown.</summary>
    <Fact>
    Public Sub WarrantBoardTakesASymbolTypedInItsSymbolCell()
        Dim oWindow As Warrant = CType(ModuleWindowTests.Open(FeatureType.Warrant, "").Form, Warrant)
        ' At a module window's size, as a user leaves it (the main window that the tests show may be too small for one).
        oWindow.Size = New Size(900, 500)
        Dim oBoard As prjWarrantMultiPage.wcWarrant = oWindow.wcWarrant1
        ClickCell(oBoard.gridlist, 1, 2)
        Assert.True(oBoard.Combobox.Visible, "no symbol box")
        TypedSymbolWindowTests.Enter(oBoard.Combobox, "PTT-W1")
        ' data/warrants.txt: PTT-W1 last 5.35.
        Assert.True(PumpUntil(Function() oBoard.gridlist.TextMatrix(2, 2) = "5.35"), ModuleWindowTests.Logs())
        Assert.NotEqual(0, InkIn(oBoard.gridlist, 2, 2))
    End Sub

    ''' <summary>Price List SET Advance: click a row's symbol cell, type PTT, Enter: the row shows PTT's quote.</summary>
    <Fact>
    Public Sub PriceSetAdvanceTakesASymbolTypedInItsSymbolCell()
        AutoCPCustomSourceSet.AddRange({"PTT", "AOT", "KBANK"})
        Dim oWindow As PriceSETAdvance = CType(ModuleWindowTests.Open(FeatureType.PriceSETAdvance, "").Form, PriceSETAdvance)
        Dim oBoard As TorneRel.Windows.Forms.PriceSETAdvance.wcPriceSETAdvance = oWindow.wcPriceSETAdvance1
        oBoard.AutoComplete = True
        Assert.True(PumpUntil(Function() CBool(ModuleWindowTests.FieldOf(oBoard, "bGetWs"))), ModuleWindowTests.Logs())
        ClickCell(oBoard.oGridList, 1, 1)
        Assert.True(oBoard.ComboBox.Visible, "no symbol box")
        TypedSymbolWindowTests.Enter(oBoard.ComboBox, "PTT")
        ' data/trades.txt: PTT last traded at 34.75.
        Dim idxLast As Integer = TorneRel.Windows.Forms.PriceSETAdvance.idx.Last
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(1, 1) = "PTT" AndAlso oBoard.oGridList.TextMatrix(1, idxLast) <> ""), ModuleWindowTests.Logs())
        Assert.Equal(34.75, CDbl(oBoard.oGridList.TextMatrix(1, idxLast)))
    End Sub

    ''' <summary>Compare Avg Vol5, Vertical and Horizontal: the header row names the columns.</summary>
    <Theory>
    <InlineData(FeatureType.CompareAvgVol5Vertical, "oGridVertical")>
    <InlineData(FeatureType.CompareAvgVol5Horizontal, "oGridHorizonRight")>
    Public Sub CompareAvgVol5NamesItsColumns(ByVal oFeature As FeatureType, ByVal strGrid As String)
        Dim oWindow As CompareAvgVol = CType(ModuleWindowTests.Open(oFeature, "").Form, CompareAvgVol)
        Dim oGrid As clsGridList.clsGridList = ModuleWindowTests.FieldOf(oWindow.wcCompareAvgVol1, strGrid)
        Assert.True(PumpUntil(Function() oGrid IsNot Nothing AndAlso oGrid.Rows > 1), ModuleWindowTests.Logs())
        Assert.Equal({"No.", "Symbol", "AvgVol5", "TradeVol", "%CMPR", "Last", "%Chg"}, Enumerable.Range(1, 7).Select(Function(c) oGrid.TextMatrix(1, c)).ToArray())
    End Sub

    ''' <summary>Top 30 P/E opens without an error.</summary>
    <Fact>
    Public Sub Top30PeOpensWithoutAnError()
        Dim oWindow As Top30PE = CType(ModuleWindowTests.Open(FeatureType.Top30PE, "").Form, Top30PE)
        Dim oGrid As StockGridList = oWindow.wcTop30PE1.oGridList
        Assert.True(PumpUntil(Function() oGrid.Rows > 2 AndAlso oGrid.TextMatrix(2, 1) <> ""), ModuleWindowTests.Logs())
        Assert.DoesNotContain("SetBgColor", ModuleWindowTests.Logs())
    End Sub

    ''' <summary>Industry Index: each value fits its column (RESOURC's 13,145,000 was cut to 3,145,000).</summary>
    <Fact>
    Public Sub IndustryIndexFitsEachValueInItsColumn()
        Dim oWindow As IndustryIndex = CType(ModuleWindowTests.Open(FeatureType.IndustryIndex, "").Form, IndustryIndex)
        oWindow.Size = New Size(545, 504)
        Dim oGrid As StockGridList = ModuleWindowTests.FieldOf(oWindow.wcIndustryIndex1, "oGridList")
        Assert.True(PumpUntil(Function() oGrid.Rows > 0 AndAlso oGrid.TextMatrix(1, 6) <> ""), ModuleWindowTests.Logs())
        PumpUntil(Function() False, 300)
        ' Measured as the grid draws its text: in the cell less its padding.
        Using oFont As New Font(oGrid.FontName, oGrid.FontSize), g As Graphics = oGrid.PictureBox.CreateGraphics()
            For intRow As Integer = 1 To oGrid.Rows
                For intCol As Integer = 1 To 7
                    Dim sngText As Single = g.MeasureString(oGrid.TextMatrix(intRow, intCol), oFont).Width
                    Assert.True(sngText <= oGrid.ColumnWidth(intCol) - oGrid.PaddingColumn, oGrid.TextMatrix(intRow, intCol) & " in " & oGrid.ColumnWidth(intCol))
                Next
            Next
        End Using
    End Sub

    ''' <summary>Sector Summary: an industry's row holds its figures under the captions, as its sectors' rows.</summary>
    <Fact>
    Public Sub SectorSummaryShowsIndustriesUnderTheCaptions()
        Dim oWindow As SectoralIndices = CType(ModuleWindowTests.Open(FeatureType.SectorSummary, "").Form, SectoralIndices)
        Dim oGrid As StockGridList = ModuleWindowTests.FieldOf(oWindow.wcSectoralIndices1, "oGridList")
        Dim fnRow As Func(Of String, Integer) = Function(s) Enumerable.Range(1, oGrid.Rows).FirstOrDefault(Function(r) oGrid.TextMatrix(r, 1) = s)
        Assert.True(PumpUntil(Function() oGrid.Rows > 5 AndAlso fnRow("ENERG") > 0), ModuleWindowTests.Logs())
        Dim intCaption As Integer = fnRow("Industry / Sector")
        ' RESOURC is all ENERG (data/indexes.txt): the same volume and value under the same captions.
        For Each strCaption As String In {"Volume", "Value"}
            Dim intCol As Integer = Enumerable.Range(1, 6).First(Function(c) oGrid.TextMatrix(intCaption, c) = strCaption)
            Assert.Equal(oGrid.TextMatrix(fnRow("ENERG"), intCol), oGrid.TextMatrix(fnRow("RESOURC"), intCol))
        Next
    End Sub

    ''' <summary>Sector Summary: a drag from the grid reaches the main window's Drag once, not twice.</summary>
    <Fact>
    Public Sub SectorSummaryHandsADragToTheMainWindowOnce()
        Dim oWindow As SectoralIndices = CType(ModuleWindowTests.Open(FeatureType.SectorSummary, "").Form, SectoralIndices)
        Dim oDrag As [Delegate] = ModuleWindowTests.FieldOf(oWindow.wcSectoralIndices1, "DragEvent")
        Assert.Single(oDrag.GetInvocationList())
    End Sub

End Class
