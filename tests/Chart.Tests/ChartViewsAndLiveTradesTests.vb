Imports TorneRel.Windows.Forms.StockChart
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit
Imports ChartModel = TorneRel.Windows.Forms.StockChart.Chart

''' <summary>The Graph window's Day after a minute view, the live bar's volume and trades after a symbol not found, the price styles and a closed chart's timer.</summary>
Partial Public Class Part056Tests

    ' A live LE line of PTT: price, the trade's volume in board lots and its time.
    Private Shared Function PttTrade(price As Double, volume As Integer, time As String) As String
        Dim f(44) As String
        For i As Integer = 0 To 44
            f(i) = "0"
        Next
        f(0) = "PTT" : f(1) = price.ToString("0.00") : f(5) = CStr(volume) : f(6) = time
        Return "LE," & String.Join(";", f)
    End Function

    <Fact>
    Public Sub DayAfterAMinuteViewLoadsTheSymbolsDays()
        Using control As StockChart = ServerControl()
            control.CommandString = ".D;SYS_DAY"
            Open(control, "PTT", Function() HasBars(control))
            Open(control, "5", Function() control.ActiveChart.PeriodType = ChartModel.Period.Minute AndAlso HasBars(control) AndAlso CStr(Bars(control).GetRecordSet.GetField("Date").Items(0)).Contains(":"))
            Open(control, ".D", Function() control.ActiveChart.PeriodType = ChartModel.Period.Day AndAlso HasBars(control) AndAlso Not CStr(Bars(control).GetRecordSet.GetField("Date").Items(0)).Contains(":"))
            Assert.False(bNotFound)
            Assert.Equal("PTT", control.ActiveChart.ActiveSymbol)
            ' Today's bar (trades.txt) ends the days.
            Assert.Equal(SmartWS.Quotes.SetDay()("PTT").Last, Closes(Bars(control)).Last(), 4)
        End Using
    End Sub

    <Fact>
    Public Sub LiveTradeInTheLastMinuteRaisesItsVolumeInTheVolumePane()
        Using control As StockChart = ServerControl()
            control.CommandString = ".VOL;IND_VOL"
            Open(control, "PTT", Function() HasBars(control))
            Open(control, "1", Function() control.ActiveChart.PeriodType = ChartModel.Period.Minute AndAlso HasBars(control) AndAlso CStr(Bars(control).GetRecordSet.GetField("Date").Items(0)).Contains(":"))
            control.EnterCommand(".VOL")
            Dim serie As String = control.ActiveChart.Indicators.Single().Series(0).Name
            Dim last As String() = PttTrades().Last()
            control.DataIn(PttTrade(CDbl(last(2)), 10, last(0)))
            ' The bar's volume is in board lots; the pane shows shares.
            Dim count As Integer = CInt(Bars(control).GetRecordCount)
            Dim volume As Double = CDbl(Bars(control).GetRecordSet.GetValue("Volume", count - 1)) * CDbl(control.ActiveChart.BoardLot)
            WaitFor(Function() Values(control, serie).Last() = volume)
            Assert.Equal(volume, Values(control, serie).Last())
        End Using
    End Sub

    <Fact>
    Public Sub LiveTradeAfterAnUnknownSymbolStillUpdatesTheMinuteChart()
        Using control As StockChart = ServerControl()
            Dim errors As New List(Of String)
            AddHandler control.SendErrorMsg, Sub(method, message) errors.Add(method & " : " & message)
            Open(control, "PTT", Function() HasBars(control))
            Open(control, "1", Function() control.ActiveChart.PeriodType = ChartModel.Period.Minute AndAlso HasBars(control) AndAlso CStr(Bars(control).GetRecordSet.GetField("Date").Items(0)).Contains(":"))
            ' A mistyped symbol: PTT is put back and its trades go on.
            Open(control, "NOSUCH", Function() False)
            Dim last As String() = PttTrades().Last()
            Dim price As Double = CDbl(last(2)) + 1
            control.DataIn(PttTrade(price, 10, last(0)))
            Assert.Empty(errors)
            Assert.Equal(price, Closes(Bars(control)).Last(), 4)
        End Using
    End Sub

    <Fact>
    Public Sub LineStyleDrawsTheCloseInTheForeColourAndTheNextStyleIsTaken()
        Using control As StockChart = LoadedControl()
            control.CommandString = ".LINE;SYS_LINE|.CANDLE;SYS_CANDLE"
            ' The Graph window's look: a black background.
            control.ChartBgColor = Color.Black
            control.ChartForeColor = Color.Yellow
            control.EnterCommand(".LINE")
            Assert.Equal(ColorTranslator.ToOle(Color.Yellow), CInt(control.ActiveChart.OleLineColorClose(0)))
            control.EnterCommand(".CANDLE")
            Assert.Equal(ChartModel.ChartViewStyleType.Candle, control.ActiveChart.ChartType)
        End Using
    End Sub

    <Fact>
    Public Sub ClosedChartRepaintsNothingAfterALiveTrade()
        Dim errors As New List(Of String)
        Dim control As StockChart = ServerControl()
        AddHandler control.SendErrorMsg, Sub(method, message) errors.Add(method & " : " & message)
        Open(control, "PTT", Function() HasBars(control))
        ' A live trade starts the repaint timer (one second); the window is closed before it ticks.
        control.DataIn(PttTrade(34.5, 10, "10:00:00"))
        control.Dispose()
        Dim dtmUntil As Date = Now.AddSeconds(2)
        While Now < dtmUntil
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.Empty(errors)
    End Sub

End Class
