Imports SmartPortal
Imports Xunit

''' <summary>A Graph on a link group follows the symbol sent to the group.</summary>
<Collection("SmartWS")>
Public Class GraphLinkGroupTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetup As New ModuleWindowTests(fixture)
        MainConfig.LocalCachePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "GraphLinkGroupTests")).FullName
    End Sub

    ''' <summary>A Graph put on Link 1 loads the daily bars of a symbol a Link 1 window sends.</summary>
    <Fact>
    Public Sub GraphOnLink1LoadsTheSymbolSentToIt()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.Graph, "KBANK")
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.ActiveChart.Data.Count > 0 AndAlso oChart.ActiveChart.Data(0).GetRecordCount > 0), ModuleWindowTests.Logs())
        ' Link Window > 1, then a window of Link 1 sends PTT (its history, and today's bar once it has traded).
        oChart.SetLinkWindow(1)
        LinkModuleNumber = 1
        TemplateList.ActiveTemplate.SendSymbolSETLink("PTT")
        Dim intBars As Integer = SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT").Count()
        Assert.True(PumpUntil(Function() oChart.SymbolList = "PTT" AndAlso CInt(oChart.ActiveChart.Data(0).GetRecordCount) >= intBars), ModuleWindowTests.Logs())
    End Sub

    ''' <summary>A symbol loaded in a Graph put on Link 1 goes to the other windows of Link 1.</summary>
    <Fact>
    Public Sub GraphOnLink1SendsItsSymbol()
        ' The main window's link worker, as its start makes it.
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        If frmMain.bgWorkerSendSymbolLink Is Nothing Then frmMain.bgWorkerSendSymbolLink = New ComponentModel.BackgroundWorker
        Dim oOther = CType(ModuleWindowTests.Open(FeatureType.Graph, "KBANK").Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Dim oChart = CType(ModuleWindowTests.Open(FeatureType.Graph, "KBANK").Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.SymbolList = "KBANK" AndAlso oOther.SymbolList = "KBANK" AndAlso oChart.ControlState = TorneRel.Windows.Forms.StockChart.ControlStates.Idle), ModuleWindowTests.Logs())
        oOther.SetLinkWindow(1)
        oChart.SetLinkWindow(1)
        oChart.EnterCommand("DELTA")
        Assert.True(PumpUntil(Function() oOther.SymbolList = "DELTA", 20000), ModuleWindowTests.Logs())
    End Sub

End Class
