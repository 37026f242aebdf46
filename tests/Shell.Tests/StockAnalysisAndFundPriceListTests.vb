Imports SmartPortal
Imports Xunit

''' <summary>
''' Fund and analysis windows that failed when used, opened as the
''' program opens them.
''' </summary>
<Collection("SmartWS")>
Public Class StockAnalysisAndFundPriceListTests

    Private ReadOnly oServer As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oServer = fixture
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    ''' <summary>Stock Analysis takes a stock symbol sent to the windows of Link 1.</summary>
    <Fact>
    Public Sub StockAnalysisTakesTheLinkedStockSymbol()
        dicSET("PTT") = New clsSymbol
        ' The package that holds it (Cmd 0025's last field).
        bStockAnalysisPermission = True
        Dim oWindow = CType(ModuleWindowTests.Open(FeatureType.StockAnalysisWeb, "").Form, frmStockAnalysisWebF)
        If Not oWindow.FormLink Then oWindow.LinkToolStripMenuItem.DropDownItems(0).PerformClick()
        TemplateList.ActiveTemplate.SendSymbolSETLink("PTT")
        Assert.Equal("PTT", oWindow.GetSaveSymbol())
    End Sub

    ''' <summary>Fund Price List Advance: a company and a fund type searched name the page after both.</summary>
    <Fact>
    Public Sub FundPriceListPageIsNamedAfterTheCompanyAndType()
        Dim oStart As New ProgramStartTests(oServer)
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.Add("PriceFundAdvance")
        SmartWS.Entitlements.SetFor("user", oBought)
        Dim frm As mdiPortal = oStart.StartAtConfigPage("user", oStart.ConfigPage())
        Try
            Assert.True(PumpUntil(Function() frm.FlagReadyLoadTemplate, 60000), "the start was not loaded")
            If TemplateList.ActiveTemplate Is Nothing Then TemplateList.ActiveTemplate = New Template With {.Name = "StockAnalysisAndFundPriceListTests"}
            Dim oWindow As PriceFundAdvance = CType(ModuleWindowTests.Open(FeatureType.PriceFundAdvance, "").Form, PriceFundAdvance)
            oWindow.ToolStripComboBox1.SelectedItem = oWindow.ToolStripComboBox1.Items.Cast(Of Object).Single(Function(o) o.ToString() = "KSAM")
            oWindow.ToolStripComboBox.SelectedItem = oWindow.ToolStripComboBox.Items.Cast(Of Object).Single(Function(o) o.ToString() = "Equity General")
            oWindow.ToolStripSearch.PerformClick()
            ' A button shows "&&" as "&": KSA&EQU.
            Assert.True(PumpUntil(Function() oWindow.ToolStripPrice.Items.OfType(Of ToolStripButton)().First().Text = "KSA&&EQU"), oWindow.ToolStripPrice.Items.OfType(Of ToolStripButton)().First().Text)
        Finally
            oStart.Close(frm)
        End Try
    End Sub

End Class
