' Loads the buy/sell trend scan against the shared server and checks which symbols it lists under
' each sort, then feeds it a live trade line. LoadScan creates and hosts the control, calls
' LoadControl and pumps until LoadComplete fires; Symbols reads the symbol column of the data
' rows. The second test changes the loaded grid with DataIn, so it depends on the state LoadScan
' leaves.
Imports TorneRel.Windows.Forms.ScanBuySellTrend
Imports Xunit

<Collection("SmartWS")>
Public Class Part054Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 ScanBuySellTrend does, for all symbols and no thresholds.</summary>
    Private Function LoadScan(ByVal eSort As enumSortType) As wcScanBuySellTrend
        Dim oControl As New wcScanBuySellTrend With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .DisplayAdvanceMode = enumPermission.Verify,
                                                     .ParamSymbolType = "ALL;SET;MAI", .SymbolType = enumSymbolType.TypeAll, .SortType = eSort,
                                                     .AccVol = "", .AccVal = "", .AvgVal5 = "", .DisplayVolume = False}
        Dim bDone As Boolean
        ' The handler is attached before LoadControl so a quick completion is not missed.
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return oControl
    End Function

    Private Function Symbols(ByVal oControl As wcScanBuySellTrend) As String()
        ' Reads rows 2 through 11 (Range(2, 10)) and drops blank cells, so a list shorter than ten
        ' rows yields only its symbols.
        Return Enumerable.Range(2, 10).Select(Function(r) oControl.oGridList.TextMatrix(r, idx.Symbol)).Where(Function(s) s <> "").ToArray()
    End Function

    <Fact>
    Public Sub ListsTheBuySideStocksByPercentBuy()
        ' trades.txt: ADVANC, BE8, KBANK and TNP traded only buyer-initiated; PTT 320,000 of
        ' 380,000 shares, AOT 45,000 of 75,000, DELTA 15,000 of 27,000; CPALL and SCC lean to sell.
        Dim oControl As wcScanBuySellTrend = LoadScan(enumSortType.PercentBuy)
        Assert.Equal({"ADVANC", "BE8", "KBANK", "TNP", "PTT", "AOT", "DELTA"}, Symbols(oControl))
        ' Row 6 is the fifth symbol, PTT: 320,000 / 380,000 = 84.21 percent buy.
        Assert.Equal(84.21, CDbl(oControl.oGridList.TextMatrix(6, idx.PerBuy)))
        Assert.Equal("380,000", oControl.oGridList.TextMatrix(6, idx.AccVol))
        ' A fresh control sorted by percent sell lists only the two sell-leaning stocks.
        Assert.Equal({"SCC", "CPALL"}, Symbols(LoadScan(enumSortType.PercentSell)))
    End Sub

    <Fact>
    Public Sub AStockWhoseSellSideOvertakesLeavesTheBuyList()
        Dim oControl As wcScanBuySellTrend = LoadScan(enumSortType.PercentBuy)
        ' An LE line for PTT: 5,000 lots traded, 2,000 buyer- and 3,000 seller-initiated.
        Dim f(44) As String
        ' Every one of the 45 fields is set to "" so the Join yields 44 separators and no
        ' "Nothing" entries.
        For i As Integer = 0 To 44 : f(i) = "" : Next
        f(0) = "PTT" : f(1) = "34.50" : f(2) = "5000" : f(7) = "17250000" : f(9) = "34.25" : f(10) = "0.25"
        f(19) = "2000" : f(20) = "3000" : f(40) = "100" : f(41) = "A" : f(42) = "44.50" : f(43) = "24.00"
        oControl.DataIn("LE," & String.Join(";", f))
        ' The wait is fixed at 300 and ignores the result, giving the update time to redraw the
        ' list.
        PumpUntil(Function() False, 300)
        ' PTT's added seller volume tips it to the sell side, so it drops out while the order of
        ' the rest is unchanged.
        Assert.Equal({"ADVANC", "BE8", "KBANK", "TNP", "AOT", "DELTA"}, Symbols(oControl))
    End Sub

End Class
