Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's own jobs (issue 36, from Graph on): each window opened as the program opens it
''' (its menu's CreateClientForm for its FeatureType) against the stand-in server.
''' </summary>
<Collection("SmartWS")>
Public Class Issue36bTests

    Public Sub New(ByVal fixture As ServerFixture)
        ' The settings of the started program, pointed at the stand-in (as the module windows' tests set them).
        Dim oSetup As New Issue28Tests(fixture)
        MainConfig.LocalCachePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "Issue36b")).FullName
    End Sub

    Private Shared Function OpenChart(ByVal strSymbol As String) As TorneRel.Windows.Forms.StockChart.StockChart
        Dim oWindow As ModuleController = Issue28Tests.Open(FeatureType.Graph, strSymbol)
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Dim blnDrawn As Boolean = False
        AddHandler oChart.LoadSymbolCompleted, Sub() blnDrawn = True
        Assert.True(PumpUntil(Function() blnDrawn), Issue28Tests.Logs())
        Return oChart
    End Function

    ''' <summary>A trade of the chart's symbol on the feed becomes its last bar and its info box's last price.</summary>
    <Fact>
    Public Sub GraphTakesTheTradesOfItsSymbol()
        Dim oChart = OpenChart("PTT")
        Dim oWindow As frmMainModule = CType(oChart.Parent.FindForm(), frmMainModule)
        Dim intCount As Integer = oChart.AxStockChart.RecordCount
        oWindow.DataInText("LE,PTT;34.75;3800;34.75;34.25;2000;10:05:30;13145000.00;34.50;34.25;0.50;1.46;;1101;13.48;28186;;97752.80;B;3200;600;11090000.00;2055000.00;34.5921;;;;;;;;;;SET;;;;;35.00;RESOURC;100;A;44.50;24.00;ENERG", "LE", "PTT")
        PumpUntil(Function() False, 1500)
        Assert.True(Not Issue28Tests.Logs().Contains("DataInMessage"), Issue28Tests.Logs())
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
        Assert.True(PumpUntil(Function() oChart.AxStockChart.RecordCount = intDays), Issue28Tests.Logs())
        Dim oWeek = CType(GetType(TorneRel.Windows.Forms.StockChart.StockChart).GetField("_WeekToolStripMenuItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oChart), ToolStripMenuItem)
        oWeek.PerformClick()
        Assert.True(PumpUntil(Function() oChart.AxStockChart.RecordCount > 0 AndAlso oChart.AxStockChart.RecordCount < intDays), Issue28Tests.Logs())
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
        Issue28Tests.Open(FeatureType.News, "PTT")
        SmartPortal.My.MyProject.Forms.mdiPortal.NewsMenu.PerformClick()
        Dim oWindow As ModuleController = TemplateList.ActiveTemplate.Windows.Last()
        Dim lv As ListView = CType(oWindow.Form.RefControl, prjNews.wcNews).Controls.OfType(Of ListView).Single()
        ' data/news.txt: N1003 is today's.
        Assert.True(PumpUntil(Function() lv.Items.ContainsKey("N1003")), Issue28Tests.Logs())
        Assert.True(lv.Visible)
        lv.Items("N1003").Selected = True
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(lv, New Object() {EventArgs.Empty})
        Dim oReader As frmReadNewsDetailBCS = Application.OpenForms.OfType(Of frmReadNewsDetailBCS).SingleOrDefault()
        Assert.True(oReader IsNot Nothing, Issue28Tests.Logs())
        Assert.Equal("N1003", oReader._strNewsId)
        oReader.Close()
    End Sub

End Class
