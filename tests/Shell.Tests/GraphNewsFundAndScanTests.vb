Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's own jobs from Graph on: each window opened as the program opens it
''' (its menu's CreateClientForm for its FeatureType) against the stand-in server.
''' </summary>
<Collection("SmartWS")>
Public Class GraphNewsFundAndScanTests

    Private ReadOnly oServer As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oServer = fixture
        ' The settings of the started program, pointed at the stand-in (as the module windows' tests set them).
        Dim oSetup As New ModuleWindowTests(fixture)
        MainConfig.LocalCachePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "GraphNewsFundAndScanTests")).FullName
    End Sub

    Private Shared Function OpenChart(ByVal strSymbol As String) As TorneRel.Windows.Forms.StockChart.StockChart
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.Graph, strSymbol)
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Dim blnDrawn As Boolean = False
        AddHandler oChart.LoadSymbolCompleted, Sub() blnDrawn = True
        Assert.True(PumpUntil(Function() blnDrawn), ModuleWindowTests.Logs())
        Return oChart
    End Function

    ''' <summary>
    ''' A window's Open With > Graph opens its symbol's chart, its bars drawn and its last price in
    ''' the IR box; a trade of the symbol on the feed becomes the chart's last bar.
    ''' </summary>
    <Fact>
    Public Sub GraphOpenedWithASymbolTakesItsTrades()
        Dim oBoard As ModuleController = ModuleWindowTests.Open(FeatureType.MostActiveMainBoardGainer, "")
        dictPermission(FeatureType.Graph) = New clsPermission With {.FeaturesType = FeatureType.Graph}
        ' PTT as the start gives it: a listed company with an IR page, its last price in dicSET.
        dictPermission(FeatureType.IRLink) = New clsPermission With {.FeaturesType = FeatureType.IRLink}
        dicListedIR("PTT") = New clsSymbol With {.Name = "PTT"}
        dicSET("PTT") = New clsSymbol With {.Name = "PTT", .Last = 34.25, .Chg = 0.25, .PerChg = 0.73}
        oBoard.Form.OpenWithSymbol = "PTT"
        oBoard.Form.ContextMenuStrip1.Show(oBoard.Form, Drawing.Point.Empty)
        Assert.True(oBoard.Form.OpenWtthToolStripMenuItem.Available)
        oBoard.Form.GraphToolStripMenuItem.PerformClick()
        oBoard.Form.ContextMenuStrip1.Close()
        Dim oWindow As frmMainModule = TemplateList.ActiveTemplate.Windows.Last().Form
        Dim oChart = CType(oWindow.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.SymbolList = "PTT" AndAlso oChart.AxStockChart.RecordCount > 0), ModuleWindowTests.Logs())
        ' The main window's IR box shows its last price and change.
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        Assert.Equal({"PTT", "34.25", "0.25", "0.73"}, {frmMain.lbIRSymbol.Text, frmMain.lbIRLast.Text, frmMain.lbIRChg.Text, frmMain.lbIRPerChg.Text})
        ' Its bars are drawn: candles in the chart's up and down colours.
        oWindow.Size = New Drawing.Size(800, 600)
        PumpUntil(Function() False, 500)
        Dim ax = oChart.AxStockChart
        Using bmp As New Drawing.Bitmap(ax.Width, ax.Height)
            ax.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height))
            Dim lstColours As New HashSet(Of Integer)
            For x As Integer = 0 To bmp.Width - 1 Step 2
                For y As Integer = 0 To bmp.Height - 1 Step 2
                    lstColours.Add(bmp.GetPixel(x, y).ToArgb())
                Next
            Next
            Assert.Contains(ax.UpColor.ToArgb(), lstColours)
            Assert.Contains(ax.DownColor.ToArgb(), lstColours)
        End Using
        oWindow.DataInText("LE,PTT;34.75;3800;34.75;34.25;2000;10:05:30;13145000.00;34.50;34.25;0.50;1.46;;1101;13.48;28186;;97752.80;B;3200;600;11090000.00;2055000.00;34.5921;;;;;;;;;;SET;;;;;35.00;RESOURC;100;A;44.50;24.00;ENERG", "LE", "PTT")
        PumpUntil(Function() False, 1500)
        Assert.True(Not ModuleWindowTests.Logs().Contains("DataInMessage"), ModuleWindowTests.Logs())
        Assert.Equal(34.75, CDbl(oChart.AxStockChart.GetValue("PTT.close", oChart.AxStockChart.RecordCount)), 3)
    End Sub

    ''' <summary>
    ''' Open With > Graph with the Graph feature's command list (as #109 gives it): the chart's
    ''' Period > Week draws a bar a week, fewer bars than the days of the history.
    ''' </summary>
    <Fact>
    Public Sub GraphPeriodWeekDrawsABarAWeek()
        Dim intDays As Integer = OpenChart("KBANK").AxStockChart.RecordCount
        dictPermission(FeatureType.Graph).ParamList.Add(New clsParameters With {.Name = "TEXT_GRAPH_COMMAND_LIST", .Value = ".DAY&59SYS_DAY&166.WEEK&59SYS_WEEK"})
        SmartPortal.My.MyProject.Forms.mdiPortal.OpenGraph("KBANK")
        Dim oChart = CType(TemplateList.ActiveTemplate.Windows.Last().Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.AxStockChart.RecordCount = intDays), ModuleWindowTests.Logs())
        Dim oWeek = CType(GetType(TorneRel.Windows.Forms.StockChart.StockChart).GetField("_WeekToolStripMenuItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oChart), ToolStripMenuItem)
        oWeek.PerformClick()
        Assert.True(PumpUntil(Function() oChart.AxStockChart.RecordCount > 0 AndAlso oChart.AxStockChart.RecordCount < intDays), ModuleWindowTests.Logs())
    End Sub

    ''' <summary>The main window's indicator button opens the active chart's indicator dialog.</summary>
    <Fact>
    Public Sub IndicatorButtonOpensTheIndicatorDialog()
        OpenChart("KBANK")
        Dim strShown As String = Nothing
        Using oTimer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler oTimer.Tick, Sub()
                                        Dim oDialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                                        If oDialog Is Nothing Then Exit Sub
                                        oTimer.Stop()
                                        strShown = oDialog.GetType().Name
                                        oDialog.Close()
                                    End Sub
            oTimer.Start()
            SmartPortal.My.MyProject.Forms.mdiPortal.ShowIndicatorDialogButton.PerformClick()
        End Using
        Assert.Equal("frmIndicatorDialog", strShown)
    End Sub

    ''' <summary>News > obviNex News: today's headlines show; a double-click on one opens it in the news reader.</summary>
    <Fact>
    Public Sub NewsShowsTheHeadlinesAndOpensOne()
        ModuleWindowTests.Open(FeatureType.News, "PTT")
        SmartPortal.My.MyProject.Forms.mdiPortal.NewsMenu.PerformClick()
        Dim oWindow As ModuleController = TemplateList.ActiveTemplate.Windows.Last()
        Dim lv As ListView = CType(oWindow.Form.RefControl, prjNews.wcNews).Controls.OfType(Of ListView).Single()
        ' data/news.txt: N1003 is today's.
        Assert.True(PumpUntil(Function() lv.Items.ContainsKey("N1003")), ModuleWindowTests.Logs())
        Assert.True(lv.Visible)
        lv.Items("N1003").Selected = True
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(lv, New Object() {EventArgs.Empty})
        Dim oReader As frmReadNewsDetailBCS = Application.OpenForms.OfType(Of frmReadNewsDetailBCS).SingleOrDefault()
        Assert.True(oReader IsNot Nothing, ModuleWindowTests.Logs())
        Assert.StartsWith("N1003;", oReader._strNewsId)
        oReader.Close()
    End Sub

    ''' <summary>
    ''' A user whose group loads the fund data at start (data/group_settings.txt: user, the
    ''' command line's user as the program sends it) and whose Graph carries SUPPORT_FUND_DATA:
    ''' Fund > Graph opens on the default fund with its NAVs, a fund typed in gets its NAVs, and
    ''' Fund > Price List > Advance lists the management companies and fund types.
    ''' </summary>
    <Fact>
    Public Sub FundGraphAndPriceListsOfAFundUser()
        Dim oStart As New ProgramStartTests(oServer)
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.AddRange({"Graph;SUPPORT_FUND_DATA=Y", "PriceFundAdvance"})
        SmartWS.Entitlements.SetFor("user", oBought)
        Dim frm As mdiPortal = oStart.StartAtConfigPage("user", oStart.ConfigPage())
        Try
            Assert.True(PumpUntil(Function() frm.FlagReadyLoadTemplate, 60000), "the start was not loaded")
            ' The windows open in the program's main window, on the screen as the user sees it.
            If TemplateList.ActiveTemplate Is Nothing Then TemplateList.ActiveTemplate = New Template With {.Name = "GraphNewsFundAndScanTests"}
            Dim oWindow As PriceFundAdvance = CType(ModuleWindowTests.Open(FeatureType.PriceFundAdvance, "").Form, PriceFundAdvance)
            Assert.Contains("KSAM", oWindow.ToolStripComboBox1.Items.Cast(Of Object).Select(Function(o) o.ToString()))
            Assert.Contains("Equity General", oWindow.ToolStripComboBox.Items.Cast(Of Object).Select(Function(o) o.ToString()))
            SmartPortal.My.MyProject.Forms.mdiPortal.FundGraphToolStripMenuItem.PerformClick()
            Dim oChart = CType(TemplateList.ActiveTemplate.Windows.Last().Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
            ' data/fund_navs.txt: KFSDIV, the first fund, has fifteen NAVs.
            Assert.True(PumpUntil(Function() oChart.SymbolList = "KFSDIV" AndAlso oChart.AxStockChart.RecordCount = 15), oChart.SymbolList & " " & oChart.AxStockChart.RecordCount)
            ' Another fund typed in the chart's symbol box (and Enter) gets its NAV line.
            Dim cmbSymbol As ComboBox = CType(GetType(TorneRel.Windows.Forms.StockChart.StockChart).GetField("_cmbSymbol", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oChart), ComboBox)
            cmbSymbol.Text = "SCBSET"
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(cmbSymbol, New Object() {New KeyEventArgs(Keys.Enter)})
            Assert.True(PumpUntil(Function() oChart.SymbolList = "SCBSET" AndAlso oChart.AxStockChart.RecordCount = 15), oChart.SymbolList & " " & oChart.AxStockChart.RecordCount & ModuleWindowTests.Logs())
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Fund > Fund Info shows its page (html5/STP/FundInfo under the portal site), served by the stand-in.</summary>
    <Fact>
    Public Sub FundInfoShowsItsPage()
        MainConfig.MainWeb = "http://127.0.0.1:" & oServer.Port & "/"
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.FundInfo, "")
        Dim fnTexts As Func(Of Control, IEnumerable(Of String)) = Nothing
        fnTexts = Function(c) {c.Text}.Concat(c.Controls.Cast(Of Control).SelectMany(fnTexts))
        Assert.True(PumpUntil(Function() fnTexts(oWindow.Form).Any(Function(t) t.Contains("Krungsri Dividend Stock Fund"))), ModuleWindowTests.Logs())
    End Sub

    ''' <summary>Scan > Top Fundamental Scan: its Condition button opens the condition dialog with its conditions.</summary>
    <Fact>
    Public Sub TopFundamentalScanOpensItsConditionDialog()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.ScanTopFundamental, "")
        Dim oScan = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.ScanTopFundamental.wcScanTopFundamental)
        ' The window's load builds the dialog with the stand-in's conditions (data/scan_criteria.txt).
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim oDialogField As Reflection.FieldInfo = oScan.GetType().Assembly.GetType("TorneRel.Windows.Forms.ScanTopFundamental.mdlMain").GetField("frmConditionSetting")
        Assert.True(PumpUntil(Function() oDialogField.GetValue(Nothing) IsNot Nothing), ModuleWindowTests.Logs())
        PumpUntil(Function() False, 500)
        Dim intRows As Integer = -1
        Using oTimer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler oTimer.Tick, Sub()
                                        Dim oDialog As Form = Application.OpenForms.OfType(Of TorneRel.Windows.Forms.ScanTopFundamental.frmConditionScan).FirstOrDefault()
                                        If oDialog Is Nothing Then Exit Sub
                                        oTimer.Stop()
                                        Dim fnRows As Func(Of Control, Integer) = Nothing
                                        fnRows = Function(c) If(TypeOf c Is TorneRel.Windows.Forms.ScanTopFundamental.ConditionControl, 1, 0) + c.Controls.Cast(Of Control).Sum(fnRows)
                                        intRows = fnRows(oDialog)
                                        oDialog.Close()
                                    End Sub
            oTimer.Start()
            CType(oScan.GetType().GetField("_tsbtnCondition", Flags).GetValue(oScan), ToolStripButton).PerformClick()
        End Using
        Assert.True(intRows > 0, intRows & ModuleWindowTests.Logs())
    End Sub

    ''' <summary>Scan > Advance Technical Scan: the SET's symbols that meet its default criteria are listed.</summary>
    <Fact>
    Public Sub AdvanceTechnicalScanListsTheSymbolsOfTheSET()
        ModuleWindowTests.Open(FeatureType.TechnicalAnalysis, "PTT")
        SmartPortal.My.MyProject.Forms.mdiPortal.AdvanceTechnicalToolStripMenuItem.PerformClick()
        Dim oScan As Control = TemplateList.ActiveTemplate.Windows.Last().Form.RefControl
        Dim oGrid As DataGridView = oScan.Controls.OfType(Of DataGridView).Single()
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0, 15000), ModuleWindowTests.Logs())
    End Sub

End Class
