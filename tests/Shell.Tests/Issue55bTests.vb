Imports SmartPortal
Imports Xunit

''' <summary>Issue 55, item 2: a Graph on a link group follows the symbol sent to the group.</summary>
<Collection("SmartWS")>
Public Class Issue55bTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetup As New Issue28Tests(fixture)
        MainConfig.LocalCachePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "Issue55b")).FullName
    End Sub

    ''' <summary>A Graph put on Link 1 loads the daily bars of a symbol a Link 1 window sends.</summary>
    <Fact>
    Public Sub GraphOnLink1LoadsTheSymbolSentToIt()
        Dim oWindow As ModuleController = Issue28Tests.Open(FeatureType.Graph, "KBANK")
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.ActiveChart.Data.Count > 0 AndAlso oChart.ActiveChart.Data(0).GetRecordCount > 0), Issue28Tests.Logs())
        ' Link Window > 1, then a window of Link 1 sends PTT.
        oChart.SetLinkWindow(1)
        LinkModuleNumber = 1
        TemplateList.ActiveTemplate.SendSymbolSETLink("PTT")
        Dim intBars As Integer = SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT").Count()
        Assert.True(PumpUntil(Function() oChart.SymbolList = "PTT" AndAlso CInt(oChart.ActiveChart.Data(0).GetRecordCount) = intBars), Issue28Tests.Logs())
    End Sub

End Class
