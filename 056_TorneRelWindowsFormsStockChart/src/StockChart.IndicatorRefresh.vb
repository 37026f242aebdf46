' Recalculates a technical indicator and writes its result into the chart control, and builds the
' indicator context menus. RefreshIndicator picks the indicator's data source (the main chart data
' for the current scale, a matching overlay chart, or another symbol on the chart). It then sets
' the calculation and signal modes, recalculates when the changed inputs call for it, and copies
' each result field into the matching chart series. A full refresh writes the whole visible range,
' while a realtime refresh writes only the newest positions. CreateIndicatorContextMenu fills four
' menus from the global indicator groups and tags each item with its indicator symbol for the
' shared click handlers.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Serialization.Graph
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService
Imports System.IO.Compression
Imports System.Web.Services.Protocols
Imports TorneRel.Libraries.Compression
Imports System.ComponentModel
Imports TradeScriptLib
Imports TorneRel.Windows.Forms.StockChart.Chart
Imports System.Reflection
Imports RestSharp
Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Indicators Region"
#Region "Refresh"
    ''' <summary>
    ''' NewRecord marks the newest result record as one to append rather than edit. ChangedOHLC and
    ''' ChangedVolValue decide whether Calculate runs at all, and RefreshFromRealtime limits how
    ''' many series positions are written. Any exception is logged and not rethrown.
    ''' </summary>
    Public Sub RefreshIndicator(ByVal ObjIndProp As Technical, Optional ByVal RefreshFromRealtime As Boolean = False, Optional ByVal NewRecord As Boolean = False, Optional ByVal ChangedOHLC As Boolean = True, Optional ByVal ChangedVolValue As Boolean = True, Optional ByVal refreshTOCOM As Boolean = False)
        Try
            ' The Return sits inside the Try, so the Finally block still runs and clears
            ' Refreshing for this object.
            If ObjIndProp Is Nothing OrElse ObjIndProp.Refreshing Then Return
            ' The default source follows the first panel's scale type. The overlay and
            ' multi-symbol branches below may replace it.
            ObjIndProp.Db = GetDataIndicatorByScale(ActiveChart.Panels(0).ScaleType)
            Dim ServerDate As String
            ' An indicator whose Symbol is "SYMBOL" draws another symbol as an overlay. Its record
            ' set is taken from the overlay chart whose ActiveSymbol matches, using the same scale
            ' variant (percent change, percent change by tick, or plain data) as the first panel.
            If ObjIndProp.Symbol = "SYMBOL" Then
                For i As Integer = 0 To ActiveChartOverlay.Count - 1
                    If ActiveChartOverlay(i).ActiveSymbol = ObjIndProp.SymbolOverlay Then
                        If ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChange Then
                            ' RsOverlay is keyed by the upper-cased overlay symbol. An existing
                            ' entry is replaced, so repeated refreshes keep one record set per
                            ' symbol instead of failing on a duplicate key.
                            If ObjIndProp.RsOverlay.ContainsKey(ObjIndProp.SymbolOverlay.ToUpper) Then
                                ObjIndProp.RsOverlay(ObjIndProp.SymbolOverlay.ToUpper) = ActiveChartOverlay(i).DataPChg(ObjIndProp.SymbolSourceIndex).GetRecordSet()
                            Else
                                ObjIndProp.RsOverlay.Add(ObjIndProp.SymbolOverlay.ToUpper, ActiveChartOverlay(i).DataPChg(ObjIndProp.SymbolSourceIndex).GetRecordSet())
                            End If
                        ElseIf ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChangeByTic Then
                            If ObjIndProp.RsOverlay.ContainsKey(ObjIndProp.SymbolOverlay.ToUpper) Then
                                ObjIndProp.RsOverlay(ObjIndProp.SymbolOverlay.ToUpper) = ActiveChartOverlay(i).DataPChgTic(ObjIndProp.SymbolSourceIndex).GetRecordSet
                            Else
                                ObjIndProp.RsOverlay.Add(ObjIndProp.SymbolOverlay.ToUpper, ActiveChartOverlay(i).DataPChgTic(ObjIndProp.SymbolSourceIndex).GetRecordSet)
                            End If
                        Else
                            If ObjIndProp.RsOverlay.ContainsKey(ObjIndProp.SymbolOverlay.ToUpper) Then
                                ObjIndProp.RsOverlay(ObjIndProp.SymbolOverlay.ToUpper) = ActiveChartOverlay(i).Data(ObjIndProp.SymbolSourceIndex).GetRecordSet()
                            Else
                                ObjIndProp.RsOverlay.Add(ObjIndProp.SymbolOverlay.ToUpper, ActiveChartOverlay(i).Data(ObjIndProp.SymbolSourceIndex).GetRecordSet())
                            End If
                        End If
                    End If
                Next
                ' Without an overlay symbol there is nothing to draw, so the refresh stops before
                ' Refreshing is set.
                If ObjIndProp.SymbolOverlay = "" Then Exit Sub
                ObjIndProp.Name = ObjIndProp.SymbolOverlay
            End If
            ObjIndProp.Refreshing = True
            ' With a single symbol, Db keeps the scale-based source chosen above. With several
            ' symbols, the data whose symbol equals SourceName is used instead.
            If ActiveChart.Symbols.Count > 1 Then
                For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                    If ObjIndProp.SourceName = ActiveChart.Symbols(i) Then 'Gán thêm source data cho indicator overlay
                        ObjIndProp.Db = ActiveChart.Data(i)
                        Exit For
                    End If
                Next
            End If
            ' The source series is looked up by name and current scale only for non-custom
            ' sources. A custom source keeps the field it already holds.
            If ObjIndProp.SourceName <> "" AndAlso ObjIndProp.Source <> Technical.SourceTypes.Custom Then
                ObjIndProp.CustomFieldSource = ActiveChart.GetFieldBySerieName(ObjIndProp.SourceName, ActiveChart.Panels(0).ScaleType)
            End If
            If ObjIndProp.SourceName2 <> "" AndAlso ObjIndProp.Source <> Technical.SourceTypes.Custom Then
                ObjIndProp.CustomFieldSource2 = ActiveChart.GetFieldBySerieName(ObjIndProp.SourceName2, ActiveChart.Panels(0).ScaleType)
            End If
            ObjIndProp.IsNotNullResult = False
            ' The previous Result is kept so it can be disposed at the end if Calculate replaced
            ' it with a new record set.
            Dim tmpRs As Recordset = Nothing, IsCheckedRs As Boolean = False
            If Not ObjIndProp.Result Is Nothing Then tmpRs = ObjIndProp.Result
            Me.EventTicks = Now.Ticks
            ' A realtime tick on an unshifted indicator only needs the current data recalculated.
            ' A shifted indicator moves values across records, so it recalculates everything.
            If RefreshFromRealtime AndAlso ObjIndProp.Shifts = 0 Then
                ObjIndProp.CalculateMode = Technical.CalculationModes.CALCULATE_CURRENT_DATA
            Else
                ObjIndProp.CalculateMode = Technical.CalculationModes.CALCULATE_ALL
            End If
            If refreshTOCOM Then ObjIndProp.CalculateMode = Technical.CalculationModes.CALCULATE_ALL
            ' The date of the last record in the source data, as yyyy-MM-dd, is compared with the
            ' chart's server date to decide how signal prices are computed.
            ServerDate = CDate(ObjIndProp.Db.GetRecordSet.GetField("Date").Items(ObjIndProp.Db.GetRecordCount - 1)).ToString("yyyy-MM-dd")
            ' For example, a last record dated 2 days before the server date, or a current time
            ' past the close time, gives CAL_ALL_DAYS_NO_RESULT. A last record on the server date
            ' during trading hours gives CAL_ONLY_LAST_DAY. Both times are compared after
            ' GetDateValueSecondUnit converts them.
            If ServerDate <> ActiveChart.ServerDate OrElse GetDateValueSecondUnit(ActiveChart.CurrentTime) > GetDateValueSecondUnit(ActiveChart.CloseTime) Then
                ObjIndProp.SignalPriceMode = Technical.SignalPriceModes.CAL_ALL_DAYS_NO_RESULT
            Else
                ObjIndProp.SignalPriceMode = Technical.SignalPriceModes.CAL_ONLY_LAST_DAY
            End If
            ' DisplayAsNullValue is always the opposite of AllowNewsIR.
            If AllowNewsIR = False Then
                ObjIndProp.DisplayAsNullValue = True
            Else
                ObjIndProp.DisplayAsNullValue = False
            End If

            ' CDbl throws on a non-numeric LastUnderlying. That exception reaches the outer Catch,
            ' so the refresh is logged and abandoned before any series is written.
            If ObjIndProp.usingUnderlyingSymbol AndAlso ActiveChart.LastUnderlying <> "" Then
                ObjIndProp.CalculateValues.Add("LastUnderlying", CDbl(ActiveChart.LastUnderlying))
            End If

            Try
                ' For fund charts, only the listed fund statistics take the chart's period type,
                ' lower-cased, as their period. Other indicators and any exception here leave the
                ' refresh unaffected.
                If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolFund Then
                    Select Case ObjIndProp.Symbol.ToString.ToUpper.Trim
                        Case "ALPHA", "BETA", "DCT", "DD", "ER", "INFOR", "KTS", "MXD", "OMG", "PI", "PR", "RSQ", "SD", "SHR", "SKN", "STR", "UCAP", "VAR"
                            ObjIndProp.ChartPeriod = ActiveChart.PeriodType.ToString.ToLower.Trim
                        Case Else
                    End Select
                End If

            Catch ex As Exception

            End Try


            Try
                ' The "IC" indicator loads its formula from an .ini file named after strBIName
                ' under pathTrdescript, but only while it has no formula yet. A freshly loaded
                ' formula forces a full recalculation, because no earlier result matches it.
                If ObjIndProp.Symbol = "IC" Then
                    If ObjIndProp.strBIFormular = "" Then
                        Dim isExisted As Boolean = My.Computer.FileSystem.FileExists(pathTrdescript + "\" + ObjIndProp.strBIName + ".ini")
                        If isExisted Then
                            Dim Formula As String = My.Computer.FileSystem.ReadAllText(pathTrdescript + "\" + ObjIndProp.strBIName + ".ini")
                            ObjIndProp.strBIFormular = Formula
                            ObjIndProp.CalculateMode = Technical.CalculationModes.CALCULATE_ALL
                        End If

                    End If
                    ' If the object is not a TechnicalIC, the cast throws and the empty Catch
                    ' silently skips handing over TS_OUTPUT.
                    CType(ObjIndProp, TechnicalIC).TS_OUTPUT = Me.TS_OUTPUT
                End If

            Catch ex As Exception

            End Try

            Try
                ' "IEC" does the same lookup under pathBackTest but keeps the calculation mode
                ' chosen above, and its errors are logged rather than ignored.
                If ObjIndProp.Symbol = "IEC" Then
                    If ObjIndProp.strBIFormular = "" Then
                        Dim isExisted As Boolean = My.Computer.FileSystem.FileExists(pathBackTest + "\" + ObjIndProp.strBIName + ".ini")
                        If isExisted Then
                            Dim Formula As String = My.Computer.FileSystem.ReadAllText(pathBackTest + "\" + ObjIndProp.strBIName + ".ini")
                            ObjIndProp.strBIFormular = Formula
                        End If

                    End If
                    CType(ObjIndProp, TechnicalEC).TS_Backtest = Me.TS_Backtest
                End If

            Catch ex As Exception
                mdlGlobal.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            End Try

            If userLoadTemplate = False Then
                ' Calculate is skipped only when there is no new record, no OHLC change, and
                ' either the volume/value did not change or the indicator does not use it. Any
                ' other combination recalculates. While a template is loading, nothing is
                ' recalculated here.
                If (NewRecord = False AndAlso ChangedOHLC = False AndAlso (ChangedVolValue = False OrElse ObjIndProp.usingVolVal = False)) = False Then
                    ObjIndProp.Calculate()
                End If
            End If


            Dim rs As New Recordset
            rs = ObjIndProp.Result
            If Not ObjIndProp Is Nothing Then
                With Me.AxStockChartX1
                    Dim objIndicator As Indicator = ActiveChart.GetIndicatorByTechnical(ObjIndProp)
                    ' Series are updated only when the chart indicator found for this object holds
                    ' this exact object, compared by reference and not by name.
                    If objIndicator.ObjProperty Is ObjIndProp Then 'check dung indicator can refresh
                        If ObjIndProp.SourceName <> "" AndAlso ObjIndProp.Source <> Technical.SourceTypes.Custom Then
                            objIndicator.RefSource = ActiveChart.GetSourceIndicatorBySerieName(ObjIndProp.SourceName)
                        End If
                        Dim Seri As Serie
                        ' Result fields and indicator series are paired by index, and a pair is
                        ' written only when the field names agree. A mismatched pair is left
                        ' untouched.
                        For i = 0 To rs.Fields.Count - 1
                            Seri = objIndicator.Series(i)
                            If Seri.FieldName = rs.Fields(i).Fieldname Then
                                ' Styles are pushed to the control only after the indicator's
                                ' properties changed. PropertyChanged is reset after the loop, so
                                ' later tick refreshes skip this block.
                                If ObjIndProp.PropertyChanged Then
                                    If ObjIndProp.LineSeries(i).DisplayName <> "" Then
                                        .SetSerieProp("TITLE", Seri.Name, False, 0, 0, ObjIndProp.LineSeries(i).DisplayName)
                                        Seri.DisplayName = ObjIndProp.LineSeries(i).DisplayName
                                    End If
                                    .SetSerieProp("COLOR", Seri.Name, False, 0, ColorTranslator.ToOle(ObjIndProp.LineSeries(i).LineColor))
                                    Try
                                        ' When this line has no size of its own but the indicator
                                        ' has a global size, that size is copied to every line and
                                        ' the global one is cleared. After that, each line's own
                                        ' size is used. If reading the line fails, the
                                        ' indicator-level size is applied instead.
                                        If ObjIndProp.LineSeries(i).LineSize = Technical.LineSizes.None AndAlso ObjIndProp.LineSize <> Technical.LineSizes.None Then
                                            For ii = 0 To ObjIndProp.LineSeries.Count - 1
                                                ObjIndProp.LineSeries(ii).LineSize = ObjIndProp.LineSize
                                            Next
                                            ObjIndProp.LineSize = Technical.LineSizes.None
                                            .SeriesWeight(Seri.Name) = ObjIndProp.LineSeries(i).LineSize
                                        Else
                                            .SeriesWeight(Seri.Name) = ObjIndProp.LineSeries(i).LineSize
                                        End If
                                    Catch ex As Exception
                                        .SeriesWeight(Seri.Name) = ObjIndProp.LineSize
                                    End Try

                                    .SeriesTickVisible(Seri.Name) = ObjIndProp.TickVisibled
                                    .SeriesDecimalPlaces(Seri.Name) = ObjIndProp.DecimalPlaces

                                    ' The three color-by modes are each sent with SetSerieProp's
                                    ' remaining arguments omitted. The one named by
                                    ' DisplayUpDownType is then sent again with
                                    ' EnabledDisplayUpDownColor.
                                    .SetSerieProp("DISPLAY_COLOR_BY_CLOSE_PRICE", Seri.Name)
                                    .SetSerieProp("DISPLAY_COLOR_BY_ZERO", Seri.Name)
                                    .SetSerieProp("DISPLAY_COLOR_BY_VALUE", Seri.Name)
                                    If ObjIndProp.DisplayUpDownType <> "" Then
                                        .SetSerieProp(ObjIndProp.DisplayUpDownType, Seri.Name, ObjIndProp.EnabledDisplayUpDownColor)
                                    End If
                                End If

                                ' Buy and sell signal lines of indicators that support simulation
                                ' are shown only while simulation is on.
                                If ObjIndProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.VECTORX_SIGNAL_BUY OrElse ObjIndProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.VECTORX_SIGNAL_SELL Then
                                    If ObjIndProp.SupportSimulation Then
                                        .SeriesVisible(Seri.Name) = ObjIndProp.Simulation
                                    End If
                                End If

                                Seri.Data = rs.GetField(rs.Fields(i).Fieldname)
                                Dim CurrentIndex As Integer = 1
                                ' Maps result records to chart positions when the control shows
                                ' fewer records than the source holds. For example, 500 source
                                ' records and 300 shown give CurrentIndex 201, so record 201 goes
                                ' to position 1 and record 500 to position 300.
                                CurrentIndex = ActiveChart.Data(0).GetRecordCount - (AxStockChartX1.RecordCount) + 1
                                ' A realtime refresh normally visits only the last result record.
                                ' HHP and HLP start again from record 1, and the dPos check below
                                ' then skips records that fall before position 1.
                                If RefreshFromRealtime Then
                                    CurrentIndex = Seri.Data.GetRecordCount
                                    If ObjIndProp.Symbol = "HHP" OrElse ObjIndProp.Symbol = "HLP" Then
                                        CurrentIndex = 1
                                    End If
                                End If
                                Dim dFrom As Integer = .RecordCount
                                ' dFrom starts as the control's record count and is replaced by
                                ' the series' own count from GetObjectProp. For each record the
                                ' series holds beyond the result's count, REMOVE_LAST_SERIE is
                                ' sent once. Any failure keeps the current dFrom.
                                Try : dFrom = .GetObjectProp(9999, Seri.Name) : If dFrom > Seri.Data.GetRecordCount Then
                                        For xx As Integer = Seri.Data.GetRecordCount To dFrom - 1
                                            .SetControlProp("REMOVE_LAST_SERIE", True, 0, 0, Seri.Name)
                                        Next
                                    End If : Catch ex As Exception : End Try

                                Try
                                    ' The count is read again so the steps below use the value
                                    ' left after the removals.
                                    dFrom = .GetObjectProp(9999, Seri.Name)
                                Catch ex As Exception
                                End Try

                                If dFrom > Seri.Data.GetRecordCount Then 'xoa du lieu thua                                    
                                    ' If the series still holds more positions than the result,
                                    ' the surplus positions are overwritten with NULL_VALUE,
                                    ' walking down from dFrom to the result's record count.
                                    For xx As Integer = dFrom To Seri.Data.GetRecordCount Step -1
                                        .EditValueByRecord(Seri.Name, (xx - (CurrentIndex - 1)), Technical.NULL_VALUE)
                                    Next
                                End If
                                Dim dNewValue As Double
                                For RecordIndex As Integer = CurrentIndex To Seri.Data.GetRecordCount
                                    dNewValue = Technical.NULL_VALUE
                                    ' dPos counts back from dFrom by the distance to the last
                                    ' record. For example, with dFrom 300, no new record and 500
                                    ' result records, record 500 maps to 300 and record 499 to
                                    ' 299. NewRecord shifts every position up by one.
                                    Dim dPos As Integer = dFrom + If(NewRecord, 1, 0) - (Seri.Data.GetRecordCount - RecordIndex)
                                    If RefreshFromRealtime AndAlso RecordIndex < Seri.Data.GetRecordCount AndAlso dPos < 1 Then Continue For
                                    ' A disabled indicator still walks every record but writes
                                    ' NULL_VALUE, so its line is blanked rather than left stale.
                                    If ObjIndProp.Disabled Then 'Neu indicator bi disabled thi add vao gia tri NULL
                                        dNewValue = Technical.NULL_VALUE
                                    Else
                                        dNewValue = Seri.Data.GetValue(RecordIndex - 1)
                                    End If
                                    ' NaN results are treated like NULL_VALUE so they take the
                                    ' null path below.
                                    If Double.IsNaN(dNewValue) Then dNewValue = Technical.NULL_VALUE
                                    If dNewValue <> Technical.NULL_VALUE Then
                                        ' A realtime write puts the last result record at position
                                        ' dFrom as read above (after it when that record is new), and
                                        ' earlier records just before it. A new last record is
                                        ' appended at dFrom, and any other write edits its position
                                        ' in place.
                                        If RefreshFromRealtime Then
                                            If NewRecord AndAlso RecordIndex = Seri.Data.GetRecordCount Then
                                                .AppendValue(Seri.Name, dFrom, dNewValue)
                                            Else
                                                .EditValueByRecord(Seri.Name, dPos, dNewValue)
                                            End If
                                            ' Only the newest record of a buy or sell signal line
                                            ' raises AlertSimulation, with "B" or "S", the line
                                            ' color and the value. This needs both the indicator's
                                            ' Alert flag and the alert-simulation permission.
                                            If RecordIndex = Seri.Data.GetRecordCount AndAlso ObjIndProp.Alert AndAlso ChartPermission.EnabledAlertSimulate Then
                                                Select Case ObjIndProp.LineSeries(i).DisplayType
                                                    Case LineSerie.LineSerieTypes.VECTORX_SIGNAL_BUY
                                                        RaiseEvent AlertSimulation(ActiveChart.ActiveSymbol, ObjIndProp.Symbol, dNewValue, "B", ObjIndProp.LineSeries(i).LineColor)
                                                    Case LineSerie.LineSerieTypes.VECTORX_SIGNAL_SELL
                                                        RaiseEvent AlertSimulation(ActiveChart.ActiveSymbol, ObjIndProp.Symbol, dNewValue, "S", ObjIndProp.LineSeries(i).LineColor)
                                                End Select
                                            End If
                                        Else
                                            ' A full refresh edits positions the control already
                                            ' holds, below dFrom plus StartLoadRecord, and appends
                                            ' anything beyond. The target position is RecordIndex
                                            ' - (CurrentIndex - 1) in both cases.
                                            If RecordIndex < dFrom + ActiveChart.StartLoadRecord Then
                                                .EditValueByRecord(Seri.Name, (RecordIndex - (CurrentIndex - 1)), dNewValue)
                                            Else
                                                .AppendValue(Seri.Name, RecordIndex - (CurrentIndex - 1), dNewValue)
                                            End If
                                        End If
                                    Else
                                        ' Null values are written to the same positions as real
                                        ' values, so an older value there is cleared instead of
                                        ' left on the chart.
                                        If RefreshFromRealtime Then
                                            If NewRecord AndAlso RecordIndex = Seri.Data.GetRecordCount Then
                                                .AppendValue(Seri.Name, dFrom, Technical.NULL_VALUE)
                                            Else
                                                .EditValueByRecord(Seri.Name, dPos, Technical.NULL_VALUE)
                                            End If
                                        Else
                                            .EditValueByRecord(Seri.Name, (RecordIndex - (CurrentIndex - 1)), Technical.NULL_VALUE)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                    ObjIndProp.PropertyChanged = False
                    ' After the series are written, the signal price list (when its form exists),
                    ' the signal prices and the panel titles are rebuilt from the new values.
                    If Not frmSignalPriceData Is Nothing Then
                        frmSignalPriceData.RefreshList()
                    End If
                    CreateSignalPrice()
                    UpdatePanelTitle(False)
                End With

            End If

            rs = Nothing
            ' The old result is disposed only when Calculate produced a different record set. If
            ' the result object is reused, it stays alive.
            If Not tmpRs Is Nothing AndAlso Not tmpRs Is ObjIndProp.Result Then
                tmpRs.Dispose()
                tmpRs = Nothing
            End If
        Catch ex As Exception
            mdlGlobal.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)

        Finally
            ' Runs on every exit from the Try, including the early Return and Exit Sub. Setting
            ' ObjIndProp to Nothing only clears this ByVal parameter, not the caller's reference.
            If Not ObjIndProp Is Nothing Then ObjIndProp.Refreshing = False
            ObjIndProp = Nothing
        End Try
    End Sub


#End Region
#End Region

#Region "Sub New"




    ''' <summary>
    ''' For each indicator group, builds four menus with the group's name, each listing every
    ''' indicator in that group. ToolStrip1 and ToolStrip3 use ToolstripClick, while ToolStrip2 and
    ''' ToolStrip4 use ToolstripOverlayClick. The menus are then attached to the chart and indicator
    ''' context menus. The two custom/expert groups are skipped.
    ''' </summary>
    Private Sub CreateIndicatorContextMenu()
        Dim objIndGroup As IndicatorGroupProperty = Nothing
        Dim objIndProperty As IndicatorProperty = Nothing

        Try
            For Each objIndGroup In Me.TAGlobal.TechnicalGroups
                Dim ToolStrip1 As New ToolStripMenuItem
                Dim ToolStrip2 As New ToolStripMenuItem
                Dim ToolStrip3 As New ToolStripMenuItem
                Dim ToolStrip4 As New ToolStripMenuItem
                If objIndGroup.IndicatorGroupName = "Indicator Custom" OrElse objIndGroup.IndicatorGroupName = "Indicator Expert" Then
                    Continue For
                End If

                ToolStrip1.Text = objIndGroup.IndicatorGroupName
                ToolStrip2.Text = objIndGroup.IndicatorGroupName
                ToolStrip3.Text = objIndGroup.IndicatorGroupName
                ToolStrip4.Text = objIndGroup.IndicatorGroupName
                Dim cmd As String = ""
                For Each objIndProperty In objIndGroup.Indicators
                    ' A failure on one indicator skips only that indicator's items. The rest of
                    ' the group is still built.
                    Try
                        ' CommandList is asked for the dot-prefixed upper-case symbol. An empty
                        ' answer marks every copy of the item "(Optional)" and disables it.
                        cmd = CommandList.GetCommand("." & objIndProperty.IndicatorSymbol.ToUpper)
                        Dim tooltool1 As ToolStripItem
                        tooltool1 = ToolStrip1.DropDownItems.Add(objIndProperty.IndicatorName & " [." & objIndProperty.IndicatorSymbol & "]")
                        Dim tooltoolOver As ToolStripItem
                        tooltoolOver = ToolStrip3.DropDownItems.Add(objIndProperty.IndicatorName & " [." & objIndProperty.IndicatorSymbol & "]")
                        AddHandler tooltool1.Click, AddressOf ToolstripClick
                        AddHandler tooltool1.MouseHover, AddressOf ToolstripHover

                        AddHandler tooltoolOver.Click, AddressOf ToolstripClick
                        AddHandler tooltoolOver.MouseHover, AddressOf ToolstripHover
                        ' The Tag holds the indicator symbol for the click handlers to read, since
                        ' all items share the same two handlers.
                        tooltool1.Tag = objIndProperty.IndicatorSymbol
                        tooltoolOver.Tag = objIndProperty.IndicatorSymbol
                        If cmd = "" Then
                            tooltool1.Text = tooltool1.Text & " (Optional)"
                            tooltool1.Enabled = False
                            tooltoolOver.Text = tooltoolOver.Text & " (Optional)"
                            tooltoolOver.Enabled = False
                        End If
                        Dim tools2 As ToolStripItem
                        tools2 = ToolStrip2.DropDownItems.Add(objIndProperty.IndicatorName & " [." & objIndProperty.IndicatorSymbol & "]")
                        Dim tooltoolOverlay As ToolStripItem
                        tooltoolOverlay = ToolStrip4.DropDownItems.Add(objIndProperty.IndicatorName & " [." & objIndProperty.IndicatorSymbol & "]")
                        If cmd = "" Then
                            tools2.Text = tools2.Text & " (Optional)"
                            tools2.Enabled = False
                            tooltoolOverlay.Text = tooltoolOverlay.Text & " (Optional)"
                            tooltoolOverlay.Enabled = False
                        End If

                        AddHandler tools2.Click, AddressOf ToolstripOverlayClick
                        AddHandler tools2.MouseHover, AddressOf ToolstripHover

                        AddHandler tooltoolOverlay.Click, AddressOf ToolstripOverlayClick
                        AddHandler tooltoolOverlay.MouseHover, AddressOf ToolstripHover
                        tools2.Tag = objIndProperty.IndicatorSymbol
                        tooltoolOverlay.Tag = objIndProperty.IndicatorSymbol
                    Catch ex As Exception

                    End Try
                Next
                AddIndiactorToNewPanelToolStripMenuItem.DropDownItems.Add(ToolStrip3)
                AddIndicatorToActivePanelToolStripMenuItem.DropDownItems.Add(ToolStrip4)
                ContextIndicator2.Items.Add(ToolStrip2)
                ContextChart_AddIndicator.DropDownItems.Add(ToolStrip1)
                ContextChart_AddIndicatorMoving.DropDownItems.Add(ToolStrip2)
            Next
        Catch ex As Exception
            mdlGlobal.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Handles MouseHover for every indicator item created in CreateIndicatorContextMenu, and
    ''' performs no action.
    ''' </summary>
    Private Sub ToolstripHover(ByVal s As Object, ByVal e As System.EventArgs)

    End Sub


End Class
