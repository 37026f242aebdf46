Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Windows.Forms.StockChart
Imports Xunit

''' <summary>The chart's volume indicator on the history and on a live trade (the chart alone, against the stand-in).</summary>
Partial Public Class Part056Tests

    ' PTT's daily bars with the volume indicator, named in the command list as the Graph feature names it.
    Private Function VolumeControl() As StockChart
        Dim control As StockChart = ServerControl()
        control.CommandString = ".VOL;IND_VOL"
        Open(control, "PTT", Function() HasBars(control))
        control.EnterCommand(".VOL")
        Return control
    End Function

    Private Shared Function Values(control As StockChart, serie As String) As Double()
        Return Enumerable.Range(1, control.AxStockChart.RecordCount).Select(Function(r) control.AxStockChart.GetValue(serie, r)).ToArray()
    End Function

    <Fact>
    Public Sub VolumeIndicatorDrawsEachDaysVolume()
        Using control As StockChart = VolumeControl()
            Dim serie As String = control.ActiveChart.Indicators.Single().Series(0).Name
            ' history.txt: Date;Symbol;Open;High;Low;Close;Volume in shares; the reply gives board lots
            ' of 100 (symbols.txt) and the chart shows them in shares again; today's from trades.txt last.
            Dim volumes = SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT").OrderBy(Function(r) r(0)).Select(Function(r) CDbl(r(6))).Concat({SmartWS.Quotes.SetDay()("PTT").Volume}).ToArray()
            Assert.Equal(volumes, Values(control, serie))
        End Using
    End Sub

    <Fact>
    Public Sub LiveTradeOfTheDayLandsOnTodaysBarWithItsVolume()
        Using control As StockChart = VolumeControl()
            ' The reply ends with today's bar (the day's trades): a live trade of today adds none and
            ' raises its volume (board lots).
            Dim count As Integer = control.AxStockChart.RecordCount
            Dim dblVolume As Double = CDbl(Bars(control).GetRecordSet.GetValue("Volume", count - 1))
            Dim f(44) As String
            For i As Integer = 0 To 44
                f(i) = "0"
            Next
            f(0) = "PTT" : f(1) = "34.50" : f(2) = "3810" : f(5) = "10" : f(6) = "10:30:00"
            control.DataIn("LE," & String.Join(";", f))
            Assert.Equal(count, control.AxStockChart.RecordCount)
            Assert.Equal(count, CInt(Bars(control).GetRecordCount))
            Assert.Equal(dblVolume + 10, CDbl(Bars(control).GetRecordSet.GetValue("Volume", count - 1)))
        End Using
    End Sub

End Class
