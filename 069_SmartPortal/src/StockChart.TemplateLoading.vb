' Applies a saved chart template held by Controller to the wcStockChart1 control, then starts that
' chart, and logs any failure instead of rethrowing it. The saved symbols are filtered against
' AutoCPCustomSourceGraph and passed to NewChart and AddSymbol. Display options, per-period load
' settings, the visible record range and a run of option groups are then copied onto the control.
' Panels are created before the line studies and text notes that refer to them by position, and
' each indicator's property is created before its series. The method also writes shared state:
' userLoadingTemplate, Controller.doAwayDefaultRecords, Controller.PeriodVersion and
' Controller.Chart.Indicators27 can all change, and Start is the last chart call.
Imports System.Reflection
Imports TorneRel.Classes
Imports TorneRel.Windows.Forms
Imports TorneRel.Libraries.WebService
Imports TorneRel.Classes.Algorithm
Imports System.Drawing.Drawing2D
Imports TorneRel.Classes.Wizard
Imports TorneRel.Libraries.Serialization
Imports System.Data.SqlClient
Imports TorneRel.Windows.Forms.StockChart
Imports SmartPortal.Constant
Imports TorneRel.Windows.Forms.StockChart.Indicator
Imports TorneRel.Windows.Forms.StockChart.TrendLineStudy
Imports prjPortfolioSet
Imports System.Drawing.Imaging
Imports SmartPortal.My.Resources

Partial Public Class StockChart
    Inherits frmMainModule

    ''' <summary>
    ''' Applies the saved template in Controller to wcStockChart1 and then starts the chart. Any
    ''' exception that escapes the inner Try blocks is only logged at the end, and the chart is then
    ''' never started.
    ''' </summary>
    Private Sub LoadTemplateProcess()
        ' The inner handlers around the theme, the auto-snap block and the option groups swallow
        ' their own errors. Every other exception in the method lands in this outer handler, which
        ' skips Start and leaves ChartMode as it was.
        Try
            Dim strSymbol As String
            Dim sResolution As String
            Dim sType As String
            Dim ps As PeriodConfig

            ' Exits before userLoadingTemplate is set, so a form without a chart control is left
            ' untouched.
            If wcStockChart1 Is Nothing Then
                Exit Sub
            End If

            ' This flag is set here and is not cleared anywhere in this method.
            userLoadingTemplate = True
            ' sResolution collects the comma-separated symbol list later passed to NewChart and
            ' AddSymbol. sType is a scratch string reused first for the chart type and then for
            ' the price style. Both start empty, so the tests against "" behave the same whether
            ' or not anything is found.
            sResolution = ""
            sType = ""
            Dim listSymbol As String

            ' Builds a comma-separated list of the saved symbols that appear in
            ' AutoCPCustomSourceGraph. The membership test uses the trimmed, upper-cased name, but
            ' the name is appended trimmed and in its original case. For example, " ptt" and
            ' "kbank" both in the list give "ptt,kbank,".
            For Each strSymbol In Controller.Chart.Symbols
                ' listSymbol receives a trimmed, upper-cased copy of each saved symbol for
                ' CheckReplaceSymbol. The membership test and the appended text below are both
                ' built from strSymbol instead.
                listSymbol = strSymbol.Trim().ToUpper()
                CheckReplaceSymbol(listSymbol)

                ' The SETTHSI check ignores case but does not trim. The replacement name is the
                ' one that gets looked up and appended. Assigning to the loop variable does not
                ' change Controller.Chart.Symbols.
                If bIsSupportSETTHSIChangeName AndAlso strSymbol.ToUpper = "SETTHSI" Then
                    strSymbol = strSETTHSIUseName
                End If


                If AutoCPCustomSourceGraph.Contains(strSymbol.Trim.ToUpper()) Then
                    sResolution = sResolution & (strSymbol.Trim()) & ","
                End If

            Next

            ' Drops the one trailing comma, so "ptt,kbank," becomes "ptt,kbank". If no symbol
            ' matched, the list stays empty and NewChart and AddSymbol both receive an empty
            ' string.
            If sResolution <> "" Then
                If sResolution.Substring(sResolution.Length - 1, 1) = "," Then
                    sResolution = sResolution.Substring(0, sResolution.Length - 1)
                End If
            End If

            ' Tags the parent window's point-line button with this form before any chart setting
            ' is applied, so the tag stays set even when the load later fails.
            mdiPortal.PointLineButton.Tag = Me



            ' Inside this block a leading dot refers to wcStockChart1. Lines that spell out
            ' wcStockChart1 act on the same control.
            With wcStockChart1

                ' Each list is cleared before it is refilled, so loading a template a second time
                ' replaces the entries instead of appending duplicates.
                .ListOfSymbolDRx.Clear()
                ' The DRx, TFEX futures and fund symbol lists are refreshed from this form's
                ' arrays before NewChart and AddSymbol run.
                .ListOfSymbolDRx.AddRange(arrListOfSymbolDRx)


                .ListOfSymbolTfexFutures.Clear()
                ' arrListTfexFutureSymbol goes through ToArray, so AddRange receives an array
                ' built at this moment rather than the list object itself.
                .ListOfSymbolTfexFutures.AddRange(arrListTfexFutureSymbol.ToArray)

                .ListOfSymbolFund.Clear()
                .ListOfSymbolFund.AddRange(arrSymbolListFund)

                ' NewChart and AddSymbol take the same symbol list. The formula permission check
                ' and the formula import run between them, and LoadingTemplate is switched on only
                ' just before AddSymbol.
                .NewChart(sResolution)
                ' LoadingTemplateUseDefaultView is switched on after NewChart has run and before
                ' the symbols are added.
                .LoadingTemplateUseDefaultView = True

                ' CheckPermissionFormular and ImportFormular are called without a leading dot, so
                ' they are members of this form, not of the chart, even though they sit inside the
                ' With block.
                CheckPermissionFormular()
                ImportFormular()
                .LoadingTemplate = True
                .AddSymbol(sResolution)

                ' These three colours are set even when the saved value is empty. FromHtml turns
                ' an empty string into Color.Empty and throws on text it cannot read, which aborts
                ' the whole load.
                .ChartForeColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_CHART_FORECOLOR, Nothing))
                .ChartBgColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_CHART_BGCOLOR, Nothing))
                .GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_CHART_GRIDCOLOR, Nothing))
                ' Unlike the colour reads, these three calls pass GetType(Boolean) as the second
                ' argument, and their results go straight into the chart's grid and 3D flags with
                ' no test for an empty value.
                .XGrid = Controller.GetParameter(resModuleProperty.TEXT_CHART_XGRID, GetType(Boolean))
                .YGrid = Controller.GetParameter(resModuleProperty.TEXT_CHART_YGRID, GetType(Boolean))
                .ThreeDStyle = Controller.GetParameter(resModuleProperty.TEXT_CHART_3D, GetType(Boolean))

                ' ResetPanel runs after the base colours, grids and 3D style are set, and before
                ' the gradient, Darvas box and every later setting, so none of those later values
                ' exist yet when it runs.
                .ResetPanel()

                .UseGradiantColor = Controller.GetParameter(resModuleProperty.TEXT_CHART_USEGRADIANT, GetType(Boolean))


                ' As with the fore and background colours, both gradient ends are assigned even
                ' when nothing is saved, so a missing value becomes Color.Empty.
                .ChartGradiantTop = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_CHART_GRADIANT_TOP, Nothing))
                .ChartGradiantBottom = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_CHART_GRADIANT_BOTTOM, Nothing))

                ' DarvasBox uses the Boolean form of GetParameter and is applied without a
                ' presence test.
                .DarvasBox = Controller.GetParameter(resModuleProperty.TEXT_CHART_DARVASBOX, GetType(Boolean))

                ' From here on, most colours are applied only when the template holds a value.
                ' Otherwise the chart keeps its current colour. A Nothing result compares equal to
                ' "" in Visual Basic, so it counts as absent.
                If Controller.GetParameter(resModuleProperty.TEXT_CHART_UPCOLOR, Nothing) <> "" Then
                    ' Each optional key is read twice, once for the test and once for the value.
                    ' The test only guards the conversion because both reads return the same text.
                    .UpColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_CHART_UPCOLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_CHART_DOWNCOLOR, Nothing) <> "" Then
                    .DownColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_CHART_DOWNCOLOR, Nothing))
                End If

                'FORE_LASTTICK_COLOR
                'BG_LASTTICK_COLOR

                If Controller.GetParameter(resModuleProperty.TEXT_FORE_LASTTICK_COLOR, Nothing) <> "" Then
                    ' The last-tick colours are set on ActiveChart rather than on the control
                    ' itself. Each one is applied only when its own key holds a value.
                    .ActiveChart.ForeLastTickColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_FORE_LASTTICK_COLOR, Nothing))
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_BG_LASTTICK_COLOR, Nothing) <> "" Then
                    .ActiveChart.BGLastTickColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_BG_LASTTICK_COLOR, Nothing))
                End If

                ' The theme has its own Try, so a failing theme value is ignored and the rest of
                ' the template still loads.
                Try
                    If Controller.GetParameter("RealtimePortal Theme", Nothing) <> "" Then
                        ' The theme is assigned as the saved text. This method does not convert
                        ' it.
                        .ActiveChart.RealtimePortalTheme = Controller.GetParameter("RealtimePortal Theme", Nothing)
                    End If
                Catch ex As Exception

                End Try

                ' Integer.Parse throws on non-numeric text. That is caught only by the outer
                ' handler, so a bad chart type or price style stops the load before Start.
                sType = Controller.GetParameter(resModuleProperty.TEXT_CHART_TYPE, Nothing)
                If sType <> "" Then
                    ' ChartType is applied before sType is overwritten with the price style text.
                    ' For example, a saved "2" gives ChartType 2, and text such as "two" throws.
                    .ChartType = Integer.Parse(sType)
                End If

                sType = Controller.GetParameter(resModuleProperty.TEXT_CHART_PRICESTYLE, Nothing)
                If sType <> "" Then
                    .ChartPriceStyle = Integer.Parse(sType)
                End If

                'UseCandleOutline
                'UP_BG_OUTLINE_COLOR
                'DOWN_BG_OUTLINE_COLOR
                'NOCHG_OUTLINE_COLOR
                'UP_OUTLINE_COLOR
                'DOWN_OUTLINE_COLOR

                If Controller.GetParameter(resModuleProperty.TEXT_USECANDLE_OUTLINE, Nothing) <> "" Then
                    ' The saved text is assigned without an explicit conversion. If the property
                    ' has another type, Visual Basic converts the value at run time, and a value
                    ' it cannot convert throws to the outer handler.
                    .UseCandleOutline = Controller.GetParameter(resModuleProperty.TEXT_USECANDLE_OUTLINE, Nothing)
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_UP_BG_OUTLINE_COLOR, Nothing) <> "" Then
                    .UpBgOutlineColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_UP_BG_OUTLINE_COLOR, Nothing))
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_DOWN_BG_OUTLINE_COLOR, Nothing) <> "" Then
                    .DownBgOutlineColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_DOWN_BG_OUTLINE_COLOR, Nothing))
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_NOCHG_OUTLINE_COLOR, Nothing) <> "" Then
                    .NoChgColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_NOCHG_OUTLINE_COLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_UP_OUTLINE_COLOR, Nothing) <> "" Then
                    .UpOutlineColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_UP_OUTLINE_COLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_DOWN_OUTLINE_COLOR, Nothing) <> "" Then
                    .DownOutlineColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_DOWN_OUTLINE_COLOR, Nothing))
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_BAR_WIDTH, Nothing) <> "" Then
                    ' BarWidth, like UseCandleOutline, takes the saved value without an explicit
                    ' conversion, so the same run-time conversion and failure rule apply.
                    .BarWidth = Controller.GetParameter(resModuleProperty.TEXT_BAR_WIDTH, Nothing)
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_ALWAY_DISPLAY_DEFAULT, Nothing) <> "" Then
                    ' The saved value is written back into Controller.doAwayDefaultRecords. That
                    ' field later decides the calendar-view default and whether StartDate is used.
                    ' When the key is absent, the chart copies whatever Controller already held.
                    Controller.doAwayDefaultRecords = Controller.GetParameter(resModuleProperty.TEXT_ALWAY_DISPLAY_DEFAULT, Nothing)
                    .AlwayDisplayDefaultRecord = Controller.doAwayDefaultRecords
                Else
                    .AlwayDisplayDefaultRecord = Controller.doAwayDefaultRecords

                End If

                If Controller.GetParameter(resModuleProperty.TEXT_AUTO_PRICESTYLE, Nothing) <> "" Then
                    ' AutoChangePriceStyleByPeriod has no fallback and keeps the chart's current
                    ' value when the key is absent.
                    .AutoChangePriceStyleByPeriod = Controller.GetParameter(resModuleProperty.TEXT_AUTO_PRICESTYLE, Nothing)
                End If

                ' Unlike the colours, these options fall back to fixed defaults when absent:
                ' realtime record on, last-tick up/down colour off, right alignment off, auto
                ' point line off, fixed X grid size 0.
                If Controller.GetParameter(resModuleProperty.TEXT_AUTO_REALTIME_RECORD, Nothing) <> "" Then
                    .ActiveChart.AutoDisplayRealtimeRecord = Controller.GetParameter(resModuleProperty.TEXT_AUTO_REALTIME_RECORD, Nothing)
                Else
                    .ActiveChart.AutoDisplayRealtimeRecord = True
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_DISPLAY_LASTTICK_UPDOWN, Nothing) <> "" Then
                    .ActiveChart.UseLastTickUpDownColor = Controller.GetParameter(resModuleProperty.TEXT_DISPLAY_LASTTICK_UPDOWN, Nothing)
                Else
                    .ActiveChart.UseLastTickUpDownColor = False
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_ALIGN_RIGHT, Nothing) <> "" Then
                    .ActiveChart.DisplayAsRight = Controller.GetParameter(resModuleProperty.TEXT_ALIGN_RIGHT, Nothing)
                Else
                    .ActiveChart.DisplayAsRight = False
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_AUTO_POINTLINE_REALTIME, Nothing) <> "" Then
                    .ActiveChart.AutoPointlineToLastRecord = Controller.GetParameter(resModuleProperty.TEXT_AUTO_POINTLINE_REALTIME, Nothing)
                Else
                    .ActiveChart.AutoPointlineToLastRecord = False
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_CHART_XGRID_FIXEDSIZE, Nothing) <> "" Then
                    .ActiveChart.FixedXGridSize = Controller.GetParameter(resModuleProperty.TEXT_CHART_XGRID_FIXEDSIZE, Nothing)
                Else
                    .ActiveChart.FixedXGridSize = 0
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_DATETYPE, Nothing) <> "" Then
                    ' DateTypeXScale on the active chart has no fallback either, unlike the five
                    ' options just above.
                    .ActiveChart.DateTypeXScale = Controller.GetParameter(resModuleProperty.TEXT_DATETYPE, Nothing)
                End If


                ' Without a saved value, useCarlendarView becomes the opposite of
                ' AlwayDisplayDefaultRecord as set above, so True there gives False here. This
                ' value is taken before the StartDate check further down changes
                ' AlwayDisplayDefaultRecord again, and it is not recomputed afterwards.
                If Controller.GetParameter("UsecalendarView", Nothing) <> "" Then
                    wcStockChart1.useCarlendarView = Controller.GetParameter("UsecalendarView", Nothing)
                Else
                    wcStockChart1.useCarlendarView = Not (.AlwayDisplayDefaultRecord)
                End If

                'UseAutoSnapOHLC


                Try
                    ' The saved auto-snap choice is applied only when the permission is "Y".
                    ' Without it, CanAutoSnap is forced off. If the permission lookup throws,
                    ' CanAutoSnap keeps its previous value and UseAutoSizeCandle is skipped,
                    ' because both share this Try.
                    If GetValuePermission(FeatureType.Graph, "TOOL_AUTO_SNAP") = "Y" Then
                        If Controller.GetParameter("UseAutoSnapOHLC", Nothing) <> "" Then
                            wcStockChart1.ActiveChart.useAutoSnapOHLC = Controller.GetParameter("UseAutoSnapOHLC", Nothing)
                        End If

                        wcStockChart1.CanAutoSnap = True
                    Else
                        wcStockChart1.CanAutoSnap = False
                    End If

                    If Controller.GetParameter("UseAutoSizeCandle", Nothing) <> "" Then
                        wcStockChart1.ActiveChart.useAutoSizeCandle = Controller.GetParameter("UseAutoSizeCandle", Nothing)
                    End If
                Catch ex As Exception

                End Try

                ' The DRx maximum timestamp comes from this form's strLatestMaxTimestampDRx, not
                ' from the template.
                .MaxTimestampDRx = strLatestMaxTimestampDRx
                ' ps is cleared here. Every period block that runs replaces it with a new object
                ' before using it, so no period shares a PeriodConfig with another.
                ps = Nothing
                ' The per-period settings below overwrite entries only for periods whose saved
                ' values are complete. Every other period keeps what was set here.
                wcStockChart1.InitialPeriodConfig()

                ' These four strings are reused by every period block. Each block overwrites all
                ' four with its own keys before testing them, so a value from one period never
                ' reaches the next.
                Dim loadValue As String
                Dim loadUnit As String
                Dim dispValue As String
                Dim dispUnit As String
                ' The template's period settings are used only when its stored version matches the
                ' current DEFAULT_PERIOD_VERSION permission. Otherwise the admin periods are
                ' applied and the version is copied, so a later call with the same admin version
                ' takes this branch.
                If Controller.PeriodVersion = GetValuePermission(FeatureType.Graph, "DEFAULT_PERIOD_VERSION") Then

                    ' arrperiod holds the admin default text for whichever period is falling back.
                    ' It is reassigned in each fallback branch and is empty when no default exists
                    ' for that period.
                    Dim arrperiod As String

                    loadValue = Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_LOAD_VALUE, Nothing)
                    loadUnit = Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_LOAD_UNIT, Nothing)
                    dispValue = Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_DISP_VALUE, Nothing)
                    dispUnit = Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_DISP_UNIT, Nothing)

                    ' All four load and display values must be present. If any one is missing, the
                    ' whole period is skipped, including its price style and limits. A non-numeric
                    ' value aborts the entire load.
                    If loadValue <> "" AndAlso loadUnit <> "" AndAlso dispValue <> "" AndAlso dispUnit <> "" Then

                        ' Fields not assigned below keep whatever the PeriodConfig constructor
                        ' gives them. The whole object then replaces the chart's entry for this
                        ' period.
                        ps = New PeriodConfig
                        With ps
                            ' Integer.Parse accepts surrounding spaces and a leading sign, so " 5"
                            ' gives 5. It throws on "5.0" or on letters, and that ends the whole
                            ' load.
                            .LoadHistorical = Integer.Parse(loadValue)
                            .LoadHistoricalUnit = Integer.Parse(loadUnit)
                            .DisplayHistorical = Integer.Parse(dispValue)
                            .DisplayHistoricalUnit = Integer.Parse(dispUnit)

                            If Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_PRICESTYLE, Nothing) <> "" Then
                                ' The period's own price style is optional. When it is absent,
                                ' PeriodPriceStyle keeps the constructor's value while the
                                ' period's other fields are still set.
                                .PeriodPriceStyle = Integer.Parse(Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_PRICESTYLE, Nothing))
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_PS_INIT, Nothing) <> "" Then
                                ' PriceStyleInitialed takes the saved text without an explicit
                                ' conversion.
                                .PriceStyleInitialed = Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_PS_INIT, Nothing)
                            End If

                            ' The three limits come from the template only when all three are
                            ' saved. Otherwise all three come from the admin default for the
                            ' period. If that default is empty, they stay as New PeriodConfig left
                            ' them.
                            If Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_MAXLOAD, Nothing) <> "" AndAlso
                                Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_LIMIT, Nothing) <> "" AndAlso
                                Controller.GetParameter(resModuleProperty.TEXT_INTRA_LIMITCOMPRESS, Nothing) <> "" Then
                                ' The three saved limits are assigned as text without CInt, unlike
                                ' the admin fallback branch, which converts each field with CInt.
                                .MaxLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_MAXLOAD, Nothing)
                                .LimitLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_INTRADAY_LIMIT, Nothing)
                                .LimitLoadCompressHistorical = Controller.GetParameter(resModuleProperty.TEXT_INTRA_LIMITCOMPRESS, Nothing)
                            Else


                                ' The admin default is looked up under the enum member's name,
                                ' taken with ToString, so the permission key matches the
                                ' TypePeriod member name.
                                arrperiod = GetValuePermission(FeatureType.Graph, StockChart.TypePeriod.DEFAULT_INTRADAY.ToString)
                                Dim strSetting123 As String()
                                ' strSetting123 starts as Nothing and is filled only when an admin
                                ' default exists. When it is not filled, the three limits are left
                                ' untouched.
                                strSetting123 = Nothing
                                If arrperiod <> "" Then
                                    ' The decoded default is a '|'-separated list. Field 0 sets
                                    ' the limit, field 1 the maximum and field 6 the compressed
                                    ' limit. For example, "500|2000|0|0|0|0|100" gives limit 500,
                                    ' max 2000 and compressed limit 100. Fewer than seven fields
                                    ' throws, which aborts the load.
                                    Dim strPeriod As String = Decode(arrperiod)

                                    ' Split is given the one-character string "|", so the text is
                                    ' cut at every bar and empty fields are kept. For example,
                                    ' "5||7" gives three fields, the middle one empty, and CInt of
                                    ' that empty field throws.
                                    strSetting123 = strPeriod.Split("|")

                                    ' The fields are read out of order, field 1 before field 0 and
                                    ' then field 6. Fields 2 to 5 are not read here, so they only
                                    ' need to exist for field 6 to be reachable.
                                    .MaxLoadHistorical = CInt(strSetting123(1))
                                    .LimitLoadHistorical = CInt(strSetting123(0))

                                    ' CInt rounds numeric text that has a fraction, using banker's
                                    ' rounding, so "100.5" becomes 100 and "101.5" becomes 102.
                                    .LimitLoadCompressHistorical = CInt(strSetting123(6))


                                End If
                            End If


                        End With


                        ' Each period block builds a fresh PeriodConfig before assigning it, so
                        ' each period gets its own object.
                        wcStockChart1.PeriodConfiguration(Chart.Period.INTRADAY) = ps

                    End If

                    ' The minute, day, week, month, quarter and year blocks below follow the same
                    ' rules as intraday, each with its own keys and its own admin default.
                    loadValue = Controller.GetParameter(resModuleProperty.TEXT_MINUTE_LOAD_VALUE, Nothing)
                    ' The minute values are read into the same four strings, replacing the
                    ' intraday ones whether or not the intraday block ran.
                    loadUnit = Controller.GetParameter(resModuleProperty.TEXT_MINUTE_LOAD_UNIT, Nothing)
                    dispValue = Controller.GetParameter(resModuleProperty.TEXT_MINUTE_DISP_VALUE, Nothing)
                    dispUnit = Controller.GetParameter(resModuleProperty.TEXT_MINUTE_DISP_UNIT, Nothing)

                    ' The minute period needs all four values, just as intraday does. One empty
                    ' value leaves the MINUTE entry as InitialPeriodConfig set it.
                    If loadValue <> "" AndAlso loadUnit <> "" AndAlso dispValue <> "" AndAlso dispUnit <> "" Then

                        ps = New PeriodConfig
                        With ps
                            .LoadHistorical = Integer.Parse(loadValue)
                            .LoadHistoricalUnit = Integer.Parse(loadUnit)
                            .DisplayHistorical = Integer.Parse(dispValue)
                            .DisplayHistoricalUnit = Integer.Parse(dispUnit)

                            If Controller.GetParameter(resModuleProperty.TEXT_MINUTE_PRICESTYLE, Nothing) <> "" Then
                                .PeriodPriceStyle = Integer.Parse(Controller.GetParameter(resModuleProperty.TEXT_MINUTE_PRICESTYLE, Nothing))
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_MINUTE_PS_INIT, Nothing) <> "" Then
                                .PriceStyleInitialed = Controller.GetParameter(resModuleProperty.TEXT_MINUTE_PS_INIT, Nothing)
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_MINUTE_MAXLOAD, Nothing) <> "" AndAlso
                                Controller.GetParameter(resModuleProperty.TEXT_MINUTE_LIMIT, Nothing) <> "" AndAlso
                                Controller.GetParameter(resModuleProperty.TEXT_MINUTE_LIMITCOMPRESS, Nothing) <> "" Then
                                .MaxLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_MINUTE_MAXLOAD, Nothing)
                                .LimitLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_MINUTE_LIMIT, Nothing)
                                .LimitLoadCompressHistorical = Controller.GetParameter(resModuleProperty.TEXT_MINUTE_LIMITCOMPRESS, Nothing)
                            Else


                                ' The minute fallback reads the DEFAULT_MINUTE admin default.
                                ' strSetting123 is assigned by Split before it is read, so it
                                ' needs no preset here.
                                arrperiod = GetValuePermission(FeatureType.Graph, StockChart.TypePeriod.DEFAULT_MINUTE.ToString)
                                Dim strSetting123 As String()
                                If arrperiod <> "" Then
                                    Dim strPeriod As String = Decode(arrperiod)

                                    strSetting123 = strPeriod.Split("|")

                                    .MaxLoadHistorical = CInt(strSetting123(1))
                                    .LimitLoadHistorical = CInt(strSetting123(0))

                                    .LimitLoadCompressHistorical = CInt(strSetting123(6))


                                End If
                            End If
                        End With


                        ' The finished minute configuration is stored only inside this block. An
                        ' incomplete minute template never reaches this assignment.
                        wcStockChart1.PeriodConfiguration(Chart.Period.MINUTE) = ps

                    End If

                    ' The day block repeats the same rules, with the DAY keys and the DEFAULT_DAY
                    ' admin default.
                    loadValue = Controller.GetParameter(resModuleProperty.TEXT_DAY_LOAD_VALUE, Nothing)
                    loadUnit = Controller.GetParameter(resModuleProperty.TEXT_DAY_LOAD_UNIT, Nothing)
                    dispValue = Controller.GetParameter(resModuleProperty.TEXT_DAY_DISP_VALUE, Nothing)
                    dispUnit = Controller.GetParameter(resModuleProperty.TEXT_DAY_DISP_UNIT, Nothing)

                    ' When any of the four day values is empty, the day block is skipped entirely,
                    ' including its price style and limits.
                    If loadValue <> "" AndAlso loadUnit <> "" AndAlso dispValue <> "" AndAlso dispUnit <> "" Then

                        ps = New PeriodConfig
                        With ps
                            .LoadHistorical = Integer.Parse(loadValue)
                            .LoadHistoricalUnit = Integer.Parse(loadUnit)
                            .DisplayHistorical = Integer.Parse(dispValue)
                            .DisplayHistoricalUnit = Integer.Parse(dispUnit)

                            If Controller.GetParameter(resModuleProperty.TEXT_DAY_PRICESTYLE, Nothing) <> "" Then
                                .PeriodPriceStyle = Integer.Parse(Controller.GetParameter(resModuleProperty.TEXT_DAY_PRICESTYLE, Nothing))
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_DAY_PS_INIT, Nothing) <> "" Then
                                .PriceStyleInitialed = Controller.GetParameter(resModuleProperty.TEXT_DAY_PS_INIT, Nothing)
                            End If


                            If Controller.GetParameter(resModuleProperty.TEXT_DAY_MAXLOAD, Nothing) <> "" AndAlso
                           Controller.GetParameter(resModuleProperty.TEXT_DAY_LIMIT, Nothing) <> "" AndAlso
                           Controller.GetParameter(resModuleProperty.TEXT_DAY_LIMITCOMPRESS, Nothing) <> "" Then

                                .MaxLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_DAY_MAXLOAD, Nothing)
                                .LimitLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_DAY_LIMIT, Nothing)
                                .LimitLoadCompressHistorical = Controller.GetParameter(resModuleProperty.TEXT_DAY_LIMITCOMPRESS, Nothing)
                            Else


                                ' The day fallback uses the same field layout as intraday: field 0
                                ' is the limit, field 1 the maximum and field 6 the compressed
                                ' limit.
                                arrperiod = GetValuePermission(FeatureType.Graph, StockChart.TypePeriod.DEFAULT_DAY.ToString)
                                Dim strSetting123 As String()
                                If arrperiod <> "" Then
                                    Dim strPeriod As String = Decode(arrperiod)

                                    strSetting123 = strPeriod.Split("|")

                                    .MaxLoadHistorical = CInt(strSetting123(1))
                                    .LimitLoadHistorical = CInt(strSetting123(0))

                                    .LimitLoadCompressHistorical = CInt(strSetting123(6))


                                End If
                            End If


                        End With


                        ' The DAY entry is replaced with the new object. The chart's earlier entry
                        ' for this period is not merged with it.
                        wcStockChart1.PeriodConfiguration(Chart.Period.DAY) = ps

                    End If

                    ' The week block follows the same pattern, with the WEEK keys and
                    ' DEFAULT_WEEK.
                    loadValue = Controller.GetParameter(resModuleProperty.TEXT_WEEK_LOAD_VALUE, Nothing)
                    loadUnit = Controller.GetParameter(resModuleProperty.TEXT_WEEK_LOAD_UNIT, Nothing)
                    dispValue = Controller.GetParameter(resModuleProperty.TEXT_WEEK_DISP_VALUE, Nothing)
                    dispUnit = Controller.GetParameter(resModuleProperty.TEXT_WEEK_DISP_UNIT, Nothing)

                    If loadValue <> "" AndAlso loadUnit <> "" AndAlso dispValue <> "" AndAlso dispUnit <> "" Then

                        ps = New PeriodConfig
                        With ps
                            .LoadHistorical = Integer.Parse(loadValue)
                            .LoadHistoricalUnit = Integer.Parse(loadUnit)
                            .DisplayHistorical = Integer.Parse(dispValue)
                            .DisplayHistoricalUnit = Integer.Parse(dispUnit)

                            If Controller.GetParameter(resModuleProperty.TEXT_WEEK_PRICESTYLE, Nothing) <> "" Then
                                .PeriodPriceStyle = Integer.Parse(Controller.GetParameter(resModuleProperty.TEXT_WEEK_PRICESTYLE, Nothing))
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_WEEK_PS_INIT, Nothing) <> "" Then
                                .PriceStyleInitialed = Controller.GetParameter(resModuleProperty.TEXT_WEEK_PS_INIT, Nothing)
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_WEEK_MAXLOAD, Nothing) <> "" AndAlso
                           Controller.GetParameter(resModuleProperty.TEXT_WEEK_LIMIT, Nothing) <> "" AndAlso
                           Controller.GetParameter(resModuleProperty.TEXT_WEEK_LIMITCOMPRESS, Nothing) <> "" Then
                                .MaxLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_WEEK_MAXLOAD, Nothing)
                                .LimitLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_WEEK_LIMIT, Nothing)
                                .LimitLoadCompressHistorical = Controller.GetParameter(resModuleProperty.TEXT_WEEK_LIMITCOMPRESS, Nothing)
                            Else


                                ' The week fallback runs only when the template lacks at least one
                                ' of the three week limits. All three limits then come from the
                                ' admin default together.
                                arrperiod = GetValuePermission(FeatureType.Graph, StockChart.TypePeriod.DEFAULT_WEEK.ToString)
                                Dim strSetting123 As String()
                                If arrperiod <> "" Then
                                    Dim strPeriod As String = Decode(arrperiod)

                                    strSetting123 = strPeriod.Split("|")

                                    .MaxLoadHistorical = CInt(strSetting123(1))
                                    .LimitLoadHistorical = CInt(strSetting123(0))

                                    .LimitLoadCompressHistorical = CInt(strSetting123(6))


                                End If
                            End If

                        End With


                        ' The WEEK entry is set here only when all four week values parsed without
                        ' error.
                        wcStockChart1.PeriodConfiguration(Chart.Period.WEEK) = ps

                    End If

                    ' The month block follows the same pattern, with the MONTH keys and
                    ' DEFAULT_MONTH.
                    loadValue = Controller.GetParameter(resModuleProperty.TEXT_MONTH_LOAD_VALUE, Nothing)
                    loadUnit = Controller.GetParameter(resModuleProperty.TEXT_MONTH_LOAD_UNIT, Nothing)
                    dispValue = Controller.GetParameter(resModuleProperty.TEXT_MONTH_DISP_VALUE, Nothing)
                    dispUnit = Controller.GetParameter(resModuleProperty.TEXT_MONTH_DISP_UNIT, Nothing)

                    If loadValue <> "" AndAlso loadUnit <> "" AndAlso dispValue <> "" AndAlso dispUnit <> "" Then

                        ps = New PeriodConfig
                        With ps
                            .LoadHistorical = Integer.Parse(loadValue)
                            .LoadHistoricalUnit = Integer.Parse(loadUnit)
                            .DisplayHistorical = Integer.Parse(dispValue)
                            .DisplayHistoricalUnit = Integer.Parse(dispUnit)

                            If Controller.GetParameter(resModuleProperty.TEXT_MONTH_PRICESTYLE, Nothing) <> "" Then
                                .PeriodPriceStyle = Integer.Parse(Controller.GetParameter(resModuleProperty.TEXT_MONTH_PRICESTYLE, Nothing))
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_MONTH_PS_INIT, Nothing) <> "" Then
                                .PriceStyleInitialed = Controller.GetParameter(resModuleProperty.TEXT_MONTH_PS_INIT, Nothing)
                            End If
                            If Controller.GetParameter(resModuleProperty.TEXT_MONTH_MAXLOAD, Nothing) <> "" AndAlso
                          Controller.GetParameter(resModuleProperty.TEXT_MONTH_LIMIT, Nothing) <> "" AndAlso
                          Controller.GetParameter(resModuleProperty.TEXT_MONTH_LIMITCOMPRESS, Nothing) <> "" Then
                                .MaxLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_MONTH_MAXLOAD, Nothing)
                                .LimitLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_MONTH_LIMIT, Nothing)
                                .LimitLoadCompressHistorical = Controller.GetParameter(resModuleProperty.TEXT_MONTH_LIMITCOMPRESS, Nothing)
                            Else


                                ' The month fallback presets strSetting123 to Nothing, as the
                                ' intraday branch does, and fills it only when DEFAULT_MONTH is
                                ' not empty.
                                arrperiod = GetValuePermission(FeatureType.Graph, StockChart.TypePeriod.DEFAULT_MONTH.ToString)
                                Dim strSetting123 As String()
                                strSetting123 = Nothing
                                If arrperiod <> "" Then
                                    Dim strPeriod As String = Decode(arrperiod)

                                    strSetting123 = strPeriod.Split("|")

                                    .MaxLoadHistorical = CInt(strSetting123(1))
                                    .LimitLoadHistorical = CInt(strSetting123(0))

                                    .LimitLoadCompressHistorical = CInt(strSetting123(6))


                                End If
                            End If
                        End With


                        ' The MONTH entry receives its own PeriodConfig, built fresh in this
                        ' block.
                        wcStockChart1.PeriodConfiguration(Chart.Period.MONTH) = ps

                    End If


                    ' The quarter block follows the same pattern, with the QUARTER keys and
                    ' DEFAULT_QUARTER.
                    loadValue = Controller.GetParameter(resModuleProperty.TEXT_QUARTER_LOAD_VALUE, Nothing)
                    loadUnit = Controller.GetParameter(resModuleProperty.TEXT_QUARTER_LOAD_UNIT, Nothing)
                    dispValue = Controller.GetParameter(resModuleProperty.TEXT_QUARTER_DISP_VALUE, Nothing)
                    dispUnit = Controller.GetParameter(resModuleProperty.TEXT_QUARTER_DISP_UNIT, Nothing)

                    If loadValue <> "" AndAlso loadUnit <> "" AndAlso dispValue <> "" AndAlso dispUnit <> "" Then

                        ps = New PeriodConfig
                        With ps
                            .LoadHistorical = Integer.Parse(loadValue)
                            .LoadHistoricalUnit = Integer.Parse(loadUnit)
                            .DisplayHistorical = Integer.Parse(dispValue)
                            .DisplayHistoricalUnit = Integer.Parse(dispUnit)
                            If Controller.GetParameter(resModuleProperty.TEXT_QUARTER_PRICESTYLE, Nothing) <> "" Then
                                .PeriodPriceStyle = Integer.Parse(Controller.GetParameter(resModuleProperty.TEXT_QUARTER_PRICESTYLE, Nothing))
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_QUARTER_PS_INIT, Nothing) <> "" Then
                                .PriceStyleInitialed = Controller.GetParameter(resModuleProperty.TEXT_QUARTER_PS_INIT, Nothing)
                            End If


                            If Controller.GetParameter(resModuleProperty.TEXT_QUARTER_MAXLOAD, Nothing) <> "" AndAlso
                        Controller.GetParameter(resModuleProperty.TEXT_QUARTER_LIMIT, Nothing) <> "" AndAlso
                        Controller.GetParameter(resModuleProperty.TEXT_QUARTER_LIMITCOMPRESS, Nothing) <> "" Then
                                .MaxLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_QUARTER_MAXLOAD, Nothing)
                                .LimitLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_QUARTER_LIMIT, Nothing)
                                .LimitLoadCompressHistorical = Controller.GetParameter(resModuleProperty.TEXT_QUARTER_LIMITCOMPRESS, Nothing)

                            Else


                                ' A DEFAULT_QUARTER value with fewer than seven fields throws at
                                ' the field-6 read. By then the limit and maximum have already
                                ' been set on ps, but ps is never stored because the load aborts.
                                arrperiod = GetValuePermission(FeatureType.Graph, StockChart.TypePeriod.DEFAULT_QUARTER.ToString)
                                Dim strSetting123 As String()
                                strSetting123 = Nothing
                                If arrperiod <> "" Then
                                    Dim strPeriod As String = Decode(arrperiod)

                                    strSetting123 = strPeriod.Split("|")

                                    .MaxLoadHistorical = CInt(strSetting123(1))
                                    .LimitLoadHistorical = CInt(strSetting123(0))

                                    .LimitLoadCompressHistorical = CInt(strSetting123(6))


                                End If
                            End If
                        End With


                        ' The QUARTER entry is replaced only when this block completes.
                        wcStockChart1.PeriodConfiguration(Chart.Period.QUARTER) = ps

                    End If

                    ' The year block is the last of the seven periods and follows the same
                    ' pattern, with the YEAR keys and DEFAULT_YEAR.
                    loadValue = Controller.GetParameter(resModuleProperty.TEXT_YEAR_LOAD_VALUE, Nothing)
                    loadUnit = Controller.GetParameter(resModuleProperty.TEXT_YEAR_LOAD_UNIT, Nothing)
                    dispValue = Controller.GetParameter(resModuleProperty.TEXT_YEAR_DISP_VALUE, Nothing)
                    dispUnit = Controller.GetParameter(resModuleProperty.TEXT_YEAR_DISP_UNIT, Nothing)

                    If loadValue <> "" AndAlso loadUnit <> "" AndAlso dispValue <> "" AndAlso dispUnit <> "" Then

                        ps = New PeriodConfig
                        With ps
                            .LoadHistorical = Integer.Parse(loadValue)
                            .LoadHistoricalUnit = Integer.Parse(loadUnit)
                            .DisplayHistorical = Integer.Parse(dispValue)
                            .DisplayHistoricalUnit = Integer.Parse(dispUnit)
                            If Controller.GetParameter(resModuleProperty.TEXT_YEAR_PRICESTYLE, Nothing) <> "" Then
                                .PeriodPriceStyle = Integer.Parse(Controller.GetParameter(resModuleProperty.TEXT_YEAR_PRICESTYLE, Nothing))
                            End If

                            If Controller.GetParameter(resModuleProperty.TEXT_YEAR_PS_INIT, Nothing) <> "" Then
                                .PriceStyleInitialed = Controller.GetParameter(resModuleProperty.TEXT_YEAR_PS_INIT, Nothing)
                            End If
                            If Controller.GetParameter(resModuleProperty.TEXT_YEAR_MAXLOAD, Nothing) <> "" AndAlso
                           Controller.GetParameter(resModuleProperty.TEXT_YEAR_LIMIT, Nothing) <> "" AndAlso
                           Controller.GetParameter(resModuleProperty.TEXT_YEAR_LIMITCOMPRESS, Nothing) <> "" Then
                                .MaxLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_YEAR_MAXLOAD, Nothing)
                                .LimitLoadHistorical = Controller.GetParameter(resModuleProperty.TEXT_YEAR_LIMIT, Nothing)
                                .LimitLoadCompressHistorical = Controller.GetParameter(resModuleProperty.TEXT_YEAR_LIMITCOMPRESS, Nothing)
                            Else


                                ' The year fallback reads DEFAULT_YEAR. An empty value leaves the
                                ' three year limits as the constructor set them.
                                arrperiod = GetValuePermission(FeatureType.Graph, StockChart.TypePeriod.DEFAULT_YEAR.ToString)
                                Dim strSetting123 As String()
                                strSetting123 = Nothing
                                If arrperiod <> "" Then
                                    Dim strPeriod As String = Decode(arrperiod)

                                    strSetting123 = strPeriod.Split("|")

                                    .MaxLoadHistorical = CInt(strSetting123(1))
                                    .LimitLoadHistorical = CInt(strSetting123(0))

                                    .LimitLoadCompressHistorical = CInt(strSetting123(6))


                                End If
                            End If
                        End With


                        ' After the year entry is stored, control continues with the font size,
                        ' whichever period branch was taken.
                        wcStockChart1.PeriodConfiguration(Chart.Period.YEAR) = ps

                    End If

                Else
                    SetPeriodFromAdmin(wcStockChart1)
                    Controller.PeriodVersion = GetValuePermission(FeatureType.Graph, "DEFAULT_PERIOD_VERSION")
                End If
                ' A missing font size is stored as 0, not left at the chart's current value.
                If Controller.GetParameter(resModuleProperty.TEXT_FONT_SIZE, Nothing) <> "" Then
                    .FontSizeValue = Controller.GetParameter(resModuleProperty.TEXT_FONT_SIZE, Nothing)
                Else
                    .FontSizeValue = 0
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_CHART_PERIODTYPE, Nothing) <> "" Then
                    ' PeriodType is converted with CInt, so numeric text such as "2" works and
                    ' other text throws to the outer handler. PeriodIntervals below takes the
                    ' saved text without CInt.
                    .PeriodType = CInt(Controller.GetParameter(resModuleProperty.TEXT_CHART_PERIODTYPE, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_CHART_PERIODINTERVALS, Nothing) <> "" Then
                    .PeriodIntervals = Controller.GetParameter(resModuleProperty.TEXT_CHART_PERIODINTERVALS, Nothing)
                End If

                Dim value As String
                value = Controller.GetParameter(resModuleProperty.TEXT_LINKPOINTLINE, Nothing)
                If value <> "" Then
                    ' Boolean.Parse accepts "True" or "False" in any letter case, with surrounding
                    ' spaces, but throws on "1", "0" or "yes". Such a value ends the load before
                    ' Start.
                    .PointLineLinked = Boolean.Parse(value)
                End If

                ' This check overrides the AlwayDisplayDefaultRecord value set earlier. With
                ' doAwayDefaultRecords False and a saved start date, the date is applied and the
                ' flag becomes False. With doAwayDefaultRecords True, or with no saved date, the
                ' flag becomes True and any saved date is ignored.
                If Controller.GetParameter(resModuleProperty.TEXT_START_DATE, Nothing) <> "" AndAlso Not (Controller.doAwayDefaultRecords) Then
                    .StartDate = Controller.GetParameter(resModuleProperty.TEXT_START_DATE, Nothing)
                    .AlwayDisplayDefaultRecord = False
                Else
                    .AlwayDisplayDefaultRecord = True

                End If

                'XGRIDSTYLE

                If Controller.GetParameter(resModuleProperty.TEXT_XGRIDSTYLE, Nothing) <> "" Then
                    ' The grid line styles on the active chart keep their current values when
                    ' nothing is saved. The saved text is assigned without an explicit conversion.
                    wcStockChart1.ActiveChart.XGRID_TYPE = Controller.GetParameter(resModuleProperty.TEXT_XGRIDSTYLE, Nothing)
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_YGRIDSTYLE, Nothing) <> "" Then
                    wcStockChart1.ActiveChart.YGRID_TYPE = Controller.GetParameter(resModuleProperty.TEXT_YGRIDSTYLE, Nothing)
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_YSCALE_COLOR, Nothing) <> "" Then
                    ' The scale, point-line box, OHLC, date box, panel title, active box and
                    ' border colours all follow the optional rule. An absent key leaves the active
                    ' chart's colour as it is, and unreadable colour text throws to the outer
                    ' handler.
                    wcStockChart1.ActiveChart.YScaleColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_YSCALE_COLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_XSCALE_COLOR, Nothing) <> "" Then
                    wcStockChart1.ActiveChart.XScaleColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_XSCALE_COLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_BGPOINTLINE_COLOR, Nothing) <> "" Then
                    wcStockChart1.ActiveChart.BgPointlineBox = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_BGPOINTLINE_COLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_OHLCPOINTLINE_COLOR, Nothing) <> "" Then
                    wcStockChart1.ActiveChart.BgOHLC = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_OHLCPOINTLINE_COLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_DATEPOINTLINE_COLOR, Nothing) <> "" Then
                    wcStockChart1.ActiveChart.BgDateTimePointlineBox = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_DATEPOINTLINE_COLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_PANELTITLE_COLOR, Nothing) <> "" Then
                    wcStockChart1.ActiveChart.PanelTitleColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_PANELTITLE_COLOR, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_ACTIVEPOINTLINE, Nothing) <> "" Then
                    wcStockChart1.ActiveChart.ActivePointlineBox = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_ACTIVEPOINTLINE, Nothing))
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_BORDERPOINTLINE, Nothing) <> "" Then
                    wcStockChart1.ActiveChart.BorderPointlineBox = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_BORDERPOINTLINE, Nothing))
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_CHART_FIRSTRECORD, Nothing) <> "" Then
                    ' The control's first and last visible records are read here through the
                    ' resModuleProperty keys. The blocks below read the literal
                    ' "FirstVisibleRecord" and "LastVisibleRecord" keys and set the active chart's
                    ' range.
                    .FirstVisibleRecord = Controller.GetParameter(resModuleProperty.TEXT_CHART_FIRSTRECORD, Nothing)
                End If

                If Controller.GetParameter(resModuleProperty.TEXT_CHART_LASTRECORD, Nothing) <> "" Then
                    ' When doPassdefaultxml is set, the saved last record is ignored and 0 is used
                    ' instead.
                    If doPassdefaultxml Then
                        .LastVisibleRecord = 0
                    Else
                        .LastVisibleRecord = Controller.GetParameter(resModuleProperty.TEXT_CHART_LASTRECORD, Nothing)
                    End If
                End If

                ' Both checks use the same condition. This one records the starting range, and the
                ' next block sets the live range.
                If Controller.GetParameter("FirstVisibleRecord", Nothing) <> "" AndAlso Controller.GetParameter("LastVisibleRecord", Nothing) <> "" Then
                    ' CInt converts the same saved text that is later assigned to the live range,
                    ' so non-numeric text throws here, before any part of the live range is set.
                    wcStockChart1.ActiveChart.StartFirstVisibleRecord = CInt(Controller.GetParameter("FirstVisibleRecord", Nothing))
                    wcStockChart1.ActiveChart.StartLastVisibleRecord = CInt(Controller.GetParameter("LastVisibleRecord", Nothing))
                    wcStockChart1.UserSetVisibleRecord = True

                End If

                If Controller.GetParameter("FirstVisibleRecord", Nothing) <> "" AndAlso Controller.GetParameter("LastVisibleRecord", Nothing) <> "" Then

                    ' The live range is assigned from the saved text without CInt. The start
                    ' values recorded above are not touched again, even when the cap below
                    ' applies.
                    wcStockChart1.ActiveChart.FirstVisibleRecord = Controller.GetParameter("FirstVisibleRecord", Nothing)
                    wcStockChart1.UserSetVisibleRecord = True
                    wcStockChart1.ActiveChart.LastVisibleRecord = Controller.GetParameter("LastVisibleRecord", Nothing)

                    ' CInt throws on non-numeric text. An unreadable saved value therefore aborts
                    ' the load, even though the property assignments above have already run.
                    wcStockChart1.LoadTemplateLastVisibleRecord = CInt(Controller.GetParameter("LastVisibleRecord", Nothing))
                    ' A saved last record above 50000 is not kept. The range becomes 1 to
                    ' SAVE_RECORD_COUNT, or 1 to 300 when that is absent, and UserSetVisibleRecord
                    ' is turned back off. For example, a saved value of 60000 with
                    ' SAVE_RECORD_COUNT "250" shows records 1 to 250. StartFirstVisibleRecord and
                    ' StartLastVisibleRecord keep the original saved values.
                    If wcStockChart1.ActiveChart.LastVisibleRecord > 50000 Then
                        wcStockChart1.UserSetVisibleRecord = False
                        If Controller.GetParameter("SAVE_RECORD_COUNT", Nothing) <> "" Then
                            wcStockChart1.ActiveChart.LastVisibleRecord = Controller.GetParameter("SAVE_RECORD_COUNT", Nothing)
                            wcStockChart1.LoadTemplateLastVisibleRecord = CInt(Controller.GetParameter("SAVE_RECORD_COUNT", Nothing))
                        Else
                            wcStockChart1.ActiveChart.LastVisibleRecord = 300
                            wcStockChart1.LoadTemplateLastVisibleRecord = 300
                        End If

                        wcStockChart1.ActiveChart.FirstVisibleRecord = 1
                    End If

                End If



                ' Each option group has its own Try. A value that CInt or CBool cannot convert
                ' skips only its own group, not the rest of the load.
                Try
                    If Controller.GetParameter("THEME_STOCKCHART", Nothing) <> "" Then
                        ' CInt accepts numeric text such as "3" and rounds fractions, so "2.5"
                        ' gives 2. Text it cannot read skips only the theme.
                        wcStockChart1.ActiveChart.CurrentTheme = CInt(Controller.GetParameter("THEME_STOCKCHART", Nothing))
                    End If

                Catch ex As Exception

                End Try
                Try
                    If Controller.GetParameter("USE_CROSSHAIR", Nothing) <> "" Then
                        ' CBool reads "True" and "False" in any case and also numeric text, where
                        ' 0 is False and any other number is True. So "1" turns the crosshair on,
                        ' and "on" is skipped.
                        wcStockChart1.UseCrosshair = CBool(Controller.GetParameter("USE_CROSSHAIR", Nothing))
                    End If

                Catch ex As Exception

                End Try

                Try
                    If Controller.GetParameter("DRAW_MODE", Nothing) <> "" Then
                        ' DrawMode follows the same CBool rule as the crosshair, with its own
                        ' handler.
                        wcStockChart1.DrawMode = CBool(Controller.GetParameter("DRAW_MODE", Nothing))
                    End If

                Catch ex As Exception

                End Try

                Try
                    If Controller.GetParameter("AUTO_MOVE_BOX", Nothing) <> "" Then
                        ' AUTO_MOVE_BOX and AUTO_SHOW_MENU_PANEL share one handler, so an
                        ' unreadable move-box value also skips the menu-panel setting.
                        wcStockChart1.autoMoveBoxValue = CBool(Controller.GetParameter("AUTO_MOVE_BOX", Nothing))
                    End If
                    If Controller.GetParameter("AUTO_SHOW_MENU_PANEL", Nothing) <> "" Then
                        wcStockChart1.autoShowMenuPanel = CBool(Controller.GetParameter("AUTO_SHOW_MENU_PANEL", Nothing))
                    End If
                Catch ex As Exception
                End Try

                Try
                    If Controller.GetParameter("AUTO_TOOL_CHANGE_PERIOD", Nothing) <> "" Then
                        ' The automatic period-change flag is converted with CBool inside its own
                        ' handler.
                        wcStockChart1.autoToolChangePeriod = CBool(Controller.GetParameter("AUTO_TOOL_CHANGE_PERIOD", Nothing))
                    End If
                Catch ex As Exception
                End Try

                Try
                    If Controller.GetParameter("SPACE_RIGHT", Nothing) <> "" Then
                        ' spaceRight takes the saved number through CInt, so a fraction is rounded
                        ' and unreadable text leaves the current spacing.
                        wcStockChart1.spaceRight = CInt(Controller.GetParameter("SPACE_RIGHT", Nothing))
                    End If
                Catch ex As Exception
                End Try


                ' These flags share one Try, so the first unreadable value skips every flag after
                ' it in this group.
                Try
                    If Controller.GetParameter("SAVE_RECORD_COUNT", Nothing) <> "" Then
                        ' SAVE_RECORD_COUNT is the first item in this group, so an unreadable
                        ' count also stops all five flags below. The same key was already used
                        ' above to cap an oversized visible range.
                        wcStockChart1.ActiveChart.saveReorcount = CInt(Controller.GetParameter("SAVE_RECORD_COUNT", Nothing))
                    End If

                    If Controller.GetParameter("CAL_FIBO_LOG", Nothing) <> "" Then
                        wcStockChart1.ActiveChart.calculateFiboLogscale = CBool(Controller.GetParameter("CAL_FIBO_LOG", Nothing))
                    End If

                    If Controller.GetParameter("SHOW_PL_TL", Nothing) <> "" Then
                        wcStockChart1.ActiveChart.showPLTrendline = CBool(Controller.GetParameter("SHOW_PL_TL", Nothing))
                    End If
                    If Controller.GetParameter("SHOW_PL_HL", Nothing) <> "" Then
                        wcStockChart1.ActiveChart.showPLHorlizontal = CBool(Controller.GetParameter("SHOW_PL_HL", Nothing))
                    End If

                    If Controller.GetParameter("SHOW_PL_FIBO_RET", Nothing) <> "" Then
                        wcStockChart1.ActiveChart.showPLFibonacciRet = CBool(Controller.GetParameter("SHOW_PL_FIBO_RET", Nothing))
                    End If


                    If Controller.GetParameter("SHOW_PL_FIBO_PRO", Nothing) <> "" Then
                        wcStockChart1.ActiveChart.showPLFibonacciPro = CBool(Controller.GetParameter("SHOW_PL_FIBO_PRO", Nothing))
                    End If

                Catch ex As Exception
                End Try

                ' i serves both the panel loop and the indicator loop below. Each loop starts it
                ' again from 0.
                Dim i As Integer

                ' CreatePanel receives p.Index, but the line studies and text notes below are
                ' attached by loop position i. Reordering Controller.Chart.Panels therefore
                ' changes which panel they land on.
                For i = 0 To Controller.Chart.Panels.Count - 1

                    ' p is taken from the saved template list by position, and its range fields
                    ' are adjusted below before CreatePanel receives them.
                    Dim p As Panel = Controller.Chart.Panels(i)

                    ' A saved range of 0 to 0 is treated as auto-scaled with a major unit of 10.
                    If p.PanelMax = 0 AndAlso p.PanelMin = 0 Then
                        ' AutoScale is a string field here, so the flag is written as the text
                        ' "true". The major unit of 10 applies only to this all-zero case.
                        p.AutoScale = "true"
                        p.MajorUnit = 10
                    End If

                    ' An inverted range is reset to 0 to 0 and auto-scaled. The major unit is left
                    ' as saved, because the check above has already run. For example, max 5 and
                    ' min 10 become 0 and 0.
                    If p.PanelMax < p.PanelMin Then
                        p.PanelMax = 0
                        p.PanelMin = 0
                        p.AutoScale = "true"

                    End If

                    ' CreatePanel receives the values after both range adjustments, so an inverted
                    ' saved range reaches the chart as 0 to 0 with auto-scale on.
                    .CreatePanel(p.Index, p.PanelY1, p.PanelY2, p.PanelMax, p.PanelMin, p.Inc, p.AutoScale, p.ScaleType, p.MajorUnit, p.DisplayPanelTitle, p.SupportFixIndicators)


                    Dim t As Tool
                    ' Each tool becomes a line study on the panel at loop position i, in the order
                    ' p.Tools stores them.
                    For Each t In p.Tools
                        ' Tools of type 22 and 23 are skipped and not passed to CreateLineStudy.
                        If t.ToolType <> 23 AndAlso t.ToolType <> 22 Then
                            ' When both timestamps are equal but the records differ, both
                            ' timestamps are passed on as empty strings.
                            If t.StartTimeStamp = t.EndTimeStamp AndAlso t.StartRecord <> t.EndRecord Then

                                ' The empty timestamps are written onto t before CreateLineStudy
                                ' reads them. For example, two equal timestamps with records 10
                                ' and 25 reach the chart as empty timestamps with records 10 and
                                ' 25.
                                t.StartTimeStamp = ""
                                t.EndTimeStamp = ""

                            End If

                            ' The line colour is parsed with FromHtml in this call. An unreadable
                            ' colour throws to the outer handler, and no later tool, panel,
                            ' indicator or Start runs.
                            .CreateLineStudy(i,
                                                 t.ToolName, t.ToolType, t.StartRecord, t.StartValue,
                                                 t.EndRecord, t.EndValue, ColorTranslator.FromHtml(t.LineColor), t.LineStyle,
                                                  t.LineWeight, t.SnapType, t.ExtLeft, t.ExtRight, t.MethodType, t.Params, t.Linked, t.DisplayValue, t.Revert,
                                                  t.StartTimeStamp, t.EndTimeStamp, t.OverRecordToolList, t.FixBugTimeStamp, t.StartDateCarlendar, t.RecordCountSimple, t.StartValueCustom, t.EndValueCustom, t.EndDateCarlendar,
                                                  t.X3Value, t.Y3Value, t.EndTimeStamp2, t.SLideGX,
                                                  t.X4Value, t.Y4Value, t.EndTimeStamp3, t.X5Value, t.Y5Value, t.EndTimeStamp4,
                                                  t.X6Value, t.Y6Value, t.EndTimeStamp5,
                                                  t.strText, t.FontSize, t.FontColor, t.Display_TEXT_Right, t.Display_PL_Value, t._DisplayStartValue,
                                                  t.listOfPararelle, t.VolumeTrade, t.accountTrade, t.pin, t.doMoreBuySell)

                        End If

                    Next


                    Dim annotation As AnotationText

                    ' A panel's text notes are created only after all of its line studies.
                    For Each annotation In p.AnotationTexts

                        Dim FontStyleText As FontStyle
                        ' Each flag is tested once, so adding them is the same as combining them
                        ' with Or. For example, bold plus italic gives 1 + 2 = 3.
                        FontStyleText = FontStyle.Regular
                        If annotation.FontBold Then
                            ' FontStyle members are bit flags: Regular 0, Bold 1, Italic 2,
                            ' Underline 4 and Strikeout 8. So all four flags together give 15.
                            FontStyleText += FontStyle.Bold
                        End If
                        If annotation.FontItalic Then
                            FontStyleText += FontStyle.Italic
                        End If
                        If annotation.FontUnderline Then
                            FontStyleText += FontStyle.Underline
                        End If
                        If annotation.FontStrikeOut Then
                            FontStyleText += FontStyle.Strikeout
                        End If

                        ' A new Font is built for each note and handed to CreateAnotationText.
                        ' This method keeps no reference to it.
                        Dim fontMini As New System.Drawing.Font(annotation.FontName, annotation.FontSize, FontStyleText)


                        ' The note colour also passes through FromHtml, so an unreadable colour
                        ' aborts the load in the same way as a bad tool colour.
                        .CreateAnotationText(i, annotation.Key, annotation.x, annotation.y, annotation.Caption, fontMini, ColorTranslator.FromHtml(annotation.ForeColor), annotation.Border,
                                                 annotation.StartRecord, annotation.StartValue, annotation.StartDateCarlendar, annotation.RecordCountFormSimple)

                    Next
                Next
                'Upgrade Techinical
                If Controller.Chart.Indicators.Count > 0 AndAlso Controller.Chart.Indicators27.Count = 0 Then
                    ' The older Indicators list is copied into Indicators27 only when Indicators27
                    ' is empty and the template version differs. Only Indicators27 is read below,
                    ' so with a matching version the older list is not loaded.
                    If Controller.Chart.TemplateVersion <> TemplateVersion Then
                        ' j walks the older list from first to last, so Indicators27 receives the
                        ' entries in the same order.
                        Dim j As Integer
                        For j = 0 To Controller.Chart.Indicators.Count - 1
                            ' The entries are added to Controller's template data, so they remain
                            ' in Indicators27 after this method returns.
                            Controller.Chart.Indicators27.Add(Controller.Chart.Indicators(j))
                        Next
                    End If
                End If
                Dim inde As Indicator
                Dim serie As Serie
                Dim s As Integer

                ' CreateTechnicalSerie takes the indicator's position i, so each indicator's
                ' series must be created right after its property.
                For i = 0 To Controller.Chart.Indicators27.Count - 1
                    ' Indicators are created in the order of Indicators27, and that order gives
                    ' each one the position i used by its series.
                    inde = Controller.Chart.Indicators27(i)

                    ' All saved indicator settings, including the colours, parameters and alert
                    ' flags, are passed as stored, without conversion here.
                    .CreateTechnicalProperty(inde.Name, inde.MAType1, inde.MAType2, inde.Source1, inde.Source2, inde.Parameter1, inde.Parameter2, inde.Parameter3, inde.Parameter4, inde.Parameter5, inde.Parameter6, inde.Color1,
                                                    inde.Color2, inde.Color3, inde.Color4, inde.Color5, inde.Color6, inde.Color7, inde.LineSize, inde.DisplayTick, inde.DecimalPoint,
                                                    inde.Simulate, inde.SignalPrice, inde.Alert, inde.EnabledRealtimePortalMethod, inde.DisplayUpDownColor, inde.DisplayUpDownType, inde.strNameBI, inde.useSymbol)


                    For s = 0 To inde.Series.Count - 1
                        serie = inde.Series(s)

                        ' CreateTechnicalSerie receives i, the indicator's position. serie.Panel
                        ' is passed as saved and is not compared here with the number of panels
                        ' created above.
                        .CreateTechnicalSerie(i, serie.Name, serie.FieldName, serie.DisplayName, serie.Panel, serie.Visible, serie._DisplayType, serie._LineSize)
                    Next
                Next
                'end of Indicator studies

                Dim pStyle As PriceStyle
                ' Entries are looked up by style. If two saved price styles share a style, the
                ' later one overwrites the earlier one.
                For Each pStyle In Controller.Chart.PriceStyles

                    With wcStockChart1.ConfigPriceStyles(pStyle.Style)
                        ' All seven colours go through FromHtml. An empty saved colour gives
                        ' Color.Empty, and unreadable text aborts the load.
                        .UpColor = ColorTranslator.FromHtml(pStyle.UpColor)
                        .DownColor = ColorTranslator.FromHtml(pStyle.DownColor)
                        .NoChgColor = ColorTranslator.FromHtml(pStyle.NoChgColor)
                        .UpOutlineColor = ColorTranslator.FromHtml(pStyle.UpOutlineColor)
                        .DownOutlineColor = ColorTranslator.FromHtml(pStyle.DownOutlineColor)
                        .UpBgOutlineColor = ColorTranslator.FromHtml(pStyle.UpBgOutlineColor)
                        .DownBgOutlineColor = ColorTranslator.FromHtml(pStyle.DownBgOutlineColor)

                        .Style = pStyle.Style
                        ' Params is copied with ToArray, so the chart's entry receives an array
                        ' rather than the saved list object.
                        .Params = pStyle.Params.ToArray
                        .Weight = pStyle.Weight
                        .UseCandleOutline = pStyle.UseCandleOutline
                        .AutoParameter = pStyle.AutoParam

                    End With

                Next
                ' The active chart's font name and normal size come from Controller's own fields,
                ' not from GetParameter, and are set after every other template setting.
                .ActiveChart.FontName = Controller.FontName
                .ActiveChart.FontNormalSize = Controller.FontSize
                ' SetSymbolTypeFix runs after the fonts are set and just before Start.
                SetSymbolTypeFix()
                ' Start runs only after every setting above has been applied. Any exception before
                ' this point leaves the chart unstarted.
                .Start()
            End With

            ' This line is reached only when the load finished without an exception that escaped
            ' to the outer handler.
            ChartMode = ChartModes.Normal

        Catch ex As Exception
            ' The log entry holds the type, the method, the message and the error line, separated
            ' by ", " and " : ".
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

End Class
