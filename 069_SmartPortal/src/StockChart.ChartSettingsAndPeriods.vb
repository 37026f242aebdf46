' Moves chart appearance and per-period history settings onto this form's wcStockChart1 control.
' CreatePeriodConfig picks the source. When the local chart-settings file exists and
' MainChartSetting is loaded, ApplyChartSetting copies colours, grid, font and period values from
' MainChartSetting, and the price-style list is copied after it. Otherwise SetPeriodFromAdmin
' builds period configurations from the Graph permission parameters. Both paths write the same
' seven PeriodConfiguration slots keyed by Chart.Period, and every method logs its own exceptions
' through AddErrorToLog instead of raising them.
#Region "Imports"
Imports System.IO
Imports System.Xml.Serialization
Imports TorneRel.Windows.Forms.StockChart.Chart
Imports TorneRel.Windows.Forms.StockChart

#End Region

Partial Public Class StockChart
    Inherits SmartPortal.frmMainModule

#Region "Variables"

    ''' <summary>
    ''' Copies MainChartSetting onto wcStockChart1 and its ActiveChart. Colours are stored as HTML
    ''' strings and converted with ColorTranslator.FromHtml, so "#FF0000" or "Red" both give red. A
    ''' string it cannot parse throws and jumps to the outer Catch, which leaves every later
    ''' assignment in this method undone, including ApplyChartProperties.
    ''' </summary>
    Private Sub ApplyChartSetting()
        Try
            With wcStockChart1
                .ChartBgColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.BgColor)
                .ChartForeColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.FontColor)
                .GridColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.GridColor)
                .ThreeDStyle = MainChartSetting.UseThreeDStyle
                .XGrid = MainChartSetting.XGrid
                .YGrid = MainChartSetting.YGrid
                .UseGradiantColor = MainChartSetting.UseGradiant
                .ChartGradiantTop = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.BgGradiantTop)
                .ChartGradiantBottom = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.BgGradiantBottom)
                .ActiveChart.BgPointlineBox = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.BGPointLineBoxColor)
                .ActiveChart.BgDateTimePointlineBox = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.DatePointLineBoxColor)
                .ActiveChart.BgOHLC = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.OHLCPointLineBoxColor)
                .ActiveChart.PanelTitleColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.PanelTitleColor)
                .ActiveChart.XScaleColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.XScaleColor)
                .ActiveChart.YScaleColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.YScaleColor)
                .ActiveChart.XGRID_TYPE = MainChartSetting.XTypeGrid
                .ActiveChart.YGRID_TYPE = MainChartSetting.YTypeGrid
                .autoShowMenuPanel = MainChartSetting.autoShowMenuPanel
                .autoMoveBoxValue = MainChartSetting.autoMoveBoxValue
                ' DecFontSizeValue takes FontSize, while ActiveChart.FontNormalSize further down
                ' takes the separate FontSizeNew setting, so the two sizes are configured
                ' independently.
                .DecFontSizeValue = MainChartSetting.FontSize
                ' AlwayDisplayDefaultRecord takes doAwayDefaultRecords, the same value later given
                ' to Controller, so the control and Controller agree on this flag.
                .AlwayDisplayDefaultRecord = MainChartSetting.doAwayDefaultRecords
                .ActiveChart.AutoDisplayRealtimeRecord = MainChartSetting.AutoDisplayRealtimeRecord
                .ActiveChart.UseLastTickUpDownColor = MainChartSetting.DisPlayLastTickUpDown

                .ActiveChart.useAutoSizeCandle = MainChartSetting.useAutoSizeCandle
                .autoToolChangePeriod = MainChartSetting.AutoToolChangePeriod

                .UpColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.UpColor)
                .DownColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.DownColor)
                .UseCandleOutline = MainChartSetting.UseCandleOutline
                .UpOutlineColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.UpOutlineColor)
                .DownOutlineColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.DownOutlineColor)
                .BarWidth = MainChartSetting.BarWidth
                .NoChgColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.NoChgColor)
                .UpBgOutlineColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.UpBgOutlineColor)
                .DownBgOutlineColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.DownBgOutlineColor)
                ' These three assignments have their own Try with an empty Catch. If one throws,
                ' the ones after it in this block are skipped, but the method goes on with
                ' DisplayAsRight and the period list instead of falling to the outer handler.
                Try
                    .ActiveChart.DateTypeXScale = MainChartSetting.DateTypeScaleX


                    .ActiveChart.ForeLastTickColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.ForeLastTickColor)
                    .ActiveChart.BGLastTickColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.BgLastTickColor)
                Catch ex As Exception

                End Try


                .ActiveChart.DisplayAsRight = MainChartSetting.AlignAsRight
                'Get setting period from file config instead of admin
                For i As Integer = 0 To MainChartSetting.ListOfPeriodConfigs.Count - 1
                    ' Each entry is matched on NamePeriod. A name outside the seven cases is
                    ' ignored. When two entries share a name, the later one wins because it
                    ' overwrites the same slot: entries DEFAULT_WEEK then DEFAULT_WEEK leave the
                    ' second entry's values on Period.WEEK.
                    Select Case MainChartSetting.ListOfPeriodConfigs(i).NamePeriod
                        Case Chart.TypePeriod.DEFAULT_DAY  'DAY  
                            ' A fresh PeriodConfig is built for each entry from that entry's
                            ' fields, with DisplayHistoricalUnit and PeriodPriceStyle cast by
                            ' CType to the control's PeriodUnits and PriceStyles types. The other
                            ' six cases build the same object and differ only in the slot they
                            ' write.
                            Dim period As New TorneRel.Windows.Forms.StockChart.PeriodConfig() With {
                                .DisplayHistorical = MainChartSetting.ListOfPeriodConfigs(i).DisplayHistorical,
                                .DisplayHistoricalUnit = CType(MainChartSetting.ListOfPeriodConfigs(i).DisplayHistoricalUnit, PeriodConfig.PeriodUnits),
                                .LimitLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadHistorical,
                                .MaxLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).MaxLoadHistorical,
                                .PeriodPriceStyle = CType(MainChartSetting.ListOfPeriodConfigs(i).PeriodPriceStyle, TorneRel.Windows.Forms.StockChart.PriceStyle.PriceStyles),
                                .LoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LoadHistorical, .LoadHistoricalUnit = MainChartSetting.ListOfPeriodConfigs(i).LoadHistoricalUnit,
                                .LimitLoadCompressHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadCompressHistorical
                            }
                            ' Assigning through the PeriodConfiguration indexer replaces whatever
                            ' configuration the DAY slot held before.
                            wcStockChart1.PeriodConfiguration(Chart.Period.DAY) = period

                        Case Chart.TypePeriod.DEFAULT_INTRADAY  'Intraday 
                            Dim period As New TorneRel.Windows.Forms.StockChart.PeriodConfig() With {
                                .DisplayHistorical = MainChartSetting.ListOfPeriodConfigs(i).DisplayHistorical,
                                .DisplayHistoricalUnit = CType(MainChartSetting.ListOfPeriodConfigs(i).DisplayHistoricalUnit, PeriodConfig.PeriodUnits),
                                .LimitLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadHistorical,
                                .MaxLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).MaxLoadHistorical,
                                .PeriodPriceStyle = CType(MainChartSetting.ListOfPeriodConfigs(i).PeriodPriceStyle, TorneRel.Windows.Forms.StockChart.PriceStyle.PriceStyles),
                                .LoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LoadHistorical, .LoadHistoricalUnit = MainChartSetting.ListOfPeriodConfigs(i).LoadHistoricalUnit,
                                .LimitLoadCompressHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadCompressHistorical
                            }
                            ' INTRADAY and Minute are separate slots; a DEFAULT_INTRADAY entry
                            ' fills only INTRADAY.
                            wcStockChart1.PeriodConfiguration(Chart.Period.INTRADAY) = period

                        ' DEFAULT_MINUTE (intraday history) maps to the Minute period.
                        ' SetPeriodFromAdmin uses the same mapping, so keep the two in step.
                        Case Chart.TypePeriod.DEFAULT_MINUTE 'IntradayHistorical
                            Dim period As New TorneRel.Windows.Forms.StockChart.PeriodConfig() With {
                                .DisplayHistorical = MainChartSetting.ListOfPeriodConfigs(i).DisplayHistorical,
                                .DisplayHistoricalUnit = CType(MainChartSetting.ListOfPeriodConfigs(i).DisplayHistoricalUnit, PeriodConfig.PeriodUnits),
                                .LimitLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadHistorical,
                                .MaxLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).MaxLoadHistorical,
                                .PeriodPriceStyle = CType(MainChartSetting.ListOfPeriodConfigs(i).PeriodPriceStyle, TorneRel.Windows.Forms.StockChart.PriceStyle.PriceStyles),
                                .LoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LoadHistorical, .LoadHistoricalUnit = MainChartSetting.ListOfPeriodConfigs(i).LoadHistoricalUnit,
                                .LimitLoadCompressHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadCompressHistorical
                            }
                            wcStockChart1.PeriodConfiguration(Chart.Period.Minute) = period

                        Case Chart.TypePeriod.DEFAULT_MONTH  'MONTH  
                            Dim period As New TorneRel.Windows.Forms.StockChart.PeriodConfig() With {
                                .DisplayHistorical = MainChartSetting.ListOfPeriodConfigs(i).DisplayHistorical,
                                .DisplayHistoricalUnit = CType(MainChartSetting.ListOfPeriodConfigs(i).DisplayHistoricalUnit, PeriodConfig.PeriodUnits),
                                .LimitLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadHistorical,
                                .MaxLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).MaxLoadHistorical,
                                .PeriodPriceStyle = CType(MainChartSetting.ListOfPeriodConfigs(i).PeriodPriceStyle, TorneRel.Windows.Forms.StockChart.PriceStyle.PriceStyles),
                                .LoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LoadHistorical, .LoadHistoricalUnit = MainChartSetting.ListOfPeriodConfigs(i).LoadHistoricalUnit,
                                .LimitLoadCompressHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadCompressHistorical
                            }
                            wcStockChart1.PeriodConfiguration(Chart.Period.MONTH) = period

                        Case Chart.TypePeriod.DEFAULT_QUARTER  'QUARTER
                            Dim period As New TorneRel.Windows.Forms.StockChart.PeriodConfig() With {
                                .DisplayHistorical = MainChartSetting.ListOfPeriodConfigs(i).DisplayHistorical,
                                .DisplayHistoricalUnit = CType(MainChartSetting.ListOfPeriodConfigs(i).DisplayHistoricalUnit, PeriodConfig.PeriodUnits),
                                .LimitLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadHistorical,
                                .MaxLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).MaxLoadHistorical,
                                .PeriodPriceStyle = CType(MainChartSetting.ListOfPeriodConfigs(i).PeriodPriceStyle, TorneRel.Windows.Forms.StockChart.PriceStyle.PriceStyles),
                                .LoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LoadHistorical, .LoadHistoricalUnit = MainChartSetting.ListOfPeriodConfigs(i).LoadHistoricalUnit,
                                .LimitLoadCompressHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadCompressHistorical
                            }
                            wcStockChart1.PeriodConfiguration(Chart.Period.QUARTER) = period


                        Case Chart.TypePeriod.DEFAULT_WEEK  'WEEK 
                            Dim period As New TorneRel.Windows.Forms.StockChart.PeriodConfig() With {
                                .DisplayHistorical = MainChartSetting.ListOfPeriodConfigs(i).DisplayHistorical,
                                .DisplayHistoricalUnit = CType(MainChartSetting.ListOfPeriodConfigs(i).DisplayHistoricalUnit, PeriodConfig.PeriodUnits),
                                .LimitLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadHistorical,
                                .MaxLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).MaxLoadHistorical,
                                .PeriodPriceStyle = CType(MainChartSetting.ListOfPeriodConfigs(i).PeriodPriceStyle, TorneRel.Windows.Forms.StockChart.PriceStyle.PriceStyles),
                                .LoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LoadHistorical, .LoadHistoricalUnit = MainChartSetting.ListOfPeriodConfigs(i).LoadHistoricalUnit,
                                .LimitLoadCompressHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadCompressHistorical
                            }
                            wcStockChart1.PeriodConfiguration(Chart.Period.WEEK) = period

                        Case Chart.TypePeriod.DEFAULT_YEAR  'YEAR
                            Dim period As New TorneRel.Windows.Forms.StockChart.PeriodConfig() With {
                                .DisplayHistorical = MainChartSetting.ListOfPeriodConfigs(i).DisplayHistorical,
                                .DisplayHistoricalUnit = CType(MainChartSetting.ListOfPeriodConfigs(i).DisplayHistoricalUnit, PeriodConfig.PeriodUnits),
                                .LimitLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadHistorical,
                                .MaxLoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).MaxLoadHistorical,
                                .PeriodPriceStyle = CType(MainChartSetting.ListOfPeriodConfigs(i).PeriodPriceStyle, TorneRel.Windows.Forms.StockChart.PriceStyle.PriceStyles),
                                .LoadHistorical = MainChartSetting.ListOfPeriodConfigs(i).LoadHistorical, .LoadHistoricalUnit = MainChartSetting.ListOfPeriodConfigs(i).LoadHistoricalUnit,
                                .LimitLoadCompressHistorical = MainChartSetting.ListOfPeriodConfigs(i).LimitLoadCompressHistorical
                            }
                            ' After the loop, any of the seven slots with no matching entry keeps
                            ' the configuration it already had.
                            wcStockChart1.PeriodConfiguration(Chart.Period.YEAR) = period
                    End Select

                Next
                ' Controller sits outside the With block, so it is not part of wcStockChart1; it
                ' gets the same flag as AlwayDisplayDefaultRecord above.
                Controller.doAwayDefaultRecords = MainChartSetting.doAwayDefaultRecords
                .ActiveChart.FontName = MainChartSetting.FontNameNew
                .ActiveChart.FontNormalSize = MainChartSetting.FontSizeNew
                .AutoChangePriceStyleByPeriod = MainChartSetting.AutoChangePriceStyleByPeriod
                .ActiveChart.calculateFiboLogscale = MainChartSetting.calculateFiboLogscale


                .ActiveChart.showPLTrendline = MainChartSetting.showPLTrendline
                .ActiveChart.showPLHorlizontal = MainChartSetting.showPLHorlizontal
                .ActiveChart.showPLFibonacciRet = MainChartSetting.showPLFibonacciRet
                .ActiveChart.showPLFibonacciPro = MainChartSetting.showPLFibonacciPro

                ' ApplyChartProperties runs after every assignment above, so it sees the full set
                ' of new values. An exception earlier in the outer Try skips it.
                .ApplyChartProperties()
            End With

        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the value from GetErrorLineNumber, e.g. "<type>, Void ApplyChartSetting() :
            ' <message>, <line>".
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the chart by passing the ".Refresh" command text to the chart's EnterCommand. Any
    ''' failure is logged and not passed on to the caller.
    ''' </summary>
    Public Overrides Sub GraphRefreshData()
        Try
            wcStockChart1.EnterCommand(".Refresh", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Chooses between the saved chart-settings file and the admin defaults, and applies exactly
    ''' one of them to wcStockChart1.
    ''' </summary>
    Private Sub CreatePeriodConfig()

        ' An exception anywhere in the file branch goes straight to the Catch, so the admin
        ' fallback is not run in that case either.
        Try
            ' FileExists only checks that the path is there; the values themselves come from
            ' MainChartSetting, which is why the next condition also tests it.
            Dim blnExistConfig As Boolean = My.Computer.FileSystem.FileExists(MainConfig.LocalConfigChartSetting)

            ' Both conditions are needed. A file with no loaded MainChartSetting, or a loaded
            ' setting with no file, falls through to the admin defaults.
            If blnExistConfig AndAlso MainChartSetting IsNot Nothing Then
                ' UseChartSetting records that the file path was chosen. It stays True even if
                ' ApplyChartSetting fails, because that method catches and logs its own
                ' exceptions.
                UseChartSetting = True
                Call ApplyChartSetting()
                ' Price styles are copied by position: entry i of ListPriceStyles overwrites
                ' ActiveChart.PriceStyles(i). The two lists must be in the same order, and the
                ' chart's list must have at least as many entries as the saved one.
                For i As Integer = 0 To MainChartSetting.ListPriceStyles.Count - 1
                    With wcStockChart1.ActiveChart.PriceStyles(i)

                        .AllowCandleOutline = MainChartSetting.ListPriceStyles(i).AllowCandleOutline
                        .AutoParameter = MainChartSetting.ListPriceStyles(i).AutoParameter
                        .ChartPriceStyle = MainChartSetting.ListPriceStyles(i).ChartPriceStyle
                        .DependOnVolume = MainChartSetting.ListPriceStyles(i).DependOnVolume
                        .DownBgOutlineColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.ListPriceStyles(i).DownBgOutlineColor)
                        .DownColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.ListPriceStyles(i).DownColor)
                        .DownOutlineColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.ListPriceStyles(i).DownOutlineColor)
                        .NoChgColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.ListPriceStyles(i).NoChgColor)
                        ' Params is held as a list in the settings; ToArray hands the chart a new
                        ' array rather than the settings list itself.
                        .Params = MainChartSetting.ListPriceStyles(i).Params.ToArray
                        .PriceStyleName = MainChartSetting.ListPriceStyles(i).PriceStyleName
                        .Style = MainChartSetting.ListPriceStyles(i).Style
                        .UpBgOutlineColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.ListPriceStyles(i).UpBgOutlineColor)
                        .UpColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.ListPriceStyles(i).UpColor)
                        .UpOutlineColor = System.Drawing.ColorTranslator.FromHtml(MainChartSetting.ListPriceStyles(i).UpOutlineColor)
                        .UseCandleOutline = MainChartSetting.ListPriceStyles(i).UseCandleOutline
                        .Weight = MainChartSetting.ListPriceStyles(i).Weight
                    End With
                Next
                ' Returning here skips SetPeriodFromAdmin, so file settings and admin defaults are
                ' never mixed on this path.
                Return
            End If
            'Load Default Value Period from Admin
            SetPeriodFromAdmin(wcStockChart1)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Fills period slots of the StockChart control passed in from the parameters of the Graph
    ''' permission entry. Being Shared, it uses no instance state of this form.
    ''' </summary>
    Public Shared Sub SetPeriodFromAdmin(ByRef StockChartControl As TorneRel.Windows.Forms.StockChart.StockChart)
        ' Period is reused across cases. Each case assigns a new PeriodConfig before filling it,
        ' so no two slots share one object.
        Dim Period As PeriodConfig = Nothing
        Try
            ' Parameters are matched by Name. A name that equals none of the seven TypePeriod
            ' member names is skipped, and a repeated name overwrites its slot with the later
            ' parameter's values.
            For Each param In dictPermission(FeatureType.Graph).ParamList
                Select Case param.Name
                    ' TypePeriod.DEFAULT_DAY.ToString gives the member name "DEFAULT_DAY", so the
                    ' admin parameter name has to spell the enum member to be picked up.
                    Case TypePeriod.DEFAULT_DAY.ToString
                        Period = New TorneRel.Windows.Forms.StockChart.PeriodConfig
                        ' SetValueToPeriod gets the parameter's Value together with the new
                        ' PeriodConfig. The slot is assigned only after that call returns.
                        SetValueToPeriod(param.Value, Period)
                        StockChartControl.PeriodConfiguration(Chart.Period.DAY) = Period
                    Case TypePeriod.DEFAULT_INTRADAY.ToString
                        Period = New TorneRel.Windows.Forms.StockChart.PeriodConfig
                        SetValueToPeriod(param.Value, Period)
                        StockChartControl.PeriodConfiguration(Chart.Period.INTRADAY) = Period
                    Case TypePeriod.DEFAULT_MINUTE.ToString
                        Period = New TorneRel.Windows.Forms.StockChart.PeriodConfig
                        SetValueToPeriod(param.Value, Period)
                        StockChartControl.PeriodConfiguration(Chart.Period.Minute) = Period
                    Case TypePeriod.DEFAULT_MONTH.ToString
                        Period = New TorneRel.Windows.Forms.StockChart.PeriodConfig
                        SetValueToPeriod(param.Value, Period)
                        StockChartControl.PeriodConfiguration(Chart.Period.MONTH) = Period
                    Case TypePeriod.DEFAULT_QUARTER.ToString
                        Period = New TorneRel.Windows.Forms.StockChart.PeriodConfig
                        SetValueToPeriod(param.Value, Period)
                        StockChartControl.PeriodConfiguration(Chart.Period.QUARTER) = Period

                    Case TypePeriod.DEFAULT_WEEK.ToString
                        Period = New TorneRel.Windows.Forms.StockChart.PeriodConfig
                        SetValueToPeriod(param.Value, Period)
                        StockChartControl.PeriodConfiguration(Chart.Period.WEEK) = Period


                    ' YEAR is the last mapped name; as in ApplyChartSetting, the seven names map
                    ' to seven distinct Chart.Period slots.
                    Case TypePeriod.DEFAULT_YEAR.ToString  'YEAR
                        Period = New TorneRel.Windows.Forms.StockChart.PeriodConfig
                        SetValueToPeriod(param.Value, Period)
                        StockChartControl.PeriodConfiguration(Chart.Period.YEAR) = Period

                End Select
            Next

        Catch ex As Exception
            ' Logged in the same format as the other handlers. An exception ends the loop, so
            ' parameters after the failing one are not applied, while slots already written keep
            ' their new configurations.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " _
                          & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


#End Region

End Class
