Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.TradeReportSummary
Imports Xunit

<Collection("SmartWS")>
Public Class Part064Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The report as 069 TradeReportSummary.vb sets it up and loads it.</summary>
    Friend Function LoadedReport(ByVal oForm As Form, ByVal strTradeType As String, ByRef strRemark As String) As StockGridList
        Dim wc As New wcTradeReportSummary With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Dock = DockStyle.Fill,
                                                 .Periods = "Today;1|5 Days;5", .SavePeriod = "1", .TradeType = strTradeType}
        Dim bDone As Boolean, strText As String = ""
        AddHandler wc.ItemChanged, Sub(t) bDone = True
        AddHandler wc.SetRemarkDescription, Sub(s) strText = s
        oForm.Controls.Add(wc)
        oForm.Show()
        wc.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        strRemark = strText
        Return CType(FieldOf(wc, "oGridlist"), StockGridList)
    End Function

    Friend Shared Function RowOf(ByVal oGrid As StockGridList, ByVal strSymbol As String) As Integer
        Return Enumerable.Range(1, oGrid.Rows).First(Function(r) oGrid.TextMatrix(r, idx.Symbol) = strSymbol)
    End Function

    <Fact>
    Public Sub TotalsTodaysBigLotTradesPerSymbol()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            Dim strRemark As String = Nothing
            Dim oGrid = LoadedReport(oForm, "B", strRemark)
            ' data/special_trades.txt: today's big lots are PTT 1.5M @ 34.50 and 1M @ 34.75, AOT 0.8M @ 61.75
            Assert.Equal(2, oGrid.Rows)
            Dim intRow = RowOf(oGrid, "PTT")
            Assert.Equal(2, CInt(oGrid.TextMatrix(intRow, idx.Transaction)))
            Assert.Equal(2500000, CDbl(oGrid.TextMatrix(intRow, idx.Volume)))
            Assert.Equal(86.5, CDbl(oGrid.TextMatrix(intRow, idx.Value)))
            Assert.Equal(34.625, CDbl(oGrid.TextMatrix(intRow, idx.AvgPrice)))
            Assert.Equal("*Remark : Data between " & Date.Today.ToString("dd/MM/yyyy") & " - " & Date.Today.ToString("dd/MM/yyyy"), strRemark)
        End Using
    End Sub

    <Fact>
    Public Sub ATradeTypeWithNoTradesShowsNoInformation()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            Dim oGrid = LoadedReport(oForm, "X", Nothing)
            Assert.Equal("No Information.", oGrid.TextMatrix(1, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ADcLineForATradeNotListedLeavesTheSymbolsTotals()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            ' Today, all boards: PTT's big lots 900301 and 900303 (2,500,000 shares); 900999 is none of them.
            Dim oGrid = LoadedReport(oForm, "ALL", Nothing)
            CType(oForm.Controls(0), wcTradeReportSummary).DataIn("DC,900999;1101;500000;35.00;B;15:00:00;34.25;100;PTT")
            Dim intRow = RowOf(oGrid, "PTT")
            Assert.Equal(2, CInt(oGrid.TextMatrix(intRow, idx.Transaction)))
            Assert.Equal(2500000, CDbl(oGrid.TextMatrix(intRow, idx.Volume)))
        End Using
    End Sub

End Class
