' Pushes a computed technical indicator into the embedded chart control and keeps the chart's own
' model (panels, indicators, series) in step with it. CreateIndicatorToOCX either builds a new
' Indicator or refreshes an existing one. It picks or creates the target panel, then registers one
' control series per result field and styles each one from the matching LineSeries entry. It then
' appends every value against the dates of the active data set. Afterwards it redraws and raises
' the completion events. RefreshScaleFixIndicators reapplies the fixed vertical scale that
' CreateIndicatorToOCX sets per panel, for all indicators whose first series sits on a given
' panel.
Option Explicit On
Imports AxSTOCKCHARTXLib
Imports STOCKCHARTXLib
Imports TorneRel.Libraries.TechnicalAnalysis
Imports System.Reflection.MethodBase

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
#End Region

#Region "Members"

#End Region

#Region "Properties"

#End Region

#Region "Events"

#End Region

#Region "Subs/Functions"

    ''' <summary>
    ''' Passing ObjIndicator as Nothing creates and registers a brand-new indicator, while passing
    ''' an existing one rebuilds that indicator's control series in place, reusing their names.
    ''' IsOptionalFeature equal to "Y" in any letter case also triggers RefreshWebService at the
    ''' end. The outer Try catches failures in the setup lines before the inner Try starts, and both
    ''' log through AddErrorToLog instead of rethrowing.
    ''' </summary>
    Public Sub CreateIndicatorToOCX(ByVal objIndProp As TorneRel.Libraries.TechnicalAnalysis.Technical,
                             ByVal IsOptionalFeature As String, Optional ByVal ObjIndicator As Indicator = Nothing)
        Try

            Dim J As Integer

            ' The new Recordset is replaced a few lines later by objIndProp.Result, which holds
            ' one field per output line of the indicator.
            Dim objFields As Recordset = New Recordset

            Dim strSeriName As String = ""
            ' Symbol of the indicator's source, used only when the chart holds more than one
            ' symbol to build display names of the form ".SYMBOL.Field".
            Dim strSymbolSource As String = ActiveChart.Symbols(objIndProp.SymbolSourceIndex)


            'Shows how many series in this technical indicator
            objFields = objIndProp.Result

            Try
                ' Nothing is drawn unless both the indicator settings and its result set exist,
                ' but the cleanup after End If still runs.
                If Not objIndProp Is Nothing AndAlso Not objFields Is Nothing Then
                    With AxStockChartX1

                        Dim ActiveSerie As Serie = Nothing
                        Dim NewIndicator As Indicator = Nothing

                        ' Set only when a fresh panel is inserted, and later forces every series
                        ' of this call onto panel 1.
                        Dim booNewPanelExist As Boolean = False

                        Dim panelIndex As Integer
                        Dim intStartSerieIndex As Integer
                        Dim strDisplayName As String
                        Dim intDecimalPlaces As Integer
                        Dim ActivePanel As Panel
                        Dim lngDate As Long
                        Dim intRecIndex As Integer
                        Dim lngRecordCount As Long
                        Dim strSerieNameTemp As String
                        Dim SourceIndicator As Indicator
                        Dim lngRec As Integer
                        Dim lngRecCount As Integer
                        Dim intX As Integer

                        ' A new indicator takes its name and symbol from the settings and links to
                        ' the indicator that owns the series named by SourceName.
                        If ObjIndicator Is Nothing Then
                            NewIndicator = New Indicator
                            NewIndicator.Name = objIndProp.ToString
                            NewIndicator.Symbol = objIndProp.Symbol
                            NewIndicator.RefSource = ActiveChart.GetSourceIndicatorBySerieName(objIndProp.SourceName)
                        End If

                        'Check what serie was used to create indicator (Active or Default)
                        If ObjIndicator Is Nothing Then
                            ' Panel choice for a new indicator: CreateOnDefaultPanel alone selects
                            ' the price panel 0, and CreateOnActivePanel wins over it and uses the
                            ' current panel. With neither flag set, a new panel is inserted at
                            ' position 1.
                            If objIndProp.CreateOnDefaultPanel AndAlso Not objIndProp.CreateOnActivePanel Then
                                panelIndex = 0
                            ElseIf objIndProp.CreateOnActivePanel Then
                                panelIndex = ActiveChart.ActivePanelIndex
                            Else
                                'creating panel for the indicator if not created yet
                                ActiveChart.ChartState = Chart.ChartStateType.AddNewPanel
                                ' ChartState is AddNewPanel only while the control adds its panel,
                                ' then goes back to Idle. The model's Panel is inserted at index 1
                                ' to mirror the control, so panels that were at 1 and above shift
                                ' down by one.
                                .AddChartPanel()
                                panelIndex = 1
                                Dim objNewPanel As New Panel
                                ActiveChart.ChartState = Chart.ChartStateType.Idle
                                ActiveChart.Panels.Insert(1, objNewPanel)
                                objNewPanel.Index = 1

                                booNewPanelExist = True
                            End If
                        Else
                            ' For an existing indicator no new panel is chosen, but if the model
                            ' holds more panels than the control, one control panel is added so
                            ' that the indices match again.
                            If .PanelCount < ActiveChart.Panels.Count Then
                                .AddChartPanel()
                            End If
                        End If
                        ' For an existing indicator panelIndex is still its default of 0 here, and
                        ' the loop below switches to each series' own panel.
                        ActivePanel = ActiveChart.Panels(panelIndex)
                        ActiveChart.ActivePanel = ActivePanel
                        ActiveChart.ActivePanelIndex = ActivePanel.Index

                        ' Base number for generated series names, taken once so that all fields of
                        ' this call get consecutive numbers.
                        intStartSerieIndex = ActiveChart.GetNewSerieIndex()

                        strDisplayName = ""

                        'Get the number of decimal places from the indicator.
                        intDecimalPlaces = objIndProp.DecimalPlaces

                        'Add the data to OCX
                        For J = 0 To objFields.Fields.Count - 1

                            'Add the serie name to OCX control
                            '******************************
                            If ObjIndicator Is Nothing Then
                                ' With an overlay symbol, names become "@OVERLAY.Field" with no
                                ' index, so two fields with the same name would collide. Otherwise
                                ' the base index plus J plus 1 is padded to three digits, e.g.
                                ' base 4, J 0, field "Signal" gives "@005.Signal".
                                If Not objIndProp.SymbolOverlay = "" Then
                                    strSeriName = String.Format("@{0}.{1}",
                                                                objIndProp.SymbolOverlay, objFields.Fields(J).Fieldname)
                                Else
                                    strSeriName = String.Format("@{0}.{1}", Format(intStartSerieIndex + J + 1, "000"),
                                                                objFields.Fields(J).Fieldname)
                                End If

                                ' Display name rule: with several symbols loaded it is
                                ' ".symbol.field". Otherwise the LineSeries DisplayName is used,
                                ' falling back to the raw field name.
                                If ActiveChart.Symbols.Count > 1 Then
                                    strDisplayName = String.Format(".{0}.{1}", strSymbolSource, objFields.Fields(J).Fieldname)
                                Else
                                    If Not objIndProp.LineSeries.Item(J).DisplayName = "" Then
                                        strDisplayName = String.Format("{0}", objIndProp.LineSeries.Item(J).DisplayName)
                                    Else
                                        strDisplayName = String.Format("{0}", objFields.Fields(J).Fieldname)
                                    End If
                                End If
                                ActiveSerie = New Serie
                                ActiveSerie.Name = strSeriName
                                ActiveSerie.DisplayName = strDisplayName
                                ActiveSerie.FieldName = objFields.Fields(J).Fieldname
                                ActiveSerie.Panel = ActivePanel
                                ActiveSerie.Visible = True

                                ' Buy and Sell lines are flagged on the model series as well, so
                                ' code working from the Indicator can tell signal series apart
                                ' from value lines.
                                If objIndProp.LineSeries.Item(J).DisplayType = LineSerie.LineSerieTypes.Buy OrElse
                                    objIndProp.LineSeries.Item(J).DisplayType = LineSerie.LineSerieTypes.Sell Then
                                    ActiveSerie.IsBuySell = True 'Make sure indicator buy sell recorded in self started indicator serie too.
                                End If
                                ActiveSerie.HiddenOnPointLine = objIndProp.LineSeries.Item(J).HiddenOnPointLine
                                NewIndicator.Series.Add(ActiveSerie)

                                ' Assigned on every pass, so the indicator keeps the same settings
                                ' object that produced its series.
                                NewIndicator.ObjProperty = objIndProp
                            Else
                                ' A field whose index falls within the existing series count
                                ' reuses that series' name, which keeps the control series
                                ' identity stable. Its display name comes only from LineSeries, so
                                ' an empty DisplayName leaves the current title untouched further
                                ' down.
                                If J <= ObjIndicator.Series.Count - 1 Then
                                    strSeriName = ObjIndicator.Series(J).Name

                                    strDisplayName = ""
                                    If Not objIndProp.LineSeries.Item(J).DisplayName = "" Then
                                        strDisplayName = String.Format("{0}", objIndProp.LineSeries.Item(J).DisplayName)
                                    End If
                                Else
                                    ' Fields beyond the indicator's current series count (the
                                    ' result gained outputs) get new series named and titled
                                    ' exactly like the new-indicator branch, then are appended to
                                    ' the existing indicator.
                                    strSeriName = String.Format("@{0}.{1}", Format(intStartSerieIndex + J + 1, "000"),
                                                                objFields.Fields(J).Fieldname)
                                    If ActiveChart.Symbols.Count > 1 Then
                                        strDisplayName = String.Format(".{0}.{1}", strSymbolSource, objFields.Fields(J).Fieldname)
                                    Else
                                        If Not objIndProp.LineSeries.Item(J).DisplayName = "" Then
                                            strDisplayName = String.Format("{0}", objIndProp.LineSeries.Item(J).DisplayName)
                                        Else
                                            strDisplayName = String.Format("{0}", objFields.Fields(J).Fieldname)
                                        End If
                                    End If
                                    ActiveSerie = New Serie
                                    ActiveSerie.Name = strSeriName
                                    ActiveSerie.DisplayName = strDisplayName
                                    ActiveSerie.FieldName = objFields.Fields(J).Fieldname
                                    ActiveSerie.Panel = ActivePanel
                                    ActiveSerie.HiddenOnPointLine = objIndProp.LineSeries.Item(J).HiddenOnPointLine
                                    ActiveSerie.Visible = True
                                    ObjIndicator.Series.Add(ActiveSerie)
                                End If

                                ' Each field follows the panel its series already lives on, so a
                                ' rebuilt indicator stays where the user moved it. The indicator
                                ' is also made active, which the data-append loop below depends
                                ' on.
                                ActivePanel = ObjIndicator.Series(J).Panel
                                panelIndex = ActiveChart.GetPanelIndex(ActivePanel)
                                ActiveChart.ActivePanel = ActivePanel
                                ActiveChart.ActiveIndicator = ObjIndicator

                                ' The source link is filled in only when it is missing, and never
                                ' points an indicator at itself.
                                If Not objIndProp Is Nothing AndAlso Not objIndProp.SourceName = "" AndAlso ObjIndicator.RefSource Is Nothing Then
                                    SourceIndicator = ActiveChart.GetSourceIndicatorBySerieName(objIndProp.SourceName)
                                    If Not SourceIndicator Is Nothing AndAlso SourceIndicator Is ObjIndicator = False Then
                                        ObjIndicator.RefSource = ActiveChart.GetSourceIndicatorBySerieName(objIndProp.SourceName)
                                    End If
                                End If
                            End If
                            'End of add serie name

                            If Not .GetPanelBySeriesName(strSeriName) = -1 Then
                                ' Any control series with this name is removed first, because
                                ' AddSeries below recreates it with the current type and style.
                                .RemoveSeries(strSeriName)
                            End If

                            ' Series of a newly inserted panel are all put on panel 1, even if
                            ' panelIndex was changed meanwhile.
                            If booNewPanelExist AndAlso Not panelIndex = 1 Then
                                panelIndex = 1
                            End If

                            ' A fixed scale is applied only when the panel allows it, the
                            ' indicator asks for it with booFixScale, and the panel is not the
                            ' price panel 0. In every other case the panel flag is cleared and the
                            ' four scale properties are reset to 0.
                            If ActivePanel.SupportFixIndicators AndAlso objIndProp.booFixScale AndAlso Not ActivePanel.Index = 0 Then
                                RaiseEvent SendErrorMsg("CreateIndicator", objIndProp.Name)
                                AxStockChartX1.SetPanelProp("MAX_FIXED", ActivePanel.Index, False, objIndProp.MaxFixed, 0, "")
                                AxStockChartX1.SetPanelProp("MIN_FIXED", ActivePanel.Index, False, objIndProp.MinFixed, 0, "")
                                AxStockChartX1.SetPanelProp("MAJOR_UNIT", ActivePanel.Index, False, objIndProp.MajorUnit, 0, "")
                                AxStockChartX1.SetPanelProp("MINOR_UNIT", ActivePanel.Index, False, objIndProp.MinorUnit, 0, "")
                            Else
                                ActivePanel.SupportFixIndicators = False
                                AxStockChartX1.SetPanelProp("MAX_FIXED", ActivePanel.Index, False, 0, 0, "")
                                AxStockChartX1.SetPanelProp("MIN_FIXED", ActivePanel.Index, False, 0, 0, "")
                                AxStockChartX1.SetPanelProp("MAJOR_UNIT", ActivePanel.Index, False, 0, 0, "")
                                AxStockChartX1.SetPanelProp("MINOR_UNIT", ActivePanel.Index, False, 0, 0, "")
                            End If


                            ' Maps each LineSerie display type to the control's series type. Every
                            ' type not listed, including plain lines, falls through to a line
                            ' series.
                            Select Case objIndProp.LineSeries.Item(J).DisplayType
                                Case LineSerie.LineSerieTypes.Histogram
                                    .AddSeries(strSeriName, SeriesType.scsHistogram, panelIndex)
                                Case LineSerie.LineSerieTypes.HistogramDown
                                    .AddSeries(strSeriName, SeriesType.scsHistogramDown, panelIndex)
                                Case LineSerie.LineSerieTypes.HistogramOutline
                                    .AddSeries(strSeriName, SeriesType.scsHistogramOutline, panelIndex)
                                Case LineSerie.LineSerieTypes.HistogramOutlineDown
                                    .AddSeries(strSeriName, SeriesType.scsHistogramOutlineDown, panelIndex)
                                Case LineSerie.LineSerieTypes.HLC
                                    .AddSeries(strSeriName, SeriesType.scsHLC, panelIndex)
                                Case LineSerie.LineSerieTypes.HLO
                                    .AddSeries(strSeriName, SeriesType.scsHLO, panelIndex)
                                Case LineSerie.LineSerieTypes.Candle
                                    .AddSeries(strSeriName, SeriesType.scsCandle, panelIndex)
                                Case LineSerie.LineSerieTypes.CandleDown
                                    .AddSeries(strSeriName, SeriesType.scsCandleDown, panelIndex)
                                Case LineSerie.LineSerieTypes.Label
                                    .AddSeries(strSeriName, SeriesType.scsLabel, panelIndex)
                                Case LineSerie.LineSerieTypes.Volume
                                    .AddSeries(strSeriName, SeriesType.scsVolume, panelIndex)
                                Case LineSerie.LineSerieTypes.Bar
                                    .AddSeries(strSeriName, SeriesType.scsBar, panelIndex)
                                Case LineSerie.LineSerieTypes.Dot
                                    .AddSeries(strSeriName, SeriesType.scsDot, panelIndex)
                                Case LineSerie.LineSerieTypes.Cross
                                    .AddSeries(strSeriName, SeriesType.scsCross, panelIndex)
                                Case LineSerie.LineSerieTypes.Flow
                                    .AddSeries(strSeriName, SeriesType.scsFlow, panelIndex)
                                Case LineSerie.LineSerieTypes.Velocity
                                    .AddSeries(strSeriName, SeriesType.scsVelocity, panelIndex)
                                Case LineSerie.LineSerieTypes.Buy
                                    ' Buy, Sell, broker and manual order marks, and text labels,
                                    ' always go on panel 0 so they sit over the price bars
                                    ' whatever panel the indicator uses. Where the indicator
                                    ' supports simulation, they stay hidden until Simulation is
                                    ' on.
                                    .AddSeries(strSeriName, SeriesType.scsBuy, 0)
                                    If objIndProp.SupportSimulation AndAlso Not objIndProp.Simulation Then
                                        .SeriesVisible(strSeriName) = False
                                    Else
                                        .SeriesVisible(strSeriName) = True
                                    End If
                                Case LineSerie.LineSerieTypes.Sell
                                    .AddSeries(strSeriName, SeriesType.scsSell, 0)
                                    If objIndProp.SupportSimulation AndAlso Not objIndProp.Simulation Then
                                        .SeriesVisible(strSeriName) = False
                                    Else
                                        .SeriesVisible(strSeriName) = True
                                    End If
                                Case LineSerie.LineSerieTypes.BrokerBuy
                                    .AddSeries(strSeriName, SeriesType.scsBrokerBuy, 0)
                                    If objIndProp.SupportSimulation AndAlso Not objIndProp.Simulation Then
                                        .SeriesVisible(strSeriName) = False
                                    Else
                                        .SeriesVisible(strSeriName) = True
                                    End If
                                Case LineSerie.LineSerieTypes.BrokerSell
                                    .AddSeries(strSeriName, SeriesType.scsBrokerSell, 0)
                                    If objIndProp.SupportSimulation AndAlso Not objIndProp.Simulation Then
                                        .SeriesVisible(strSeriName) = False
                                    Else
                                        .SeriesVisible(strSeriName) = True
                                    End If
                                Case LineSerie.LineSerieTypes.OK_Manual
                                    .AddSeries(strSeriName, SeriesType.scsOK_Manual, 0)
                                    If objIndProp.SupportSimulation AndAlso Not objIndProp.Simulation Then
                                        .SeriesVisible(strSeriName) = False
                                    Else
                                        .SeriesVisible(strSeriName) = True
                                    End If
                                Case LineSerie.LineSerieTypes.Cancel_Manual
                                    .AddSeries(strSeriName, SeriesType.scsCancel_Manual, 0)
                                    If objIndProp.SupportSimulation AndAlso Not objIndProp.Simulation Then
                                        .SeriesVisible(strSeriName) = False
                                    Else
                                        .SeriesVisible(strSeriName) = True
                                    End If
                                Case LineSerie.LineSerieTypes.TextSeries
                                    .AddSeries(strSeriName, SeriesType.scsTEXT, 0)
                                    ' A text series takes its caption and label type from the
                                    ' indicator settings rather than from the line series.
                                    .SetSerieProp("LABEL", strSeriName, False, 0, 0, objIndProp.LabelName)

                                    .SetSerieProp("LABEL_TYPE", strSeriName, False, 0, objIndProp.LabelType, "")
                                Case LineSerie.LineSerieTypes.ZigZag
                                    .AddSeries(strSeriName, SeriesType.scsLine, panelIndex)

                                    ' A zigzag is a line series with the DISPLAY_ZIGZAG property
                                    ' turned on, using LabelType as its numeric argument. The EFIN
                                    ' variant below works the same way with its own property.
                                    .SetSerieProp("DISPLAY_ZIGZAG", strSeriName, True, 0, objIndProp.LabelType, "")

                                Case LineSerie.LineSerieTypes.ZigZagEFIN
                                    .AddSeries(strSeriName, SeriesType.scsLine, panelIndex)

                                    .SetSerieProp("DISPLAY_ZIGZAG_EFIN", strSeriName, True, 0, objIndProp.LabelType, "")
                                Case LineSerie.LineSerieTypes.Line_Part
                                    .AddSeries(strSeriName, SeriesType.scsLinePart, panelIndex)
                                Case LineSerie.LineSerieTypes.Line_Part_With_Label_1
                                    .AddSeries(strSeriName, SeriesType.scsLinePartWithLabel, panelIndex)
                                Case Else
                                    .AddSeries(strSeriName, SeriesType.scsLine, panelIndex)
                            End Select

                            ' An empty display name leaves the control's title as it is, which
                            ' matters for reused series whose LineSeries entry has no DisplayName.
                            If Not strDisplayName = "" Then
                                .SetSerieProp("TITLE", strSeriName, False, 0, 0, strDisplayName)
                            End If
                            ' Point values are shown exactly when the line is not marked
                            ' HiddenOnPointLine. The next call uses the indicator's
                            ' DisplayUpDownType string as the property name, switched on by
                            ' EnabledDisplayUpDownColor.
                            .SetSerieProp("DISPLAY_POINT_VALUE", strSeriName, Not objIndProp.LineSeries.Item(J).HiddenOnPointLine, 0, 0, "")
                            .SetSerieProp(objIndProp.DisplayUpDownType, strSeriName, objIndProp.EnabledDisplayUpDownColor, 0, 0, "")

                            .SeriesDecimalPlaces(strSeriName) = intDecimalPlaces

                            .SetSeriesUseLineColor(strSeriName, 1)
                            ' Series are made non-selectable, so clicking on an indicator line
                            ' does not pick it up as a chart object.
                            .ObjectSelectable(ObjectType.scoSERIE, strSeriName) = False

                            ' The control takes an OLE color value, so the .NET Color is converted
                            ' with ColorTranslator.ToOle.
                            .SetSerieProp("COLOR", strSeriName, False, 0,
                                                    ColorTranslator.ToOle(objIndProp.LineSeries.Item(J).LineColor), "")

                            .SeriesStyle(strSeriName) = objIndProp.LineSeries.Item(J).LineStyle
                            Try
                                ' Moves an indicator-wide line size into the per-line settings. If
                                ' this line is still Normal but the indicator-level size is not,
                                ' every line takes the indicator-level size and that size is reset
                                ' to Normal, so the copy happens once. If the LineSeries lookup
                                ' throws, the catch falls back to the indicator-level size.
                                If objIndProp.LineSeries.Item(J).LineSize = Technical.LineSizes.Normal AndAlso Not objIndProp.LineSize = Technical.LineSizes.Normal Then
                                    For intX = 0 To objIndProp.LineSeries.Count - 1
                                        objIndProp.LineSeries.Item(intX).LineSize = objIndProp.LineSize
                                    Next
                                    objIndProp.LineSize = Technical.LineSizes.Normal
                                    .SeriesWeight(strSeriName) = objIndProp.LineSeries.Item(J).LineSize
                                Else
                                    .SeriesWeight(strSeriName) = objIndProp.LineSeries.Item(J).LineSize
                                End If
                            Catch ex As Exception
                                .SeriesWeight(strSeriName) = objIndProp.LineSize
                            End Try
                            If objIndProp.TickVisibled Then
                                .SeriesTickVisible(strSeriName) = True
                            End If
                        Next
                        ' A new indicator is registered only after all its series exist, and
                        ' becomes the selected one at the last index.
                        If ObjIndicator Is Nothing Then
                            ActiveChart.Indicators.Add(NewIndicator)
                            ActiveChart.SelectedIndicatorIndex = ActiveChart.Indicators.Count - 1
                        End If
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++


                        Dim varData As [Double]
                        Dim objDateFields As Recordset

                        lngDate = 0
                        varData = 0


                        ' Dates come from the chart's current data set, not from the indicator
                        ' result, so the indicator values line up with the price records by
                        ' position.
                        objDateFields = ActiveChart.Data(ActiveChart.DataIndex).GetRecordSet()
                        strSerieNameTemp = ""

                        Dim objField As Field

                        Dim lastVisible As Long
                        ' The last visible record is saved before appending, so the view can be
                        ' restored if appending pushes it past the record count.
                        lastVisible = AxStockChartX1.LastVisibleRecord

                        'Start appending the data into the chart control
                        '**************************************************************

                        For intRecIndex = 0 To objFields.Fields.Count - 1

                            ' Series are reached through ActiveChart.ActiveIndicator, by position,
                            ' so the indicator being filled must be the active one with its series
                            ' in field order.
                            ActiveChart.ActiveIndicator.Series(intRecIndex).Data = objFields.GetField(objFields.Fields(intRecIndex).Fieldname)
                            strSerieNameTemp = ActiveChart.ActiveIndicator.Series(intRecIndex).Name

                            objField = objDateFields.GetField("Date")
                            ' lngRecordCount holds the last zero-based index, so the loop's upper
                            ' bound of lngRecordCount + 1 equals the record count. The loop
                            ' counter is one-based and values are read at lngRecCount - 1, e.g.
                            ' StartLoadRecord 1 with 250 records reads indexes 0 to 249.
                            lngRecordCount = ActiveChart.ActiveIndicator.Series(intRecIndex).Data.GetRecordCount() - 1

                            ' The append position is reset before each series and set again on the
                            ' first record, so every series is written from StartLoadRecord onward
                            ' rather than after the previous series' data.
                            .ResetAppendPosition()
                            lngRec = 0
                            For lngRecCount = CInt(ActiveChart.StartLoadRecord) To CInt(lngRecordCount + 1)
                                If lngRecCount = ActiveChart.StartLoadRecord Then .SetAppendPosition()
                                lngRec += 1

                                'Get the value of the serie
                                '++++++++++++++++++++++++++
                                varData = ActiveChart.ActiveIndicator.Series(intRecIndex).Data.GetValue(lngRecCount - 1)

                                Try
                                    ' If the date field has fewer items than the current record,
                                    ' or reading the date fails, the value is appended with date 0
                                    ' instead of stopping the series.
                                    If objField.Items.Count < lngRecCount Then

                                        lngDate = 0
                                        Exit Try
                                    End If
                                    lngDate = GetDateValue(objField.Items(lngRecCount - 1))

                                Catch ex As Exception
                                    lngDate = 0
                                End Try

                                ' NaN is detected with Double.IsNaN and replaced by
                                ' Technical.NULL_VALUE.
                                If Double.IsNaN(varData) Then
                                    ' NaN values, such as warm-up periods before an indicator has
                                    ' enough data, become Technical.NULL_VALUE, which the control
                                    ' receives in place of a number.
                                    varData = Technical.NULL_VALUE
                                End If
                                If objIndProp.Disabled Then
                                    ' A disabled indicator still gets every record, but all of
                                    ' them are null values, so its series stay in place with
                                    ' nothing plotted.
                                    .AppendValue(strSerieNameTemp, lngDate, Technical.NULL_VALUE)
                                Else
                                    .AppendValue(strSerieNameTemp, lngDate, varData)
                                End If
                            Next lngRecCount
                        Next intRecIndex
                        ' Restores the saved view only when the new last visible record is beyond
                        ' the data. Otherwise the view left by the appends is kept.
                        If AxStockChartX1.LastVisibleRecord > AxStockChartX1.RecordCount Then AxStockChartX1.LastVisibleRecord = lastVisible

                        .ResetAppendPosition()


                        ' Redrawing is skipped while doDataIn is set.
                        If Not doDataIn Then
                            RefreshDrawingGraph(True)
                        End If
                        ActiveChart.ActiveSerie = Nothing

                        ' Panel layout is updated only when a new indicator was added, because a
                        ' rebuilt indicator keeps its panels.
                        If ObjIndicator Is Nothing Then
                            UpdatePanel(False)
                        End If

                        RaiseEvent AddIndicatorCompleted()
                        ' Listeners get AddIndicatorCompleted first, then the current data is
                        ' refreshed before the last-record string is sent.
                        ActiveChart.UpdateCurrentUsingData()
                        RaiseEvent UpdatedLastRecord(GetLastRecordString())

                    End With
                End If

                ' The data-point window, if open, is refreshed so that it lists the new series.
                If Not frmDataPoint Is Nothing Then
                    frmDataPoint.RefreshPanel()
                End If
                objFields = Nothing
                ActiveStatus.Message = ""

                ' The Nothing check comes first so that a missing flag is not upper-cased.
                If Not IsOptionalFeature Is Nothing AndAlso IsOptionalFeature.ToUpper = "Y" Then
                    RefreshWebService()
                End If
                objIndProp = Nothing
                AxStockChart.Update()
            Catch ex As Exception
                AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & _
                                    GetErrorLineNumber(ex), Nothing)
            End Try
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & _
                                    GetErrorLineNumber(ex), Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' For each indicator whose first series lives on PanelIndex, reapplies the same fixed-scale
    ''' rule used in CreateIndicatorToOCX. Each match overwrites the panel's scale, so the last
    ''' qualifying indicator wins. Once any match fails the test, SupportFixIndicators is set to
    ''' False on the panel, so every later indicator on that panel is also reset to 0, e.g. two
    ''' indicators on panel 2 where the first has booFixScale off leave the panel unscaled.
    ''' </summary>
    Public Sub RefreshScaleFixIndicators(ByVal PanelIndex As Integer)
        Try
            Dim ActivePanel As Panel
            Dim intX As Integer

            ActivePanel = ActiveChart.Panels(PanelIndex)
            Dim objIndProp As Technical

            For intX = 0 To ActiveChart.Indicators.Count - 1

                ' Panel membership is judged from Series(0) only, so an indicator whose other
                ' series sit on other panels counts for its first series' panel alone.
                If PanelIndex = ActiveChart.Indicators.Item(intX).Series(0).Panel.Index Then
                    objIndProp = ActiveChart.Indicators.Item(intX).ObjProperty
                    ' Panel 0 never receives a fixed scale, matching the rule in
                    ' CreateIndicatorToOCX.
                    If ActivePanel.SupportFixIndicators AndAlso objIndProp.booFixScale AndAlso Not ActivePanel.Index = 0 Then
                        AxStockChartX1.SetPanelProp("MAX_FIXED", ActivePanel.Index, False, objIndProp.MaxFixed, 0, "")
                        AxStockChartX1.SetPanelProp("MIN_FIXED", ActivePanel.Index, False, objIndProp.MinFixed, 0, "")
                        AxStockChartX1.SetPanelProp("MAJOR_UNIT", ActivePanel.Index, False, objIndProp.MajorUnit, 0, "")
                        AxStockChartX1.SetPanelProp("MINOR_UNIT", ActivePanel.Index, False, objIndProp.MinorUnit, 0, "")
                    Else
                        ActivePanel.SupportFixIndicators = False
                        AxStockChartX1.SetPanelProp("MAX_FIXED", ActivePanel.Index, False, 0, 0, "")
                        AxStockChartX1.SetPanelProp("MIN_FIXED", ActivePanel.Index, False, 0, 0, "")
                        AxStockChartX1.SetPanelProp("MAJOR_UNIT", ActivePanel.Index, False, 0, 0, "")
                        AxStockChartX1.SetPanelProp("MINOR_UNIT", ActivePanel.Index, False, 0, 0, "")
                    End If
                End If

            Next

        Catch ex As Exception
            ' Errors are logged, not rethrown, and a failure part-way through leaves indicators
            ' already handled with their new scale.
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & _
                                    GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#End Region

End Class
