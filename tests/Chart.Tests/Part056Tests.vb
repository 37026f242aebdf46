' Covers the chart control and its chart model in two ways: small daily record sets built by
' Records go straight into price-style, percent-change and simulation code, and hosted controls
' built by ServerControl are pointed at the shared server fixture, given commands, and have their
' message loop pumped until bars arrive. ServerControl's event handlers, Open and WaitFor all
' share the bNotFound and bLoaded flags, so Open clears them before each command. Tests that push
' live trades through DataIn must open a symbol first, because the trade is merged into bars that
' are already loaded. Bars, HasBars and Closes read the first loaded database, and the volume and
' continuous-contract tests of this partial class reuse them.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Windows.Forms.StockChart
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports Xunit
Imports ChartModel = TorneRel.Windows.Forms.StockChart.Chart

''' <summary>
''' xUnit runs the tests of one collection one after another and gives them a single shared fixture
''' instance, so the server tests do not overlap.
''' </summary>
<Collection("SmartWS")>
Public Class Part056Tests

    Private ReadOnly oServer As ServerFixture

    ''' <summary>
    ''' xUnit builds a new instance for every test and injects the collection's fixture, so the
    ''' flags below start fresh for each test while the server is shared.
    ''' </summary>
    Public Sub New(server As ServerFixture)
        oServer = server
    End Sub

    ' Daily records "open,high,low,close" from 2024-01-01, volume 100.
    Private Shared Function Records(ParamArray bars() As String) As Database
        ' Each argument is one "open,high,low,close" text, and its index sets the day offset. For
        ' example, Records("10,14,8,12","12,16,11,15") gives two consecutive days with those
        ' prices, each followed by the two fixed trailing fields.
        Dim lines As New List(Of String)
        For i As Integer = 0 To bars.Length - 1
            lines.Add(New Date(2024, 1, 1).AddDays(i).ToString("yyyy-MM-dd") & "," & bars(i) & ",100,1000")
        Next
        Dim db As New Database
        ' The rows are joined with "|", and "," is passed as the field separator the database
        ' splits on.
        db.OpenDatabase(String.Join("|", lines), ",")
        Return db
    End Function

    Private Shared Function Closes(db As Database) As Double()
        Dim rs As Recordset = db.GetRecordSet
        ' Reads Close by zero-based record index. An empty database gives an empty array.
        Return Enumerable.Range(0, CInt(db.GetRecordCount)).Select(Function(i) CDbl(rs.GetValue("Close", i))).ToArray()
    End Function

    <Fact>
    Public Sub PeriodChangeTakesThePriceStyleThePeriodIsSetUpWith()
        Using control As New StockChart
            ' The control is created and initialised without a host form, which is enough for the
            ' chart model's period and style switching.
            control.CreateControl()
            control.Initial()
            Dim chart As ChartModel = control.ActiveChart
            chart.PeriodType = ChartModel.Period.Intraday
            chart.ChangePriceStyleByPeriod()
            Assert.Equal(PriceStyle.PriceStyles.Line, chart.CurrentPriceStyle.Style)
            Assert.Equal(ChartModel.ChartViewStyleType.Line, chart.ChartType)
            chart.PeriodType = ChartModel.Period.Week
            chart.ChangePriceStyleByPeriod()
            Assert.Equal(PriceStyle.PriceStyles.Candle, chart.CurrentPriceStyle.Style)
            Assert.Equal(ChartModel.ChartViewStyleType.Candle, chart.ChartType)
        End Using
    End Sub

    <Fact>
    Public Sub HeikinAshiBarsAverageEachRecordWithThePreviousBar()
        Dim chart As New ChartModel
        chart.SelectPriceStyle(PriceStyle.PriceStyles.HEIKINASHI)
        Dim bars As Database = chart.GetPriceStyleData(Records("10,14,8,12", "12,16,11,15"))
        Dim rs As Recordset = bars.GetRecordSet
        ' First bar: open (10 + 12) / 2, close (10 + 14 + 8 + 12) / 4.
        Assert.Equal(11.0, CDbl(rs.GetValue("Open", 0)), 4)
        Assert.Equal(11.0, CDbl(rs.GetValue("Close", 0)), 4)
        ' Second bar opens at the middle of the first bar and closes at its own average.
        Assert.Equal(11.0, CDbl(rs.GetValue("Open", 1)), 4)
        ' (12 + 16 + 11 + 15) / 4 = 54 / 4 = 13.5.
        Assert.Equal(13.5, CDbl(rs.GetValue("Close", 1)), 4)
        ' 16 is the raw high, which stays above the averaged open 11 and close 13.5.
        Assert.Equal(16.0, CDbl(rs.GetValue("High", 1)), 4)
    End Sub

    <Fact>
    Public Sub RenkoDrawsABoxForEachBoxSizeMoveAndReversesAfterTwoBoxes()
        Dim chart As New ChartModel
        chart.SelectPriceStyle(PriceStyle.PriceStyles.Renko)
        Assert.Equal(ChartModel.ChartPriceStyleType.Renko, chart.ChartPriceStyle)
        ' Params(0) is set after SelectPriceStyle, which makes each box one unit. The 12.5 close
        ' therefore adds only the box to 12, since 13 is never reached.
        chart.CurrentPriceStyle.Params(0) = 1
        Dim bars As Database = chart.GetPriceStyleData(Records("10,10,10,10", "11,11,11,11", "12.5,12.5,12.5,12.5", "11.5,11.5,11.5,11.5", "9,9,9,9"))
        ' Up to 11 and 12; 11.5 is no reversal; 9 brings two down boxes, to 10 and 9.
        Assert.Equal(New Double() {11, 12, 10, 9}, Closes(bars))
    End Sub

    <Fact>
    Public Sub ThreeLineBreakAddsALineOnlyWhenTheCloseBreaksOut()
        Dim chart As New ChartModel
        chart.SelectPriceStyle(PriceStyle.PriceStyles.ThreeLineBreak)
        ' The closes are 11, 12, 11.5, 13 and 9.5, and the first close opens the first line.
        Dim bars As Database = chart.GetPriceStyleData(Records("10,11,9,11", "11,12,10,12", "12,12,11,11.5", "11,13,11,13", "13,13,9,9.5"))
        ' 11.5 stays inside the last line; 9.5 is below the lowest of the last three lines.
        Assert.Equal(New Double() {11, 12, 13, 9.5}, Closes(bars))
    End Sub

    <Fact>
    Public Sub ComparedSymbolIsScaledAsPercentChange()
        Dim chart As New ChartModel
        chart.Symbols.AddRange({"AAA", "BBB"})
        ' Data(0) for AAA must exist so that index 1 in CalculateScalePChg refers to BBB's
        ' records.
        chart.Data.Add(Records("100,100,100,100", "110,110,110,110"))
        chart.Data.Add(Records("20,20,20,20", "21,22,19,21", "18.9,18.9,18.9,18.9"))
        ' Each close is measured against BBB's first close 20: 21 gives +5 and 18.9 gives -5.5.
        ' The second record's high of 22 gives +10.
        chart.CalculateScalePChg(1, True, False)
        Assert.Equal(New Double() {0, 5, -5.5}, Closes(chart.DataPChg(1)))
        Assert.Equal(10.0, CDbl(chart.DataPChg(1).GetRecordSet.GetValue("High", 1)), 4)
        ' By tick each close is measured against the close before it.
        chart.CalculateScalePChg(1, False, True)
        ' 18.9 against the previous close 21 is -10. The first record has nothing before it and
        ' stays 0.
        Assert.Equal(New Double() {0, 5, -10}, Closes(chart.DataPChgTic(1)))
    End Sub
    ' A control with the command list the server sends and one symbol's records loaded.
    Private Shared Function LoadedControl() As StockChart
        Dim host As New Form
        Dim control As New StockChart
        host.Controls.Add(control)
        ' The host form goes with the control, so no window is left for Mono's shutdown.
        AddHandler control.Disposed, Sub(sender, e) host.Dispose()
        host.Show()
        ' Entries are separated by "|", and each maps a typed command to an indicator or system id
        ' with ";".
        control.CommandString = ".SMA;IND_SMAV|.W;SYS_WEEK|.CANDLE;SYS_CANDLE"
        control.Initial()
        control.AddSymbol("AAA")
        ' The records are added after AddSymbol, so Data(0) holds AAA's five bars without any
        ' server.
        control.ActiveChart.Data.Add(Records("10,11,9,10", "11,12,10,11", "12,13,11,12", "13,14,12,13", "14,15,13,14"))
        Return control
    End Function

    <Fact>
    Public Sub CommandLineEntryAddsAnIndicatorAndRemovingTakesItOff()
        Using control As StockChart = LoadedControl()
            ' ".SMA" is looked up in CommandString, resolves to IND_SMAV and adds exactly one
            ' indicator. That indicator's first series gets a panel.
            control.EnterCommand(".SMA")
            Assert.Equal(1, control.ActiveChart.Indicators.Count)
            Dim serie As String = control.ActiveChart.Indicators(0).Series(0).Name
            Assert.True(control.AxStockChart.GetPanelBySeriesName(serie) >= 0)
            control.RemoveLastIndicator()
            Assert.Empty(control.ActiveChart.Indicators)
            ' Once the indicator is removed, its series name is no longer found and the lookup
            ' returns -1.
            Assert.Equal(-1, control.AxStockChart.GetPanelBySeriesName(serie))
        End Using
    End Sub

    <Fact>
    Public Sub UnknownCommandAddsNothing()
        Using control As StockChart = LoadedControl()
            ' An entry missing from CommandString adds nothing to either the indicator list or the
            ' waiting list.
            control.EnterCommand(".NOSUCH")
            Assert.Empty(control.ActiveChart.Indicators)
            Assert.Empty(control.ActiveChart.TechnicalWaiting)
        End Using
    End Sub
    <Fact>
    Public Sub PeriodCommandChangesThePeriodAndItsPriceStyle()
        Using control As StockChart = LoadedControl()
            ' The test starts from intraday, where the style is Line, so the Candle assertion
            ' shows that ".W" really changed the style.
            control.ActiveChart.PeriodType = ChartModel.Period.Intraday
            control.ActiveChart.ChangePriceStyleByPeriod()
            control.EnterCommand(".W")
            Assert.Equal(ChartModel.Period.Week, control.ActiveChart.PeriodType)
            Assert.Equal(PriceStyle.PriceStyles.Candle, control.ActiveChart.CurrentPriceStyle.Style)
        End Using
    End Sub

    <Fact>
    Public Sub DrawingToolIsKeptOnItsPanelUntilRemoved()
        Using control As StockChart = LoadedControl()
            ' EndValue is later read back as 14, the fourth coordinate passed here.
            control.CreateLineStudy(0, "Trend1", TorneRel.Windows.Forms.StockChart.LineStudy.TrendLine, 1, 10, 5, 14, Color.Blue, 0, 1, 0, False, False, 0, "", False, Nothing, False)
            Dim tool As Tool = control.ActiveChart.Panels(0).Tools.Single()
            Assert.Equal(14.0, tool.EndValue)
            ' RemoveTool acts on the active tool, so the tool is made active first. After removal,
            ' the active tool is cleared too.
            control.ActiveChart.ActiveTool = tool
            control.RemoveTool()
            Assert.Empty(control.ActiveChart.Panels(0).Tools)
            Assert.Null(control.ActiveChart.ActiveTool)
        End Using
    End Sub

    <Fact>
    Public Sub OrderPriceSnapsToItsTickAndStepsDownFromTwo()
        Using control As StockChart = LoadedControl()
            Dim price As Func(Of Form, String) = Function(f) f.Controls.Find("TextBoxPrice", True).Single().Text
            ' 3.99 is on no 0.02 tick and 7.97 on no 0.05 tick: both go up to the next whole baht.
            For Each pair As String() In {New String() {"3.99", "4.00"}, New String() {"7.97", "8.00"}}
                ' The price is passed both as text and as a number, and the shown text is checked
                ' only after Show.
                Using f As New FormOredrList("ACC1", pair(0), control, "0", CDbl(pair(0)), "B")
                    f.Show()
                    Assert.Equal(pair(1), price(f))
                End Using
            Next
            ' From 2.00 the down button takes the 0.01 tick of the band below.
            Using f As New FormOredrList("ACC1", "2.00", control, "0", 2, "B")
                f.Show()
                ' Clicking the down button steps from 2.00 with the finer tick of the band below.
                CType(f.Controls.Find("btnDownPrice", True).Single(), Button).PerformClick()
                Assert.Equal("1.99", price(f))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BestCaseReturnIsLoweredByTheLosses()
        Dim prices() As Integer = {10, 11, 12, 11, 10, 9, 10, 12, 13, 12, 10, 9, 8, 9, 11, 12, 11, 9, 8, 7, 8, 10, 11, 10, 9, 8, 9, 10, 12, 11}
        ' Thirty flat bars (open = high = low = close) give the simulation up-and-down swings to
        ' trade on, with periods up to 6.
        Dim simulate As New BestCaseSimulate With {.db = Records(prices.Select(Function(p) String.Join(",", p, p, p, p)).ToArray()), .MaxPeriods = 6, .IndSymbol = "SIM_SMAV"}
        simulate.SimulateBest()
        ' Results with only wins or only losses are left out, because the formula is only tested
        ' where both terms count.
        Dim mixed = simulate.SimulateResults.Where(Function(r) r.NumWin > 0 AndAlso r.NumLoss > 0).ToList()
        Assert.NotEmpty(mixed)
        ' Win rate times the average win plus loss rate times the (negative) average loss.
        For Each r As SimulateAnalysisItem In mixed
            Dim n As Double = r.NumWin + r.NumLoss
            ' For example, 3 wins averaging 2 and 1 loss averaging -4 give 75 × 2 + 25 × (-4) =
            ' 50.
            Assert.Equal(r.NumWin * 100 / n * r.AvgProfit + r.NumLoss * 100 / n * r.AvgLoss, r.PReturn, 4)
        Next
    End Sub

    <Fact>
    Public Sub ExpertSimulationShowsEveryResultAndTradeOnItsOwnRow()
        Using control As StockChart = LoadedControl()
            ' A heading line and a line that is no trade come before the rows the grids show.
            Dim expert As New TechnicalEC With {
                .strBackTest = String.Join(vbCrLf, "Back test", "Summary", "Net Profit: 120", "Trades: 2"),
                .strTradeLog = String.Join(vbCrLf, "Trade log", "2024-01-02,LONG,10", "2024-01-04,SHORT,12")}
            control.ActiveChart.Indicators.Add(New Indicator With {.ObjProperty = expert})
            Using f As New frmSimulatePanel With {.MainChart = control}
                f.Show()
                ' The grids are non-public properties, so they are read by reflection. TextMatrix
                ' is then read late-bound through CallByName.
                Dim grid As Func(Of String, Object) = Function(name) GetType(frmSimulatePanel).GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                Dim cell As Func(Of String, Integer, Integer, String) = Function(name, row, col) CStr(CallByName(grid(name), "TextMatrix", CallType.Get, row, col)).Trim
                ' The indicator list box is filled from the chart's indicators. Waiting for it
                ' lets the form finish loading before the grids are read.
                WaitFor(Function() CType(f.Controls.Find("lsbIndicators", True).Single(), ListBox).Items.Count > 0)
                ' Both "Back test" and "Summary" are skipped, and each "name: value" line is split
                ' into a label column and a value column.
                Assert.Equal({"Net Profit", "120", "Trades", "2"}, {cell("StockGridList", 1, 1), cell("StockGridList", 1, 2), cell("StockGridList", 2, 1), cell("StockGridList", 2, 2)})
                ' LONG is shown as BUY and SHORT as SELL, with the price in the next column.
                Assert.Equal({"BUY", "10", "SELL", "12"}, {cell("StockGridListTradeLog", 1, 2), cell("StockGridListTradeLog", 1, 3), cell("StockGridListTradeLog", 2, 2), cell("StockGridListTradeLog", 2, 3)})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ScaleMaximumStepsUpWhenTheMajorTickBoxHoldsNoNumber()
        Using control As StockChart = LoadedControl()
            Using f As New frmAdjustScale2 With {.MainChart = control}
                f.Show()
                ' The panel list is refreshed after Show and before any box is edited, so the
                ' scale form has panel 0 to act on.
                f.RefreshPanelList()
                Dim box As Func(Of String, Control) = Function(name) f.Controls.Find(name, True).Single()
                box("txtMax").Text = "200"
                box("txtIncMajor").Text = "x"
                ' The step is then 5% of the maximum.
                CType(box("btnIncMax"), Button).PerformClick()
                ' 5% of 200 is 10, so 200 + 10 = 210.
                Assert.Equal("210", box("txtMax").Text)
                ' The unreadable step box is rewritten with panel 0's major tick.
                Assert.Equal(control.GetChartPanelMajorTick(0), CDbl(box("txtIncMajor").Text))
            End Using
        End Using
    End Sub

    ' The control as the chart window sets it up (KeyAuth, Url at the stand-in, a cache folder),
    ' hosted on a shown form; Open enters a command and pumps events until the load ends.
    Private Function ServerControl() As StockChart
        Dim host As New Form
        Dim control As New StockChart
        host.Controls.Add(control)
        ' The host form goes with the control, so no window is left for Mono's shutdown.
        AddHandler control.Disposed, Sub(sender, e) host.Dispose()
        host.Show()
        control.KeyAuth = "USER"
        control.Url = oServer.ServiceUrl
        control.FundUrl = "http://127.0.0.1:" & oServer.Port & "/FundAPI"
        ' KFSDIV is listed as a fund, so opening it goes to the fund API at FundUrl instead of the
        ' service URL.
        control.ListOfSymbolFund.Add("KFSDIV")
        control.CommandString = ".W;SYS_WEEK"
        ' Each control gets its own cache folder, so cached records from other tests cannot leak
        ' in. The folder is created before Initial.
        control.CachePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cache", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(control.CachePath)
        control.Initial()
        AddHandler control.SymbolNotFound, Sub() bNotFound = True
        AddHandler control.LoadSymbolCompleted, Sub() bLoaded = True
        Return control
    End Function

    ''' <summary>
    ''' The event handlers set these flags and WaitFor reads them. bNotFound ends any wait early.
    ''' </summary>
    Private bNotFound, bLoaded As Boolean

    ''' <summary>
    ''' The flags are cleared before the command, so events from an earlier load cannot satisfy this
    ''' wait.
    ''' </summary>
    Private Sub Open(control As StockChart, command As String, ready As Func(Of Boolean))
        bNotFound = False
        bLoaded = False
        control.EnterCommand(command)
        WaitFor(ready)
    End Sub

    ''' <summary>
    ''' Polls for up to 20 seconds and pumps the message loop with DoEvents so the control's events
    ''' can run. On timeout it returns without failing, and the caller's assertions then report the
    ''' problem.
    ''' </summary>
    Private Sub WaitFor(ready As Func(Of Boolean))
        Dim dtmUntil As Date = Now.AddSeconds(20)
        While Not (bNotFound OrElse ready()) AndAlso Now < dtmUntil
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Shared Function Bars(control As StockChart) As Database
        ' Returns Nothing while no data has been loaded yet. HasBars also requires at least one
        ' record.
        Return If(control.ActiveChart.Data.Count > 0, control.ActiveChart.Data(0), Nothing)
    End Function

    Private Shared Function HasBars(control As StockChart) As Boolean
        Return Bars(control) IsNot Nothing AndAlso Bars(control).GetRecordCount > 0
    End Function

    <Fact>
    Public Sub OpeningASymbolLoadsItsDailyBarsFromTheServer()
        Using control As StockChart = ServerControl()
            Open(control, "PTT", Function() HasBars(control))
            ' history.txt's days, then today's bar from the day's trades.
            Dim rows = SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT").ToList()
            ' The extra record is today's bar built from the day's trades.
            Assert.Equal(rows.Count + 1, CInt(Bars(control).GetRecordCount))
            Assert.Equal(SmartWS.Quotes.SetDay()("PTT").Last, Closes(Bars(control)).Last(), 4)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownSymbolRaisesSymbolNotFound()
        Using control As StockChart = ServerControl()
            ' The ready check never becomes true for an unknown symbol. The wait ends through the
            ' SymbolNotFound flag instead.
            Open(control, "NOSUCH", Function() HasBars(control))
            Assert.True(bNotFound)
        End Using
    End Sub

    ' PTT's trades of the day in data/trades.txt (Time;Symbol;Price;Volume;Side).
    Private Shared Function PttTrades() As List(Of String())
        ' Column 1 holds the symbol.
        Return SmartWS.DataStore.Rows("trades.txt").Where(Function(r) r(1) = "PTT").ToList()
    End Function

    ' PTT opened, then switched to 1-minute bars.
    Private Function MinuteControl() As StockChart
        Dim control As StockChart = ServerControl()
        Open(control, "PTT", Function() HasBars(control))
        ' Besides the minute period and some bars, the first Date must contain ":", so the wait
        ' only ends once the daily bars have been replaced by minute bars.
        Open(control, "1", Function() control.ActiveChart.PeriodType = ChartModel.Period.Minute AndAlso HasBars(control) AndAlso CStr(Bars(control).GetRecordSet.GetField("Date").Items(0)).Contains(":"))
        Return control
    End Function

    <Fact>
    Public Sub MinutePeriodBuildsBarsFromTheDaysTrades()
        Using control As StockChart = MinuteControl()
            ' The first five characters of each time ("hh:mm") name its minute, and each distinct
            ' minute should give exactly one bar.
            Dim minutes = PttTrades().Select(Function(r) r(0).Substring(0, 5)).Distinct().Count()
            Assert.Equal(minutes, CInt(Bars(control).GetRecordCount))
            Assert.Equal(CDbl(PttTrades().Last()(2)), Closes(Bars(control)).Last(), 4)
        End Using
    End Sub

    <Fact>
    Public Sub LiveTradeInTheLastMinuteUpdatesTheLastBar()
        Using control As StockChart = MinuteControl()
            Dim count As Integer = CInt(Bars(control).GetRecordCount)
            Dim last As String() = PttTrades().Last()
            Dim price As Double = CDbl(last(2)) + 1
            Dim f(44) As String
            For i As Integer = 0 To 44
                f(i) = "0"
            Next
            ' f(0) is the symbol, f(1) the price, f(5) the volume and f(6) the time. The trade is
            ' stamped with the last trade's time so that it lands in the last minute.
            f(0) = "PTT" : f(1) = price.ToString("0.00") : f(5) = "10" : f(6) = last(0)
            control.DataIn("LE," & String.Join(";", f))
            Assert.Equal(count, CInt(Bars(control).GetRecordCount))
            ' The assertions expect the raised price to become both the close and the high of that
            ' bar without adding a record.
            Assert.Equal(price, Closes(Bars(control)).Last(), 4)
            Assert.Equal(price, CDbl(Bars(control).GetRecordSet.GetValue("High", count - 1)), 4)
        End Using
    End Sub

    <Fact>
    Public Sub NewMinuteBarRedrawsTheHighestHighLineOnEveryRecord()
        Using control As StockChart = MinuteControl()
            ' The command is appended at runtime, before it is entered, so ".HHP" can be resolved.
            control.CommandString &= "|.HHP;IND_HHP"
            control.EnterCommand(".HHP")
            Dim serie As String = control.ActiveChart.Indicators(0).Series(0).Name
            Dim last As String() = PttTrades().Last()
            Dim price As Double = CDbl(last(2)) + 5
            Dim f As String() = Enumerable.Repeat("0", 45).ToArray()
            ' One minute after the last trade opens a new minute bar. The "hh\:mm\:ss" format
            ' escapes the colons for TimeSpan.
            f(0) = "PTT" : f(1) = price.ToString("0.00") : f(5) = "10" : f(6) = TimeSpan.Parse(last(0)).Add(TimeSpan.FromMinutes(1)).ToString("hh\:mm\:ss")
            control.DataIn("LE," & String.Join(";", f))
            ' The new high lifts the line on every record, the new one included, and adds no other.
            Dim count As Integer = control.AxStockChart.RecordCount
            Assert.Equal(count, CInt(control.AxStockChart.GetObjectProp(9999, serie)))
            ' The chart's records are numbered from 1, unlike the zero-based record set.
            Assert.All(Enumerable.Range(1, count), Sub(r) Assert.Equal(price, control.AxStockChart.GetValue(serie, r), 4))
        End Using
    End Sub

    <Fact>
    Public Sub ReopeningASymbolMergesTheServersRecordsWithItsCache()
        Using control As StockChart = ServerControl()
            Open(control, "PTT", Function() HasBars(control))
            Dim count As Integer = CInt(Bars(control).GetRecordCount)
            Dim pttClose As Double = Closes(Bars(control)).Last()
            ' Waiting until the close differs from PTT's shows that AOT's bars have replaced
            ' PTT's.
            Open(control, "AOT", Function() HasBars(control) AndAlso Closes(Bars(control)).Last() <> pttClose)
            Open(control, "PTT", Function() HasBars(control) AndAlso Closes(Bars(control)).Last() = pttClose)
            Assert.Equal(pttClose, Closes(Bars(control)).Last())
            ' The cache file must exist once PTT has been loaded again.
            Assert.True(File.Exists(control.CacheFilename & "_EFIN"))
            ' An unchanged count shows that the server's records and the cached ones were merged
            ' without duplicating any day.
            Assert.Equal(count, CInt(Bars(control).GetRecordCount))
        End Using
    End Sub

    <Fact>
    Public Sub SymbolEnteredWhileTheLastLoadRunsIsLoaded()
        Using control As StockChart = ServerControl()
            Dim aotClose As Double = SmartWS.Quotes.SetDay()("AOT").Last
            ' PTT's load is still running (its worker's end not yet handled) when AOT is entered.
            control.EnterCommand("PTT")
            ' The thread sleeps without pumping messages, so PTT's completion is still unhandled
            ' when AOT is entered.
            Threading.Thread.Sleep(500)
            Open(control, "AOT", Function() HasBars(control) AndAlso Closes(Bars(control)).Last() = aotClose)
            ' The final bars must be AOT's, not those of the PTT load that finished later.
            Assert.Equal(aotClose, Closes(Bars(control)).Last(), 4)
        End Using
    End Sub

    <Fact>
    Public Sub OpeningAFundLoadsItsNavBarsFromTheFundApi()
        Using control As StockChart = ServerControl()
            Open(control, "KFSDIV", Function() HasBars(control))
            Dim navs = SmartWS.DataStore.Rows("fund_navs.txt").Where(Function(r) r(1) = "KFSDIV").ToList()
            ' Unlike a stock, a fund gets no extra bar for today: the count equals the NAV rows,
            ' and column 2 is the NAV.
            Assert.Equal(navs.Count, CInt(Bars(control).GetRecordCount))
            Assert.Equal(CDbl(navs.Last()(2)), Closes(Bars(control)).Last(), 4)
            Assert.Equal(ChartModel.SymbolTypes.SymbolFund, control.ActiveChart.ActiveSymbolType)
        End Using
    End Sub

    <Fact>
    Public Sub WeekPeriodGroupsTheDailyBarsByWeek()
        Using control As StockChart = ServerControl()
            Open(control, "PTT", Function() HasBars(control))
            ' Fewer records than there are daily history rows tells the weekly bars apart from
            ' daily bars that still carry the Week period.
            Open(control, ".W", Function() control.ActiveChart.PeriodType = ChartModel.Period.Week AndAlso HasBars(control) AndAlso
                                           CInt(Bars(control).GetRecordCount) < SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT").Count())
            ' history.txt: Date;Symbol;Open;High;Low;Close, and today's bar (trades.txt); weeks from Sunday.
            Dim oToday As SmartWS.DayQuote = SmartWS.Quotes.SetDay()("PTT")
            Dim arrToday As String() = {Date.Today.ToString("yyyy-MM-dd"), "PTT", CStr(oToday.Open), CStr(oToday.High), CStr(oToday.Low), CStr(oToday.Last)}
            Dim weeks = SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT").Concat({arrToday}).OrderBy(Function(r) r(0)).
                GroupBy(Function(r) Date.Parse(r(0)).AddDays(-CInt(Date.Parse(r(0)).DayOfWeek))).ToList()
            Dim rs As Recordset = Bars(control).GetRecordSet
            Dim last = weeks.Last().ToList()
            Dim i As Integer = CInt(Bars(control).GetRecordCount) - 1
            Assert.Equal(weeks.Count, i + 1)
            Assert.Equal(CDbl(last.First()(2)), CDbl(rs.GetValue("Open", i)), 4)
            Assert.Equal(last.Max(Function(r) CDbl(r(3))), CDbl(rs.GetValue("High", i)), 4)
            Assert.Equal(last.Min(Function(r) CDbl(r(4))), CDbl(rs.GetValue("Low", i)), 4)
            ' The week's open is its first day's open, the high and low are the extremes of its
            ' days, and the close is its last day's close.
            Assert.Equal(CDbl(last.Last()(5)), CDbl(rs.GetValue("Close", i)), 4)
        End Using
    End Sub

    <Fact>
    Public Sub OverlaidSymbolDrawsItsOwnBarsOverTheChart()
        Using control As StockChart = ServerControl()
            ' Only the load-completed event is awaited here, because the overlay needs the main
            ' symbol's load to have ended.
            Open(control, "PTT", Function() bLoaded)
            Dim aot = SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "AOT").ToList()
            Dim overlayClose As Func(Of Double) = Function()
                                                      Dim ind = control.ActiveChart.Indicators.FirstOrDefault(Function(i) CType(i.ObjProperty, Technical).Symbol = "SYMBOL")
                                                      Dim result As Recordset = If(ind Is Nothing, Nothing, CType(ind.ObjProperty, Technical).Result)
                                                      ' Returns 0 until the overlay's result has any
                                                      ' closes, so WaitFor keeps polling.
                                                      If result Is Nothing OrElse result.GetField("close").Items.Count = 0 Then Return 0
                                                      Return CDbl(result.GetField("close").Items.Last())
                                                  End Function
            ' The symbol is entered in lower case, yet the expected closes come from AOT's rows.
            control.AddSymbolOverlay("aot")
            WaitFor(Function() overlayClose() = CDbl(aot.Last()(5)))
            Assert.Equal(CDbl(aot.Last()(5)), overlayClose(), 4)
            Dim serie As String = control.ActiveChart.Indicators.Single(Function(i) CType(i.ObjProperty, Technical).Symbol = "SYMBOL").Series(0).Name
            ' The overlay's series is drawn on panel 0.
            Assert.Equal(0, control.AxStockChart.GetPanelBySeriesName(serie))
        End Using
    End Sub

    <Fact>
    Public Sub ArrowKeyMovesALinkedPointLineAndTellsTheLinkedCharts()
        Using control As StockChart = ServerControl()
            Open(control, "PTT", Function() bLoaded)
            Dim moved As New List(Of Byte)
            AddHandler control.MovingPointLine, Sub(direction) moved.Add(direction)
            control.PointLineLinked = True
            control.ActiveChart.PointlineRecord = 3
            ' With PointLineLinked set, moving the point line one record right also raises
            ' MovingPointLine once, with the byte 1.
            control.UserKeyDown(Keys.Right, 0, 1)
            Assert.Equal(4, control.ActiveChart.PointlineRecord)
            Assert.Equal(New Byte() {1}, moved.ToArray)
        End Using
    End Sub
End Class
