' Runs technical indicators from GlobalTechnical by their code on small, hand-built price series
' and checks the values against worked numbers. Prices and Closes build a Database from ';' fields
' and '|' records. Run sets Db, assigns parameter values by position, calls Calculate and returns
' Result. The partial-run tests calculate once and may then swap in a Db with one more bar or a
' changed last bar. They set CalculateMode to PartialRecords, calculate again and expect earlier
' records to keep their values. NULL_VALUE marks records without a value.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports Xunit

Public Class Part035Tests

    ' Daily bars "open;high;low;close" from 2024-01-01, volume 0.
    Private Shared Function Prices(ParamArray bars() As String) As Database
        Dim lines As New List(Of String)
        For i As Integer = 0 To bars.Length - 1
            ' Each record is date;open;high;low;close followed by ";0;0", which are the volume and
            ' value fields, one day apart.
            lines.Add(New Date(2024, 1, 1).AddDays(i).ToString("yyyy-MM-dd") & ";" & bars(i) & ";0;0")
        Next
        Dim db As New Database
        ' Records are joined with '|' and fields split on ';'.
        db.OpenDatabase(String.Join("|", lines), ";")
        Return db
    End Function

    ' Closes only: open = high = low = close.
    Private Shared Function Closes(ParamArray values() As Double) As Database
        ' String.Join turns 12 into "12;12;12;12", a bar with all four prices equal.
        Return Prices(values.Select(Function(v) String.Join(";", v, v, v, v)).ToArray())
    End Function

    Private Shared Function Run(code As String, db As Database, ParamArray parameterValues() As Single) As Recordset
        ' GetTechnical returns Nothing for an unknown code, as the last test shows, so Run must
        ' only be given known codes.
        Dim technical As Technical = GlobalTechnical.GetTechnical(code)
        technical.Db = db
        For i As Integer = 0 To parameterValues.Length - 1
            technical.Parameters(i).Value = parameterValues(i)
        Next
        technical.Calculate()
        Return technical.Result
    End Function

    <Fact>
    Public Sub SimpleMovingAverageIsTheMeanOfTheLastPeriods()
        ' Period 3 with a second parameter of 0: record 1 has only two closes and stays null,
        ' record 2 averages 10, 12 and 14 to 12, and record 3 averages 12, 14 and 16 to 14.
        Dim field As Field = Run("SMAV", Closes(10, 12, 14, 16), 3, 0).Fields(0)
        Assert.Equal(Technical.NULL_VALUE, field.GetValue(1))
        Assert.Equal((10 + 12 + 14) / 3.0, field.GetValue(2), 6)
        Assert.Equal((12 + 14 + 16) / 3.0, field.GetValue(3), 6)
    End Sub

    <Fact>
    Public Sub RsiSmoothsGainsAndLossesTheWilderWay()
        ' Changes +2, -1 seed the averages: up 1, down 0.5, RSI = 100 - 100 / (1 + 2).
        ' Then +3: up (1 * 2 + 3) / 3, down (0.5 * 2 + 0) / 3, RS 5.
        Dim field As Field = Run("RSI", Closes(10, 12, 11, 14), 3).GetField("RSI")
        ' The first RSI is at record 2, because the two seeding changes need three closes.
        Assert.Equal(100 - 100 / 3.0, field.GetValue(2), 3)
        Assert.Equal(100 - 100 / 6.0, field.GetValue(3), 3)
    End Sub

    <Fact>
    Public Sub MacdIsShortEmaLessLongEmaWithAnEmaSignal()
        ' EMA seeded with the mean of its first period, then v * 2/(n+1) + previous * (1 - 2/(n+1)).
        Dim values() As Double = {10, 11, 13, 12, 15}
        ' The fast EMA has period 2 and is seeded at record 1; the slow one has period 3 and is
        ' seeded at record 2.
        Dim fast(4), slow(4) As Double
        fast(1) = (10 + 11) / 2
        slow(2) = (10 + 11 + 13) / 3
        ' 2 / (2 + 1) gives the fast weight 2/3; for the slow EMA, 2 / (3 + 1) gives 1/2.
        For i As Integer = 2 To 4 : fast(i) = values(i) * 2 / 3 + fast(i - 1) / 3 : Next
        For i As Integer = 3 To 4 : slow(i) = values(i) / 2 + slow(i - 1) / 2 : Next
        Dim macd = {fast(2) - slow(2), fast(3) - slow(3), fast(4) - slow(4)}
        ' The signal, with period 2, is seeded at record 3 as the mean of the first two MACD
        ' values, at records 2 and 3.
        Dim signal = (macd(0) + macd(1)) / 2
        ' The first parameter 3 is the slow period and the second, 2, the fast one, matching the
        ' arrays above; the third, 2, is the signal period.
        Dim result As Recordset = Run("MACD", Closes(values), 3, 2, 2)
        For i As Integer = 0 To 2
            Assert.Equal(macd(i), result.GetField("MACD").GetValue(i + 2), 6)
        Next
        Assert.Equal(signal, result.GetField("Signal").GetValue(3), 6)
        Assert.Equal(macd(2) * 2 / 3 + signal / 3, result.GetField("Signal").GetValue(4), 6)
    End Sub

    <Fact>
    Public Sub BollingerBandsLieTwoPopulationDeviationsAroundTheMean()
        ' Window 10, 12, 14: mean 12, deviation sqrt(8 / 3).
        Dim result As Recordset = Run("BB", Closes(10, 12, 14), 3, 2)
        ' The squared distances from the mean 12 are 4, 0 and 4; dividing by 3 rather than 2 makes
        ' this the population deviation.
        Dim deviation = Math.Sqrt(8 / 3.0)
        Assert.Equal(12 + 2 * deviation, result.GetField("BB.Top").GetValue(2), 4)
        Assert.Equal(12.0, result.GetField("BB.Avg").GetValue(2), 4)
        Assert.Equal(12 - 2 * deviation, result.GetField("BB.Btm").GetValue(2), 4)
    End Sub

    <Fact>
    Public Sub CandlePatternFromTheCatalogMarksTheEngulfingBar()
        Dim catalog As New GlobalTechnical
        ' The code is looked up by its group and display name in the catalog.
        Dim group = catalog.TechnicalGroups.Single(Function(g) g.IndicatorGroupName = "Candle Patterns")
        Dim code As String = group.Indicators.Single(Function(p) p.IndicatorName = "Bullish Engulfing").IndicatorSymbol
        ' A down bar 12 -> 10, then a bar that opens below 10 and closes above 12, then a plain up bar.
        Dim field As Field = Run(code, Prices("12;12;10;10", "9.5;12.5;9.5;12.5", "12.5;13;12.5;13")).Fields(0)
        Assert.Equal(Technical.NULL_VALUE, field.GetValue(0))
        Assert.Equal(12.5, field.GetValue(1))
        Assert.Equal(Technical.NULL_VALUE, field.GetValue(2))
    End Sub

    <Fact>
    Public Sub AccumulativeSwingAddsEverySwingFromRecordOne()
        Dim bars() As String = {"10;11;9;10", "10;12;10;11.5", "11.5;12;10.5;11", "11;13;11;12.5"}
        Dim swing As Field = Run("SWG", Prices(bars), 3).Fields(0)
        Dim total As Field = Run("ACCS", Prices(bars), 3).Fields(0)
        ' Record 0 has no swing, so the total at record n is the sum of SWG from record 1 through
        ' n.
        Assert.Equal(swing.GetValue(1) + swing.GetValue(2), total.GetValue(2), 6)
        Assert.Equal(swing.GetValue(1) + swing.GetValue(2) + swing.GetValue(3), total.GetValue(3), 6)
    End Sub

    <Fact>
    Public Sub AccumulateBuildsANewBarOnTheLastTotal()
        ' Changes +2, -1, +4 give totals 2, 1, 5; a new bar at 14 gives 5 - 1 = 4.
        Dim technical As Technical = GlobalTechnical.GetTechnical("ACCUM")
        technical.Db = Closes(10, 12, 11, 15)
        technical.Calculate()
        technical.Db = Closes(10, 12, 11, 15, 14)
        technical.CalculateMode = Technical.CalculationModes.PartialRecords
        technical.Calculate()
        ' Changes from record 1 on are +2, -1 and +4, giving totals 2, 1 and 5; the partial run
        ' adds the new bar's -1 to the kept total 5.
        Assert.Equal(5.0, technical.Result.Fields(0).GetValue(3), 6)
        Assert.Equal(4.0, technical.Result.Fields(0).GetValue(4), 6)
    End Sub

    <Fact>
    Public Sub BandWidthKeepsEarlierWidthsOnANewBar()
        Dim technical As Technical = GlobalTechnical.GetTechnical("BBW")
        technical.Parameters(0).Value = 3
        technical.Db = Closes(10, 12, 14, 13)
        technical.Calculate()
        ' With period 3, record 2 holds the first width.
        Dim width As Double = technical.Result.Fields(0).GetValue(2)
        Assert.NotEqual(Technical.NULL_VALUE, width)
        technical.Db = Closes(10, 12, 14, 13, 15)
        technical.CalculateMode = Technical.CalculationModes.PartialRecords
        technical.Calculate()
        ' The partial run on a Db with one more bar must not recompute record 2.
        Assert.Equal(width, technical.Result.Fields(0).GetValue(2), 6)
    End Sub

    <Fact>
    Public Sub IchimokuKijunIsTheMidpointOfItsPeriod()
        ' Periods 2, 3, 4: at bar 3 the last three bars span 12 to 16.
        Dim result As Recordset = Run("ICHIMOKU", Closes(10, 12, 14, 16), 2, 3, 4)
        ' The Kijun period is 3; at record 3 the window 12, 14, 16 has high 16 and low 12, and
        ' their midpoint is 14.
        Assert.Equal(14.0, result.GetField("Kijun").GetValue(3), 6)
    End Sub

    <Fact>
    Public Sub ChaikinVolatilityIsTheChangeOfTheAverageRange()
        ' Periods 1 keeps each range as it is; the range grows from 2 to 4, so +100%.
        Dim result As Recordset = Run("CVO", Prices("10;11;9;10", "10;12;8;10"), 1, 1)
        ' The high-low range is 11 - 9 = 2 and then 12 - 8 = 4, and (4 - 2) / 2 * 100 = 100.
        Assert.Equal(100.0, result.Fields(0).GetValue(1), 6)
    End Sub

    <Fact>
    Public Sub LinearRegressionForecastIsOneStepPastTheWindow()
        ' A straight line 1, 2, 3, 4: the window 2, 3, 4 forecasts 5.
        Dim field As Field = Run("FORC", Closes(1, 2, 3, 4), 3).Fields(0)
        ' Record 3 is the first with a full window ending at that record.
        Assert.Equal(5.0, field.GetValue(3), 6)
    End Sub

    <Fact>
    Public Sub FractalMarksTheFiveBarHighOnItsCentreBar()
        ' Highs 10, 11, 14, 12, 9: bar 2 is a high fractal.
        Dim field As Field = Run("FRACTALS", Closes(10, 11, 14, 12, 9)).GetField("FRACTALS")
        ' FRACTALS takes no parameters here; 14 is above the two highs on each side.
        Assert.Equal(14.0, field.GetValue(2))
    End Sub

    <Fact>
    Public Sub LinearRegressionInterceptIsTheMeanLessTheMeanPositionTimesTheSlope()
        ' Window 10, 14 at x = 1, 2: slope 4, so the line meets x = 0 at 6.
        Assert.Equal(6.0, Run("ITCP", Closes(10, 14), 2).Fields(0).GetValue(1), 6)
    End Sub

    <Fact>
    Public Sub LinearRegressionKeepsSlopeAndForecastInTheirOwnFields()
        Dim lr As New TechnicalLR
        lr.Db = Closes(10, 14, 18)
        lr.Parameters(0).Value = 2
        lr.Calculate()
        ' Slope over the window 10, 14 is 4 per bar.
        Assert.Equal(4.0, lr.Result.GetField("SLOP").GetValue(1), 6)
        ' FORC here holds 14 and 18, each window's last close on this straight line, and keeps one
        ' record per bar, three in all.
        Assert.Equal(14.0, lr.Result.GetField("FORC").GetValue(1), 6)
        Assert.Equal(18.0, lr.Result.GetField("FORC").GetValue(2), 6)
        Assert.Equal(3, lr.Result.GetField("FORC").GetRecordCount())
    End Sub

    <Fact>
    Public Sub ModifiedMovingAverageSeedsWithTheMeanWhenTheFirstWindowEndsOnTheLastRecord()
        ' With period 3 and three closes, the seed mean (10 + 12 + 14) / 3 = 12 lands on record 2,
        ' the last record.
        Assert.Equal(12.0, Run("MMAV", Closes(10, 12, 14), 3, 0).Fields(0).GetValue(2), 6)
    End Sub

    <Fact>
    Public Sub PpoHistogramKeepsEarlierValuesOnAPartialRun()
        Dim ppo As Technical = GlobalTechnical.GetTechnical("PPO")
        ppo.Db = Closes(10, 11, 13, 12, 15, 14)
        ppo.Parameters(0).Value = 3 : ppo.Parameters(1).Value = 2 : ppo.Parameters(2).Value = 2
        ppo.Calculate()
        Dim histogram As Double = ppo.Result.GetField("Hist").GetValue(4)
        Assert.NotEqual(Technical.NULL_VALUE, histogram)
        ' The partial run uses the same Db with no new bar, so record 4's histogram must come out
        ' unchanged.
        ppo.CalculateMode = Technical.CalculationModes.PartialRecords
        ppo.Calculate()
        Assert.Equal(histogram, ppo.Result.GetField("Hist").GetValue(4), 6)
    End Sub

    <Fact>
    Public Sub PvoWithASignalPriceEndsOnTheSignalPriceSlot()
        ' Five bars with volume; the signal price adds one slot, six in all, as for the markers.
        Dim db As New Database
        ' Prices stay at 10 and only the volume, the sixth field, varies; Select's index gives
        ' each record its own date.
        db.OpenDatabase(String.Join("|", {100, 120, 90, 150, 130}.Select(Function(v, i) New Date(2024, 1, 1).AddDays(i).ToString("yyyy-MM-dd") & ";10;10;10;10;" & v & ";0")), ";")
        Dim pvo As Technical = GlobalTechnical.GetTechnical("PVO")
        pvo.Db = db
        pvo.Parameters(0).Value = 3 : pvo.Parameters(1).Value = 2 : pvo.Parameters(2).Value = 2
        ' Setting a signal price adds a slot after the five bars, so each output field must have
        ' six records.
        pvo.LastSignalPrice = 11D
        pvo.Calculate()
        Assert.Equal(6, pvo.Result.GetField("PVO").GetRecordCount())
        Assert.Equal(6, pvo.Result.GetField("Hist").GetRecordCount())
    End Sub

    <Fact>
    Public Sub PvoHistogramKeepsEarlierValuesOnAPartialRun()
        Dim db As New Database
        ' This run has six bars and no signal price; record 4 is checked before and after the
        ' partial run.
        db.OpenDatabase(String.Join("|", {100, 120, 90, 150, 130, 170}.Select(Function(v, i) New Date(2024, 1, 1).AddDays(i).ToString("yyyy-MM-dd") & ";10;10;10;10;" & v & ";0")), ";")
        Dim pvo As Technical = GlobalTechnical.GetTechnical("PVO")
        pvo.Db = db
        pvo.Parameters(0).Value = 3 : pvo.Parameters(1).Value = 2 : pvo.Parameters(2).Value = 2
        pvo.Calculate()
        Dim histogram As Double = pvo.Result.GetField("Hist").GetValue(4)
        Assert.NotEqual(Technical.NULL_VALUE, histogram)
        pvo.CalculateMode = Technical.CalculationModes.PartialRecords
        pvo.Calculate()
        Assert.Equal(histogram, pvo.Result.GetField("Hist").GetValue(4), 6)
    End Sub

    <Fact>
    Public Sub MavoWithASignalPriceEndsOnTheSignalPriceSlot()
        Dim mavo As Technical = GlobalTechnical.GetTechnical("MAVO")
        mavo.Db = Closes(10, 12, 11, 14, 13)
        mavo.Parameters(0).Value = 2 : mavo.Parameters(1).Value = 3
        ' The signal price takes MAVO from five records to six as well.
        mavo.LastSignalPrice = 15D
        mavo.Calculate()
        Assert.Equal(6, mavo.Result.Fields(0).GetRecordCount())
    End Sub

    <Fact>
    Public Sub SmoothedAverageStepsFromItsOwnPreviousValue()
        ' Periods 3: 10, 20 = 10 + (40 - 10) / 3, 16.67 = 20 + (10 - 20) / 3, then 16.67 + (10 - 16.67) / 3.
        Assert.Equal(130.0 / 9, Run("SMAV_SMOOTH", Closes(10, 10, 10, 40, 10, 10), 3, 0).Fields(0).GetValue(5), 6)
    End Sub

    <Fact>
    Public Sub PositiveVolumeIndexStartsAt1000OnTheFirstClose()
        ' No close on the first bar. Volume rises as the close goes from 50 to 51: 1000 * 51 / 50.
        Dim db As New Database
        ' Record 0 has empty price fields and volume 100; closes are 50 and 51, with volume rising
        ' from 100 to 200.
        db.OpenDatabase("2024-01-01;;;;;100;0|2024-01-02;50;50;50;50;100;0|2024-01-03;51;51;51;51;200;0", ";")
        Assert.Equal(1020.0, Run("POST", db).Fields(0).GetValue(2), 6)
    End Sub

    <Fact>
    Public Sub TriangularAverageOfAnOddPeriodSpansThatPeriod()
        ' Period 5 chains two 3-bar averages: the first value is at bar 4, the middle of 1..5.
        Dim field As Field = Run("TAMAV", Closes(1, 2, 3, 4, 5, 6), 5, 0).Fields(0)
        Assert.Equal(Technical.NULL_VALUE, field.GetValue(3))
        Assert.Equal(3.0, field.GetValue(4), 6)
    End Sub

    <Fact>
    Public Sub SimulateRopSellsOnABarAddedByAPartialRun()
        ' ROP +1, -1 (clears the starting bought state), +1 buys, then a new bar at -1 sells.
        Dim bars = Function(rop() As Double) Prices(rop.Select(Function(r) "10;10;10;10" & String.Concat(Enumerable.Repeat(";0", 14)) & ";" & r).ToArray())
        Dim technical As Technical = GlobalTechnical.GetTechnical("SIM_ROP")
        technical.Parameters(0).Value = 1
        technical.Db = bars({1, -1, 1})
        technical.Calculate()
        technical.Db = bars({1, -1, 1, -1})
        technical.CalculateMode = Technical.CalculationModes.PartialRecords
        technical.Calculate()
        ' Field 1 holds the sell signals; the bar added by the partial run sells at its close, 10.
        Assert.Equal(10.0, technical.Result.Fields(1).GetValue(3))
    End Sub

    <Fact>
    Public Sub SimulateRsiSmavPartialRunOnTheSameBarsKeepsTheSignals()
        Dim technical As Technical = GlobalTechnical.GetTechnical("SIM_RSISMAV")
        technical.Parameters(0).Value = 2 : technical.Parameters(1).Value = 2
        technical.Db = Closes(10, 12, 11, 13, 12, 11, 13, 14, 12, 11, 12, 14, 13)
        technical.Calculate()
        ' The items are copied into a new list so the assert compares against the values from
        ' before the second run.
        Dim sells As New List(Of String)(technical.Result.Fields(1).Items)
        technical.CalculateMode = Technical.CalculationModes.PartialRecords
        technical.Calculate()
        Assert.Equal(sells, technical.Result.Fields(1).Items)
    End Sub

    <Fact>
    Public Sub TdSequentialTakesANewBarOnAShortHistory()
        Dim technical As Technical = GlobalTechnical.GetTechnical("TD")
        technical.Db = Closes(1, 2, 3, 4, 5, 6, 7, 8, 9)
        technical.Calculate()
        technical.Db = Closes(1, 2, 3, 4, 5, 6, 7, 8, 9, 10)
        technical.CalculateMode = Technical.CalculationModes.PartialRecords
        technical.Calculate()
        ' The partial run on ten closes must extend the result to ten records after a nine-record
        ' first run.
        Assert.Equal(10, technical.Result.Fields(0).GetRecordCount())
    End Sub

    <Fact>
    Public Sub TypicalPriceOfABarWithANullPriceIsNull()
        ' -12345 is loaded as the null marker.
        Dim field As Field = Run("TYP", Prices("10;12;9;10.5", "10;-12345;9;10")).Fields(0)
        Assert.Equal(10.5, field.GetValue(0), 6)
        Assert.Equal(Technical.NULL_VALUE, field.GetValue(1))
    End Sub

    <Fact>
    Public Sub AveragePriceOfBarsWithAnAvgIsNotEmpty()
        ' Volume 0: each Avg is the bar's close, so the Value/Volume fallback never runs.
        Dim technical As Technical = GlobalTechnical.GetTechnical("AVG")
        ' Prices fills volume and value with 0.
        technical.Db = Prices("10;12;9;11", "11;13;10;12")
        technical.Calculate()
        Assert.Equal(12.0, technical.Result.Fields(0).GetValue(1))
        Assert.True(technical.IsNotNullResult)
    End Sub

    <Fact>
    Public Sub AdvanceDeclineIssuesOfABarWithAMissingCountIsNull()
        ' date;open;high;low;close;volume;value;openint;settle;adv;dec - the second bar has no Adv.
        Dim db As New Database
        ' Record 0 gives 300 - 100 = 200; record 1 has an empty Adv field.
        db.OpenDatabase("2024-01-01;10;10;10;10;0;0;0;0;300;100|2024-01-02;10;10;10;10;0;0;0;0;;100", ";")
        Dim field As Field = Run("ADIS", db).Fields(0)
        Assert.Equal(200.0, field.GetValue(0))
        Assert.Equal(Technical.NULL_VALUE, field.GetValue(1))
    End Sub

    <Fact>
    Public Sub UlcerIndexMeasuresDrawdownFromTheHighest()
        ' Periods 2: drawdowns -10% (90 under 100) and 0%, so sqrt((100 + 0) / 2).
        Assert.Equal(Math.Sqrt(50), Run("UL", Closes(100, 90, 90), 2).Fields(0).GetValue(2), 6)
    End Sub

    ' Fund and benchmark closes as the fund indicators read them.
    Private Shared Function Fund(closes() As Double, benchmark() As Double) As Recordset
        ' Each test fills the fund closes and the benchmark index by record position.
        Dim rs As New Recordset
        rs.AddField(New Field("Close"))
        rs.AddField(New Field("BenchmarkIdx"))
        For i As Integer = 0 To closes.Length - 1
            rs.GetField("Close").SetValue(i, closes(i))
            rs.GetField("BenchmarkIdx").SetValue(i, benchmark(i))
        Next
        Return rs
    End Function

    <Fact>
    Public Sub FundBetaIsCovarianceOverTheBenchmarkVariance()
        ' The fund moves +50%, -40%, +50% while the benchmark moves +25%, -20%, +25%: beta 2, shown as 200.
        Dim rs As Recordset = Fund({100, 150, 90, 135}, {100, 125, 100, 125})
        ' The benchmark returns are 0.25, -0.2 and 0.25, and the fund's are exactly double, so
        ' covariance over variance is 2, reported times 100.
        Assert.Equal(200.0, New TechnicalTempFundIndicator().Calculate(rs, 0, 4, 3, "BETA", "Beta.", "").GetValue(3), 6)
    End Sub

    <Fact>
    Public Sub FundIndicatorGivesTheSameLastValueOnAPartialRun()
        Dim rs As Recordset = Fund({100, 150, 90, 135}, {100, 125, 100, 125})
        Dim full As Double = New TechnicalTempFundIndicator().Calculate(rs, 0, 4, 3, "SD", "SD.", "").GetValue(3)
        Assert.NotEqual(Technical.NULL_VALUE, full)
        ' The second call differs only in its second argument, 3 instead of 0, and must give the
        ' same value at record 3.
        Assert.Equal(full, New TechnicalTempFundIndicator().Calculate(rs, 3, 4, 3, "SD", "SD.", "").GetValue(3), 6)
    End Sub

    <Fact>
    Public Sub TheZoneMarksTheUpdatedLastBarOnAPartialRun()
        ' Periods 1, 2, 2 on closes doubling each bar: AO and AC both keep rising, so each bar is a buy at its close.
        Dim zone As Technical = GlobalTechnical.GetTechnical("THEZONE")
        zone.Parameters(0).Value = 1 : zone.Parameters(1).Value = 2 : zone.Parameters(2).Value = 2
        zone.Db = Closes(1, 2, 4, 8, 16)
        zone.Calculate()
        Assert.Equal(16.0, zone.Result.GetField("AREA_B").GetValue(4), 6)
        ' Only the last close changes, from 16 to 32; the record count stays at five.
        zone.Db = Closes(1, 2, 4, 8, 32)
        zone.CalculateMode = Technical.CalculationModes.PartialRecords
        zone.Calculate()
        Assert.Equal(32.0, zone.Result.GetField("AREA_B").GetValue(4), 6)
    End Sub

    <Fact>
    Public Sub VariableMovingAverageWithAShortPeriodHasValues()
        ' Period 3 starts before the CMO(9) has its first value.
        Dim field As Field = Run("VMAV", Closes(10, 8, 6, 9, 12, 14, 11, 7, 5, 8, 12, 15), 3, 0).Fields(0)
        ' Record 11 is the last of the twelve closes.
        Assert.NotEqual(Technical.NULL_VALUE, field.GetValue(11))
    End Sub

    <Fact>
    Public Sub WeightedMovingAverageStartsAtTheFirstFullWindow()
        Dim field As Field = Run("WMAV", Closes(10, 20, 30), 2, 0).Fields(0)
        Assert.Equal(Technical.NULL_VALUE, field.GetValue(0))
        ' Period 2 weighs the newer close 2 and the older 1: (20 * 2 + 10) / 3, about 16.67.
        Assert.Equal((20 * 2 + 10) / 3.0, field.GetValue(1), 6)
    End Sub

    <Fact>
    Public Sub WellesWilderSmoothingSeedsOnTheLastRecordOfTheFirstWindow()
        ' Two bars are too few for period 3; the third bar then gets the seed, the mean 4.
        Dim wws As Technical = GlobalTechnical.GetTechnical("WWS")
        wws.Parameters(0).Value = 3
        wws.Db = Closes(2, 4)
        wws.Calculate()
        wws.Db = Closes(2, 4, 6)
        wws.CalculateMode = Technical.CalculationModes.PartialRecords
        wws.Calculate()
        ' Record 0 has no window and stays null; record 2 gets (2 + 4 + 6) / 3 = 4.
        Assert.Equal(Technical.NULL_VALUE, wws.Result.Fields(0).GetValue(0))
        Assert.Equal(4.0, wws.Result.Fields(0).GetValue(2), 6)
    End Sub

    <Fact>
    Public Sub ZigZagDropsTheOldCandidateWhenANewBarExtendsTheLeg()
        ' 100 -> 120 starts an up leg at bar 1; bar 2 at 130 moves its top there.
        Dim zigzag As Technical = GlobalTechnical.GetTechnical("ZIGZAG")
        zigzag.Db = Closes(100, 120)
        zigzag.Calculate()
        zigzag.Db = Closes(100, 120, 130)
        zigzag.CalculateMode = Technical.CalculationModes.PartialRecords
        zigzag.Calculate()
        ' After the partial run, the earlier top at record 1 must be cleared to null.
        Assert.Equal(Technical.NULL_VALUE, zigzag.Result.Fields(0).GetValue(1))
        Assert.Equal(130.0, zigzag.Result.Fields(0).GetValue(2), 6)
    End Sub

    <Fact>
    Public Sub UnknownCodeBuildsNothing()
        ' An unknown code gives Nothing rather than an error.
        Assert.Null(GlobalTechnical.GetTechnical("NO_SUCH_INDICATOR"))
    End Sub

End Class
