' Tests that the futures analysis control, loaded against the shared test server, fills each grid
' row from its series. The first test computes fair value, basis, premium, implied rate, volume
' change and days to delivery from the same data files the server reads, and compares them with
' the grid. Grid values are checked against the computed ones within 0.05 because the grid shows
' rounded numbers. NewControl must run before any test waits on the grid, since it hosts the
' control and starts the load.
Imports System.Globalization
Imports TorneRel.Windows.Forms.FuturesAnalysis
Imports Xunit

''' <summary>
''' Every class in the SmartWS collection receives the one ServerFixture through its constructor,
''' and xUnit does not run these classes in parallel with each other.
''' </summary>
<Collection("SmartWS")>
Public Class Part041Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 FuturesAnalysis does: one page of five rows holding the list.</summary>
    Private Function NewControl(ByVal strSymbols As String) As wcFuturesAnalysis
        Dim oControl As New wcFuturesAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .FontName = "Tahoma", .FontSize = 9}
        Host(oControl)
        ' Page 0 has five rows and is selected before SymbolList is set. Row 1 holds the first
        ' symbol.
        oControl.InnitialPages(1, 5)
        oControl.nPageIndex = 0
        oControl.SymbolList = strSymbols
        oControl.LoadControl()
        Return oControl
    End Function

    <Fact>
    Public Sub EachFutureShowsFairValueBasisPremiumAndImpliedRateFromItsUnderlying()
        Dim oControl As wcFuturesAnalysis = NewControl("S50Z26;PTTZ26")
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = oControl.oGridlist
        ' The load is asynchronous, so the test pumps messages until row 2 is filled and row 1
        ' shows more than the placeholder "0.0". The result of the wait is asserted.
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 11) <> "" AndAlso oGrid.TextMatrix(1, 3) <> "0.0"))

        ' Each case gives the grid row, the series and the underlying stock. An empty underlying
        ' means the SET50 index, whose latest value is then the reference.
        For Each arrCase As String() In {New String() {"1", "S50Z26", ""}, New String() {"2", "PTTZ26", "PTT"}}
            Dim intRow As Integer = CInt(arrCase(0))
            Dim arrSeries As String() = SmartWS.DataStore.Rows("tfex_series.txt").Find(Function(a) a(0) = arrCase(1))
            Dim arrTerms As String() = SmartWS.DataStore.Rows("futures.txt").Find(Function(a) a(0) = arrCase(1))
            Dim arrUnderlying As Double() = If(arrCase(2) = "", SmartWS.DailyHistory.IndexValues(SmartWS.DailyHistory.IndexRow("X", "SET", "SET50")), SmartWS.DailyHistory.Closes(arrCase(2)))
            Dim dblIndex As Double = arrUnderlying(arrUnderlying.Length - 1)
            Dim oDay As SmartWS.DayQuote = SmartWS.Quotes.TfexDay()(arrCase(1))
            ' A series with no trade today (Last = 0) is expected to show column 5 of its row in
            ' the series file.
            Dim dblLast As Double = If(oDay.Last = 0, Double.Parse(arrSeries(5), CultureInfo.InvariantCulture), oDay.Last)
            ' Both dates fall at midnight, so this is a whole number of days, which allows the
            ' exact comparison with DaysDelivery below.
            Dim dblDays As Double = (Date.ParseExact(arrTerms(1), "yyyy-MM-dd", CultureInfo.InvariantCulture) - Date.Today).TotalDays
            Dim dblYield As Double = Double.Parse(arrTerms(2), CultureInfo.InvariantCulture)
            ' Fair value = index × (1 + days/365 × (terms column 3 − yield)/100). For example,
            ' index 900, 73 days, 3 and yield 2 give 900 × (1 + 0.2 × 0.01) = 901.8.
            Dim dblFair As Double = dblIndex * (1 + dblDays / 365 * (Double.Parse(arrTerms(3), CultureInfo.InvariantCulture) - dblYield) / 100)
            ' Implied rate = (last − index × (1 − yield/100 × days/365)) × 100 / (index ×
            ' days/365). For example, last 903, index 900, yield 2 and 73 days give (903 − 896.4)
            ' × 100 / 180 ≈ 3.67.
            Dim dblImplied As Double = (dblLast - dblIndex * (1 - dblYield / 100 * dblDays / 365)) * 100 / (dblIndex * dblDays / 365)

            Assert.Equal(arrCase(1), oGrid.TextMatrix(intRow, idx.Symbol))
            Assert.Equal(dblLast, CDbl(oGrid.TextMatrix(intRow, idx.Last)))
            Assert.InRange(CDbl(oGrid.TextMatrix(intRow, idx.FairValue)) - dblFair, -0.05, 0.05)
            Assert.InRange(CDbl(oGrid.TextMatrix(intRow, idx.Basis)) - (dblLast - dblIndex), -0.05, 0.05)
            Assert.InRange(CDbl(oGrid.TextMatrix(intRow, idx.Premium)) - (dblLast - dblFair), -0.05, 0.05)
            Assert.InRange(CDbl(oGrid.TextMatrix(intRow, idx.ImpliedRate)) - dblImplied, -0.05, 0.05)
            ' The volume change is today's volume less terms column 5, compared exactly.
            Assert.Equal(oDay.Volume - CDbl(arrTerms(5)), CDbl(oGrid.TextMatrix(intRow, idx.VolChg)))
            Assert.Equal(dblDays, CDbl(oGrid.TextMatrix(intRow, idx.DaysDelivery)))
        Next
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ATradeTickUpdatesLastBasisAndVolumeChange()
        Dim oControl As wcFuturesAnalysis = NewControl("S50Z26")
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = oControl.oGridlist
        ' A filled DaysDelivery cell shows that row 1 has finished loading.
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(1, idx.DaysDelivery) <> ""))
        Dim arrSet50 As Double() = SmartWS.DailyHistory.IndexValues(SmartWS.DailyHistory.IndexRow("X", "SET", "SET50"))
        Dim arrTerms As String() = SmartWS.DataStore.Rows("futures.txt").Find(Function(a) a(0) = "S50Z26")

        ' A 3S line as the real-time port sends it: last 870.0, 18600 contracts today, then ceiling and floor.
        oControl.DataIn("3S,S50Z26;10:15:00;862.0;871.0;861.5;870.0;10;1740000;18600;3236400000;7.7;B;9800;8800;0;0;866.2;1120.99;603.61")
        Assert.Equal(870.0, CDbl(oGrid.TextMatrix(1, idx.Last)))
        ' The basis follows the new last price against the latest SET50 value.
        Assert.InRange(CDbl(oGrid.TextMatrix(1, idx.Basis)) - (870.0 - arrSet50(arrSet50.Length - 1)), -0.05, 0.05)
        Assert.Equal(18600 - CDbl(arrTerms(5)), CDbl(oGrid.TextMatrix(1, idx.VolChg)))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AnUnknownSeriesInTheListLeavesItsRowEmpty()
        Dim oControl As wcFuturesAnalysis = NewControl("NOSUCH;S50Z26")
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = oControl.oGridlist
        ' The test waits until the known series in row 2 is loaded. By then the unknown series in
        ' row 1 has had its chance to fill and must still be blank.
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 1) = "S50Z26" AndAlso oGrid.TextMatrix(2, 2) <> ""))
        Assert.Equal("", oGrid.TextMatrix(1, 1))
        Assert.Equal("", oGrid.TextMatrix(1, 3))
        oControl.FindForm().Close()
    End Sub

End Class
