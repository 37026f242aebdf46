' Copies the current state of the chart control wcStockChart1 into the Controller model, turning
' it into chart collections and named string parameters. The order is fixed. Symbols come first,
' then panels with their tools and annotations, then indicators with their series. After that come
' general display settings and a block of nine settings for each chart period. Price styles
' follow, and the template version and font come last. Colours are stored as HTML colour text,
' enumerations as their integer text, and flags and numbers through CStr. Finally, userChanged is
' reset, but only when the whole copy finishes.
Imports SmartPortal.Common
Imports SmartPortal.Constant
Imports SmartPortal.SQLDatabase
Imports SmartPortal.Model
Partial Public Class StockChart
    Inherits frmMainModule

#Region "Methods"

    ''' <summary>
    ''' Rebuilds the Controller snapshot from the live control. Only the Controller and userChanged
    ''' are written; the control is only read. Collections are cleared and refilled rather than
    ''' merged, so each call replaces what the previous call stored. Any exception is caught at the
    ''' bottom and logged, so callers never see a failure. A failed call can leave the Controller
    ''' partly rebuilt, for example with new symbols but no indicators, and with userChanged still
    ''' set.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Try
            ' Nothing is copied while the portal's template-loading background worker is busy, or
            ' when the chart control has not been created. In either case the method does nothing
            ' and userChanged keeps its current value.
            If wcStockChart1 IsNot Nothing AndAlso Not My.Forms.mdiPortal.bgWorkerLoadTemplate.IsBusy Then
                Dim symbols() As String
                Dim panels() As String
                Dim indicators() As String
                Dim pnl As Panel
                Dim period As TorneRel.Windows.Forms.StockChart.PeriodConfig
                Dim symbolList As String
                Dim panelList As String
                Dim groupIcList As String
                Dim x, y As Integer
                Dim tmp As String
                Dim indc As Indicator
                Dim j As Integer
                Dim seri As String
                ' Writes an entry marker to the error log on every call that gets past the guard,
                ' even before anything is read.
                AddErrorToLog("Graph UpdateController")

                ' The symbol list is one comma-separated string, for example "AAA,BBB", which
                ' splits into two symbols.
                symbolList = wcStockChart1.SymbolList
                symbols = symbolList.Split(",")
                ' The check is on the string, not on the array, because splitting an empty string
                ' still gives one empty element. Returning here happens before any Clear call, so
                ' an empty symbol list leaves the whole Controller as it was and userChanged
                ' unchanged.
                If symbolList = "" Then Return

                ' Symbols are re-added in the control's order, and repeated names are kept as they
                ' appear, because nothing filters them.
                Controller.Chart.Symbols.Clear()
                For x = 0 To symbols.GetUpperBound(0)
                    Controller.Chart.Symbols.Add(symbols(x))
                Next

                ' Panels are separated by "|", for example "Main|Volume" gives panels 0 and 1.
                ' Unlike symbols and indicators, the panel list has no empty check. An empty
                ' PanelList still yields one panel whose name is an empty string.
                panelList = wcStockChart1.PanelList
                panels = panelList.Split("|")


                Controller.Chart.Panels.Clear()
                For y = 0 To panels.GetUpperBound(0)

                    ' The loop index y is also the index into ToolList and AnotationTextList. The
                    ' control's tool and annotation lists must therefore line up position by
                    ' position with the panel order, or a panel receives another panel's tools.
                    pnl = Controller.Chart.AddPanel(panels(y))
                    tmp = ""
                    ' Each panel receives exactly one tool string and one annotation string from
                    ' the control. Any inner format of those strings is passed on unchanged.
                    tmp = wcStockChart1.ToolList(y)
                    pnl.AddTool(tmp)

                    tmp = wcStockChart1.AnotationTextList(y)
                    pnl.AddAnotation(tmp)
                Next


                ' Indicators are also separated by "|". The collection is cleared before the empty
                ' test, so an empty IndicatorList leaves Indicators27 empty rather than holding
                ' the previous indicators.
                groupIcList = wcStockChart1.IndicatorList
                indicators = groupIcList.Split("|")
                Controller.Chart.Indicators27.Clear()
                ' This guard prevents the one blank entry that splitting an empty string would
                ' produce from becoming an indicator with no name.
                If groupIcList <> "" Then
                    For j = 0 To indicators.GetUpperBound(0)
                        ' As with panels, the loop index j pairs indicator j with series list j
                        ' from the control. For "RSI|MACD", indicator 1 receives GetSerieList(1).
                        indc = Controller.Chart.AddInciator(indicators(j))
                        seri = wcStockChart1.GetSerieList(j)
                        indc.AddSerie(seri)

                        ' The indicator is added to Indicators27 explicitly after its series are
                        ' attached, so the collection holds indicators in the same order as the
                        ' control's list.
                        Controller.Chart.Indicators27.Add(indc)
                    Next
                End If

                ' From here on, every setting is stored as text under a key. Most keys come from
                ' the resource strings, and a few are literal names. Colours go through
                ' ColorTranslator.ToHtml, which gives "#RRGGBB" or a colour name. Enumerations are
                ' first turned into integers, so a member whose value is 2 is stored as "2", not
                ' as its name.
                Controller.SetParameter("RealtimePortal Theme", CStr(wcStockChart1.ActiveChart.RealtimePortalTheme))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_XGRIDSTYLE, CStr(CInt(wcStockChart1.ActiveChart.XGRID_TYPE)))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YGRIDSTYLE, CStr(CInt(wcStockChart1.ActiveChart.YGRID_TYPE)))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YSCALE_COLOR, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.YScaleColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_XSCALE_COLOR, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.XScaleColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BGPOINTLINE_COLOR, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.BgPointlineBox))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_OHLCPOINTLINE_COLOR, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.BgOHLC))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DATEPOINTLINE_COLOR, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.BgDateTimePointlineBox))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PANELTITLE_COLOR, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.PanelTitleColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ACTIVEPOINTLINE, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.ActivePointlineBox))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BORDERPOINTLINE, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.BorderPointlineBox))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_FORECOLOR, ColorTranslator.ToHtml(wcStockChart1.ChartForeColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_BGCOLOR, ColorTranslator.ToHtml(wcStockChart1.ChartBgColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_GRIDCOLOR, ColorTranslator.ToHtml(wcStockChart1.GridColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_XGRID, CStr(wcStockChart1.XGrid))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_YGRID, CStr(wcStockChart1.YGrid))
                ' The visible record range read from wcStockChart1 is stored here under resource
                ' keys. The range read from AxStockChart is stored separately further down under
                ' literal keys.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_FIRSTRECORD, CStr(wcStockChart1.FirstVisibleRecord))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_LASTRECORD, CStr(wcStockChart1.LastVisibleRecord))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_LINKPOINTLINE, CStr(wcStockChart1.PointLineLinked))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FORE_LASTTICK_COLOR, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.ForeLastTickColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BG_LASTTICK_COLOR, ColorTranslator.ToHtml(wcStockChart1.ActiveChart.BGLastTickColor))

                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_3D, CStr(wcStockChart1.ThreeDStyle))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_UPCOLOR, ColorTranslator.ToHtml(wcStockChart1.UpColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_DOWNCOLOR, ColorTranslator.ToHtml(wcStockChart1.DownColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_PERIODTYPE, CStr(wcStockChart1.PeriodType))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_PERIODINTERVALS, CStr(wcStockChart1.PeriodIntervals))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FONT_SIZE, CStr(wcStockChart1.FontSizeValue))

                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_USEGRADIANT, CStr(wcStockChart1.UseGradiantColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_GRADIANT_TOP, ColorTranslator.ToHtml(wcStockChart1.ChartGradiantTop))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_GRADIANT_BOTTOM, ColorTranslator.ToHtml(wcStockChart1.ChartGradiantBottom))

                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_USECANDLE_OUTLINE, CStr(wcStockChart1.UseCandleOutline))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_UP_BG_OUTLINE_COLOR, ColorTranslator.ToHtml(wcStockChart1.UpBgOutlineColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DOWN_BG_OUTLINE_COLOR, ColorTranslator.ToHtml(wcStockChart1.DownBgOutlineColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_NOCHG_OUTLINE_COLOR, ColorTranslator.ToHtml(wcStockChart1.NoChgColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_UP_OUTLINE_COLOR, ColorTranslator.ToHtml(wcStockChart1.UpOutlineColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DOWN_OUTLINE_COLOR, ColorTranslator.ToHtml(wcStockChart1.DownOutlineColor))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BAR_WIDTH, CStr(wcStockChart1.BarWidth))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_TYPE, CStr(CInt(wcStockChart1.ChartType)))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_PRICESTYLE, CStr(CInt(wcStockChart1.ChartPriceStyle)))
                ' The date type of the X scale is stored as its integer value, like the grid
                ' styles, chart type and price style above.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DATETYPE, CStr(CInt(wcStockChart1.ActiveChart.DateTypeXScale)))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_DARVASBOX, CStr(wcStockChart1.DarvasBox))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ALWAY_DISPLAY_DEFAULT, CStr(wcStockChart1.AlwayDisplayDefaultRecord))

                ' StartDate is passed without a CStr or ColorTranslator conversion, unlike the
                ' surrounding settings.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_START_DATE, wcStockChart1.StartDate)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AUTO_PRICESTYLE, CStr(wcStockChart1.AutoChangePriceStyleByPeriod))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AUTO_REALTIME_RECORD, CStr(wcStockChart1.ActiveChart.AutoDisplayRealtimeRecord))

                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AUTO_POINTLINE_REALTIME, CStr(wcStockChart1.ActiveChart.AutoPointlineToLastRecord))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHART_XGRID_FIXEDSIZE, CStr(wcStockChart1.ActiveChart.FixedXGridSize))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DISPLAY_LASTTICK_UPDOWN, CStr(wcStockChart1.ActiveChart.UseLastTickUpDownColor))

                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ALIGN_RIGHT, CStr(wcStockChart1.ActiveChart.DisplayAsRight))
                ' Reading the visible range from AxStockChart may throw. Catching it here lets the
                ' remaining settings still be written instead of jumping to the outer handler,
                ' which would skip the rest of the copy.
                Try
                    Controller.SetParameter("FirstVisibleRecord", CStr(wcStockChart1.AxStockChart.FirstVisibleRecord))
                    Controller.SetParameter("LastVisibleRecord", CStr(wcStockChart1.AxStockChart.LastVisibleRecord))
                Catch ex As Exception

                End Try
                ' These settings use literal key names rather than resource strings, so any code
                ' that reads them back must use the same spelling.
                Controller.SetParameter("UsecalendarView", CStr(wcStockChart1.useCarlendarView))
                Controller.SetParameter("UseAutoSizeCandle", CStr(wcStockChart1.ActiveChart.useAutoSizeCandle))
                Controller.SetParameter("UseAutoSnapOHLC", CStr(wcStockChart1.ActiveChart.useAutoSnapOHLC))
                Controller.SetParameter("THEME_STOCKCHART", CStr(CInt(wcStockChart1.ActiveChart.CurrentTheme)))
                Controller.SetParameter("USE_CROSSHAIR", CStr(wcStockChart1.UseCrosshair))
                Controller.SetParameter("DRAW_MODE", CStr(wcStockChart1.DrawMode))
                Controller.SetParameter("AUTO_MOVE_BOX", CStr(wcStockChart1.autoMoveBoxValue))
                Controller.SetParameter("AUTO_SHOW_MENU_PANEL", CStr(wcStockChart1.autoShowMenuPanel))
                Controller.SetParameter("AUTO_TOOL_CHANGE_PERIOD", CStr(wcStockChart1.autoToolChangePeriod))
                Controller.SetParameter("SPACE_RIGHT", CStr(wcStockChart1.spaceRight))
                ' The same local catch is used for this group. If one read throws, the later
                ' settings in this group are skipped, but the period, price-style and font steps
                ' still run.
                Try
                    Controller.SetParameter("SAVE_RECORD_COUNT", CStr(wcStockChart1.ActiveChart.saveReorcount))
                    Controller.SetParameter("CAL_FIBO_LOG", CStr(wcStockChart1.ActiveChart.calculateFiboLogscale))
                    Controller.SetParameter("SHOW_PL_TL", CStr(wcStockChart1.ActiveChart.showPLTrendline))
                    Controller.SetParameter("SHOW_PL_HL", CStr(wcStockChart1.ActiveChart.showPLHorlizontal))
                    Controller.SetParameter("SHOW_PL_FIBO_RET", CStr(wcStockChart1.ActiveChart.showPLFibonacciRet))
                    Controller.SetParameter("SHOW_PL_FIBO_PRO", CStr(wcStockChart1.ActiveChart.showPLFibonacciPro))
                Catch ex As Exception

                End Try

                ' Each of the seven periods is handled the same way: intraday, minute, day, week,
                ' month, quarter and year. The control returns a configuration for the period, and
                ' nine values are written under that period's own keys. Units and price style are
                ' written as integers; the load amounts, limits and initialised flag go through
                ' CStr.
                period = Nothing
                period = wcStockChart1.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.intraday)
                ' When the control has no configuration for a period, nothing is written for it.
                ' The Controller keeps whatever it already holds under that period's keys.
                If period IsNot Nothing Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRADAY_LOAD_VALUE, CStr(period.LoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRADAY_LOAD_UNIT, CStr(CInt(period.LoadHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRADAY_DISP_VALUE, CStr(period.DisplayHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRADAY_DISP_UNIT, CStr(CInt(period.DisplayHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRADAY_PRICESTYLE, CStr(CInt(period.PeriodPriceStyle)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRADAY_PS_INIT, CStr(period.PriceStyleInitialed))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRADAY_MAXLOAD, CStr(period.MaxLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRADAY_LIMIT, CStr(period.LimitLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTRA_LIMITCOMPRESS, CStr(period.LimitLoadCompressHistorical))
                End If

                ' Minute period: the same nine values as intraday, under the minute keys.
                period = wcStockChart1.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.minute)
                If period IsNot Nothing Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_LOAD_VALUE, CStr(period.LoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_LOAD_UNIT, CStr(CInt(period.LoadHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_DISP_VALUE, CStr(period.DisplayHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_DISP_UNIT, CStr(CInt(period.DisplayHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_PRICESTYLE, CStr(CInt(period.PeriodPriceStyle)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_PS_INIT, CStr(period.PriceStyleInitialed))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_MAXLOAD, CStr(period.MaxLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_LIMIT, CStr(period.LimitLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MINUTE_LIMITCOMPRESS, CStr(period.LimitLoadCompressHistorical))

                End If


                ' Day period: same pattern, under the day keys.
                period = wcStockChart1.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.day)
                If period IsNot Nothing Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_LOAD_VALUE, CStr(period.LoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_LOAD_UNIT, CStr(CInt(period.LoadHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_DISP_VALUE, CStr(period.DisplayHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_DISP_UNIT, CStr(CInt(period.DisplayHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_PRICESTYLE, CStr(CInt(period.PeriodPriceStyle)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_PS_INIT, CStr(period.PriceStyleInitialed))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_MAXLOAD, CStr(period.MaxLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_LIMIT, CStr(period.LimitLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_LIMITCOMPRESS, CStr(period.LimitLoadCompressHistorical))
                End If

                ' Week period: same pattern, under the week keys.
                period = wcStockChart1.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.week)
                If period IsNot Nothing Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_LOAD_VALUE, CStr(period.LoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_LOAD_UNIT, CStr(CInt(period.LoadHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_DISP_VALUE, CStr(period.DisplayHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_DISP_UNIT, CStr(CInt(period.DisplayHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_PRICESTYLE, CStr(CInt(period.PeriodPriceStyle)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_PS_INIT, CStr(period.PriceStyleInitialed))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_MAXLOAD, CStr(period.MaxLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_LIMIT, CStr(period.LimitLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WEEK_LIMITCOMPRESS, CStr(period.LimitLoadCompressHistorical))

                End If


                ' Month period: same pattern, under the month keys.
                period = wcStockChart1.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.month)
                If period IsNot Nothing Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_LOAD_VALUE, CStr(period.LoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_LOAD_UNIT, CStr(CInt(period.LoadHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_DISP_VALUE, CStr(period.DisplayHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_DISP_UNIT, CStr(CInt(period.DisplayHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_PRICESTYLE, CStr(CInt(period.PeriodPriceStyle)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_PS_INIT, CStr(period.PriceStyleInitialed))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_MAXLOAD, CStr(period.MaxLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_LIMIT, CStr(period.LimitLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MONTH_LIMITCOMPRESS, CStr(period.LimitLoadCompressHistorical))
                End If

                ' Quarter period: same pattern, under the quarter keys.
                period = wcStockChart1.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.quarter)
                If period IsNot Nothing Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_LOAD_VALUE, CStr(period.LoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_LOAD_UNIT, CStr(CInt(period.LoadHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_DISP_VALUE, CStr(period.DisplayHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_DISP_UNIT, CStr(CInt(period.DisplayHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_PRICESTYLE, CStr(CInt(period.PeriodPriceStyle)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_PS_INIT, CStr(period.PriceStyleInitialed))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_MAXLOAD, CStr(period.MaxLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_LIMIT, CStr(period.LimitLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_QUARTER_LIMITCOMPRESS, CStr(period.LimitLoadCompressHistorical))
                End If

                ' Year period: same pattern, under the year keys.
                period = wcStockChart1.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.year)
                If period IsNot Nothing Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_LOAD_VALUE, CStr(period.LoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_LOAD_UNIT, CStr(CInt(period.LoadHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_DISP_VALUE, CStr(period.DisplayHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_DISP_UNIT, CStr(CInt(period.DisplayHistoricalUnit)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_PRICESTYLE, CStr(CInt(period.PeriodPriceStyle)))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_PS_INIT, CStr(period.PriceStyleInitialed))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_MAXLOAD, CStr(period.MaxLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_LIMIT, CStr(period.LimitLoadHistorical))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_YEAR_LIMITCOMPRESS, CStr(period.LimitLoadCompressHistorical))
                End If

                ' The model's price styles are rebuilt from the control's configured ones. One
                ' model PriceStyle is created for each control price style, in enumeration order.
                ' The list is cleared first, so styles removed in the control disappear from the
                ' model.
                Controller.Chart.PriceStyles.Clear()
                Dim priceStyle2 As PriceStyle

                ' Each control price style is translated field by field. Colours become HTML
                ' colour text, while the outline flag, style, weight and auto-parameter setting
                ' are copied as they are.
                For Each ps As TorneRel.Windows.Forms.StockChart.PriceStyle In wcStockChart1.ConfigPriceStyles
                    priceStyle2 = New PriceStyle
                    With priceStyle2
                        .UpColor = ColorTranslator.ToHtml(ps.UpColor)
                        .DownColor = ColorTranslator.ToHtml(ps.DownColor)
                        .NoChgColor = ColorTranslator.ToHtml(ps.NoChgColor)
                        .UpOutlineColor = ColorTranslator.ToHtml(ps.UpOutlineColor)
                        .DownOutlineColor = ColorTranslator.ToHtml(ps.DownOutlineColor)
                        .UpBgOutlineColor = ColorTranslator.ToHtml(ps.UpBgOutlineColor)
                        .DownBgOutlineColor = ColorTranslator.ToHtml(ps.DownBgOutlineColor)
                        .UseCandleOutline = ps.UseCandleOutline
                        .Style = ps.Style
                        .Weight = ps.Weight
                        ' ToList builds a new list, so later changes to the control's parameter
                        ' collection do not change the list stored in the model.
                        .Params = ps.Params.ToList
                        .AutoParam = ps.AutoParameter
                    End With
                    Controller.Chart.PriceStyles.Add(priceStyle2)
                Next


                ' The template version comes from the form, not from the control. The font name
                ' and normal font size come from the active chart, with the size stored as text.
                Controller.Chart.TemplateVersion = TemplateVersion
                Controller.FontName = wcStockChart1.ActiveChart.FontName
                Controller.FontSize = CStr(wcStockChart1.ActiveChart.FontNormalSize)
                ' The changed flag is cleared only here, after every step above has succeeded. An
                ' early return or an exception leaves it set, so the form still counts as changed.
                userChanged = False
            End If
        Catch ex As Exception
            ' The log entry combines the declaring type, the method signature, the exception
            ' message and the line number from GetErrorLineNumber. The exception is not rethrown,
            ' so the caller cannot tell that the copy stopped partway.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
