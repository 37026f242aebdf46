Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.Top30PE
Imports Xunit

<Collection("SmartWS")>
Public Class Part061Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 Top30PE does: all stocks, lowest P/E first.</summary>
    Private Function LoadTop30PE() As wcTop30PE
        Dim oControl As New wcTop30PE With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .DisplayAdvanceMode = enumPermission.AdvancerMode,
                                            .MaxAvgVal5 = 1000, .DefaultAvgVal5 = 20, .SymbolType = enumSymbolType.TypeAll, .SortType = enumSortType.Ascending, .DisplayVolume = False}
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return oControl
    End Function

    <Fact>
    Public Sub RanksProfitableStocksAboveTheAvgVal5ByPE()
        ' Price / EPS (trades.txt, financials.txt) of the stocks averaging 20 M฿ or more (daily.txt);
        ' SCC has a loss and ADVANC, BE8 and TNP average less.
        Dim oGrid As StockGridList = LoadTop30PE().oGridList
        Assert.Equal({"1. KBANK", "2. PTT", "3. CPALL", "4. DELTA", "5. AOT", ""}, {2, 3, 4, 5, 6, 7}.Select(Function(r) oGrid.TextMatrix(r, 1)).ToArray())
        Assert.Equal("6.19", oGrid.TextMatrix(2, 7))
        Assert.Equal("149.00", oGrid.TextMatrix(2, 2))
        Assert.Equal("1.00", oGrid.TextMatrix(2, 3))
        Assert.Equal("13,000", oGrid.TextMatrix(2, 4))
    End Sub

    <Fact>
    Public Sub LivePricesUpdateListedRowsAndIgnoreOthers()
        Dim oControl As wcTop30PE = LoadTop30PE()
        ' An LE line as the real-time port sends it: last 150.00, volume 20 lots, Prev 148.00,
        ' change 2.00, AvgVal5 2,400 K฿.
        Dim f(44) As String
        For i As Integer = 0 To 44 : f(i) = "" : Next
        f(0) = "KBANK" : f(1) = "150.00" : f(2) = "200" : f(9) = "148.00" : f(10) = "2.00" : f(17) = "2400" : f(42) = "192.00" : f(43) = "104.00"
        oControl.DataIn("LE," & String.Join(";", f))
        f(0) = "SCC"
        oControl.DataIn("LE," & String.Join(";", f))
        Dim oGrid As StockGridList = oControl.oGridList
        Assert.Equal("150.00", oGrid.TextMatrix(2, 2))
        Assert.Equal("2.00", oGrid.TextMatrix(2, 3))
        Assert.Equal("2,400.00", oGrid.TextMatrix(2, 6))
        Assert.DoesNotContain(Enumerable.Range(2, oGrid.Rows - 1).Select(Function(r) oGrid.TextMatrix(r, 1)), Function(s) s.EndsWith("SCC"))
    End Sub

End Class
