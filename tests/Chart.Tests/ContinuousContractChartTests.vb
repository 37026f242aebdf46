Imports TorneRel.Windows.Forms.StockChart
Imports Xunit

''' <summary>A continuous contract's Graph (TXI_CON) follows its series' live trades.</summary>
Partial Public Class Part056Tests

    <Fact>
    Public Sub ContinuousContractsTodaysCandleTakesItsSeriesTrade()
        Using control As StockChart = ServerControl()
            Open(control, "TXI_CON", Function() HasBars(control))
            ' TXI's nearest series S50Z26 (tfex_series.txt) trades at 865 (016 TFEX_3S: series, time, open, high, low, last, contracts ...).
            Dim count As Integer = CInt(Bars(control).GetRecordCount)
            Dim f(20) As String
            For i As Integer = 0 To 20
                f(i) = "0"
            Next
            f(0) = "S50Z26" : f(1) = "10:30:00" : f(5) = "865" : f(6) = "10"
            ' As the Graph window passes it on (069 StockChart.DataInText): accepted, then taken.
            Dim oMsg As New TorneRel.Libraries.BroadcastMsg.Message
            oMsg.DataInMsg("3S," & String.Join(";", f))
            Assert.True(control.ActiveChart.IsAcceptMessage(oMsg))
            control.DataIn("3S," & String.Join(";", f))
            Assert.Equal("TXI_CON", control.ActiveChart.ActiveSymbol)
            Assert.Equal(count, CInt(Bars(control).GetRecordCount))
            Assert.Equal(865.0, Closes(Bars(control)).Last(), 4)
        End Using
    End Sub

End Class
