' Rebuilds the stock chart control from the data held in ActiveChart. It clears the control's
' series and drawings, re-adds symbols and panels, and appends each bar's open, high, low and
' close for every symbol, copying bars into TradeScript output and backtest objects when script
' support is on. It then recreates indicators, restores panel bounds, merges saved drawing tools
' from other periods, re-anchors tools and annotations to the reloaded records, and applies the
' price style and visible range before raising completion events. User-action flags on the control
' (userChangePeriod, userLoadTemplate, booFlagUserDelete, ActiveChart.InsertRecords and others)
' decide which branches run, and most are reset in the Finally block. That block also reshows the
' control and ends loading if an exception stopped the rebuild part-way.
#Region "Imports"
Imports System.ComponentModel
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Windows.Forms.CustomGrid
Imports TorneRel.Windows.Forms.AxStockChartX_NET
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports TorneRel.Libraries.Serialization.Graph
#End Region 'Imports

#Region "StockChartControl"
Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Member Functions"


#Region "Chart Routine"
    '***************************************
    '**** KEY ROUTINES OF THE STOCK CHART
    '***************************************

    '------------------------------------------------------------------
    ' CREATE AND SETUP THE CHART
    ' FORMAL NAME: LoadChartProcess
    '------------------------------------------------------------------

#End Region 'Chart Routine

#Region "LoadChartProcess"
    ''' <summary>
    ''' Runs the whole rebuild in one call. A symbol queued in SymbolQueue while it runs is loaded
    ''' once the rebuild ends, and the Finally block runs on every exit, including the early TOCOM
    ''' return.
    ''' </summary>
    Private Sub LoadChartProcess()
        ' Set to True right after ChartLoading is switched on, and cleared only after the control
        ' is made visible again. The Finally block checks it so that an exception between those
        ' two points cannot leave the control hidden and in loading mode.
        Dim bChartPending As Boolean = False
        Try
            Try
                ' The flag is cleared before UpdateTOCOM runs, so the next call does a normal
                ' rebuild. Exit Sub still passes through the Finally block, which resets flags and
                ' raises its events, but bChartPending is still False there, so visibility is left
                ' alone.
                If Me.doRefreshTocom Then
                    Me.doRefreshTocom = False
                    UpdateTOCOM()
                    Exit Sub
                End If
            Catch ex As Exception
                ' If UpdateTOCOM throws, the error is logged and control falls through to a full
                ' rebuild instead of returning.
                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000001", ex)
            End Try

            ' Stays False for the whole rebuild. The Finally block sets it back to True.
            booStartUpGraph = False

            Dim i As Integer, r As Long, sSymbol As String, sSym As String, sActiveChartSymbol As String
            ' cValue holds the last close read and fills missing open, high and low values. It is
            ' set to zero only once, before the symbol loop, so the first bar of a later symbol
            ' can fall back to the previous symbol's last close.
            Dim jValue As Double, OpenValue As Double, hValue As Double, lValue As Double, cValue As Double, vValue As Double
            Dim p As Integer, sPeriod As String
            Dim nCount As Integer

            ' Suspend the chart operation (changing properties)
            If Me.ControlState <> mdlGlobal.ControlStates.Initializing Then

                ' A delete request sets two flags. booFlagUserDelete drives the StartDate reset,
                ' tool re-anchoring and the vertical record. booFlagUserDeleteTwo only suppresses
                ' the max/min recalculation in the Finally block. Both are cleared there.
                If Me.ControlState = mdlGlobal.ControlStates.UserPressDelete Then
                    Me.booFlagUserDelete = True
                    Me.booFlagUserDeleteTwo = True
                Else
                    ' Any request other than delete leaves full-screen indicator mode, both in the
                    ' local flag and on the control.
                    doFullScreenIndy = False
                    Me.AxStockChartX1.SetControlProp("FULLSCREEN_INDY", False, 0, 0, "")
                End If

                ' Stays UserRequestSymbol during the rebuild. It returns to Idle in the
                ' single-symbol branch below and always in the Finally block.
                Me.ControlState = mdlGlobal.ControlStates.UserRequestSymbol


                If ActiveChartOverlay IsNot Nothing Then
                    ActiveChartOverlay.Clear()
                End If
                ' Clears the record range used by incremental updates, so the next update does not
                ' use positions from the data being replaced.
                Me.recordStartUpdate = 0
                Me.recordEndUpdate = 0
                sActiveChartSymbol = ""

                Dim chartPriceStyleSelect As Chart.ChartPriceStyleType
                ' The price style is saved before the rebuild. If it is not Standard,
                ' ChangePriceStyle(False) runs after the bars and tools are reloaded, and
                ' ChangePriceStyle(True) runs later on.
                chartPriceStyleSelect = Me.ActiveChart.ChartPriceStyle

                sPeriod = ""
                Dim PreviousNumPanels As Integer


                ' The panel count is read before any series are removed. That many panels are
                ' re-added to the control, and the same count drives the series loop. If it is
                ' zero, no panel is added and no bar is appended.
                PreviousNumPanels = Me.ActiveChart.Panels.Count
                ' Stays CreatingChart until the series and indicators are rebuilt. It is set to
                ' Idle before SetChartProperties and again near the end.
                Me.ActiveChart.ChartState = Chart.ChartStateType.CreatingChart ' Update the chart state


                ' Reset to 1 before the tool offsets below, which subtract (StartLoadRecord - 1).
                ' With no change in between, that term is zero. The Finally block resets it to 1
                ' again.
                ActiveChart.StartLoadRecord = 1
                sSym = ""


                jValue = 0
                OpenValue = 0
                hValue = 0
                lValue = 0
                cValue = 0
                vValue = 0
                i = 0
                sSymbol = ""
                ' Copied before the symbol-type override below, so ChartType keeps the chart's own
                ' style even when a fixed style is then put on ActiveChart.
                ChartType = ActiveChart.ChartType

                ' The period is upper-cased only for SetPeriod. The period comparisons further
                ' down read PeriodTypeString directly and match lowercase literals.
                sPeriod = UCase(ActiveChart.PeriodTypeString)

                Me.ActiveStatus.MessageType = Status.MessageTypes.Normal
                Me.ActiveStatus.Message = "Preparing chart..."
                Me.ActiveStatus.ProgressCount = 100

                Me.AllowNewsIR = False

                With AxStockChartX1
                    ' ChartLoading and bChartPending are switched on together. On success they are
                    ' undone by the ChartLoading = False and VISIBLED = True steps near the end;
                    ' otherwise the Finally block undoes them.
                    .ChartLoading = True
                    bChartPending = True


                    ' Old series and drawings are removed first, so values appended below do not
                    ' add to the previous load. The control stays hidden until the rebuild is
                    ' complete.
                    .RemoveAllSeries()
                    .ClearDrawings()
                    .SetPeriod(sPeriod)
                    .SetControlProp("VISIBLED", False, 0, 0, "")

                    ' Symbols are re-registered in list order, so index i here lines up with the
                    ' INT_SYMBOL index used for ActiveChart.Data below.
                    .ResetSymbol()
                    For i = 0 To ActiveChart.Symbols.Count - 1
                        .AddSymbol(ActiveChart.Symbols.Item(i))
                    Next i

                    '03/01/14
                    If AutoChangePriceStyleByPeriod AndAlso ActiveChart.Symbols.Count = 1 AndAlso userChangePeriod Then
                        ' The period's configured price style is applied only when the auto option
                        ' is on, exactly one symbol is charted and the user changed the period.
                        ActiveChart.SelectPriceStyle(PeriodConfiguration(ActiveChart.PeriodType).PeriodPriceStyle)

                    End If

                    ' SymbolTypeFixStyle is keyed by the integer symbol type. When it has an
                    ' entry, that style replaces ActiveChart.ChartType for this symbol type.
                    If ActiveChart.ChartPermission.SymbolTypeFixStyle.ContainsKey(CInt(ActiveChart.ActiveSymbolType)) Then
                        ActiveChart.ChartType = CType(ActiveChart.ChartPermission.SymbolTypeFixStyle(CInt(ActiveChart.ActiveSymbolType)), Chart.ChartViewStyleType)
                    End If

                    AxStockChartX1.SetControlProp("SYMBOL_TYPE", False, 0, CInt(ActiveChart.ActiveSymbolType), "")

                    ' Create new panels if necessary
                    For p = 0 To PreviousNumPanels - 1
                        ' Restores the panel count the chart had before RemoveAllSeries, so
                        ' indicators and tools stored per panel index have panels to land on.
                        .AddChartPanel()
                    Next p


                    ' booBudistDate turns on the control's THAI_CALENDAR property. Below, it also
                    ' makes script dates go through FormatDateToJulianDate instead of
                    ' ToJulianDate.
                    If Me.booBudistDate Then
                        AxStockChartX1.SetControlProp("THAI_CALENDAR", True, 0, 0, "")
                    Else
                        AxStockChartX1.SetControlProp("THAI_CALENDAR", False, 0, 0, "")
                    End If

                    ' A failure while preparing the script objects is logged, and the bars are
                    ' still loaded into the chart.
                    Try

                        If Me.SupportTradescript Then
                            ' The script output object is created once and reused by later loads.
                            ' ClearRecords empties it at the start of every load.
                            If Me.TS_OUTPUT Is Nothing Then
                                Me.TS_OUTPUT = New TradeScriptLib.ScriptOutput
                                Me.TS_OUTPUT.License = "YOUR-TRADESCRIPT-LICENSE-KEY"
                            End If

                            TS_OUTPUT.ClearRecords()
                            ' sSymbol is reused here as a date string. A seed record with this
                            ' date and zero prices goes into TS_OUTPUT before any real bar.
                            ' TS_Backtest is cleared but gets no seed, so TS_OUTPUT ends up
                            ' holding one more record than TS_Backtest.
                            sSymbol = "2000-01-01"
                            Dim JulianDate As Double = 0.0

                            If Not Me.booBudistDate Then
                                ' The date is split with CDate into year, month and day strings
                                ' and hour, minute and second integers for ToJulianDate. CDate
                                ' parses with the current culture.
                                JulianDate = TS_OUTPUT.ToJulianDate(CDate(sSymbol).ToString("yyyy"), CDate(sSymbol).ToString("MM"), CDate(sSymbol).ToString("dd"), CInt(CDate(sSymbol).ToString("HH")), CInt(CDate(sSymbol).ToString("mm")), CInt(CDate(sSymbol).ToString("ss")), 1)
                            Else
                                JulianDate = FormatDateToJulianDate(sSymbol)
                            End If

                            TS_OUTPUT.AppendRecord(JulianDate, 0, 0, 0, 0, 0)
                            ' The backtest object is created lazily like TS_OUTPUT and only
                            ' cleared here. Its records come solely from the bar loop.
                            If SupportBackTest Then
                                If Me.TS_Backtest Is Nothing Then
                                    Me.TS_Backtest = New TradeScriptLib.Backtest
                                    Me.TS_Backtest.License = "YOUR-TRADESCRIPT-LICENSE-KEY"
                                End If
                                TS_Backtest.ClearRecords()
                            End If
                        End If
                    Catch ex As Exception
                        AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000002", ex)
                    End Try


                    For p = 0 To PreviousNumPanels - 1
                        ' All bar work happens when p is 0. Other panel indexes pass through the
                        ' loop without effect, so the data is loaded once however many panels
                        ' exist.
                        If p = 0 Then
                            ActiveChart.Panels(0).Title = ActiveChart.Title
                            ' Display the data for all symbols in the data array        
                            For INT_SYMBOL As Integer = 0 To ActiveChart.Symbols.Count - 1
                                ' Every symbol passes through AddSerieToChart before values are
                                ' appended for any of them.
                                AddSerieToChart(INT_SYMBOL)
                            Next INT_SYMBOL


                            For INT_SYMBOL As Integer = 0 To ActiveChart.Symbols.Count - 1

                                'Modify ic change symbol over loop 10/11/11
                                If ActiveChart.Symbols.Count > 0 Then
                                    ' Series names are the symbol, a dot and the field. A symbol X
                                    ' gets series X.Open, X.High, X.Low and X.Close, and every
                                    ' AppendValue below uses that prefix.
                                    sActiveChartSymbol = ActiveChart.Symbols.Item(INT_SYMBOL) & "."
                                Else
                                    sActiveChartSymbol = ActiveChart.ActiveSymbol
                                End If


                                'Modify 22/06/11
                                'FIX calculate % Change ไม่ขึ้น error 
                                '-----------------------------------

                                If ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChange Then
                                    ' On a percent-change scale, the percent values are computed
                                    ' first and RS reads the matching percent recordset. The
                                    ' PChangeByTic path uses the tick variant. Any other scale
                                    ' reads the raw data. RS is a shared field, so later code in
                                    ' this class sees the last symbol's recordset.
                                    ActiveChart.CalculateScalePChg(INT_SYMBOL, True, False)
                                    Me.RS = ActiveChart.DataPChg(INT_SYMBOL).GetRecordSet
                                ElseIf ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChangeByTic Then
                                    ActiveChart.CalculateScalePChg(INT_SYMBOL, False, True)
                                    Me.RS = ActiveChart.DataPChgTic(INT_SYMBOL).GetRecordSet
                                Else
                                    Me.RS = ActiveChart.Data(INT_SYMBOL).GetRecordSet
                                End If
                                '-----------------------------------
                                Try
                                    ' Simulation mode hides the newest bars. Walking back from the
                                    ' last row, each row moves into RS_SIM while the counter is
                                    ' below TextBoxSimCount, newest first, as
                                    ' "date;f1;f2;f3;f4;f5", and its Date item is removed. A count
                                    ' of 5 on 100 rows moves rows 99 to 95, five rows in all. Only
                                    ' the Date field shrinks, so the Date-count check at the top
                                    ' of the bar loop is what skips those rows. Non-numeric text
                                    ' makes CDbl throw on the first row; the catch logs it and
                                    ' RS_SIM stays empty.
                                    If Me.PanelSimTick.Visible Then
                                        Me.RS_SIM = New List(Of String)
                                        Dim intSimCount As Integer = 0
                                        For intIndex As Integer = Me.RS.Fields(0).Items.Count - 1 To 0 Step -1
                                            If CDbl(Me.TextBoxSimCount.Text) > intSimCount Then
                                                RS_SIM.Add(Me.RS.Fields(0).Items(intIndex) & ";" & Me.RS.Fields(1).Items(intIndex) & ";" & Me.RS.Fields(2).Items(intIndex) & ";" & Me.RS.Fields(3).Items(intIndex) & ";" & Me.RS.Fields(4).Items(intIndex) & ";" & Me.RS.Fields(5).Items(intIndex))
                                                Me.RS.Fields(0).Items.RemoveAt(intIndex)
                                            End If
                                            intSimCount = intSimCount + 1
                                        Next
                                        Me.LabelSimulate.Visible = True
                                    End If
                                Catch ex As Exception
                                    AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000003", ex)
                                End Try
                                Dim NxtVal As Integer = 0
                                ' The row count comes from the raw data, not from RS. The
                                ' Date-count check at the top of the loop skips any row that RS
                                ' does not hold, for example after simulation trimming or when a
                                ' percent recordset is shorter.
                                NxtVal = CInt(ActiveChart.Data(INT_SYMBOL).GetRecordCount)

                                ' These Decimal values carry one bar into the script engine. The
                                ' names do not match their contents: nAccRowDate holds the High,
                                ' nAccRowName the Low and nAccValue the Close.
                                Dim nAccRowDate As Decimal = 0
                                Dim nAccRowName As Decimal = 0
                                Dim nAccValue As Decimal = 0
                                Dim nAccOpen As Decimal = 0
                                Dim nAccVolumeIndy As Long = 0
                                Dim nAccDateIndy As Decimal = 0

                                For r = 0 To NxtVal - 1
                                    Try
                                        ' With 100 data rows and 5 rows moved to simulation, the
                                        ' Date field has 95 items, so rows 95 to 99 are skipped
                                        ' entirely.
                                        If r > RS.GetField("Date").Items.Count - 1 Then Continue For
                                        ' sSymbol is reused as the row's date text. Everything
                                        ' below keys off it.
                                        sSymbol = RS.GetField("Date").Items.Item(CInt(r))
                                        If r = 0 Then
                                            If Me.AlwayDisplayDefaultRecord OrElse Me.booFlagUserDelete Then
                                                ' Only the first row sets StartDate. It takes the
                                                ' text before the first space, which drops any time
                                                ' part. This happens when the always-default option
                                                ' is on or after a delete.
                                                ActiveChart.StartDate = sSymbol.Split(CChar(" "))(0)
                                            End If
                                        End If
                                        ' The numeric date from GetDateValue is the x value for
                                        ' all four appends of this row.
                                        jValue = mdlGlobal.GetDateValue(sSymbol)
                                        ' Get open value
                                        If r = 0 Then
                                            ' Each field's append is bracketed the same way: the
                                            ' first row calls SetAppendPosition first, and every
                                            ' append is followed by ResetAppendPosition. For High,
                                            ' Low and Close, the last row also resets before
                                            ' appending.
                                            .SetAppendPosition()
                                        End If
                                        ' A missing open (Technical.NULL_VALUE) takes the previous
                                        ' close. Otherwise cValue is refreshed from this row's
                                        ' Close before High and Low are read. So with open 12,
                                        ' close 11 and a missing high, the high becomes 11; with a
                                        ' missing open and a previous close of 10, the open
                                        ' becomes 10.
                                        OpenValue = CDbl(RS.GetValue("Open", CInt(r)))
                                        If OpenValue = Technical.NULL_VALUE Then
                                            OpenValue = cValue
                                        Else
                                            cValue = CDbl(RS.GetValue("Close", CInt(r)))
                                        End If
                                        .AppendValue(sActiveChartSymbol & "Open", jValue, OpenValue)
                                        ' Each bar is also appended to the script objects inside
                                        ' its own Try. A failure there drops only the script copy
                                        ' of this bar.
                                        If Me.SupportTradescript Then

                                            ' Reset every row so a date conversion failure cannot
                                            ' leave the previous bar's Julian date in place for
                                            ' the next append.
                                            nAccDateIndy = 0D

                                            Try
                                                If Not Me.booBudistDate Then
                                                    ' Same split-and-convert path as the seed record, so
                                                    ' script dates use one format for both.
                                                    nAccDateIndy = TS_OUTPUT.ToJulianDate(CDate(sSymbol).ToString("yyyy"), CDate(sSymbol).ToString("MM"), CDate(sSymbol).ToString("dd"), CInt(CDate(sSymbol).ToString("HH")), CInt(CDate(sSymbol).ToString("mm")), CInt(CDate(sSymbol).ToString("ss")), 1)
                                                Else
                                                    nAccDateIndy = FormatDateToJulianDate(sSymbol)
                                                End If
                                                nAccOpen = RS.GetValue("Open", CInt(r))
                                                nAccRowDate = RS.GetValue("High", CInt(r))
                                                nAccRowName = RS.GetValue("Low", CInt(r))
                                                nAccValue = RS.GetValue("Close", CInt(r))
                                                ' Volume goes through Int64 and then CInt for the
                                                ' script engine. A volume above 2,147,483,647 is
                                                ' capped at that value. Any other failure is logged
                                                ' and drops this bar from TS_OUTPUT and TS_Backtest
                                                ' only, so the script data and the chart can differ
                                                ' in length. Script values are passed as read,
                                                ' without the missing-value substitution used for
                                                ' the chart.
                                                nAccVolumeIndy = Math.Min(CType(RS.GetValue("Volume", CInt(r)), Int64), CLng(Integer.MaxValue))

                                                ' TS_OUTPUT and TS_Backtest receive identical values
                                                ' for each bar, converted to Double and the capped
                                                ' volume to Integer.
                                                TS_OUTPUT.AppendRecord(CDbl(nAccDateIndy), CDbl(nAccOpen), CDbl(nAccRowDate), CDbl(nAccRowName), CDbl(nAccValue), CInt(nAccVolumeIndy))
                                                If Me.SupportBackTest Then
                                                    TS_Backtest.AppendRecord(CDbl(nAccDateIndy), CDbl(nAccOpen), CDbl(nAccRowDate), CDbl(nAccRowName), CDbl(nAccValue), CInt(nAccVolumeIndy))
                                                End If
                                            Catch ex As Exception
                                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000004", ex)
                                            End Try
                                        End If

                                        ' The TFEX interest format wins when the active symbol is
                                        ' in oListOfTFEXInterest and a format exists for that
                                        ' type. Otherwise the format for the active symbol type is
                                        ' used, and nothing is set if neither exists. Both tests
                                        ' use the active symbol, not the loop's symbol, so every
                                        ' symbol's series get the same decimal places. The keys
                                        ' are symbol types converted to strings.
                                        If Not oListOfTFEXInterest Is Nothing AndAlso oListOfTFEXInterest.Contains(ActiveChart.ActiveSymbol) AndAlso Not ActiveChart.dictSymbolTypeFormatted Is Nothing AndAlso ActiveChart.dictSymbolTypeFormatted.ContainsKey(CStr(Chart.SymbolTypes.SymbolTFEXInterest)) Then
                                            .set_SeriesDecimalPlaces(sActiveChartSymbol & "High", ActiveChart.dictSymbolTypeFormatted(CStr(Chart.SymbolTypes.SymbolTFEXInterest)).DecimalPlace)
                                            .set_SeriesDecimalPlaces(sActiveChartSymbol & "Low", ActiveChart.dictSymbolTypeFormatted(CStr(Chart.SymbolTypes.SymbolTFEXInterest)).DecimalPlace)
                                            .set_SeriesDecimalPlaces(sActiveChartSymbol & "Open", ActiveChart.dictSymbolTypeFormatted(CStr(Chart.SymbolTypes.SymbolTFEXInterest)).DecimalPlace)
                                            .set_SeriesDecimalPlaces(sActiveChartSymbol & "Close", ActiveChart.dictSymbolTypeFormatted(CStr(Chart.SymbolTypes.SymbolTFEXInterest)).DecimalPlace)

                                        ElseIf Not ActiveChart.dictSymbolTypeFormatted Is Nothing AndAlso ActiveChart.dictSymbolTypeFormatted.ContainsKey(CStr(ActiveChart.ActiveSymbolType)) Then
                                            .set_SeriesDecimalPlaces(sActiveChartSymbol & "High", ActiveChart.dictSymbolTypeFormatted(CStr(ActiveChart.ActiveSymbolType)).DecimalPlace)
                                            .set_SeriesDecimalPlaces(sActiveChartSymbol & "Low", ActiveChart.dictSymbolTypeFormatted(CStr(ActiveChart.ActiveSymbolType)).DecimalPlace)
                                            .set_SeriesDecimalPlaces(sActiveChartSymbol & "Open", ActiveChart.dictSymbolTypeFormatted(CStr(ActiveChart.ActiveSymbolType)).DecimalPlace)
                                            .set_SeriesDecimalPlaces(sActiveChartSymbol & "Close", ActiveChart.dictSymbolTypeFormatted(CStr(ActiveChart.ActiveSymbolType)).DecimalPlace)
                                        End If

                                        .ResetAppendPosition()

                                        ' High value
                                        If r = 0 Then
                                            .SetAppendPosition()
                                        ElseIf r = NxtVal - 1 Then
                                            .ResetAppendPosition()
                                        End If

                                        ' A missing high takes cValue, which is this row's close
                                        ' when the open was present, or the previous close
                                        ' otherwise.
                                        hValue = CDbl(RS.GetValue("High", CInt(r)))

                                        If hValue = Technical.NULL_VALUE Then
                                            hValue = cValue
                                        End If
                                        .AppendValue(sActiveChartSymbol & "High", jValue, hValue)


                                        'Modify 22/02/11 Clear Label ที่ซ่อนอยู่
                                        Dim RecordTimestamp As String = ""
                                        ' Intraday and minute periods label points to the second.
                                        ' Other periods use the date only. For non-intraday
                                        ' periods both calendar branches call
                                        ' FormatDateForDateTimeServer with the same format; for
                                        ' intraday, the non-Buddhist path formats with CDate
                                        ' instead.
                                        If ActiveChart.PeriodType = Chart.Period.Intraday OrElse ActiveChart.PeriodType = Chart.Period.Minute Then
                                            If Me.booBudistDate Then
                                                RecordTimestamp = FormatDateForDateTimeServer(sSymbol, "dd/MM/yy HH:mm:ss")
                                            Else
                                                RecordTimestamp = CDate(sSymbol).ToString("dd/MM/yy HH:mm:ss")
                                            End If
                                        Else

                                            If Me.booBudistDate Then

                                                RecordTimestamp = FormatDateForDateTimeServer(sSymbol, "dd/MM/yy")
                                            Else
                                                RecordTimestamp = FormatDateForDateTimeServer(sSymbol, "dd/MM/yy")
                                            End If

                                        End If
                                        ' Only the High series gets per-point timestamps. The
                                        ' point index is the zero-based row r.
                                        .SetSerieProp("SET_SERIEPOINT_TIMESTAMP", sActiveChartSymbol & "High", False, 0, CInt(r), RecordTimestamp)

                                        .ResetAppendPosition()


                                        ' Low value
                                        If r = 0 Then
                                            .SetAppendPosition()
                                        ElseIf r = NxtVal - 1 Then
                                            .ResetAppendPosition()
                                        End If

                                        ' A missing low takes cValue, the same way as the high.
                                        lValue = CDbl(RS.GetValue("Low", CInt(r)))
                                        If lValue = Technical.NULL_VALUE Then
                                            lValue = cValue
                                        End If
                                        .AppendValue(sActiveChartSymbol & "Low", jValue, lValue)
                                        .ResetAppendPosition()


                                        ' Close value
                                        If r = 0 Then
                                            .SetAppendPosition()
                                        ElseIf r = NxtVal - 1 Then
                                            .ResetAppendPosition()
                                        End If
                                        ' The close is appended as read, with no missing-value
                                        ' substitution. It becomes cValue for the next row's
                                        ' fallbacks.
                                        cValue = CDbl(RS.GetValue("Close", CInt(r)))
                                        .AppendValue(sActiveChartSymbol & "Close", jValue, cValue)
                                        .ResetAppendPosition()
                                    Catch ex As Exception
                                        ' A failure on a row is logged, and the rest of that row's
                                        ' appends are skipped. The loop goes on, so a failed row
                                        ' can leave the four series with different point counts.
                                        AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000005", ex)
                                    End Try
                                Next r
                            Next INT_SYMBOL
                            ' End of dealing with symbol data arrays
                        End If

                    Next p
                End With

                ' Indicators are rebuilt from their stored Technical objects only after all price
                ' series exist. CreateSignalPrice runs only when at least one indicator exists.
                If ActiveChart.Indicators.Count > 0 Then
                    For i = 0 To ActiveChart.Indicators.Count - 1
                        CreateIndicator(CType(ActiveChart.Indicators(i).ObjProperty, Technical), ActiveChart.Indicators(i))
                    Next i
                    Call CreateSignalPrice()
                End If

                If Not Me.frmSignalPriceData Is Nothing Then
                    Me.frmSignalPriceData.RefreshList()
                End If


                '------------ END UPDATE SERIES
                ActiveChart.PointlineRecord = Me.AxStockChartX1.RecordCount
                ' The status bar gets the control's record count and current record once the bars
                ' and indicators are in place.
                Me.ActiveStatus.Recordcount = AxStockChartX1.RecordCount
                Me.ActiveStatus.CurrentRecord = AxStockChartX1.GetCurrentRecord()

                ActiveChart.ChartState = Chart.ChartStateType.Idle ' chart operation is complete

                ' SetChartProperties runs with the chart state already Idle.
                SetChartProperties(Nothing)

                Try

                    ' The default view is used unless a template is being loaded or the chart
                    ' keeps a fixed position, a compressed timescale or a period change. In the
                    ' template case, unless LoadingTemplateUseDefaultView is set, every record
                    ' from 1 to RecordCount is shown.
                    If Not Me.userLoadTemplate AndAlso (Not ActiveChart.UseFixedDisplayPosition AndAlso Not ActiveChart.userCompressingTimescale AndAlso Not ActiveChart.userChangePeriod) Then

                        DisplayDefaultView()
                    Else
                        If Not Me.LoadingTemplateUseDefaultView Then
                            AxStockChartX1.FirstVisibleRecord = 1
                            If ActiveChart.LastVisibleRecord > 0 Then
                                AxStockChartX1.LastVisibleRecord = AxStockChartX1.RecordCount
                            Else
                                AxStockChartX1.LastVisibleRecord = AxStockChartX1.RecordCount
                            End If
                        Else

                            DisplayDefaultView()
                        End If
                    End If
                Catch ex As Exception
                    AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000006", ex)
                End Try


                ' A saved LastVisibleRecord is restored only when the record count equals the
                ' count from the previous load and is not above the saved value. With 500 records
                ' both times and a saved last record of 500 it is restored; with a saved value of
                ' 480 it is not.
                If ActiveChart.LastVisibleRecord > 0 Then
                    If AxStockChartX1.RecordCount <= ActiveChart.LastVisibleRecord AndAlso ActiveChart.saveReorcount = AxStockChartX1.RecordCount Then
                        AxStockChartX1.LastVisibleRecord = CInt(ActiveChart.LastVisibleRecord)
                    End If
                End If
                ' Stores this load's record count for the comparison above on the next load.
                ActiveChart.saveReorcount = AxStockChartX1.RecordCount

                ' The display limit comes from ActiveChart.MaxRecords and is passed as the integer
                ' argument.
                AxStockChartX1.SetControlProp("MAX_DISPLAY_RECORDS", False, 0, CInt(ActiveChart.MaxRecords), CStr(0))

                For p = 0 To ActiveChart.Panels.Count - 1

                    '#1977
                    If ActiveChart.Panels(p).PanelY1 < 0 Then
                        ' A negative stored bound is a value relative to HeightTemp: -v becomes v
                        ' times HeightTemp. The converted value is written back into the panel.
                        ActiveChart.Panels(p).PanelY1 = ActiveChart.Panels(p).PanelY1 * -1 * Me.HeightTemp
                    End If
                    If ActiveChart.Panels(p).PanelY2 < 0 Then
                        ActiveChart.Panels(p).PanelY2 = ActiveChart.Panels(p).PanelY2 * -1 * Me.HeightTemp
                    End If

                    ' Bounds go to the control only when the top is above the bottom. Otherwise
                    ' the control keeps its own layout for that panel.
                    If ActiveChart.Panels(p).PanelY1 < ActiveChart.Panels(p).PanelY2 Then
                        AxStockChartX1.set_PanelY1(p, CInt(ActiveChart.Panels(p).PanelY1))
                        AxStockChartX1.set_PanelY2(p, CInt(ActiveChart.Panels(p).PanelY2))

                    End If
                Next


                '#3716 Add Feature Mark All
                '#4182 Add Paste
                For Each oPanel As Panel In ActiveChart.Panels
                    ' Snapshot of the panel's tools before saved tools are merged in. The Catch
                    ' for this Try puts it back.
                    Dim lstPanelTools As New List(Of Tool)(oPanel.Tools)

                    Try

                        ' Named periods map to codes from 1000 for day to 5000 for year. Any other
                        ' period string passes through as is and must be numeric for the CInt
                        ' calls below; if it is not, the Catch restores this panel's tools. A
                        ' smaller code is treated as a shorter period in the comparisons below.
                        Dim aAbbKey As String = ""
                        If ActiveChart.PeriodTypeString = "day" Then
                            aAbbKey = "1000"
                        ElseIf ActiveChart.PeriodTypeString = "week" Then
                            aAbbKey = "2000"
                        ElseIf ActiveChart.PeriodTypeString = "month" Then
                            aAbbKey = "3000"
                        ElseIf ActiveChart.PeriodTypeString = "quarter" Then
                            aAbbKey = "4000"
                        ElseIf ActiveChart.PeriodTypeString = "year" Then
                            aAbbKey = "5000"
                        Else
                            aAbbKey = ActiveChart.PeriodTypeString
                        End If

                        ' dictToolsSymbol is keyed by "symbol:code" and maps tool keys to saved
                        ' tools carrying a PanelIndex and ToolName. Only the first symbol is used.
                        ' If Symbols is empty this throws, and the panel's tools are restored.
                        sSym = ActiveChart.Symbols(0) & ":" & aAbbKey
                        ' When tools were saved for exactly this symbol and period, they are
                        ' merged directly, and tools saved for other periods of the same symbol
                        ' are then projected onto this one.
                        If dictToolsSymbol.ContainsKey(sSym) Then

                            Try

                                For Each aAbbSymbolKey As String In dictToolsSymbol(sSym).Keys
                                    ' Tools for this panel are added unless a tool with the same
                                    ' name is already there. A name match jumps to ZZZ00, which
                                    ' also ends the scan of the remaining tools under this key.
                                    If ActiveChart.Panels.IndexOf(oPanel) = dictToolsSymbol(sSym)(aAbbSymbolKey).PanelIndex Then
                                        For index As Integer = 0 To oPanel.Tools.Count - 1
                                            If oPanel.Tools(index).ToolName = dictToolsSymbol(sSym)(aAbbSymbolKey).ToolName Then
                                                GoTo ZZZ00
                                            End If
                                        Next
                                        oPanel.Tools.Add(dictToolsSymbol(sSym)(aAbbSymbolKey))
                                    End If
                                Next

                            Catch ex As Exception
                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000007", ex)
                            End Try

' Reached after the merge loop finishes or after a duplicate name ends it early.
ZZZ00:
                            'จุดเก็บเครื่องมือของสัญลักษณ์อื่นที่ต้องการนำมาพล็อท
                            Try

                                ' Tools saved for the same symbol under another period are
                                ' projected with calToolDifPeriod, passing the smaller of the two
                                ' codes. On a weekly chart (2000), tools from the daily key use
                                ' 1000, and tools from the monthly key use 2000.
                                For Each tSymbol As String In dictToolsSymbol.Keys
                                    If tSymbol.Split(CChar(":"))(0) = ActiveChart.Symbols(0) Then
                                        For Each tSymbolKey As String In dictToolsSymbol(tSymbol).Keys
                                            Try
                                                If ActiveChart.Panels.IndexOf(oPanel) = dictToolsSymbol(tSymbol)(tSymbolKey).PanelIndex AndAlso tSymbol <> sSym Then
                                                    For index As Integer = 0 To oPanel.Tools.Count - 1
                                                        If oPanel.Tools(index).ToolName = dictToolsSymbol(tSymbol)(tSymbolKey).ToolName Then
                                                            ' Jumping to ZZZ1, just before Next, skips this tool
                                                            ' and moves to the next one.
                                                            GoTo ZZZ1
                                                        End If
                                                    Next
                                                    Dim xPeriodTool As Integer = CInt(aAbbKey)
                                                    If CInt(tSymbol.Split(CChar(":"))(1)) < CInt(aAbbKey) Then
                                                        xPeriodTool = CInt(tSymbol.Split(CChar(":"))(1))
                                                    End If

                                                    ' A trace message is sent before each projection.
                                                    ' Failures for a single tool go through
                                                    ' SendErrorMessage instead of the error log, and the
                                                    ' loop continues.
                                                    SendErrorMessage("calToolDifPeriod Tool  " & tSymbolKey, "")
                                                    calToolDifPeriod(oPanel, dictToolsSymbol(tSymbol)(tSymbolKey), aAbbKey, xPeriodTool)


                                                End If
                                            Catch ex As Exception
                                                SendErrorMessage("dictToolsSymbol Tool  " & tSymbolKey, ex.Message)
                                            End Try
ZZZ1:
                                        Next
                                    End If
                                Next
                            Catch ex As Exception
                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000008", ex)
                            End Try

                            'เพิ่มเส้นความถี่ที่เหนือกว่า/purpose set period start  12/02/11
                        ElseIf autoToolChangePeriod Then
                            ' No tools are saved for this exact period. The first key in
                            ' dictionary order whose period code is below the current one is
                            ' chosen, and keys of any symbol count. Tools are then projected only
                            ' from the first symbol's key at that period. If that key is absent,
                            ' nothing is projected in this step.
                            Dim nextPeriod As Integer = CInt(aAbbKey)
                            For Each ToolSymbolKey As String In dictToolsSymbol.Keys
                                If CInt(ToolSymbolKey.Split(CChar(":"))(1)) < CInt(aAbbKey) Then
                                    nextPeriod = CInt(ToolSymbolKey.Split(CChar(":"))(1))
                                    Exit For
                                End If
                            Next
                            If nextPeriod < CInt(aAbbKey) Then
                                For Each ToolSymbolKey As String In dictToolsSymbol.Keys
                                    If ToolSymbolKey = ActiveChart.Symbols(0) & ":" & CStr(nextPeriod) Then

                                        For Each aToolName As String In dictToolsSymbol(ToolSymbolKey).Keys

                                            calToolDifPeriod(oPanel, dictToolsSymbol(ToolSymbolKey)(aToolName), aAbbKey, nextPeriod)

                                        Next
                                        Exit For

                                    End If

                                Next
                            Else

                                ' No shorter period was found. Tools from the first key of the
                                ' current symbol are projected with the current period code.
                                For Each ToolSymbolKey As String In dictToolsSymbol.Keys
                                    If ToolSymbolKey.Split(CChar(":"))(0) = ActiveChart.Symbols(0) Then

                                        For Each aToolName As String In dictToolsSymbol(ToolSymbolKey).Keys

                                            calToolDifPeriod(oPanel, dictToolsSymbol(ToolSymbolKey)(aToolName), aAbbKey, nextPeriod)

                                        Next
                                        Exit For

                                    End If

                                Next

                            End If



                            '---------------------------------------------------------------------
                            'จุดเก็บเครื่องมือของสัญลักษณ์อื่นที่ต้องการนำมาพล็อท
                            Try

                                ' A further pass projects every other tool for this symbol and
                                ' panel. It skips tools whose own key equals the current
                                ' "symbol:code" text and tools whose name is already on the panel.
                                ' The passed period is the smaller of the two codes.
                                For Each tSymbol As String In dictToolsSymbol.Keys

                                    If tSymbol.Split(CChar(":"))(0) = ActiveChart.Symbols(0) Then
                                        For Each tSymbolKey As String In dictToolsSymbol(tSymbol).Keys
                                            Try
                                                If ActiveChart.Panels.IndexOf(oPanel) = dictToolsSymbol(tSymbol)(tSymbolKey).PanelIndex AndAlso tSymbolKey <> ActiveChart.Symbols(0) & ":" & aAbbKey Then
                                                    For index As Integer = 0 To oPanel.Tools.Count - 1
                                                        If oPanel.Tools(index).ToolName = dictToolsSymbol(tSymbol)(tSymbolKey).ToolName Then
                                                            ' As with ZZZ1, this skips only the current tool.
                                                            GoTo ZZZ2
                                                        End If
                                                    Next
                                                    nextPeriod = CInt(aAbbKey)
                                                    If CInt(tSymbol.Split(CChar(":"))(1)) < CInt(aAbbKey) Then
                                                        nextPeriod = CInt(tSymbol.Split(CChar(":"))(1))
                                                    End If


                                                    calToolDifPeriod(oPanel, dictToolsSymbol(tSymbol)(tSymbolKey), aAbbKey, nextPeriod)


                                                End If
                                            Catch ex As Exception
                                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000009", ex)
                                            End Try
ZZZ2:
                                        Next
                                    End If

                                Next


                            Catch ex As Exception
                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000010", ex)
                            End Try


                        End If

                    Catch ex As Exception

                        ' Any failure in the merge above resets this panel's tool list to the
                        ' tools it held before the merge, before logging.
                        oPanel.Tools.Clear()
                        oPanel.Tools.AddRange(lstPanelTools)
                        AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000011", ex)
                    End Try


                    ' Create Line Study
                    For Each aTool As Tool In oPanel.Tools
                        ' Counts every tool visited on every panel, including skipped buy and sell
                        ' lines. A non-zero total sends UPDATE_TOOL_POSITION after the chart is
                        ' shown again.
                        nCount = nCount + 1
                        If aTool.ToolType = LineStudy.Horizontal Then
                            ' Colours go to the control as OLE colour values, converted to
                            ' UInteger.
                            Dim ilColor As Integer = CInt(System.Drawing.ColorTranslator.ToOle(aTool.LineColor))
                            AxStockChartX1.AddLineStudy(CInt(aTool.ToolType), oPanel.Index, aTool.ToolName, CInt(aTool.StartRecord), aTool.StartValue, CInt(aTool.EndRecord), aTool.EndValue, CUInt(ilColor), CInt(aTool.LineStyle), CInt(aTool.LineWeight))
                            ' Horizontal lines use their stored records unchanged. Their
                            ' start-value display flag is applied by name right after creation.
                            AxStockChartX1.SetObjectProp("DISPLAY_START_VALUE", 604, aTool.ToolName, aTool.DisplayStartValue, 0, 0, "")

                        ElseIf aTool.ToolType = LineStudy.BuyLine OrElse aTool.ToolType = LineStudy.SellLine Then
                            ' Buy and sell lines are neither added, positioned nor redrawn here.
                            Continue For
                        Else
                            Dim recordX As Integer
                            Dim XrecordCountLast As Integer
                            Dim periodStartRecord As Long = 0
                            recordX = CInt(aTool.StartRecord - ActiveChart.StartLoadRecord)
                            periodStartRecord = GetDateValue(ActiveChart.Data(0).GetRecordSet.GetField("Date").Items(0))
                            recordX = 1
                            XrecordCountLast = CInt(aTool.EndRecord - aTool.StartRecord)

                            Try
                                Try


                                    ' RecordCountFormSimple holds the data length when the tool
                                    ' was placed. If that length changed, the difference moves
                                    ' every x anchor. A tool saved at 500 records and now shown on
                                    ' 480 has RecordReduce 20, so StartRecord 300 becomes 280.
                                    ' Non-zero InsertRecords replaces that shift with a forward
                                    ' shift.
                                    If aTool.RecordCountFormSimple <> 0 Then


                                        If aTool.RecordCountFormSimple <> ActiveChart.Data(0).GetRecordCount Then


                                            '#5721
                                            '10/11/11
                                            Dim RecordReduce As Integer = 0


                                            RecordReduce = CInt(aTool.RecordCountFormSimple - ActiveChart.Data(0).GetRecordCount)

                                            ' The new length is stored so the next load does not
                                            ' apply the same shift again.
                                            aTool.RecordCountFormSimple = CInt(ActiveChart.Data(0).GetRecordCount)
                                            If ActiveChart.InsertRecords <> 0 Then
                                                aTool.StartRecord = aTool.StartRecord + ActiveChart.InsertRecords
                                                aTool.EndRecord = aTool.EndRecord + ActiveChart.InsertRecords

                                                aTool.X3Value = aTool.X3Value + ActiveChart.InsertRecords
                                                aTool.X4Value = aTool.X4Value + ActiveChart.InsertRecords
                                                aTool.X5Value = aTool.X5Value + ActiveChart.InsertRecords
                                                aTool.X6Value = aTool.X6Value + ActiveChart.InsertRecords

                                                ' Setting userLoadTemplate and clearing
                                                ' booFlagUserDelete turns on the timestamp
                                                ' re-anchoring below for this and later tools in
                                                ' this load.
                                                userLoadTemplate = True
                                                booFlagUserDelete = False
                                            Else

                                                ' Subtracts the shrink and any load offset from
                                                ' every anchor, so all points of a multi-point tool
                                                ' move together.
                                                aTool.StartRecord = aTool.StartRecord - RecordReduce - (ActiveChart.StartLoadRecord - 1)

                                                aTool.EndRecord = aTool.EndRecord - RecordReduce - (ActiveChart.StartLoadRecord - 1)

                                                aTool.X3Value = aTool.X3Value - RecordReduce - (ActiveChart.StartLoadRecord - 1)
                                                aTool.X4Value = aTool.X4Value - RecordReduce - (ActiveChart.StartLoadRecord - 1)
                                                aTool.X5Value = aTool.X5Value - RecordReduce - (ActiveChart.StartLoadRecord - 1)
                                                aTool.X6Value = aTool.X6Value - RecordReduce - (ActiveChart.StartLoadRecord - 1)
                                                userLoadTemplate = True
                                                booFlagUserDelete = False
                                            End If
                                        End If
                                    Else


                                        ' Tools without a recorded length shift forward by
                                        ' InsertRecords, the number of records added before the
                                        ' existing data. With 50 inserted, StartRecord 10 becomes
                                        ' 60. With none inserted, nothing changes.
                                        aTool.StartRecord = aTool.StartRecord + ActiveChart.InsertRecords
                                        aTool.EndRecord = aTool.EndRecord + ActiveChart.InsertRecords

                                        aTool.X3Value = aTool.X3Value + ActiveChart.InsertRecords
                                        aTool.X4Value = aTool.X4Value + ActiveChart.InsertRecords
                                        aTool.X5Value = aTool.X5Value + ActiveChart.InsertRecords
                                        aTool.X6Value = aTool.X6Value + ActiveChart.InsertRecords


                                    End If
                                    ' Saved timestamps take precedence over the offsets above.
                                    ' Each one is compared with every record's date in
                                    ' yyyyMMddHHmmss form, newest first, and the first match sets
                                    ' the anchor to index plus one to make it 1-based. With no
                                    ' match, the offset-based value stays.
                                    If userLoadTemplate AndAlso booFlagUserDelete = False Then
                                        Try

                                            '#3430 Modify Timestamp Format
                                            'URGENT!! Create Timestamp of only Session Charttype

                                            Try
                                                ' A timestamp of zero means none was stored, and the
                                                ' end record stays as computed above.
                                                If CStr(aTool.EndRecordTimestamp) <> "" Then
                                                    If aTool.EndRecordTimestamp <> 0 AndAlso booFlagUserDelete = False Then
                                                        For index As Integer = ActiveChart.Data(0).GetRecordSet.Fields(0).Items.Count - 1 To 0 Step -1
                                                            Dim xDate As String = GetCDate(ActiveChart.Data(0).GetRecordSet.Fields(0).Items(index), "yyyyMMddHHmmss", "")
                                                            If CStr(aTool.EndRecordTimestamp) = xDate Then
                                                                aTool.EndRecord = index + 1
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000012", ex)
                                            End Try
                                            Try
                                                '#3430 Modify Timestamp Format
                                                'URGENT!! Create Timestamp of only Session Charttype

                                                If CStr(aTool.StartRecordTimestamp) <> "" Then
                                                    ' Same lookup for the start anchor. A failure is
                                                    ' logged on its own, so the end anchor found above
                                                    ' is kept.
                                                    If aTool.StartRecordTimestamp <> 0 AndAlso booFlagUserDelete = False Then
                                                        For index As Integer = ActiveChart.Data(0).GetRecordSet.Fields(0).Items.Count - 1 To 0 Step -1
                                                            Dim xDate As String = GetCDate(ActiveChart.Data(0).GetRecordSet.Fields(0).Items(index), "yyyyMMddHHmmss", "")
                                                            If CStr(aTool.StartRecordTimestamp) = xDate Then
                                                                aTool.StartRecord = index + 1
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000013", ex)
                                            End Try
                                            Try
                                                '#3430 Modify Timestamp Format
                                                'URGENT!! Create Timestamp of only Session Charttype
                                                If aTool.ToolType = LineStudy.FiboTimePro OrElse aTool.ToolType = LineStudy.FiboPro OrElse aTool.ToolType = LineStudy.AndrewPitchFork OrElse aTool.ToolType = LineStudy.WaveAB OrElse aTool.ToolType = LineStudy.WaveNumber Then
                                                    ' Fibonacci, pitchfork and wave tools also re-anchor
                                                    ' their third point from EndTimeStamp2.
                                                    If aTool.EndTimeStamp2 <> "" AndAlso booFlagUserDelete = False Then
                                                        For index As Integer = ActiveChart.Data(0).GetRecordSet.Fields(0).Items.Count - 1 To 0 Step -1
                                                            Dim xDate As String = GetCDate(ActiveChart.Data(0).GetRecordSet.Fields(0).Items(index), "yyyyMMddHHmmss", "")
                                                            If aTool.EndTimeStamp2 = xDate Then
                                                                aTool.X3Value = index + 1
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If

                                                End If
                                            Catch ex As Exception
                                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-000014", ex)
                                            End Try
                                            ' Wave tools re-anchor the fourth point, and
                                            ' WaveNumber also the fifth and sixth. This block has
                                            ' no Try of its own, so a failure here is caught by
                                            ' the enclosing handler.
                                            If aTool.ToolType = LineStudy.WaveAB OrElse aTool.ToolType = LineStudy.WaveNumber Then
                                                If aTool.EndTimeStamp3 <> "" AndAlso booFlagUserDelete = False Then
                                                    For index As Integer = ActiveChart.Data(0).GetRecordSet.Fields(0).Items.Count - 1 To 0 Step -1
                                                        Dim xDate As String = GetCDate(ActiveChart.Data(0).GetRecordSet.Fields(0).Items(index), "yyyyMMddHHmmss", "")
                                                        If aTool.EndTimeStamp3 = xDate Then
                                                            aTool.X4Value = index + 1
                                                            Exit For
                                                        End If
                                                    Next

                                                    If aTool.ToolType = LineStudy.WaveNumber Then
                                                        For index As Integer = ActiveChart.Data(0).GetRecordSet.Fields(0).Items.Count - 1 To 0 Step -1
                                                            Dim xDate As String = GetCDate(ActiveChart.Data(0).GetRecordSet.Fields(0).Items(index), "yyyyMMddHHmmss", "")
                                                            If aTool.EndTimeStamp4 = xDate Then
                                                                aTool.X5Value = index + 1
                                                                Exit For
                                                            End If
                                                        Next

                                                        For index As Integer = ActiveChart.Data(0).GetRecordSet.Fields(0).Items.Count - 1 To 0 Step -1
                                                            Dim xDate As String = GetCDate(ActiveChart.Data(0).GetRecordSet.Fields(0).Items(index), "yyyyMMddHHmmss", "")
                                                            If aTool.EndTimeStamp5 = xDate Then
                                                                aTool.X6Value = index + 1
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception
                                            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-Tools1", ex)
                                        End Try
                                    End If
                                Catch ex As Exception
                                    AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-Tools2", ex)
                                End Try
                            Catch ex As Exception
                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-Tools3", ex)
                            End Try


                            Dim ilColor As Integer = CInt(System.Drawing.ColorTranslator.ToOle(aTool.LineColor))
                            ' The line study is created with the adjusted anchors, so re-anchoring
                            ' must finish before this call.
                            AxStockChartX1.AddLineStudy(CInt(aTool.ToolType), oPanel.Index, aTool.ToolName, CInt(aTool.StartRecord), aTool.StartValue, CInt(aTool.EndRecord), aTool.EndValue, CUInt(ilColor), CInt(aTool.LineStyle), CInt(aTool.LineWeight))
                        End If
                        ' Every tool that reaches this point, horizontal lines included, is placed
                        ' by name and then redrawn.
                        AxStockChartX1.SetObjectPosition(aTool.ToolType, aTool.ToolName, CInt(aTool.StartRecord), aTool.StartValue, CInt(aTool.EndRecord), aTool.EndValue)
                        RedrawLineStudy(aTool, False)
                    Next

                    ' Tools queued in RemoveTools are taken out only after the loop over Tools
                    ' ends, and the queue is then emptied.
                    For Each oRemoveTool As Tool In oPanel.RemoveTools
                        oPanel.Tools.Remove(oRemoveTool)
                    Next
                    oPanel.RemoveTools.Clear()

                    ' A compressed timescale shows up to the last record and clears its flag on
                    ' the first panel, so later panels in this loop see it as False.
                    If ActiveChart.userCompressingTimescale Then
                        AxStockChartX1.LastVisibleRecord = AxStockChartX1.RecordCount
                        ActiveChart.userCompressingTimescale = False
                    End If
                    For nAnotation As Integer = 0 To oPanel.AnotationsText.Count - 1
                        Dim oAnotation As AnotationText = CType(oPanel.AnotationsText(nAnotation), AnotationText)
                        Try

                            ' With the always-default option and a recorded length, an annotation
                            ' moves back by the shrink in data length; 480 saved and 450 now moves
                            ' it back 30. Otherwise it moves forward by InsertRecords.
                            If AlwayDisplayDefaultRecord AndAlso oAnotation.RecordCountFormSimple <> 0 Then
                                If oAnotation.RecordCountFormSimple <> ActiveChart.Data(0).GetRecordCount Then
                                    Dim RecordReduce As Integer = 0
                                    RecordReduce = CInt(oAnotation.RecordCountFormSimple - ActiveChart.Data(0).GetRecordCount)
                                    oAnotation.RecordCountFormSimple = CInt(ActiveChart.Data(0).GetRecordCount)
                                    oAnotation.StartRecord = oAnotation.StartRecord - RecordReduce
                                End If
                            Else
                                oAnotation.StartRecord = oAnotation.StartRecord + ActiveChart.InsertRecords
                            End If
                        Catch ex As Exception
                            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-Tools4", ex)
                        End Try

                        ' The text is created on the control first, and UpdateAnotation then
                        ' places it from the adjusted record.
                        AxStockChartX1.AddStaticText(oPanel.Index, oAnotation.Caption, oAnotation.Key, CUInt(System.Drawing.ColorTranslator.ToOle(oAnotation.ForeColor)), True, 0, 0)

                        UpdateAnotation(oAnotation)

                    Next
                Next


                ' The default volume indicator, or the fund defaults, is created only once.
                ' bCreateVolumeDefault is cleared right after.
                If Not Me.bCreateValueDefaultForFunds Then
                    If Me.bCreateVolumeDefault Then
                        Dim indyVolume As New TechnicalVolume
                        CType(indyVolume, Technical).TickVisibled = True
                        CreateIndicator(indyVolume, Nothing)
                        Me.bCreateVolumeDefault = False
                    End If
                Else
                    If Me.bCreateVolumeDefault Then

                        CreateIndicatorDefaultForFund()

                        Me.bCreateVolumeDefault = False
                    End If
                End If


                'CHANGE OCT 24, 2014
                'PREVENT THE VISIBLED RECORD REDUCE VIEWD ON BACKGROUND WHEN AUTO REFRESH
                Me.AdjustPanelScale()

                ' Controls are enabled before changing the draw state 
                If Me.userChangePeriod Then
                    ' A period change sends every panel back to automatic scaling, with major unit
                    ' and increment cleared both in the stored panels and on the control.
                    For p = 0 To ActiveChart.Panels.Count - 1
                        ActiveChart.Panels(p).AutoScale = True
                        ActiveChart.Panels(p).MajorUnit = 0
                        ActiveChart.Panels(p).Inc = 0
                        AxStockChart.SetYScaleMinTick(p, 0)
                        AxStockChart.ResetYScale(p)
                    Next
                End If

                DisplayScaleType()
                UpdatePanelTitle(True)

                ' Clears the last-record fields used by live updates, so the first update after
                ' the rebuild starts fresh.
                Me.RecordTimestamp = ""
                Me.RecordOpen = 0
                Me.RecordAccVolume = 0
                Me.RecordAccValue = 0
                If Not chartPriceStyleSelect = Chart.ChartPriceStyleType.Standard Then

                    Me.ChangePriceStyle(False)
                End If
                ' LoadSymbolCompleted is raised here and again after the queue handling, so
                ' handlers run twice on a full rebuild.
                RaiseEvent LoadSymbolCompleted()
                ' StartDate and EndDate are parsed with the yyyy-MM-dd format for the event
                ' arguments.
                RaiseEvent PeriodChanged(GetCDateObject(ActiveChart.StartDate, "yyyy-MM-dd"), GetCDateObject(ActiveChart.EndDate, "yyyy-MM-dd"))


                ActiveChart.ChartState = Chart.ChartStateType.Idle
                AxStockChartX1.ChartLoading = False

                ActiveChart.userChangePeriod = False

                ' Cleared so the insert shift on tools and annotations is applied only once.
                ActiveChart.InsertRecords = 0
                ' ===============================================================
                '  ใช้ reset scale ของกราฟมาตรฐาน ให้น้อย คือ เวลาสั่ง action chart change period
                '  จะใส่ค่าของรายการ max min ของ กราฟ หรือ panel นั้น
                '  แต่เวลากราฟมาตรฐานฟอนต์จะเบี๊ยว คือส่งผ่าน event อะไรไม่รู้เปลี่ยนแต่กราฟมาตรฐาน
                ' ===============================================================
                If ActiveChart.Symbols.Count > 1 Then

                    ' With more than one symbol, panel 0 becomes active, and its scale is applied
                    ' as percent change so the symbols share one axis.
                    ActiveChart.ActivePanel = ActiveChart.Panels(0)
                    UpdateScale(ActiveChart.ActivePanel.PanelMax, ActiveChart.ActivePanel.PanelMin, ActiveChart.ActivePanel.Inc, ActiveChart.ActivePanel.MajorUnit, ActiveChart.ActivePanel.AutoScale, Panel.UserScaleType.PChange)
                End If
                Try
                    ' Kagi and Renko in auto mode take their first parameter from panel 0's tick
                    ' size. ChangePriceStyle(True) then runs for every style.
                    If ActiveChart.CurrentPriceStyle.AutoParameter = True Then
                        Select Case ActiveChart.CurrentPriceStyle.Style
                            Case PriceStyle.PriceStyles.Kagi, PriceStyle.PriceStyles.Renko
                                ActiveChart.CurrentPriceStyle.Params(0) = GetChartPanelTick(0)

                        End Select
                    End If

                    Me.ChangePriceStyle(True)
                Catch ex As Exception
                    AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "- ActiveChart.CurrentPriceStyle().AutoParameter", ex)
                End Try

                Me.m_MouseWheel = False
                Me.ActiveStatus.MessageType = Status.MessageTypes.Normal
                Me.ActiveStatus.Message = "" 'Only for display in the chart's command panel at the bottom of the chart
                ' After a delete the vertical record is left where it is. Otherwise it moves to
                ' the last record.
                If Not Me.booFlagUserDelete Then
                    AxStockChartX1.SetVerticalRecord(AxStockChartX1.RecordCount)
                End If

                AxStockChartX1.SetControlProp("VISIBLED", True, 0, 0, "")
                ' Cleared only after the control is visible again, so the Finally block does not
                ' repeat these steps.
                bChartPending = False

                If nCount > 0 Then
                    AxStockChartX1.SetControlProp("UPDATE_TOOL_POSITION", False, 0, 0, "")
                End If


                Try
                    ' UserSetVisibleRecord acts once: in Standard style it applies
                    ' StartFirstVisibleRecord, raised to 1 when below 1, so 0 becomes 1.
                    ' Non-standard styles always use the default view.
                    If ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Standard Then
                        If Me.UserSetVisibleRecord Then
                            Me.UserSetVisibleRecord = False
                            If ActiveChart.StartFirstVisibleRecord < 1 Then
                                ActiveChart.StartFirstVisibleRecord = 1
                            End If

                            AxStockChartX1.FirstVisibleRecord = ActiveChart.StartFirstVisibleRecord
                            userLoadTemplate = False
                        End If
                    Else
                        DisplayDefaultView()
                    End If
                Catch ex As Exception
                    AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "- Fix Display Record", ex)
                End Try

                AxStockChartX1.Focus()

            End If


            ' This runs whatever the control state was at entry. A queued symbol is added and
            ' loaded, and the queue is then cleared.
            If Not SymbolQueue = "" Then
                ActiveStatus.Message = "Load symbol queued."
                Me.AddSymbol(SymbolQueue)
                Me.LoadSymbol(SymbolQueue, False, "", "", False)
                SymbolQueue = ""
            Else

                ' The symbol text skips empty entries but adds a comma after every entry except
                ' the last index. For entries A, B and an empty last entry, the result is "A,B,".
                If ActiveChart.Symbols.Count > 1 Then
                    Dim strSymbolText As String = ""
                    For i = 0 To ActiveChart.Symbols.Count - 1
                        If ActiveChart.Symbols(i) <> "" Then
                            strSymbolText = strSymbolText & ActiveChart.Symbols(i)
                            If Not i = ActiveChart.Symbols.Count - 1 Then
                                strSymbolText = strSymbolText & ","
                            End If
                        End If
                    Next i
                    ' Control.Invoke runs SetTextSymbol on the control's UI thread and waits for
                    ' it to finish.
                    Me.Invoke(New SetTextSymbolHandler(AddressOf Me.SetTextSymbol), strSymbolText)
                Else

                    ' With one symbol the control goes Idle. When linking is checked, a market
                    ' name chosen by symbol type is sent with the first symbol; types not listed
                    ' fall back to "SET".
                    Me.ControlState = mdlGlobal.ControlStates.Idle
                    If LinkToolStripMenuItem.Checked Then


                        Select Case ActiveChart.ActiveSymbolType
                            Case Chart.SymbolTypes.SymbolSET, Chart.SymbolTypes.SymbolSector, Chart.SymbolTypes.SymbolIndustry, Chart.SymbolTypes.SymbolSETV,
                                 Chart.SymbolTypes.SymbolSETIndex, Chart.SymbolTypes.SymbolSET50Index, Chart.SymbolTypes.SymbolSET100Index, Chart.SymbolTypes.SymbolMAIIndex,
                                 Chart.SymbolTypes.SymbolFormula, Chart.SymbolTypes.SymbolIndustryMAI
                                RaiseEvent StartGetWs(ActiveChart.Symbols(0), "SET")
                            Case Chart.SymbolTypes.SymbolTFEX, Chart.SymbolTypes.SymbolTFEXV, Chart.SymbolTypes.SymbolTFEXContinue, Chart.SymbolTypes.SymbolTFEXInterest, Chart.SymbolTypes.SymbolTFEXInterestContinue
                                RaiseEvent StartGetWs(ActiveChart.Symbols(0), "TFEX")
                            Case Chart.SymbolTypes.SymbolFund
                                RaiseEvent StartGetWs(ActiveChart.Symbols(0), "FUND")
                            Case Else
                                RaiseEvent StartGetWs(ActiveChart.Symbols(0), "SET")

                        End Select
                    End If

                    Me.Invoke(New SetTextSymbolHandler(AddressOf SetTextSymbol), ActiveChart.ActiveSymbol)
                End If
            End If
            RaiseEvent LoadSymbolCompleted()

            If Not Me.frmDataPoint Is Nothing Then
                Me.frmDataPoint.RefreshPanel()
            End If
            ' Subscribers receive the text of the last record after the rebuild.
            RaiseEvent UpdatedLastRecord(GetLastRecordString())

            gcCounter = gcCounter + 1
            ' A full collection runs on every tenth load that reaches here, and the counter then
            ' restarts at zero.
            If gcCounter Mod 10 = 0 Then
                GC.Collect()
                gcCounter = 0
            End If
            Try
                ' The chart's scale type follows panel 0, so the scale handling below acts only on
                ' panel 0.
                ActiveChart.ScaleType = CType(ActiveChart.Panels(0).ScaleType, Panel.UserScaleType)

            Catch ex As Exception
                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "- ActiveChart.ScaleType", ex)
            End Try

            If ActiveChart.ScaleType = Panel.UserScaleType.Log Then

                ' For a log scale, the scale is refreshed from the control's own max, min and tick
                ' for panel 0 before SCALE_TYPE is set and the control updated.
                UpdateScale(AxStockChartX1.GetMaxY(0), AxStockChartX1.GetMinY(0), AxStockChartX1.GetTickY(0), AxStockChartX1.get_YScaleMaxTick(0), ActiveChart.Panels(0).AutoScale, Panel.UserScaleType.Log)
                Me.AxStockChart.SetPanelProp("SCALE_TYPE", 0, False, 0, 2, "")
                Me.AxStockChart.Update()
            Else
                Try
                    Me.AxStockChart.SetPanelProp("SCALE_TYPE", 0, False, 0, CInt(ActiveChart.ScaleType), "")

                Catch ex As Exception
                    AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-Me.AxStockChart.SetPanelProp", ex)
                End Try
            End If

        Catch ex As Exception
            ' Logged here, and the Finally block still restores visibility and resets state.
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & "-นอกสุด", ex)
        Finally
            Try
                ' Reached only when an exception left the control hidden and in loading mode.
                If bChartPending Then
                    AxStockChartX1.ChartLoading = False
                    AxStockChartX1.SetControlProp("VISIBLED", True, 0, 0, "")
                End If
                ' Point and figure, Renko, three line break and Kagi follow the user control's own
                ' visibility. Their zoom is reset, auto parameters are recomputed, and panel 0's
                ' bounds are reapplied before the style is redrawn. This runs on every exit,
                ' including the TOCOM return.
                If ActiveChart.CurrentPriceStyle.Style = PriceStyle.PriceStyles.PointFigure OrElse ActiveChart.CurrentPriceStyle.Style = PriceStyle.PriceStyles.Renko OrElse ActiveChart.CurrentPriceStyle.Style = PriceStyle.PriceStyles.ThreeLineBreak OrElse ActiveChart.CurrentPriceStyle.Style = PriceStyle.PriceStyles.Kagi Then
                    AxStockChartX1.SetControlProp("VISIBLED", Me.Visible, 0, 0, "")
                    AxStockChartX1.ResetZoom()
                    If ActiveChart.CurrentPriceStyle.AutoParameter Then
                        ActiveChart.AutoPriceStylePointFigure()
                    End If
                    AxStockChartX1.set_PanelY1(0, CInt(ActiveChart.Panels(0).PanelY1))
                    AxStockChartX1.set_PanelY2(0, CInt(ActiveChart.Panels(0).PanelY2))
                    Me.ChangePriceStyle(True)
                End If
                ' These flags steer the branches above and are cleared on every exit, so one
                ' request's options do not carry into the next load.
                userLoadTemplate = False
                ActiveChart.ActiveAnotation = Nothing
                ActiveChart.StartLoadRecord = 1
                userChangePeriod = False
                usingKeyUpDown = False
                ActiveChart.userCompressingTimescale = False
                Me.ControlState = mdlGlobal.ControlStates.Idle
                ' Lets the request queue hand out its next item once this load has finished.
                Queue.GetDeQueue = True
                PanelCustomToolstrip.Visible = True
                SetQuickSelectPeriodMenu()
                booStartUpGraph = True
                ' After a delete, the max/min recalculation and update are skipped. Otherwise
                ' every autoscaled panel is recalculated.
                If Not booFlagUserDeleteTwo Then
                    For iPanel As Integer = 0 To ActiveChart.Panels.Count - 1
                        If ActiveChart.Panels(iPanel).AutoScale Then
                            AxStockChart.SetControlProp("RECALCULATE_MAX_MIN", True, 0, iPanel, "")
                        End If
                    Next
                    AxStockChart.Update()
                End If
                booFlagUserDeleteTwo = False
                booFlagUserDelete = False
                ' Each load of a TOCOM symbol ends by raising refreshTOCOM.
                If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTOCOM Then
                    RaiseEvent refreshTOCOM()
                End If
                RaiseEvent UpdateControllerSave()
                RefreshGraphCandle()
            Catch ex As Exception
                ' Errors inside the Finally block are logged with the message and
                ' GetErrorLineNumber's result, with no exception object passed.
                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            End Try
        End Try


    End Sub
#End Region


#End Region 'Member Functions

End Class
#End Region 'StockChartControl
