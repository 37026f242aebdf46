Imports SmartPortal
Imports Xunit

''' <summary>
''' The Graph, News and Fund windows' jobs, each window opened as the program opens it
''' against the stand-in server, with the parameters its feature carries in data/features.txt.
''' </summary>
<Collection("SmartWS")>
Public Class GraphNewsAndFundFeatureTests

    Private ReadOnly oServer As ServerFixture
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

    Public Sub New(ByVal fixture As ServerFixture)
        oServer = fixture
        Dim oSetup As New ModuleWindowTests(fixture)
        MainConfig.LocalCachePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "GraphNewsAndFundFeatureTests")).FullName
        MainConfig.MainWeb = "http://127.0.0.1:" & oServer.Port & "/"
    End Sub

    ''' <summary>The feature as the stand-in's #109 hands it to a user who bought it (its line of data/features.txt).</summary>
    Private Function Bought(ByVal oFeature As FeatureType, ByVal strName As String) As clsPermission
        Dim oPermission As New clsPermission With {.FeaturesType = oFeature}
        For Each strParam As String In SmartWS.DataStore.Rows("features.txt").First(Function(r) r(0) = strName).Skip(1)
            Dim intPos As Integer = strParam.IndexOf("="c)
            oPermission.ParamList.Add(New clsParameters With {.Name = strParam.Substring(0, intPos), .Value = strParam.Substring(intPos + 1).Replace("{root}", "http://127.0.0.1:" & oServer.Port)})
        Next
        Return oPermission
    End Function

    ''' <summary>Opens a modal dialog and, while it shows, runs fnStep on each tick until it returns True; then closes it.</summary>
    Private Shared Sub WhileModal(Of T As Form)(ByVal open As Action, ByVal fnStep As Func(Of T, Boolean))
        Dim oFailure As Exception = Nothing
        Dim intTicks As Integer = 0
        Using oTimer As New Timer With {.Interval = 200}
            AddHandler oTimer.Tick, Sub()
                                        Dim oDialog As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
                                        intTicks += 1
                                        If oDialog Is Nothing Then
                                            If intTicks > 100 Then oTimer.Stop()
                                            Exit Sub
                                        End If
                                        oTimer.Stop()
                                        Try
                                            If Not fnStep(oDialog) AndAlso intTicks < 100 Then oTimer.Start() Else oDialog.Close()
                                        Catch ex As Exception
                                            oFailure = ex
                                            oDialog.Close()
                                        End Try
                                    End Sub
            oTimer.Start()
            open()
            PumpUntil(Function() Not oTimer.Enabled)
        End Using
        If oFailure IsNot Nothing Then Throw oFailure
    End Sub

    Private Shared Sub Raise(ByVal oControl As Control, ByVal strMethod As String, ByVal e As EventArgs)
        oControl.GetType().GetMethod(strMethod, Flags).Invoke(oControl, New Object() {e})
    End Sub

    ''' <summary>A cell of a window's grid, "" while the grid has no such row.</summary>
    Private Shared Function Cell(ByVal oGrid As TorneRel.Libraries.StockGridView.StockGridList, ByVal intRow As Integer, ByVal intCol As Integer) As String
        Try
            Return CStr(oGrid.TextMatrix(intRow, intCol))
        Catch ex As ArgumentOutOfRangeException
            Return ""
        End Try
    End Function

    Private Shared Function Texts(ByVal c As Control) As IEnumerable(Of String)
        Return {c.Text}.Concat(c.Controls.Cast(Of Control).SelectMany(AddressOf Texts))
    End Function

    ''' <summary>
    ''' Graph > Indicator on PTT: the ALL list holds the indicators the Graph feature's commands
    ''' name, the search box finds RSI, Add to New Panel draws it in a panel of its own and the
    ''' Simple Moving Average added to Panel 0 lies on the price, both computed from the history.
    ''' </summary>
    <Fact>
    Public Sub IndicatorDialogAddsAnRsiPanelAndAnAverageOnThePrice()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.Graph, "PTT", Bought(FeatureType.Graph, "Graph"))
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.SymbolList = "PTT" AndAlso oChart.AxStockChart.RecordCount > 0), ModuleWindowTests.Logs())
        Dim intStep As Integer = 0
        WhileModal(Of TorneRel.Windows.Forms.StockChart.frmIndicatorDialog)(
            Sub() SmartPortal.My.MyProject.Forms.mdiPortal.ShowIndicatorDialogButton.PerformClick(),
            Function(d)
                Dim fnField As Func(Of String, Object) = Function(n) ModuleWindowTests.FieldOf(d, n)
                Select Case intStep
                    Case 0
                        Assert.NotEmpty(CType(fnField("TreeViewIndicator"), TreeView).Nodes)
                        Dim txtSearch = CType(fnField("TextBoxSearch"), TextBox)
                        txtSearch.Text = "RSI"
                        Raise(txtSearch, "OnKeyDown", New KeyEventArgs(Keys.I))
                        intStep = 1
                    Case 1
                        ' The search runs on the box's timer, a second after the key.
                        Dim tvSearch = CType(fnField("TreeViewSearch"), TreeView)
                        If Not tvSearch.Nodes.ContainsKey("RSI") Then Return False
                        Raise(tvSearch, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tvSearch.Nodes("RSI"), MouseButtons.Left, 1, 0, 0))
                        CType(fnField("btnAddNew"), Button).PerformClick()
                        intStep = 2
                    Case 2
                        CType(fnField("TabControl1"), TabControl).SelectedIndex = 1
                        Dim tvAll = CType(fnField("TreeViewIndicator"), TreeView)
                        Raise(tvAll, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tvAll.Nodes.Find("SMAV", True).Single(), MouseButtons.Left, 1, 0, 0))
                        CType(fnField("btnAdd"), Button).PerformClick()
                        Return True
                End Select
                Return False
            End Function)
        Dim fnSerie As Func(Of String, String) = Function(s) oChart.ActiveChart.Indicators.First(Function(i) CType(i.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical).Symbol = s).Series(0).Name
        Dim ax = oChart.AxStockChart
        Assert.True(ax.GetPanelBySeriesName(fnSerie("RSI")) > 0, ModuleWindowTests.Logs())
        Assert.DoesNotContain(oChart.ActiveChart.Indicators, Function(i) i.Series.Any(Function(s) ax.GetPanelBySeriesName(s.Name) = ax.GetPanelBySeriesName(fnSerie("RSI"))) AndAlso
                                                                     Not {"RSI", "OBL", "OSL"}.Contains(CType(i.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical).Symbol))
        Assert.Equal(0, ax.GetPanelBySeriesName(fnSerie("SMAV")))
        ' data/history.txt: the 14-day average of PTT's last closes, and an RSI on its last day.
        Dim closes = SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT").OrderBy(Function(r) r(0)).Select(Function(r) CDbl(r(5))).ToList()
        Assert.Equal(closes.Skip(closes.Count - 14).Average(), ax.GetValue(fnSerie("SMAV"), closes.Count), 3)
        Assert.InRange(ax.GetValue(fnSerie("RSI"), closes.Count), 1, 99)
    End Sub

    ''' <summary>Graph: a new chart opens on the SET index with its daily values.</summary>
    <Fact>
    Public Sub GraphOpensOnTheSetIndex()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.Graph, "")
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.SymbolList = "SET" AndAlso oChart.AxStockChart.RecordCount > 0), ModuleWindowTests.Logs())
        ' The SET's level today (moved by its members' trades), after its close on the day before (indexes.txt).
        Assert.Equal(1388.71, CDbl(oChart.ActiveChart.Data(0).GetRecordSet.GetValue("Close", CInt(oChart.ActiveChart.Data(0).GetRecordCount) - 1)), 2)
    End Sub

    ''' <summary>News: a double-clicked headline opens in the reader with its story (data/news.txt).</summary>
    <Fact>
    Public Sub ADoubleClickedHeadlineShowsItsStory()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.News, "")
        Dim lv As ListView = CType(oWindow.Form.RefControl, prjNews.wcNews).Controls.OfType(Of ListView).Single()
        Assert.True(PumpUntil(Function() lv.Items.ContainsKey("N1003")), ModuleWindowTests.Logs())
        lv.Items("N1003").Selected = True
        Raise(lv, "OnDoubleClick", EventArgs.Empty)
        Dim oReader As frmReadNewsDetailBCS = Application.OpenForms.OfType(Of frmReadNewsDetailBCS).Single()
        Dim strStory As String = SmartWS.DataStore.Rows("news.txt").Single(Function(r) r(2) = "N1003")(10)
        Assert.True(PumpUntil(Function() Texts(oReader).Any(Function(t) t.Contains(strStory))), String.Join("|", Texts(oReader)) & ModuleWindowTests.Logs())
        oReader.Close()
    End Sub

    ''' <summary>News: the bar's buttons and page label take the toolbar colours the News window hands on.</summary>
    <Fact>
    Public Sub NewsBarTakesTheToolbarColours()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.News, "")
        Dim oBar = CType(ModuleWindowTests.FieldOf(oWindow.Form.RefControl, "ToolStrip1"), Control)
        Dim btnSearch = oBar.Controls.OfType(Of Button).Single(Function(b) b.Text = "Search")
        Assert.Equal({MainColor.BgColorToolStrip, MainColor.FontColorToolStrip}, {btnSearch.BackColor, btnSearch.ForeColor})
        Assert.NotEqual(btnSearch.BackColor, btnSearch.ForeColor)
    End Sub

    ''' <summary>News > obviNex TV: the window takes the channel page its feature names instead of "Comming Soon".</summary>
    <Fact>
    Public Sub ObviNexTvNavigatesToTheChannelPage()
        Dim oPermission As clsPermission = Bought(FeatureType.SeldaraThaiTV, "ObviNexTV")
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.SeldaraThaiTV, "", oPermission)
        Dim oChannel = CType(oWindow.Form, eInvestorChannel).wcEInestorChannel
        Assert.Equal(oPermission.ParamList.Single().Value, oChannel.Url)
        Assert.False(CType(ModuleWindowTests.FieldOf(oChannel, "lblInfo"), Label).Visible)
        Using oClient As New Net.WebClient
            Assert.Contains("obviNex TV", oClient.DownloadString(oChannel.Url))
        End Using
    End Sub

    ''' <summary>
    ''' A user whose group loads the fund list at start: Fund > Price List > Advance lists the funds
    ''' of the management company searched for.
    ''' </summary>
    <Fact>
    Public Sub FundPriceListShowsTheCompanysFunds()
        Dim oStart As New ProgramStartTests(oServer)
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.Add("PriceFundAdvance")
        SmartWS.Entitlements.SetFor("user", oBought)
        Dim frm As mdiPortal = oStart.StartAtConfigPage("user", oStart.ConfigPage())
        Try
            Assert.True(PumpUntil(Function() frm.FlagReadyLoadTemplate, 60000), "the start was not loaded")
            If TemplateList.ActiveTemplate Is Nothing Then TemplateList.ActiveTemplate = New Template With {.Name = "GraphNewsAndFundFeatureTests"}
            Dim oWindow As PriceFundAdvance = CType(ModuleWindowTests.Open(FeatureType.PriceFundAdvance, "").Form, PriceFundAdvance)
            oWindow.ToolStripComboBox1.SelectedItem = oWindow.ToolStripComboBox1.Items.Cast(Of Object).Single(Function(o) o.ToString() = "KSAM")
            oWindow.ToolStripSearch.PerformClick()
            ' data/funds.txt: KFSDIV is KSAM's fund.
            Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = oWindow.RefControl.oGridList
            Assert.True(PumpUntil(Function() Cell(oGrid, 1, 1) = "KFSDIV"), String.Join("|", Enumerable.Range(0, 5).Select(Function(r) Cell(oGrid, r, 1))) & " " & String.Join("|", oWindow.Controller.Pages(0).GetParamList(SmartPortal.My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)))
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>
    ''' Fund Ranking and Fund Info linked (Link 1, as they open): a fund double-clicked in the
    ''' ranking's grid moves Fund Info to it.
    ''' </summary>
    <Fact>
    Public Sub AFundDoubleClickedInTheRankingMovesTheLinkedFundInfo()
        arrSymbolListFund.Clear()
        arrSymbolListFund.AddRange({"KFSDIV", "SCBSET"})
        ' The main window's link worker, as its start makes it.
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        If frmMain.bgWorkerSendSymbolLink Is Nothing Then frmMain.bgWorkerSendSymbolLink = New ComponentModel.BackgroundWorker
        Dim oInfo = CType(ModuleWindowTests.Open(FeatureType.FundInfo, "").Form, wcFundInfoF)
        Dim oRanking As ModuleController = ModuleWindowTests.Open(FeatureType.FundRanking, "")
        Dim oControl As Control = oRanking.Form.RefControl
        Dim oGrid = CType(oControl, TorneRel.Windows.Forms.FundRanking.ucFundRanking).oGridlist
        Dim pic = CType(ModuleWindowTests.FieldOf(oControl, "PictureBox1"), PictureBox)
        Assert.True(PumpUntil(Function() Enumerable.Range(2, 4).Any(Function(r) Cell(oGrid, r, 1) = "SCBSET")), ModuleWindowTests.Logs())
        ' Both linked as a user links them, by the windows' Link > Link 1.
        For Each oForm As frmMainModule In {CType(oInfo, frmMainModule), oRanking.Form}
            If Not oForm.FormLink Then oForm.LinkToolStripMenuItem.DropDownItems(0).PerformClick()
        Next
        ' The point of SCBSET's row in a column past the chart's (column 2), as a user double-clicks it on the drawn grid.
        oRanking.Form.Size = New Drawing.Size(900, 400)
        pic.Refresh()
        PumpUntil(Function() False, 500)
        Dim pt As Drawing.Point = (From x In Enumerable.Range(0, pic.Width \ 4) From y In Enumerable.Range(0, pic.Height \ 2)
                                   Where oGrid.OnMouseDown(x * 4, y * 2) AndAlso oGrid.ColSel > 2 AndAlso oGrid.RowSel > 1 AndAlso Cell(oGrid, oGrid.RowSel, 1) = "SCBSET"
                                   Select New Drawing.Point(x * 4, y * 2)).First()
        Raise(pic, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, pt.X, pt.Y, 0))
        Assert.True(PumpUntil(Function() oInfo.GetSaveSymbol() = "SCBSET"), ModuleWindowTests.Logs())
    End Sub

    ''' <summary>Fund Ranking: its Condition... dialog lists a row for each condition.</summary>
    <Fact>
    Public Sub FundRankingConditionDialogListsTheConditions()
        Dim oRanking As ModuleController = ModuleWindowTests.Open(FeatureType.FundRanking, "")
        Dim oControl As Control = oRanking.Form.RefControl
        PumpUntil(Function() False, 2000)
        Dim intRows As Integer = 0
        Dim fnRows As Func(Of Control, Integer) = Nothing
        fnRows = Function(c) If(TypeOf c Is TorneRel.Windows.Forms.FundRanking.ConditionControl, 1, 0) + c.Controls.Cast(Of Control).Sum(fnRows)
        WhileModal(Of TorneRel.Windows.Forms.FundRanking.frmConditionScan)(
            Sub() CType(ModuleWindowTests.FieldOf(oControl, "tsbtnSetCondition"), ToolStripButton).PerformClick(),
            Function(d)
                intRows = fnRows(d)
                Return True
            End Function)
        Assert.True(intRows > 0, ModuleWindowTests.Logs())
    End Sub

    ''' <summary>Fund Screener: a condition NAV > 16 lists the funds above it (data/funds.txt).</summary>
    <Fact>
    Public Sub FundScreenerListsTheFundsThatMeetTheCondition()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.FundScreener, "")
        Dim oControl = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.FundScreener.wcFundScreener)
        Dim oGrid As DataGridView = oControl.Controls.OfType(Of DataGridView).Single()
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 4), ModuleWindowTests.Logs())
        WhileModal(Of TorneRel.Windows.Forms.FundScreener.frmConditionSetting)(
            Sub() CType(ModuleWindowTests.FieldOf(oControl, "btnCondition"), ToolStripButton).PerformClick(),
            Function(d)
                CType(ModuleWindowTests.FieldOf(d, "txtValuationValue01"), TextBox).Text = "16"
                CType(ModuleWindowTests.FieldOf(d, "btnAddCondition"), Button).PerformClick()
                CType(ModuleWindowTests.FieldOf(d, "btnScanValue"), Button).PerformClick()
                Return True
            End Function)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 2), ModuleWindowTests.Logs())
        Assert.Equal({"KFSDIV", "SCBSET"}, oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
        Assert.DoesNotContain("SelectedIndex", ModuleWindowTests.Logs())
    End Sub

End Class
