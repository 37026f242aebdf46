Imports SmartPortal
Imports Xunit

''' <summary>
''' A window that loaded a symbol keeps it in its title when the user goes to
''' another window and back (the title built at activation names it through Controller.FullName).
''' </summary>
<Collection("SmartWS")>
Public Class WindowTitleSymbolTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetUp As New ModuleWindowTests(fixture)
        ' The symbol boxes offer the start's list of symbols.
        If Not arrSymbolListSet.Contains("PTT") Then arrSymbolListSet.Add("PTT")
    End Sub

    ''' <summary>Forecast opened on PTT, another window activated, then Forecast again: its title still names PTT.</summary>
    <Fact>
    Public Sub ForecastsTitleKeepsItsSymbol()
        Dim oWindow As frmMainModule = ModuleWindowTests.Open(FeatureType.Forecast, "PTT").Form
        oWindow.BackGroundProcess()
        Assert.True(PumpUntil(Function() oWindow.Text.Contains("PTT") AndAlso Not oWindow.Text.Contains("Loading")), oWindow.Text & " " & ModuleWindowTests.Logs())
        ModuleWindowTests.Open(FeatureType.PriceANDFundamental, "").Form.Active()
        oWindow.Active()
        Assert.Contains("- PTT", oWindow.Text)
    End Sub

    ''' <summary>The same for a window whose title at activation is its caption and FullName alone (P/E &amp; P/BV Avg Analysis).</summary>
    <Fact>
    Public Sub PePbvAvgAnalysisTitleKeepsItsSymbol()
        Dim oWindow As frmMainModule = ModuleWindowTests.Open(FeatureType.PePbvAvgAnalysis, "").Form
        oWindow.BackGroundProcess()
        oWindow.RefControl.SymbolList = "PTT"
        Assert.True(PumpUntil(Function() oWindow.Text.Contains("PTT") AndAlso Not oWindow.Text.Contains("Loading")), oWindow.Text & " " & ModuleWindowTests.Logs())
        ModuleWindowTests.Open(FeatureType.PriceANDFundamental, "").Form.Active()
        oWindow.Active()
        Assert.EndsWith("Analysis - PTT", oWindow.Text)
    End Sub

End Class
