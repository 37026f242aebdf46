' Tests of wcVolumeAtPrice, which lists traded volume per price with its share of the total and
' its buy/sell split. NewControl hosts a control on PTT with a type mode and a date range. Mode
' "0" shows today's trades and adds live ones from DataIn, while mode "1" shows history between
' the two dates. Rows flattens the grid into one space-joined string per row. The tests compare
' those strings with text built from the test server's data files.
Imports System.Globalization
Imports prjVolumeAtPrice
Imports Xunit

<Collection("SmartWS")>
Public Class Part076Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' Dates go to the control as yyyy/MM/dd in the invariant culture, so the text does not depend
    ''' on the machine's culture settings.
    ''' </summary>
    Private Shared Function Day(ByVal dtm As Date) As String
        Return dtm.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The control set up as 069 VolumeAtPrice does (NewControl, LoadTemplate) on PTT.</summary>
    Private Function NewControl(ByVal strTypeMode As String, ByVal strStart As String, ByVal strEnd As String) As wcVolumeAtPrice
        Dim oControl As New wcVolumeAtPrice With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .CurDate = Day(Date.Today)}
        oControl.SymbolListSet = New List(Of String) From {"PTT", "KBANK"}
        oControl.SymbolListTfex = New List(Of String) From {"S50Z26"}
        Host(oControl)
        oControl.SymbolList = "PTT"
        oControl.Interval = 0
        oControl.TypeMode = strTypeMode
        oControl.StartDate = strStart
        oControl.EndDate = strEnd
        oControl.LoadControl()
        Return oControl
    End Function

    ''' <summary>
    ''' Each row becomes its cell values joined with spaces, for example "34.75 200,000 52.63
    ''' 200,000 0" for price, volume, percent, buy and sell.
    ''' </summary>
    Private Shared Function Rows(ByVal oControl As wcVolumeAtPrice) As List(Of String)
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridVolume"), DataGridView)
        Return oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))).ToList()
    End Function

    <Fact>
    Public Sub TodayShowsTheVolumeOfEachPriceWithItsBuySellSplitAndLiveTradesAddToIt()
        Dim oControl As wcVolumeAtPrice = NewControl("0", Day(Date.Today), Day(Date.Today))
        ' Percent is volume over the day's total of 380,000: 200,000 gives 52.63, 120,000 gives
        ' 31.58 and 60,000 gives 15.79.
        Assert.True(PumpUntil(Function() Rows(oControl).Count > 0))
        ' trades.txt: PTT 34.75 x 200,000 B; 34.50 x 120,000 B; 34.25 x 60,000 S
        Assert.Equal({"34.75 200,000 52.63 200,000 0", "34.50 120,000 31.58 120,000 0", "34.25 60,000 15.79 0 60,000"}, Rows(oControl))
        oControl.DataIn(LeLines.LeLine("KBANK", 150, 10, 148))
        oControl.DataIn(LeLines.LeLine("PTT", 34.5, 10, 34.25))
        ' The PTT trade of 10 at 34.50 takes that price to 121,000, which is 31.76% of 381,000,
        ' while the buy and sell columns keep 120,000 and 0. The KBANK line before it changes
        ' nothing.
        Assert.Equal("34.50 121,000 31.76 120,000 0", Rows(oControl)(1))
        ' Bands of 0.50 baht
        oControl.tsTextBoxPeriod.Text = "0.5"
        ' Selecting index 1 applies the band typed above. Prices 34.75 and 34.50 fall into the
        ' 34.50 band: 321,000, or 84.25% of 381,000. Price 34.25 falls into the 34.00 band:
        ' 60,000, or 15.75%.
        oControl.tsComboxGroupPrice.SelectedIndex = 1
        Assert.Equal({"34.50 321,000 84.25 320,000 0", "34.00 60,000 15.75 0 60,000"}, Rows(oControl))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub PastDaysBetweenTwoDatesCountEachDaysVolumeAndTakeNoLiveTrades()
        ' The three latest PTT rows of history.txt set the date range. As the expected rows use
        ' them, column 0 is the yyyy-MM-dd date, 2 the open, 5 the close and 6 the volume.
        Dim lstDays As List(Of String()) = SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT").
            OrderByDescending(Function(r) r(0)).Take(3).ToList()
        Dim dtmFrom As Date = Date.ParseExact(lstDays.Last()(0), "yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim dtmTo As Date = Date.ParseExact(lstDays.First()(0), "yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim oControl As wcVolumeAtPrice = NewControl("1", Day(dtmFrom), Day(dtmTo))
        Assert.True(PumpUntil(Function() Rows(oControl).Count > 0))
        ' Each day's volume at its close on the 0.25 ticks, bought when it closed at or above its open.
        Dim dblTotal As Double = lstDays.Sum(Function(r) CDbl(r(6)))
        ' Each close is floored to a 0.25 tick, for example 34.60 → Floor(138.4) × 0.25 = 34.50.
        ' Days that land on one tick add their volumes together, and a day counts as bought when
        ' close ≥ open, otherwise as sold.
        Dim lstExpected As List(Of String) = lstDays.GroupBy(Function(r) Math.Floor(CDbl(r(5)) / 0.25) * 0.25).OrderByDescending(Function(g) g.Key).
            Select(Function(g) String.Join(" ", g.Key.ToString("0.00"), g.Sum(Function(r) CDbl(r(6))).ToString("#,##0"),
                                           (g.Sum(Function(r) CDbl(r(6))) * 100 / dblTotal).ToString("0.00"),
                                           g.Where(Function(r) CDbl(r(5)) >= CDbl(r(2))).Sum(Function(r) CDbl(r(6))).ToString("#,##0"),
                                           g.Where(Function(r) CDbl(r(5)) < CDbl(r(2))).Sum(Function(r) CDbl(r(6))).ToString("#,##0"))).ToList()
        Assert.Equal(lstExpected, Rows(oControl))
        ' A live trade while a history range is shown must leave the rows unchanged.
        oControl.DataIn(LeLines.LeLine("PTT", 34.5, 10, 34.25))
        Assert.Equal(lstExpected, Rows(oControl))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub TheMarketsPermissionsLimitTheDaysBackAndTheGroupingOfPrices()
        Dim oControl As New wcVolumeAtPrice With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .CurDate = Day(Date.Today)}
        oControl.SymbolListSet = New List(Of String) From {"PTT"}
        ' Both permissions are set before hosting. HistoricalDay 2 limits how far back today's
        ' view reaches, and eHide takes away price grouping, as the checks below show.
        oControl.ActiveSET.HistoricalDay = 2
        oControl.ActiveSET.GroupPricePermission = enumPermission.eHide
        Host(oControl)
        oControl.SymbolList = "PTT"
        oControl.Interval = 5
        oControl.TypeMode = "0"
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() Rows(oControl).Count > 0))
        ' Today's trades and the days of history.txt from two weekdays back.
        Dim dtmOldest As Date = Date.Today
        Dim intDays As Integer = 2
        ' Steps back two weekdays, skipping Saturdays and Sundays; from a Monday this ends on the
        ' previous Thursday.
        While intDays > 0
            dtmOldest = dtmOldest.AddDays(-1)
            If dtmOldest.DayOfWeek <> DayOfWeek.Saturday AndAlso dtmOldest.DayOfWeek <> DayOfWeek.Sunday Then intDays -= 1
        End While
        ' The expected total is today's PTT trade volume (column 3 of trades.txt) plus the history
        ' volume from dtmOldest up to yesterday. The grid's volume column must add up to it.
        Dim dblExpected As Double = SmartWS.DataStore.Rows("trades.txt").Where(Function(r) r(1) = "PTT").Sum(Function(r) CDbl(r(3))) +
            SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "PTT" AndAlso Date.ParseExact(r(0), "yyyy-MM-dd", CultureInfo.InvariantCulture) >= dtmOldest AndAlso
                                                            Date.ParseExact(r(0), "yyyy-MM-dd", CultureInfo.InvariantCulture) < Date.Today).Sum(Function(r) CDbl(r(6)))
        Assert.Equal(dblExpected, Rows(oControl).Sum(Function(s) CDbl(s.Split(" "c)(1))))
        Dim lstShown As List(Of String) = Rows(oControl)
        oControl.PanelToolbar.Visible = True
        ' Even with the toolbar shown, the grouping combo is not available, and typing a band and
        ' selecting grouping leaves the rows as they were.
        Assert.False(oControl.tsComboxGroupPrice.Available)
        oControl.tsTextBoxPeriod.Text = "5"
        oControl.tsComboxGroupPrice.SelectedIndex = 1
        Assert.Equal(lstShown, Rows(oControl))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AStartDateAfterTheEndDateAsksNothingAndKeepsTheView()
        Dim oControl As wcVolumeAtPrice = NewControl("0", Day(Date.Today), Day(Date.Today))
        Assert.True(PumpUntil(Function() Rows(oControl).Count > 0))
        Dim lstShown As List(Of String) = Rows(oControl)
        Dim bAsked As Boolean = False
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        ' With the end date a week before the start date, changing the mode must raise no
        ' StartGetWs and keep the earlier rows.
        oControl.StartDate = Day(Date.Today)
        oControl.EndDate = Day(Date.Today.AddDays(-7))
        ' tsComboMode is private, so FieldOf reaches it.
        CType(FieldOf(oControl, "tsComboMode"), ToolStripComboBox).SelectedIndex = 1
        Assert.False(bAsked)
        Assert.Equal(lstShown, Rows(oControl))
        oControl.FindForm().Close()
    End Sub

End Class
