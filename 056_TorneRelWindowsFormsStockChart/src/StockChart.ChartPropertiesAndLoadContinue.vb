' Part of the StockChart user control that pushes the active chart's stored settings onto the
' stock chart ActiveX control and finishes, or gives up on, loading a symbol. SetChartProperties
' copies the chart's colors, fonts, grid and drawing options onto the control, then for the Mono,
' OutlineStyle, ThreeDBlue, ThreeDGreen and WhiteSmoke themes runs ReStoreColorToolAndIndicators
' before that theme's method. ContinueLoadChart first creates any indicators still waiting, then
' cleans up the symbol list and hands drawing to LoadChartProcess on the UI thread, while
' OnDataNotFound handles a load that returned nothing. UpdateProxyData and PrepareProxyString keep
' the cached proxy's date range and settings in line with the chart and build the proxy string
' from that cache. State is shared through ActiveChart, ActiveProxy, ControlState and
' CacheFilename, and every method but ContinueLoadChart logs its exceptions instead of passing
' them on.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Web.Services.Protocols
Imports System.Reflection
Imports System.Windows.Forms.VisualStyles
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.Serialization.Graph
Imports System.Linq
Imports STOCKCHARTXLib
Imports TorneRel.Libraries.Compression

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Properties"

    ''' <summary>
    ''' Writes each indicator's, tool's and annotation's own color back onto the control and resets
    ''' the candle colors; SetChartProperties calls it before applying one of its named themes.
    ''' </summary>
    Public Sub ReStoreColorToolAndIndicators()
        Try
            With Me.AxStockChart
                'IndicatorsVals

                For Each ind As Indicator In ActiveChart.Indicators
                    ' The counter restarts for each indicator, so an indicator's n-th series takes
                    ' the color of the n-th entry in that indicator's LineSeries.
                    Dim I As Integer = 0
                    For Each ser As Serie In ind.Series
                        ' Colors go to the control as OLE color integers. If LineSeries has fewer
                        ' entries than Series, the lookup throws and the exception is logged,
                        ' skipping every remaining step.
                        .SetSerieProp("COLOR", ser.Name, False, 0, ColorTranslator.ToOle(CType(ind.ObjProperty.LineSeries.Item(I).LineColor, Color)))
                        I = I + 1
                    Next
                Next
                For Each pn As Panel In ActiveChart.Panels
                    'ToolPriceStyle
                    For Each tl As Tool In pn.Tools
                        ' Tools are looked up on the control by ToolName, so each tool's stored
                        ' line color replaces whatever a theme set.
                        .set_ObjectColor(STOCKCHARTXLib.ObjectType.STT_TOOL, tl.ToolName, ColorTranslator.ToOle(tl.LineColor))
                    Next
                    'Anotaion
                    For Each anot As Anotation In pn.AnotationsText
                        ' Every annotation in AnotationsText is cast to AnotationText. Any other
                        ' kind throws, and the exception is logged, which skips the candle and
                        ' grid settings below.
                        .set_ObjectColor(STOCKCHARTXLib.ObjectType.STT_ANOTATION, anot.Key, ColorTranslator.ToOle(CType(anot, AnotationText).ForeColor))
                    Next
                Next
                ' Candle outlines are turned off on both the control and the current price style,
                ' so a later SetChartProperties run also keeps them off.
                .UseCandleOutlineColor = False
                ActiveChart.CurrentPriceStyle.UseCandleOutline = False
                .CandleDownOutlineColor = ActiveChart.DownOutlineColor
                .CandleUpOutlineColor = ActiveChart.UpOutlineColor
                ' Since the flag was just cleared, the Else branch runs: the background outline
                ' colors are set first and then replaced by the price style's up and down colors.
                If .UseCandleOutlineColor Then
                    .UpColor = ActiveChart.UpBgOutlineColor
                    .DownColor = ActiveChart.DownBgOutlineColor
                Else
                    .UpColor = ActiveChart.UpBgOutlineColor
                    .DownColor = ActiveChart.DownBgOutlineColor
                    Dim priceStyle As PriceStyle = ActiveChart.CurrentPriceStyle
                    .UpColor = priceStyle.UpColor
                    .DownColor = priceStyle.DownColor
                End If
                ' The Y grid is always switched on here, whatever the chart's YGrid setting holds.
                .YGrid = True
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Copies every display setting of ActiveChart onto the given chart control, or onto
    ''' AxStockChartX1 when none is passed, then applies the theme, sizes the context menus and
    ''' raises Changed.
    ''' </summary>
    Public Sub SetChartProperties(Optional ByVal StockChartControl As AxSTOCKCHARTXLib.AxStockChartX = Nothing)
        Dim Symbol As String
        Dim I As Integer
        Try
            ' Settings are applied only while the control is Idle or is handling a symbol request
            ' or price style change from the user, so a load in progress is not disturbed.
            If ControlState <> ControlStates.Idle AndAlso ControlState <> ControlStates.UserRequestSymbol AndAlso ControlState <> ControlStates.UserChangePriceStyle Then
                Return
            End If
            If AxStockChartX1 Is Nothing Then
                Return
            End If
            If StockChartControl Is Nothing Then
                StockChartControl = AxStockChartX1
            End If
            ' A negative ChartActiveIndex means no chart is active, and then nothing is changed.
            If ChartActiveIndex >= 0 Then
                With ActiveStatus
                    .BgColor = ActiveChart.BgColor
                    .GridColor = ActiveChart.ForeColor
                    .ForeColor = ActiveChart.ForeColor
                End With
                With ActiveNavigator
                    .BgColor = Me.ActiveChart.BgColor
                End With
                With StockChartControl
                    .DecValueFontSize = ActiveChart.GetDecFontSizeValue
                    .DisplayTitles = ActiveChart.DisplayTitles
                    .DisplayInfoText = ActiveChart.DisplayInfoText
                    .DisplayVerticalLine = ActiveChart.DisplayVerticalLine
                    .IgnoreSeriesLengthErrors = ActiveChart.IgnoreSeriesLengthErrors
                    ' Real-time X labels are used only for Minute and Intraday periods; every
                    ' other period turns them off.
                    If ActiveChart.PeriodType = Chart.Period.Minute OrElse ActiveChart.PeriodType = Chart.Period.Intraday Then
                        .RealTimeXLabels = ActiveChart.RealTimeXLabels
                    Else
                        .RealTimeXLabels = False
                    End If

                    .DarvasBoxes = ActiveChart.DarvasBox
                    .ValueViewGradientTop = ActiveChart.ValueViewColorTop
                    .ValueViewGradientBottom = ActiveChart.ValueViewColorBottom
                    .CrossHairs = ActiveChart.Crosshair
                    .ThreeDStyle = ActiveChart.ThreeDStyle
                    ' Each symbol owns four price series named "<symbol>.Open", ".High", ".Low"
                    ' and ".Close"; symbol "ABC" gives "ABC.Close". A stored OLE color of -1
                    ' leaves that series' color unchanged.
                    For I = 0 To ActiveChart.Symbols.Count - 1
                        Symbol = ActiveChart.Symbols.Item(I)
                        Symbol = ActiveChart.Symbols.Item(I) & "."
                        .Symbol = ActiveChart.Symbols.Item(I)
                        If (ActiveChart.OleLineColorOpen.Item(I) <> -1) Then
                            .SetSerieProp("COLOR", Symbol & "Open", False, 0, ActiveChart.OleLineColorOpen.Item(I))
                        End If
                        If (ActiveChart.OleLineColorHigh.Item(I) <> -1) Then
                            .SetSerieProp("COLOR", Symbol & "High", False, 0, ActiveChart.OleLineColorHigh.Item(I))
                        End If
                        If (ActiveChart.OleLineColorLow.Item(I) <> -1) Then
                            .SetSerieProp("COLOR", Symbol & "Low", False, 0, ActiveChart.OleLineColorLow.Item(I))
                        End If
                        If (ActiveChart.OleLineColorClose.Item(I) <> -1) Then
                            .SetSerieProp("COLOR", Symbol & "Close", False, 0, ActiveChart.OleLineColorClose.Item(I))
                        End If

                        .SetSeriesUseLineColor(Symbol & "Open", ActiveChart.LineTypeOpen(I))
                        .SetSeriesUseLineColor(Symbol & "High", ActiveChart.LineTypeHigh(I))
                        .SetSeriesUseLineColor(Symbol & "Low", ActiveChart.LineTypeLow(I))
                        .SetSeriesUseLineColor(Symbol & "Close", ActiveChart.LineTypeClose(I))
                        ' A tick marker is shown on the Close series of each symbol.
                        .SetSerieProp("DISPLAY_TICK", Symbol & "Close", True, 0, 0)

                    Next
                    .UpColor = ActiveChart.UpColor
                    .DownColor = ActiveChart.DownColor
                    ' With gradient colors turned off, both gradient ends are set to black.
                    If ActiveChart.UseGradiantColor Then
                        .BackGradientTop = ActiveChart.BgGradiantTop
                        .BackGradientBottom = ActiveChart.BgGradiantBottom
                    Else
                        .BackGradientTop = Color.Black
                        .BackGradientBottom = Color.Black
                    End If
                    .UseVolumeUpDownColors = True
                    .UseCandleOutlineColor = ActiveChart.CurrentPriceStyle.UseCandleOutline
                    .CandleDownOutlineColor = ActiveChart.DownOutlineColor
                    .CandleUpOutlineColor = ActiveChart.UpOutlineColor

                    ' With outlines on, candles are filled with the background outline colors.
                    ' Otherwise the price style's up and down colors end up as the fill, replacing
                    ' the values set just before them.
                    If .UseCandleOutlineColor Then
                        .UpColor = ActiveChart.UpBgOutlineColor
                        .DownColor = ActiveChart.DownBgOutlineColor
                    Else
                        .UpColor = ActiveChart.UpBgOutlineColor
                        .DownColor = ActiveChart.DownBgOutlineColor
                        Dim priceStyle As PriceStyle = ActiveChart.CurrentPriceStyle
                        .UpColor = priceStyle.UpColor
                        .DownColor = priceStyle.DownColor
                    End If
                    .RightDrawingSpacePixels = ActiveChart.RightDrawingSpacePixels
                    .HorizontalSeparators = ActiveChart.HorizontalSeparators
                    .Gridcolor = ActiveChart.GridColor
                    .ChartBackColor = ActiveChart.BgColor
                    .ChartForeColor = ActiveChart.ForeColor
                    .MaxDisplayRecords = Me.ActiveChart.MaxRecords
                    .HorizontalSeparatorColor = ActiveChart.ForeColor
                    .ScalePrecision = ActiveChart.ScalePrecisions
                    .UseLineSeriesUpDownColors = False
                    .XGrid = ActiveChart.XGrid
                    .YGrid = ActiveChart.YGrid
                    .UseLastTickUpDownColor = ActiveChart.UseLastTickUpDownColor
                    Me.BackColor = ActiveChart.BgColor
                    .BarWidth = ActiveChart.BarWidth
                    .NoChgColor = ActiveChart.NoChgColor
                    pnlTop.BackColor = ActiveChart.BgColor
                    pbStatus.BackColor = ActiveChart.BgColor
                    ActiveStatus.ForeColor = ActiveChart.ForeColor
                    ActiveStatus.XScaleColor = ActiveChart.XScaleColor
                    ActiveNavigator.BgColor = ActiveChart.BgColor
                    .DarvasBoxNormalColor = ActiveChart.DarvasNormalColor
                    .DarvasBoxIncompleteColor = ActiveChart.DarvasIncompleteColor
                    .DarvasBoxStopColor = ActiveChart.DarvasStopColor

                    ' SetControlProp puts each value in the argument slot for its kind: flags go
                    ' second, numbers and OLE colors fourth, and the font name fifth.
                    .SetControlProp("AUTOSIZE_CANDLE", ActiveChart.useAutoSizeCandle)

                    ' Each optional property sits in its own Try with an empty Catch, so a
                    ' property the control refuses is skipped and the remaining settings are still
                    ' applied.
                    Try
                        ' OHLC auto-snap for tools is on only if the control allows it and the
                        ' chart asks for it.
                        If CanAutoSnap Then
                            .SetControlProp("TOOLAUTOSNAP", ActiveChart.useAutoSnapOHLC)
                        Else
                            .SetControlProp("TOOLAUTOSNAP", False)
                        End If
                        .SetControlProp("CAN_SLIDE_FIBO", CanSlideFibo)
                    Catch ex As Exception
                    End Try

                    Try
                        .SetControlProp("AUTO_MOVE_BOX", Me.autoMoveBoxValue)
                    Catch ex As Exception
                    End Try

                    Try
                        .SetControlProp("DRAW_MODE", Me.DrawMode)
                    Catch ex As Exception
                    End Try

                    Try
                        .SetControlProp("CAL_FIBO_LOG", Me.ActiveChart.calculateFiboLogscale)
                        .SetControlProp("SHOW_PL_TL", Me.ActiveChart.showPLTrendline)
                        .SetControlProp("SHOW_PL_HL", Me.ActiveChart.showPLHorlizontal)
                        .SetControlProp("SHOW_PL_FIBO_PRO", Me.ActiveChart.showPLFibonacciPro)
                        .SetControlProp("SHOW_PL_FIBO_RET", Me.ActiveChart.showPLFibonacciRet)
                    Catch ex As Exception
                    End Try
                    .SetControlProp("FONT_BOLD", ActiveChart.FontScaleBold)
                    .SetControlProp("FONT_NAME", , , , ActiveChart.FontName)
                    .SetControlProp("FONT_SIZE", , , ActiveChart.FontNormalSize)

                    .SetControlProp("SYMBOL_TYPE", , , ActiveChart.ActiveSymbolType)

                    .SetControlProp("FIXED_XGRID_SIZE", , , ActiveChart.FixedXGridSize)

                    .SetControlProp("DISPLAY_RIGHT", ActiveChart.DisplayAsRight)

                    .SetControlProp("XGRID_TYPE", , , Me.ActiveChart.XGRID_TYPE)
                    .SetControlProp("YGRID_TYPE", , , Me.ActiveChart.YGRID_TYPE)
                    .SetControlProp("POINTLINE_BACKGROUND", , , ColorTranslator.ToOle(Me.ActiveChart.BgPointlineBox))
                    .SetControlProp("POINTLINE_TIMESTAMP_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.BgDateTimePointlineBox))
                    .SetControlProp("POINTLINE_OHLC_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.BgOHLC))
                    .SetControlProp("YGRID_FONT_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.YScaleColor))
                    .SetControlProp("XGRID_FONT_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.XScaleColor))
                    .SetControlProp("PANEL_TITLE_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.PanelTitleColor))
                    .SetControlProp("POINTLINE_GRID_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.BorderPointlineBox))
                    .SetControlProp("POINTLINE_GRIDACTIVE_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.ActivePointlineBox))
                    .SetControlProp("TICK_BG_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.BGLastTickColor))
                    .SetControlProp("TICK_FONT_COLOR", , , ColorTranslator.ToOle(Me.ActiveChart.ForeLastTickColor))

                    ' The full-calendar X scale is on only for the FullDate type.
                    If Me.ActiveChart.DateTypeXScale = Chart.DateType.FullDate Then
                        .SetControlProp("FULL_CALENDAR", True)
                    Else
                        .SetControlProp("FULL_CALENDAR", False)
                    End If

                    .SetControlProp("USE_CROSSHAIR", Me.UseCrosshair)
                    ' Loading is marked finished before the theme is applied.
                    .ChartLoading = False
                    ' Each named theme first restores tool and indicator colors, then applies its
                    ' own colors on top. Any other theme keeps the colors set above.
                    If ActiveChart.CurrentTheme = Chart.Theme.Mono Then
                        Me.ReStoreColorToolAndIndicators()
                        SetChartToBWMode(False)
                    ElseIf ActiveChart.CurrentTheme = Chart.Theme.OutlineStyle Then
                        Me.ReStoreColorToolAndIndicators()
                        SetChartTo3DOutlineStyle()
                    ElseIf ActiveChart.CurrentTheme = Chart.Theme.ThreeDBlue Then
                        Me.ReStoreColorToolAndIndicators()
                        SetChartTo3DBlueMode()
                    ElseIf ActiveChart.CurrentTheme = Chart.Theme.ThreeDGreen Then
                        Me.ReStoreColorToolAndIndicators()
                        SetChartTo3DGreenMode()
                    ElseIf ActiveChart.CurrentTheme = Chart.Theme.WhiteSmoke Then
                        Me.ReStoreColorToolAndIndicators()
                        SetChartToWhiteSmoke()
                    End If
                    ' Menu fonts are eight points smaller than the chart font and never below 8:
                    ' size 20 gives 12, while 16 or 14 give 8.
                    If (ActiveChart.FontNormalSize - 8) > 8 Then
                        Me.ContextChart.Font = New Font(ActiveChart.FontName, CSng(ActiveChart.FontNormalSize - 8), FontStyle.Regular)
                    Else
                        Me.ContextChart.Font = New Font(ActiveChart.FontName, 8, FontStyle.Regular)
                    End If
                    Me.ContextPeriod.Font = Me.ContextChart.Font
                    Me.ContextTool.Font = Me.ContextChart.Font
                    Me.ContextIndicator.Font = Me.ContextChart.Font
                    Me.ContextChart_AddIndicator.Font = Me.ContextChart.Font
                    Me.ContextRemoveIndicator.Font = Me.ContextChart.Font
                    Me.ContextFunction.Font = Me.ContextChart.Font
                    ' Changed is raised only after all settings and fonts are in place.
                    RaiseEvent Changed()

                End With
                ' The navigator takes its X scale position from AxStockChartX1, even when another
                ' control was passed in.
                If ActiveNavigator IsNot Nothing Then
                    ActiveNavigator.XScalePosition = AxStockChartX1.GetXScalePosition
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Handles a symbol load that returned no data: it drops that symbol's cache file, puts the
    ''' control back to Idle, then either restores the previous symbol or moves on to the next one.
    ''' </summary>
    Public Sub OnDataNotFound()
        Try

            ActiveStatus.MessageType = Status.MessageTypes.Warning
            Try
                ' The cache file for the failed request is deleted so that it is not read again.
                ' Any failure while deleting is ignored.
                Dim cacheFile = New FileInfo(CacheFilename)
                If cacheFile.Exists Then
                    cacheFile.Delete()
                End If
            Catch ex As Exception

            End Try

            Me.ControlState = ControlStates.Idle
            m_Started = True
            ActiveStatus.Message = "Data not found...." & ActiveChart.Symbols(ActiveChart.DataIndex)
            ' With a single symbol, the previous symbol is put back into the list, if there is
            ' one, and the symbol text is updated through Invoke on the UI thread.
            If ActiveChart.Symbols.Count = 1 Then
                If ActiveChart.PrevSymbol <> "" Then
                    ActiveChart.Symbols(ActiveChart.Symbols.Count - 1) = ActiveChart.PrevSymbol
                    ActiveChart.ActiveSymbol = ActiveChart.PrevSymbol
                    Invoke(New SetTextSymbolHandler(AddressOf SetTextSymbol), ActiveChart.ActiveSymbol)
                End If
            Else
                Dim bFound As Boolean = False
                ' In a list of several symbols, the failed entry is blanked rather than removed,
                ' so the indexes of the other symbols stay valid; ContinueLoadChart removes the
                ' blank entries later.
                ActiveChart.Symbols(ActiveChart.DataIndex) = ""
                ' The next symbol is requested only when the failed one was not the last in the
                ' list.
                If ActiveChart.DataIndex < (ActiveChart.Symbols.Count - 1) Then
                    GetNextSymbol()
                End If

            End If
            RaiseEvent SymbolNotFound()
            RaiseEvent LoadSymbolCompleted()
            ' The space-bar handler runs through Invoke, so this method needs the control's window
            ' handle to exist.
            Me.Invoke(New OnSpaceBarHandler(AddressOf OnSpacebar))
            ActiveChart.userCompressingTimescale = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Creates each indicator queued in TechnicalWaiting, on the panel recorded for it in
    ''' TemplatePanelIndex when there is one, then recalculates every indicator on the chart.
    ''' </summary>
    Friend Sub ContinueLoadWaitingTechnical()
        Dim I As Integer
        Dim ind As Indicator
        Dim objTechnical As TorneRel.Libraries.TechnicalAnalysis.Technical
        Try
            For I = 0 To ActiveChart.TechnicalWaiting.Count - 1
                ' Setting ActivePanelIndex first makes CreateIndicator place the indicator on the
                ' panel the template saved for it; without an entry it goes on the current active
                ' panel.
                If TemplatePanelIndex.ContainsKey(ActiveChart.TechnicalWaiting.Item(I)) Then ActiveChart.ActivePanelIndex = TemplatePanelIndex(ActiveChart.TechnicalWaiting.Item(I))
                CreateIndicator(ActiveChart.TechnicalWaiting.Item(I), Nothing)
            Next
            ' Both queues are cleared after the loop, so ContinueLoadChart does not create the
            ' same indicators again on its next call.
            ActiveChart.TechnicalWaiting.Clear()
            TemplatePanelIndex.Clear()
            For Each ind In ActiveChart.Indicators
                ' Each indicator's ObjProperty is cast to Technical. An indicator holding any
                ' other type throws, and the exception is logged, which skips the refresh of the
                ' indicators after it.
                objTechnical = CType(ind.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical)
                RefreshIndicator(objTechnical, False, False, True, True, False)
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Finishes a chart load: waiting indicators are handled first, and only a later call removes
    ''' blank symbols, sets the visible range and runs LoadChartProcess.
    ''' </summary>
    Friend Sub ContinueLoadChart()
        Try

            ' When indicators are waiting, this call only creates them and returns; the chart is
            ' not drawn until the method is called again with an empty queue.
            If ActiveChart.TechnicalWaiting.Count > 0 Then
                ContinueLoadWaitingTechnical()
                Return
            End If


            Dim i As Integer
            ' The loop runs backward so that RemoveAt does not shift entries not yet checked: for
            ' "A", "", "B", index 1 is removed and the list becomes "A", "B".
            For i = ActiveChart.Symbols.Count - 1 To 0 Step -1
                If ActiveChart.Symbols(i) = "" Then
                    ActiveChart.Symbols.RemoveAt(i)
                End If
            Next

            ' DataIndex is clamped to the shortened list: a DataIndex of 2 with two symbols left
            ' becomes 1.
            If ActiveChart.DataIndex > (ActiveChart.Symbols.Count - 1) Then
                ActiveChart.DataIndex = ActiveChart.Symbols.Count - 1
            End If
            ' Unless the display position is fixed, the last visible record is set to the record
            ' count of the data, so the view opens on the newest records.
            If Me.ActiveChart.UseFixedDisplayPosition = False Then
                ActiveChart.LastVisibleRecord = ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount
            End If

            ' LoadChartProcess runs on the UI thread through Invoke, and ItemChanged then reports
            ' the last symbol in the list.
            Invoke(New LoadChartHandler(AddressOf LoadChartProcess))
            RaiseEvent ItemChanged(ActiveChart.Symbols(ActiveChart.Symbols.Count - 1))
            ActiveChart.ChartState = Chart.ChartStateType.Idle
            LoadingTemplateUseDefaultView = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            ' Unlike the other methods here, the exception is passed on to the caller after being
            ' logged.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Sets ActiveChart.ProxyString from the cache: the newest records to display, or the records
    ''' from StartDate to EndDate (whole days for intraday and minute periods).
    ''' </summary>
    Private Sub PrepareProxyString(ByVal StartDate As String, ByVal EndDate As String)
        ' The default record count is used unless the user changed the period; when DisplayRecords
        ' is zero or below, every cached item is taken.
        If AlwayDisplayDefaultRecord AndAlso Not ActiveChart.userChangePeriod Then
            ActiveChart.ProxyString = ActiveProxy.GetProxyStringByRecords(If(ActiveProxy.DisplayRecords > 0, ActiveProxy.DisplayRecords, ActiveProxy.GetItemCount), False)
        Else
            ' For Intraday and Minute periods, the date bounds are widened to cover the whole
            ' first and last days.
            If ActiveChart.PeriodType = Chart.Period.Intraday OrElse ActiveChart.PeriodType = Chart.Period.Minute Then
                StartDate &= " 00:00:00"
                EndDate &= " 23:59:59"
            End If
            ActiveChart.ProxyString = ActiveProxy.GetProxyString(StartDate, EndDate, False)
        End If
    End Sub
    ''' <summary>
    ''' Updates the cached proxy's settings and date range from ActiveChart and, when user caching
    ''' is on and Save is True, writes the proxy to CacheFilename.
    ''' </summary>
    Private Sub UpdateProxyData(ByVal [Text] As String, Optional ByVal Save As Boolean = True)
        Dim FirstRecordDate As Long
        Try
            Dim aryItems As String()
            Dim aryRows() As String
            If Not ActiveProxy Is Nothing Then
                If [Text] <> "" Then
                    aryRows = Nothing
                    aryItems = Nothing
                    FirstRecordDate = 0
                    ' Rows are separated by "|" and fields by ",". The backward scan finds the
                    ' last row that is not empty: "r1|r2|" splits into three rows, the trailing
                    ' empty one is skipped, and the first field of r2 is read as the date.
                    aryRows = [Text].Split("|"c)
                    Dim I As Integer
                    For I = aryRows.GetLength(0) - 1 To 0 Step -1
                        If aryRows(I) <> "" Then
                            aryItems = aryRows(I).Split(","c)
                            FirstRecordDate = GetDateValue(aryItems(0))
                            Exit For
                        End If
                    Next
                End If
            With ActiveProxy
                ' The chart's title, broadcast index, symbol type, multiplier, conversion ratio
                ' and file name are copied only when the proxy is being saved.
                If Save Then
                    .Title = ActiveChart.Title
                    .SymbolBroadcastIndex = ActiveChart.ActiveSymbolBroadcastIndex
                    .SymbolType = ActiveChart.ActiveSymbolType
                    .Multiplier = ActiveChart.Multiplier
                    .ConversionRatio = ActiveChart.ConversionRatio
                    .Filename = CacheFilename
                End If

                ' The cached range only grows: StartDate moves back to the chart's start date when
                ' that date is earlier, or when no start is stored.
                If .StartDate Is Nothing OrElse GetDateValue(.StartDate) > GetDateValue(ActiveChart.StartDate) Then
                    .StartDate = ActiveChart.StartDate
                End If
                ' When the stored end is missing or earlier than the chart's end date, EndDate
                ' becomes the first field of the proxy's last item, not the chart's end date.
                If .EndDate Is Nothing OrElse GetDateValue(.EndDate) < GetDateValue(ActiveChart.EndDate) Then
                    .EndDate = ActiveProxy.GetLastItemArray(0)
                End If
            End With
                ' Writing the cache also needs enableUserCaching; with caching off, the proxy
                ' changes are made only in memory.
                If enableUserCaching Then
                    ActiveProxy.Version = "2.0"
                    If Save Then
                        ActiveProxy.Save(CacheFilename)
                    End If
                End If
            End If
            ' The status message is cleared even when ActiveProxy is Nothing.
            ActiveStatus.Message = ""
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

End Class
