' Builds and refreshes the price series of a StockChartX chart control for the symbols of the
' active chart. AddSerieToChart picks a series type from the active chart's view style and stores
' line colors and line types for the symbol on ActiveChart. It then creates four series (High,
' Low, Open, Close) named after the symbol and applies those stored settings to them. UpdateTOCOM
' is the real-time path: it rereads the last three records of each symbol, appends the ones newer
' than curDateTocom, and rewrites the bar whose timestamp equals it. It then refreshes the
' indicators, rescales the panels and restarts tmUpdateGraph. Both methods log exceptions instead
' of letting them escape.
Imports System.Reflection
Imports cr = TorneRel.Libraries.TechnicalAnalysis.Technical
Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Timer that UpdateTOCOM enables and starts again at the end of every pass over panel 0; it is
    ''' declared WithEvents so a handler in the class can take its Elapsed event.
    ''' </summary>
    Private WithEvents tmUpdateGraph As System.Timers.Timer

#End Region

    ''' <summary>
    ''' Adds and styles the four OHLC series for the symbol at SymbolIndex in ActiveChart.Symbols.
    ''' Colors go first into ActiveChart's per-symbol OleLineColor slots, where -1 means no color
    ''' has been chosen. They reach the control only near the end, so the later compare-mode step
    ''' can still override them. Any exception is logged, and the method stops with whatever series
    ''' it had already added.
    ''' </summary>
    Private Sub AddSerieToChart(ByVal SymbolIndex As Integer)
        Try
            Dim SerieType As STOCKCHARTXLib.SeriesType
            With Me.AxStockChartX1
                ' Starts as the null type, so a view style that matches none of the branches below
                ' still gives AddSeries a value.
                SerieType = STOCKCHARTXLib.SeriesType.SERIES_TYPE_NULL
                Dim BarColor As System.Drawing.Color = ActiveChart.CloseColor
                Dim BgColor As System.Drawing.Color = ActiveChart.BgColor
                Dim ChartType As Chart.ChartViewStyleType = ActiveChart.ChartType

                ActiveChart.UseCandleOutline = False
                ' Candle: open is left at -1, so it falls back to CloseColor later; high, low and
                ' close are drawn in the close color, all with line type 0.
                If ChartType = Chart.ChartViewStyleType.Candle Then
                    SerieType = STOCKCHARTXLib.SeriesType.SERIES_TYPE_BW_CANDLEGRAPH
                    ActiveChart.OleLineColorOpen(SymbolIndex) = -1
                    ActiveChart.OleLineColorHigh(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)
                    ActiveChart.OleLineColorLow(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)
                    ActiveChart.OleLineColorClose(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)

                    ActiveChart.LineTypeOpen(SymbolIndex) = 0
                    ActiveChart.LineTypeHigh(SymbolIndex) = 0
                    ActiveChart.LineTypeLow(SymbolIndex) = 0
                    ActiveChart.LineTypeClose(SymbolIndex) = 0

                ElseIf ChartType = Chart.ChartViewStyleType.Line Then
                    ' Single-symbol line chart: open, high and low are painted in the background
                    ' color with line type 2, so only the close line shows in the bar color. With
                    ' several symbols nothing is set here, and the compare step after the series
                    ' are created handles it.
                    SerieType = STOCKCHARTXLib.SeriesType.SERIES_TYPE_CLOSE_LINE
                    If ActiveChart.Symbols.Count = 1 Then

                        ActiveChart.OleLineColorOpen(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BgColor)
                        ActiveChart.OleLineColorHigh(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BgColor)
                        ActiveChart.OleLineColorLow(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BgColor)
                        ActiveChart.OleLineColorClose(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)

                        ActiveChart.LineTypeOpen(SymbolIndex) = 2
                        ActiveChart.LineTypeHigh(SymbolIndex) = 2
                        ActiveChart.LineTypeLow(SymbolIndex) = 2
                        ActiveChart.LineTypeClose(SymbolIndex) = 0
                    End If

                ElseIf ChartType = Chart.ChartViewStyleType.Bar Then
                    ' Bar style: only close gets an explicit color. Open, high and low stay at -1,
                    ' so they end up in CloseColor when the colors are applied.
                    SerieType = STOCKCHARTXLib.SeriesType.SERIES_TYPE_VERTICAL_LINE
                    ActiveChart.OleLineColorOpen(SymbolIndex) = -1
                    ActiveChart.OleLineColorHigh(SymbolIndex) = -1
                    ActiveChart.OleLineColorLow(SymbolIndex) = -1
                    ActiveChart.OleLineColorClose(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)

                    ActiveChart.LineTypeOpen(SymbolIndex) = 0
                    ActiveChart.LineTypeHigh(SymbolIndex) = 0
                    ActiveChart.LineTypeLow(SymbolIndex) = 0
                    ActiveChart.LineTypeClose(SymbolIndex) = 0

                ElseIf ChartType = Chart.ChartViewStyleType.OpenClose Then
                    ' This style sets colors only; the line types keep whatever ActiveChart
                    ' already holds for this symbol, because they are not reset here.
                    SerieType = STOCKCHARTXLib.SeriesType.SERIES_TYPE_TIC_GRAPH
                    ActiveChart.OleLineColorOpen(SymbolIndex) = -1
                    ActiveChart.OleLineColorHigh(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BgColor)
                    ActiveChart.OleLineColorLow(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BgColor)
                    ActiveChart.OleLineColorClose(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)
                ElseIf ChartType = Chart.ChartViewStyleType.HEIKINASHI Then
                    ' Heikin-Ashi, and the break-strong-trend style after it, are set up like the
                    ' candle: open unset, the other three in the close color, line type 0.
                    SerieType = STOCKCHARTXLib.SeriesType.SERIES_TYPE_CANDLEGRAPH_WITH_WICK
                    ActiveChart.OleLineColorOpen(SymbolIndex) = -1
                    ActiveChart.OleLineColorHigh(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)
                    ActiveChart.OleLineColorLow(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)
                    ActiveChart.OleLineColorClose(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)

                    ActiveChart.LineTypeOpen(SymbolIndex) = 0
                    ActiveChart.LineTypeHigh(SymbolIndex) = 0
                    ActiveChart.LineTypeLow(SymbolIndex) = 0
                    ActiveChart.LineTypeClose(SymbolIndex) = 0
                ElseIf ChartType = Chart.ChartViewStyleType.BREAK_STRONG_TREND Then
                    SerieType = STOCKCHARTXLib.SeriesType.SERIES_TYPE_BREAK_STRONG_TREND
                    ActiveChart.OleLineColorOpen(SymbolIndex) = -1
                    ActiveChart.OleLineColorHigh(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)
                    ActiveChart.OleLineColorLow(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)
                    ActiveChart.OleLineColorClose(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)

                    ActiveChart.LineTypeOpen(SymbolIndex) = 0
                    ActiveChart.LineTypeHigh(SymbolIndex) = 0
                    ActiveChart.LineTypeLow(SymbolIndex) = 0
                    ActiveChart.LineTypeClose(SymbolIndex) = 0
                End If

                ' Series names are "<symbol>." plus a field name, so symbol XYZ gives "XYZ.High",
                ' "XYZ.Low", "XYZ.Open" and "XYZ.Close". UpdateTOCOM builds the same prefix when
                ' it appends values, so the two naming schemes must stay in step.
                Dim SymbolText As String = ActiveChart.Symbols(SymbolIndex) & "."

                .Symbol = ActiveChart.Symbols(SymbolIndex)
                .AddSeries(SymbolText & "High", SerieType, 0)
                .AddSeries(SymbolText & "Low", SerieType, 0)
                .AddSeries(SymbolText & "Open", SerieType, 0)
                .AddSeries(SymbolText & "Close", SerieType, 0)

                ' None of the four price series can be selected by the user.
                .SetSerieProp("SELECTABLE", SymbolText & "High", False, 0, 0, "")
                .SetSerieProp("SELECTABLE", SymbolText & "Low", False, 0, 0, "")
                .SetSerieProp("SELECTABLE", SymbolText & "Open", False, 0, 0, "")
                .SetSerieProp("SELECTABLE", SymbolText & "Close", False, 0, 0, "")

                ' With several symbols, titles carry the symbol prefix so the series can be told
                ' apart, and point values are hidden for high, low and open. With one symbol,
                ' titles are the bare field names and those values are shown. The close series'
                ' point-value setting is not touched in either case.
                If ActiveChart.Symbols.Count > 1 Then
                    .SetSerieProp("TITLE", SymbolText & "High", False, 0, 0, SymbolText & "High")
                    .SetSerieProp("TITLE", SymbolText & "Low", False, 0, 0, SymbolText & "Low")
                    .SetSerieProp("TITLE", SymbolText & "Open", False, 0, 0, SymbolText & "Open")
                    .SetSerieProp("TITLE", SymbolText & "Close", False, 0, 0, SymbolText & "Close")
                    .SetSerieProp("DISPLAY_POINT_VALUE", SymbolText & "High", False, 0, 0, "")
                    .SetSerieProp("DISPLAY_POINT_VALUE", SymbolText & "Low", False, 0, 0, "")
                    .SetSerieProp("DISPLAY_POINT_VALUE", SymbolText & "Open", False, 0, 0, "")
                Else
                    .SetSerieProp("TITLE", SymbolText & "High", False, 0, 0, "High")
                    .SetSerieProp("TITLE", SymbolText & "Low", False, 0, 0, "Low")
                    .SetSerieProp("TITLE", SymbolText & "Open", False, 0, 0, "Open")
                    .SetSerieProp("TITLE", SymbolText & "Close", False, 0, 0, "Close")
                    .SetSerieProp("DISPLAY_POINT_VALUE", SymbolText & "High", True, 0, 0, "")
                    .SetSerieProp("DISPLAY_POINT_VALUE", SymbolText & "Low", True, 0, 0, "")
                    .SetSerieProp("DISPLAY_POINT_VALUE", SymbolText & "Open", True, 0, 0, "")
                End If
                ' This runs after the series exist but before colors are sent to the control, so
                ' the overrides made here are the values applied below.
                Select Case ChartType
                    Case Chart.ChartViewStyleType.Line
                        ' Compare mode for line charts: a symbol whose close color is still -1
                        ' gets the color GetCompareColor returns for its index on all four fields,
                        ' so a color already stored for it is kept. Line types become 3 for open,
                        ' high and low, and 1 for close. The thread pauses 50 ms before the colors
                        ' are written.
                        If ActiveChart.Symbols.Count > 1 Then
                            Dim compColor As System.Drawing.Color
                            compColor = GetCompareColor(SymbolIndex)
                            If ActiveChart.OleLineColorClose(SymbolIndex) = -1 Then
                                System.Threading.Thread.Sleep(50)
                                ActiveChart.OleLineColorOpen(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(compColor)
                                ActiveChart.OleLineColorHigh(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(compColor)
                                ActiveChart.OleLineColorLow(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(compColor)
                                ActiveChart.OleLineColorClose(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(compColor)
                            End If
                            ActiveChart.LineTypeOpen(SymbolIndex) = 3
                            ActiveChart.LineTypeHigh(SymbolIndex) = 3
                            ActiveChart.LineTypeLow(SymbolIndex) = 3
                            ActiveChart.LineTypeClose(SymbolIndex) = 1
                        End If
                    Case Chart.ChartViewStyleType.Candle
                        ' Several symbols in candle view: the colors set in the first branch are
                        ' replaced, so only close keeps the bar color and open, high and low go
                        ' back to -1; all line types return to 0.
                        If ActiveChart.Symbols.Count > 1 Then
                            SerieType = STOCKCHARTXLib.SeriesType.SERIES_TYPE_BW_CANDLEGRAPH
                            ActiveChart.OleLineColorOpen(SymbolIndex) = -1
                            ActiveChart.OleLineColorHigh(SymbolIndex) = -1
                            ActiveChart.OleLineColorLow(SymbolIndex) = -1
                            ActiveChart.OleLineColorClose(SymbolIndex) = System.Drawing.ColorTranslator.ToOle(BarColor)

                            ActiveChart.LineTypeOpen(SymbolIndex) = 0
                            ActiveChart.LineTypeHigh(SymbolIndex) = 0
                            ActiveChart.LineTypeLow(SymbolIndex) = 0
                            ActiveChart.LineTypeClose(SymbolIndex) = 0
                        End If
                End Select

                ' Stored colors are applied here. For open, high and low, a -1 falls back to
                ' ActiveChart.CloseColor, read at this point rather than the BarColor captured at
                ' the start.
                If ActiveChart.OleLineColorOpen(SymbolIndex) <> -1 Then
                    .SetSerieProp("COLOR", SymbolText & "Open", False, 0, ActiveChart.OleLineColorOpen(SymbolIndex), "")
                Else
                    .SetSerieProp("COLOR", SymbolText & "Open", False, 0, System.Drawing.ColorTranslator.ToOle(ActiveChart.CloseColor), "")
                End If

                If ActiveChart.OleLineColorHigh(SymbolIndex) <> -1 Then
                    .SetSerieProp("COLOR", SymbolText & "High", False, 0, ActiveChart.OleLineColorHigh(SymbolIndex), "")
                Else
                    .SetSerieProp("COLOR", SymbolText & "High", False, 0, System.Drawing.ColorTranslator.ToOle(ActiveChart.CloseColor), "")
                End If

                If ActiveChart.OleLineColorLow(SymbolIndex) <> -1 Then
                    .SetSerieProp("COLOR", SymbolText & "Low", False, 0, ActiveChart.OleLineColorLow(SymbolIndex), "")
                Else
                    .SetSerieProp("COLOR", SymbolText & "Low", False, 0, System.Drawing.ColorTranslator.ToOle(ActiveChart.CloseColor), "")
                End If

                ' Close has no fallback: when its slot is -1, no COLOR is sent and the control
                ' keeps its own color for that series.
                If ActiveChart.OleLineColorClose(SymbolIndex) <> -1 Then
                    .SetSerieProp("COLOR", SymbolText & "Close", False, 0, ActiveChart.OleLineColorClose(SymbolIndex), "")
                End If

                ' The line type stored for each field is passed to its series.
                .SetSeriesUseLineColor(SymbolText & "Open", ActiveChart.LineTypeOpen(SymbolIndex))
                .SetSeriesUseLineColor(SymbolText & "High", ActiveChart.LineTypeHigh(SymbolIndex))
                .SetSeriesUseLineColor(SymbolText & "Low", ActiveChart.LineTypeLow(SymbolIndex))
                .SetSeriesUseLineColor(SymbolText & "Close", ActiveChart.LineTypeClose(SymbolIndex))

                ' Tick display is turned on only for the close series.
                .SetSerieProp("DISPLAY_TICK", SymbolText & "Close", True, 0, 0, "")
            End With
        Catch ex As Exception
            ' The log entry holds the declaring type, the method signature, the message and the
            ' value GetErrorLineNumber derives from the exception.
            mdlGlobal.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only panel 0 does any work; other panel indexes pass through the loop untouched. For each
    ''' symbol it picks the record set that matches the panel's scale and walks the last three
    ''' records. It compares each record's timestamp, as a 14-digit yyyyMMddHHmmss number, with
    ''' curDateTocom. Later records are appended as new bars, an equal one rewrites the current bar,
    ''' and earlier ones are ignored. curDateTocom is only read in this method.
    ''' </summary>
    Private Sub UpdateTOCOM()
        Try
            ' prPrevologclose carries the last close seen across records and symbols; it stands in
            ' for any open, high or low value equal to cr.NULL_VALUE.
            Dim symbolName As String = "", prResult As Double = 0, prHigh As Double = 0, prLow As Double = 0, prOpen As Double = 0, prPrevologclose As Double = 0, prLogclose As Double = 0
            Dim datetime As String = ""

            Try
                With AxStockChart
                    ' Both flags collect results across all symbols; when both end up set, the
                    ' new-record refresh is the one that runs.
                    Dim bolNewRecord As Boolean = False
                    Dim bolChangeRecord As Boolean = False

                    Dim i As Integer = 0

                    Dim L As Long
                    Dim RecordCount As Integer = 0

                    For i = 0 To ActiveChart.Panels.Count - 1
                        If i = 0 Then
                            ActiveChart.Panels(0).Title = ActiveChart.Title

                            For SymbolIndex As Integer = 0 To ActiveChart.Symbols.Count - 1

                                If ActiveChart.Symbols.Count > 0 Then

                                    symbolName = ActiveChart.Symbols(SymbolIndex) & "."

                                Else

                                    symbolName = ActiveChart.ActiveSymbol

                                End If

                                ' Percent-change scales are recalculated and read from the derived
                                ' DataPChg or DataPChgTic set; log and linear scales read the raw
                                ' Data set. RS is a class-level field, so after this method it
                                ' still holds the last symbol's record set.
                                If ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChange Then
                                    ActiveChart.CalculateScalePChg(SymbolIndex, True, False)
                                    RS = ActiveChart.DataPChg(SymbolIndex).GetRecordSet()
                                ElseIf ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChangeByTic Then
                                    ActiveChart.CalculateScalePChg(SymbolIndex, False, True)
                                    RS = ActiveChart.DataPChgTic(SymbolIndex).GetRecordSet()
                                ElseIf ActiveChart.ScaleType = Panel.UserScaleType.Log Then
                                    RS = ActiveChart.Data(SymbolIndex).GetRecordSet()
                                Else
                                    RS = ActiveChart.Data(SymbolIndex).GetRecordSet()
                                End If

                                RecordCount = 0
                                ' The record count always comes from the raw Data set, even when
                                ' RS is a percent-change set; the loop below relies on both having
                                ' the same length.
                                RecordCount = ActiveChart.Data(SymbolIndex).GetRecordCount()

                                ' Only the last three records are revisited on each pass: a
                                ' RecordCount of 50 gives L = 47, 48 and 49. A bar lying more than
                                ' three records behind the newest is not picked up here.
                                For L = RecordCount - 3 To RecordCount - 1

                                    ' An exception while handling one record is swallowed without
                                    ' logging, so that record is skipped and the next one is
                                    ' tried.
                                    Try

                                        datetime = CStr(RS.GetField("Date").Items(L))

                                        ''use for mode userdelete record.
                                        If L = 0 Then
                                            If (Me.AlwayDisplayDefaultRecord OrElse booFlagUserDelete) Then
                                                ' StartDate keeps only the text before the first
                                                ' space of the record's date string, which drops the
                                                ' time part.
                                                ActiveChart.StartDate = datetime.Split(CChar(" "))(0)
                                            End If
                                        End If

                                        prResult = mdlGlobal.GetDateValue(datetime)

                                        ' Both sides are compared as Doubles. Fourteen-digit
                                        ' yyyyMMddHHmmss values sort in the same order as the
                                        ' times they encode, so a record ending ...093100 is newer
                                        ' than a cursor ending ...093000. curDateTocom must hold
                                        ' that same format for the test to work.
                                        If (CDbl(curDateTocom) < CDbl(CDate(datetime).ToString("yyyyMMddHHmmss"))) Then

                                            'add new
                                            bolNewRecord = True

                                            prResult = mdlGlobal.GetDateValue(datetime)

                                            ' For record 0, the append position is set before the
                                            ' first value is appended.
                                            If (L = 0) Then .SetAppendPosition() 'set append

                                            prOpen = Convert.ToDouble(RS.GetValue("Open", L))

                                            ' If open is valid, prPrevologclose takes this
                                            ' record's close straight away, so a null high or low
                                            ' further down is replaced by the current close. If
                                            ' open is null, they are replaced by the previous
                                            ' record's close instead.
                                            If prOpen = cr.NULL_VALUE Then
                                                prOpen = prPrevologclose
                                            Else
                                                prPrevologclose = Convert.ToDouble(RS.GetValue("Close", L))
                                            End If
                                            .AppendValue(symbolName & "Open", prResult, prOpen)

                                            'extra code
                                            If SupportTradescript Then
                                                Dim julianDate As Double
                                                With TS_OUTPUT
                                                    ' The Julian date is built from the year, month,
                                                    ' day, hour, minute and second of the record's
                                                    ' timestamp, and the script output and the backtest
                                                    ' both use it as the bar time.
                                                    julianDate = .ToJulianDate(CDate(datetime).ToString("yyyy"), CDate(datetime).ToString("MM"), CDate(datetime).ToString("dd"), CInt(CDate(datetime).ToString("HH")), CInt(CDate(datetime).ToString("mm")), CInt(CDate(datetime).ToString("ss")), 1)
                                                    Try
                                                        ' Volume is passed as Int32, so a volume above
                                                        ' Int32.MaxValue is capped at that value. Any
                                                        ' other failure is logged, and this bar is skipped
                                                        ' for both the script output and the backtest. If
                                                        ' the output append throws, the backtest append is
                                                        ' skipped as well.
                                                        TS_OUTPUT.AppendRecord(julianDate, Convert.ToDouble(RS.GetValue("Open", L)), Convert.ToDouble(RS.GetValue("High", L)), Convert.ToDouble(RS.GetValue("Low", L)), Convert.ToDouble(RS.GetValue("Close", L)), CInt(Math.Min(Convert.ToInt64(RS.GetValue("Volume", L)), Integer.MaxValue)))
                                                        If Me.SupportBackTest Then TS_Backtest.AppendRecord(julianDate, Convert.ToDouble(RS.GetValue("Open", L)), Convert.ToDouble(RS.GetValue("High", L)), Convert.ToDouble(RS.GetValue("Low", L)), Convert.ToDouble(RS.GetValue("Close", L)), CInt(Math.Min(Convert.ToInt64(RS.GetValue("Volume", L)), Integer.MaxValue)))
                                                    Catch ex As Exception
                                                        mdlGlobal.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)

                                                    End Try
                                                End With
                                            End If

                                            'Fix bug STOCKCHART AXSTOCKCHARTX1
                                            If (ActiveChart.dictSymbolTypeFormatted IsNot Nothing AndAlso ActiveChart.dictSymbolTypeFormatted.ContainsKey(ActiveChart.ActiveSymbolType)) Then
                                                ' All four series get their decimal places from
                                                ' dictSymbolTypeFormatted for the active symbol
                                                ' type. This is skipped when the dictionary is
                                                ' Nothing or has no entry for that type.
                                                .SeriesDecimalPlaces(symbolName & "High") = ActiveChart.dictSymbolTypeFormatted(ActiveChart.ActiveSymbolType).DecimalPlace
                                                .SeriesDecimalPlaces(symbolName & "Low") = ActiveChart.dictSymbolTypeFormatted(ActiveChart.ActiveSymbolType).DecimalPlace
                                                .SeriesDecimalPlaces(symbolName & "Open") = ActiveChart.dictSymbolTypeFormatted(ActiveChart.ActiveSymbolType).DecimalPlace
                                                .SeriesDecimalPlaces(symbolName & "Close") = ActiveChart.dictSymbolTypeFormatted(ActiveChart.ActiveSymbolType).DecimalPlace
                                            End If

                                            ' Every series append follows the same steps: reset
                                            ' the append position, set it again only for record 0,
                                            ' reset it at the last record, then append. High, low
                                            ' and close each repeat this.
                                            .ResetAppendPosition()
                                            'end extra code

                                            If L = 0 Then
                                                .SetAppendPosition()
                                            ElseIf L = RecordCount - 1 Then
                                                .ResetAppendPosition()
                                            End If
                                            prHigh = Convert.ToDouble(RS.GetValue("High", L))

                                            ' A null high falls back to prPrevologclose, just as
                                            ' open does above.
                                            If prHigh = cr.NULL_VALUE Then
                                                prHigh = prPrevologclose
                                            End If
                                            .AppendValue(symbolName & "High", prResult, prHigh)

                                            .ResetAppendPosition()
                                            If L = 0 Then
                                                .SetAppendPosition()
                                            ElseIf L = RecordCount - 1 Then
                                                .ResetAppendPosition()
                                            End If
                                            prLow = Convert.ToDouble(RS.GetValue("Low", L))

                                            ' A null low uses the same fallback as high.
                                            If prLow = cr.NULL_VALUE Then
                                                prLow = prPrevologclose
                                            End If

                                            .AppendValue(symbolName & "Low", prResult, prLow)

                                            .ResetAppendPosition()
                                            If L = 0 Then
                                                .SetAppendPosition()
                                            ElseIf L = RecordCount - 1 Then
                                                .ResetAppendPosition()
                                            End If

                                            ' Close is never replaced. Its value becomes
                                            ' prPrevologclose for the next record, or for the next
                                            ' symbol's first record.
                                            prPrevologclose = Convert.ToDouble(RS.GetValue("Close", L))
                                            .AppendValue(symbolName & "Close", prResult, prPrevologclose)

                                            .ResetAppendPosition()

                                            Dim strLabel As String = ""

                                            ' Intraday and minute periods put the time in the
                                            ' label; other periods show the date only.
                                            If Me.ActiveChart.PeriodType = Chart.Period.Intraday OrElse Me.ActiveChart.PeriodType = Chart.Period.Minute Then
                                                If Me.booBudistDate Then
                                                    ' The th-TH culture formats with the Thai Buddhist
                                                    ' calendar by default, so the two-digit year differs
                                                    ' from the Gregorian one.
                                                    strLabel = CDate(datetime).ToString("dd/MM/yy HH:mm:ss", New System.Globalization.CultureInfo("th-TH"))
                                                Else
                                                    strLabel = CDate(datetime).ToString("dd/MM/yy HH:mm:ss")
                                                End If
                                            Else
                                                If Me.booBudistDate Then
                                                    strLabel = CDate(datetime).ToString("dd/MM/yy", New System.Globalization.CultureInfo("th-TH"))
                                                Else
                                                    strLabel = CDate(datetime).ToString("dd/MM/yy")
                                                End If
                                            End If
                                            ' The label is attached to point RecordCount - 1, the
                                            ' newest record, of the ActiveSymbol's ".high" series,
                                            ' whichever symbol was just appended.
                                            AxStockChartX1.SetSerieProp("SET_SERIEPOINT_TIMESTAMP", ActiveChart.ActiveSymbol & ".high", False, 0, AxStockChartX1.RecordCount - 1, strLabel)

                                            If ActiveChart.AutoDisplayRealtimeRecord Then
                                                ''use for mode userdelete record.
                                                Try
                                                    ' With a limit of 100 and 100 records, 99 < 100, so
                                                    ' the oldest record is removed and StartLoadRecord
                                                    ' moves ahead, which keeps the window at the limit.
                                                    ' A limit of 0 skips removal and widens the visible
                                                    ' range by one instead. Failures here are ignored.
                                                    If ActiveChart.GetLimitRecord <> 0 AndAlso ActiveChart.GetLimitRecord - 1 < AxStockChartX1.RecordCount Then
                                                        AxStockChartX1.SetControlProp("REMOVE_FIRST_RECORD", True, 0, 0, CStr(0))
                                                        ActiveChart.StartLoadRecord += 1
                                                    Else
                                                        ActiveChart.LastVisibleRecord += 1
                                                        AxStockChartX1.LastVisibleRecord = ActiveChart.LastVisibleRecord
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            End If

                                            If ActiveChart.AutoPointlineToLastRecord Then
                                                ' The point line follows the control's new record
                                                ' count, so the vertical marker stays on the newest
                                                ' bar.
                                                ActiveChart.PointlineRecord = AxStockChartX1.RecordCount
                                                AxStockChartX1.SetVerticalRecord(ActiveChart.PointlineRecord)
                                            End If
                                        ElseIf CDbl(curDateTocom) = CDbl(CDate(datetime).ToString("yyyyMMddHHmmss")) Then
                                            'Add to finish record change
                                            bolChangeRecord = True

                                            ' Equal timestamp: the current bar is rewritten in
                                            ' place with the same NULL fallbacks, and nothing is
                                            ' appended.
                                            prOpen = Convert.ToDouble(RS.GetValue("Open", L))
                                            If prOpen = cr.NULL_VALUE Then
                                                prOpen = prPrevologclose
                                            Else
                                                prPrevologclose = Convert.ToDouble(RS.GetValue("Close", L))
                                            End If

                                            prHigh = Convert.ToDouble(RS.GetValue("High", L))
                                            If prHigh = cr.NULL_VALUE Then
                                                prHigh = prPrevologclose
                                            End If

                                            prLow = Convert.ToDouble(RS.GetValue("Low", L))
                                            If prLow = cr.NULL_VALUE Then
                                                prLow = prPrevologclose
                                            End If

                                            prPrevologclose = Convert.ToDouble(RS.GetValue("Close", L))
                                            ' Each of the four series is edited at the position
                                            ' given by AxStockChartX1.RecordCount; only the values
                                            ' change, not the timestamps.
                                            .EditValueByRecord(symbolName & "Open", AxStockChartX1.RecordCount, prOpen)
                                            .EditValueByRecord(symbolName & "High", AxStockChartX1.RecordCount, prHigh)
                                            .EditValueByRecord(symbolName & "Low", AxStockChartX1.RecordCount, prLow)
                                            .EditValueByRecord(symbolName & "Close", AxStockChartX1.RecordCount, prPrevologclose)

                                            If ActiveChart.AutoPointlineToLastRecord Then
                                                ActiveChart.PointlineRecord = AxStockChartX1.RecordCount
                                                AxStockChartX1.SetVerticalRecord(ActiveChart.PointlineRecord)
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try
                                Next
                            Next

                            ' A new bar marks every indicator PropertyChanged and refreshes it
                            ' with all five options on. A changed bar refreshes each indicator
                            ' with the second and fifth options off. DirectCast throws if
                            ' ObjProperty is not a cr, and the surrounding handler logs that.
                            If bolNewRecord Then

                                For Each curITech As Indicator In ActiveChart.Indicators

                                    Dim curTec As cr = Nothing
                                    curTec = DirectCast(curITech.ObjProperty, cr)
                                    curTec.PropertyChanged = True

                                    RefreshIndicator(DirectCast((curITech.ObjProperty), cr), True, True, True, True, True)

                                Next

                            ElseIf bolChangeRecord Then

                                For Each curITech As Indicator In ActiveChart.Indicators

                                    RefreshIndicator(DirectCast((curITech.ObjProperty), cr), True, False, True, True, False)
                                Next

                            End If

                            ' Once every symbol is processed, the max and min are recalculated
                            ' before AdjustPanelScale, so the panel scales take in the new values.
                            ' The timer then restarts. This block runs on every pass over panel 0,
                            ' even when no record changed.
                            .SetControlProp("RECALCULATE_MAX_MIN", True, 0, 0, "")
                            AdjustPanelScale()
                            tmUpdateGraph.Enabled = True
                            tmUpdateGraph.Start()
                        End If
                    Next
                End With

            Catch ex As Exception
                ' Logs any failure from the panel loop, outside the per-record handler, with the
                ' same fields as the other handlers.
                mdlGlobal.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            End Try
        Catch ex As Exception
            ' The outer handler catches failures raised before the inner block starts, such as in
            ' the local declarations, and logs them the same way.
            mdlGlobal.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

End Class
