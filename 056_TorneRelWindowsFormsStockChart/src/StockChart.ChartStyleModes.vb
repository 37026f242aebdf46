' Provides colour themes for the chart component (AxStockChartX1) and creates the first chart
' model. CreateDefaultChart builds a Chart with a single panel and makes it ActiveChart.
' RestoreChartProperties pushes the colours stored on ActiveChart back onto the component, and the
' SetChartTo* methods overwrite them with fixed palettes. The theme and restore steps act only
' when ControlState is Idle and the component exists. They all read ActiveChart, so a chart must
' already be active. Symbols is indexed in step with the OleLineColor* and LineType* lists, where
' -1 means no stored colour, and any exception is logged through AddErrorToLog instead of being
' rethrown.
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Windows

Imports TorneRel
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.Serialization.Graph

Partial Public Class StockChart
    Inherits UserControl

#Region "Methods"

    ''' <summary>
    ''' Each call appends a new Chart to Charts and makes it the active one. It does not replace an
    ''' existing chart, so calling it twice leaves two charts, with the second one active.
    ''' </summary>
    Private Sub CreateDefaultChart()
        Dim OnlyPanel0 As Panel
        Dim GraphChart As Chart

        Try

            GraphChart = New Chart

            With GraphChart
                .ServerDate = globalServerDate
                'Default Panel
                OnlyPanel0 = New Panel
                OnlyPanel0.Index = 0
                OnlyPanel0.PanelY1 = 0
                ' The bottom of the panel is 80% of the component height. For example, a height of
                ' 500 gives 500 - 100 = 400, so the panel spans 0 to 400 and the last fifth is
                ' left free.
                OnlyPanel0.PanelY2 = (Me.AxStockChartX1.Height - (Me.AxStockChartX1.Height * 0.2))
                OnlyPanel0.ScaleType = Panel.UserScaleType.Linear
                .Panels.Add(OnlyPanel0)
            End With

            ' The chart is added before the index is computed, so Count - 1 points at this new
            ' chart. ActiveChart must be set, because every mode method below reads it.
            Charts.Add(GraphChart)
            Me.ChartActiveIndex = Charts.Count - 1
            Me.ActiveChart = Me.Charts(Me.ChartActiveIndex)

        Catch ex As Exception
            ' The error is logged with the declaring type, method signature, message and line, and
            ' the method then returns normally. If the failure happens before Charts.Add, no chart
            ' is added and ActiveChart is left unchanged.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' SetChartProperties(Nothing) is called first in every case. The stored per-object colours are
    ''' pushed back onto the component only when the control is Idle and the component exists. This
    ''' undoes the fixed colours applied by SetChartToBWMode or SetChartToWhiteSmoke.
    ''' </summary>
    Protected Friend Sub RestoreChartProperties()
        Dim i As Integer
        Dim map As String
        Dim iIndicator As Indicator
        Dim j As Integer
        Dim iSerie As Serie
        Dim iPanel As Panel
        Dim Tool As Tool
        Dim objText As Anotation
        Dim objWidth As Integer

        Try
            ' This call comes before the Idle check, so it also runs while the control is busy.
            SetChartProperties(Nothing)

            If Me.ControlState = ControlStates.Idle Then
                If Not Me.AxStockChartX1 Is Nothing Then
                    With Me.AxStockChartX1

                        'Restore Series properties
                        For Each iIndicator In ActiveChart.Indicators
                            ' j follows the position of the series within its indicator. The
                            ' colour is therefore taken from the LineSeries entry at the same
                            ' position, so LineSeries needs at least as many entries as Series.
                            j = 0 'J est l'indice pour retrouver la serie
                            For Each iSerie In iIndicator.Series
                                ' Series are addressed on the component by Name.
                                ' ColorTranslator.ToOle converts the .NET Color into the OLE
                                ' integer that SetSerieProp expects.
                                .SetSerieProp("COLOR", iSerie.Name, False, 0, ColorTranslator.ToOle(iIndicator.ObjProperty.LineSeries.Item(j).LineColor), "")
                                j += 1
                            Next
                        Next

                        'Restore Tools Color
                        For Each iPanel In ActiveChart.Panels
                            For Each Tool In iPanel.Tools
                                ' Tools are addressed by ToolName and text annotations by Key.
                                ' These must match the names the objects were given on the
                                ' component, or the colour lands on nothing.
                                .ObjectColor(STOCKCHARTXLib.ObjectType.OBJECT_TOOL, Tool.ToolName) = ColorTranslator.ToOle(Tool.LineColor)
                            Next
                            For Each objText In iPanel.AnotationsText
                                ' The cast requires every entry in AnotationsText to be an
                                ' AnotationText. Any other type throws, which jumps to the Catch
                                ' and skips the rest of the restore, including the symbol colours.
                                .ObjectColor(STOCKCHARTXLib.ObjectType.OBJECT_EVENT, objText.Key) = ColorTranslator.ToOle(CType(objText, AnotationText).ForeColor)
                            Next
                        Next

                        map = ""
                        'Restore symbols colors
                        For objWidth = 0 To ActiveChart.Symbols.Count - 1
                            map = ActiveChart.Symbols.Item(objWidth)
                            ' A stored value of -1 means no colour was saved for that price field,
                            ' so the series keeps whatever colour it currently has. Series names
                            ' are built as the symbol plus a field suffix: for example, symbol
                            ' "ABC" gives "ABC.open".
                            If ActiveChart.OleLineColorOpen.Item(objWidth) <> -1 Then
                                .SetSerieProp("COLOR", map & ".open", False, 0, ActiveChart.OleLineColorOpen.Item(objWidth), "")
                            End If
                            If ActiveChart.OleLineColorHigh.Item(objWidth) <> -1 Then
                                .SetSerieProp("COLOR", map & ".high", False, 0, ActiveChart.OleLineColorHigh.Item(objWidth), "")
                            End If
                            If ActiveChart.OleLineColorLow.Item(objWidth) <> -1 Then
                                .SetSerieProp("COLOR", map & ".low", False, 0, ActiveChart.OleLineColorLow.Item(objWidth), "")
                            End If

                            If ActiveChart.OleLineColorClose.Item(objWidth) <> -1 Then
                                .SetSerieProp("COLOR", map & ".close", False, 0, ActiveChart.OleLineColorClose.Item(objWidth), "")
                            End If

                            ' The line-type flags are reapplied for all four fields even when the
                            ' matching colour was skipped as -1.
                            .SetSeriesUseLineColor(map & ".open", ActiveChart.LineTypeOpen.Item(objWidth))
                            .SetSeriesUseLineColor(map & ".high", ActiveChart.LineTypeHigh.Item(objWidth))
                            .SetSeriesUseLineColor(map & ".low", ActiveChart.LineTypeLow.Item(objWidth))
                            .SetSeriesUseLineColor(map & ".close", ActiveChart.LineTypeClose.Item(objWidth))
                        Next
                        ' The Darvas box colours come back from the values saved on the chart,
                        ' replacing the fixed greys set by the BW and WhiteSmoke modes.
                        .DarvasBoxNormalColor = ActiveChart.DarvasNormalColor
                        .DarvasBoxIncompleteColor = ActiveChart.DarvasIncompleteColor
                        .DarvasBoxStopColor = ActiveChart.DarvasStopColor

                    End With
                End If
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Applies a fixed black, white and grey palette to the component and marks ActiveChart as
    ''' being in BW display mode. The stored colour lists on ActiveChart are only read, never
    ''' changed, so RestoreChartProperties can bring the original colours back.
    ''' </summary>
    Protected Friend Sub SetChartToBWMode(Optional noPrinting As Boolean = False)
        Dim map As String
        Dim objWidth As Integer

        Try
            If Me.ControlState = ControlStates.Idle Then

                If Me.AxStockChartX1 Is Nothing Then Exit Sub

                With Me.AxStockChartX1
                    .ChartBackColor = Color.White
                    .ChartForeColor = Color.Black
                    .Gridcolor = Color.LightGray

                    ' Up and down candle fills are set from HTML hex strings through
                    ' ColorTranslator.FromHtml. Line-series up/down colouring is turned off
                    ' further down.
                    .UpColor = ColorTranslator.FromHtml("#27241F")
                    .UseCandleOutlineColor = False

                    .ValueViewGradientTop = Color.Black
                    .ValueViewGradientBottom = Color.Black
                    .CandleDownOutlineColor = Color.Black
                    .CandleUpOutlineColor = Color.Black

                    ' With gradients enabled, the background runs from light grey at the top to
                    ' white at the bottom. Otherwise both ends are white, which gives a flat
                    ' background.
                    If Me.ActiveChart.UseGradiantColor Then
                        .BackGradientBottom = Color.White
                        .BackGradientTop = Color.LightGray
                    Else
                        .BackGradientBottom = Color.White
                        .BackGradientTop = Color.White
                    End If
                    .NoChgColor = Color.Black
                    .HorizontalSeparatorColor = Color.Black

                    .UseLineSeriesUpDownColors = False
                    .DownColor = ColorTranslator.FromHtml("#817767")

                    map = ""
                    ' Only price fields that have a stored colour (not -1) are forced to black.
                    ' Fields without one keep their current component colour.
                    For objWidth = 0 To ActiveChart.Symbols.Count - 1
                        map = ActiveChart.Symbols.Item(objWidth)
                        If ActiveChart.OleLineColorOpen.Item(objWidth) <> -1 Then
                            .SetSerieProp("COLOR", map & ".open", False, 0, ColorTranslator.ToOle(Color.Black), "")
                        End If
                        If ActiveChart.OleLineColorHigh.Item(objWidth) <> -1 Then
                            .SetSerieProp("COLOR", map & ".high", False, 0, ColorTranslator.ToOle(Color.Black), "")
                        End If
                        If ActiveChart.OleLineColorLow.Item(objWidth) <> -1 Then
                            .SetSerieProp("COLOR", map & ".low", False, 0, ColorTranslator.ToOle(Color.Black), "")
                        End If

                        If ActiveChart.OleLineColorClose.Item(objWidth) <> -1 Then
                            .SetSerieProp("COLOR", map & ".close", False, 0, ColorTranslator.ToOle(Color.Black), "")
                        End If
                    Next
                    .DarvasBoxNormalColor = Color.DarkGray
                    .DarvasBoxIncompleteColor = Color.LightGray
                    .DarvasBoxStopColor = Color.Gray

                    ' Each SetControlProp key names a component property, and the value is passed
                    ' as an OLE colour integer. These keys are set identically in
                    ' SetChartToWhiteSmoke except POINTLINE_TIMESTAMP_COLOR, which is Black here
                    ' and DarkGray there.
                    .SetControlProp("POINTLINE_BACKGROUND", False, 0, ColorTranslator.ToOle(Color.LightGray), "")
                    .SetControlProp("POINTLINE_TIMESTAMP_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("POINTLINE_OHLC_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("YGRID_FONT_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("XGRID_FONT_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("PANEL_TITLE_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("POINTLINE_GRID_COLOR", False, 0, ColorTranslator.ToOle(Color.Gray), "")
                    .SetControlProp("POINTLINE_GRIDACTIVE_COLOR", False, 0, ColorTranslator.ToOle(Color.Gray), "")
                    .SetControlProp("TICK_BG_COLOR", False, 0, ColorTranslator.ToOle(Color.LightGray), "")
                    .SetControlProp("TICK_FONT_COLOR", False, 0, ColorTranslator.ToOle(Color.White), "")

                    ' The display mode is recorded on ActiveChart only after every colour has been
                    ' applied. This is the only method here that sets DisplayMode, and it calls
                    ' Update on AxStockChart where the other modes call
                    ' RefreshDrawingGraph(False).
                    ActiveChart.DisplayMode = Chart.ChartDisplayModeTypes.BW
                    AxStockChart.Update()

                End With

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Light theme: white background with a grey gradient, 3D style, Y grid off and no candle
    ''' outlines. Candle fills come from the current price style, symbol price series are set to
    ''' black, and indicator series are recoloured by brightness. DisplayMode is not changed here.
    ''' </summary>
    Protected Friend Sub SetChartToWhiteSmoke()

        Dim map As String
        Dim objWidth As Integer

        Dim iPrice As PriceStyle

        Dim r As Integer, g As Integer, b As Integer, moy As Integer

        Dim serieColor As Color

        Dim iIndicator As Indicator
        Dim iSerie As Serie

        Try
            If Me.ControlState = ControlStates.Idle Then

                If Me.AxStockChartX1 Is Nothing Then Exit Sub

                With Me.AxStockChartX1

                    .ChartBackColor = Color.White
                    .ChartForeColor = Color.Black
                    .Gridcolor = Color.LightGray

                    ' The outline colours are assigned three times in this method. Only the last
                    ' pair, taken from ActiveChart.DownOutlineColor and
                    ' ActiveChart.UpOutlineColor, stays in effect.
                    .UseCandleOutlineColor = False
                    .ValueViewGradientTop = Color.Black
                    .ValueViewGradientBottom = Color.Black
                    .CandleDownOutlineColor = Color.Black
                    .CandleUpOutlineColor = Color.Black


                    ' This is the only shown method that changes YGrid. Switching to another mode
                    ' afterwards leaves the Y grid off.
                    .YGrid = False
                    .CandleDownOutlineColor = ColorTranslator.FromHtml("#27241F")
                    .CandleUpOutlineColor = ColorTranslator.FromHtml("#817767")


                    .NoChgColor = Color.Black
                    .HorizontalSeparatorColor = Color.Black
                    .ThreeDStyle = True

                    ' Is Outlined

                    .UseCandleOutlineColor = False

                    ' This writes to the chart's price style, so the outline-off choice is kept on
                    ' the model, not only on the component.
                    Me.ActiveChart.CurrentPriceStyle.UseCandleOutline = False

                    .CandleDownOutlineColor = Me.ActiveChart.DownOutlineColor
                    .CandleUpOutlineColor = Me.ActiveChart.UpOutlineColor

                    ' Both branches set the same white-to-#E0E0E0 gradient, so the result does not
                    ' depend on UseGradiantColor.
                    If Me.ActiveChart.UseGradiantColor Then
                        .BackGradientTop = Color.White
                        .BackGradientBottom = ColorTranslator.FromHtml("#E0E0E0")
                    Else
                        .BackGradientTop = Color.White
                        .BackGradientBottom = ColorTranslator.FromHtml("#E0E0E0")
                    End If

                    ' UseCandleOutlineColor was set to False just above, so the Else branch runs.
                    ' The final up and down fills are CurrentPriceStyle.UpColor and DownColor, and
                    ' the UpBgOutlineColor assignments are overwritten.
                    If .UseCandleOutlineColor Then
                        .UpColor = Me.ActiveChart.UpBgOutlineColor
                        .DownColor = Me.ActiveChart.DownBgOutlineColor
                    Else
                        .UpColor = Me.ActiveChart.UpBgOutlineColor
                        .DownColor = Me.ActiveChart.DownBgOutlineColor
                        iPrice = Me.ActiveChart.CurrentPriceStyle
                        .UpColor = iPrice.UpColor
                        .DownColor = iPrice.DownColor
                    End If

                    map = ""
                    For objWidth = 0 To ActiveChart.Symbols.Count - 1
                        map = ActiveChart.Symbols.Item(objWidth)
                        If ActiveChart.OleLineColorOpen.Item(objWidth) <> -1 Then
                            .SetSerieProp("COLOR", map & ".open", False, 0, ColorTranslator.ToOle(Color.Black), "")
                        End If
                        If ActiveChart.OleLineColorHigh.Item(objWidth) <> -1 Then
                            .SetSerieProp("COLOR", map & ".high", False, 0, ColorTranslator.ToOle(Color.Black), "")
                        End If
                        If ActiveChart.OleLineColorLow.Item(objWidth) <> -1 Then
                            .SetSerieProp("COLOR", map & ".low", False, 0, ColorTranslator.ToOle(Color.Black), "")
                        End If

                        If ActiveChart.OleLineColorClose.Item(objWidth) <> -1 Then
                            .SetSerieProp("COLOR", map & ".close", False, 0, ColorTranslator.ToOle(Color.Black), "")
                        End If
                    Next
                    .DarvasBoxNormalColor = Color.DarkGray
                    .DarvasBoxIncompleteColor = Color.LightGray
                    .DarvasBoxStopColor = Color.Gray

                    ' Change Colors
                    For Each iIndicator In Me.ActiveChart.Indicators
                        For Each iSerie In iIndicator.Series
                            ' The field name is upper-cased and searched for ".SELL" or ".BUY".
                            ' InStr is 1-based, so any result above 0 means a match, and matching
                            ' series are drawn grey.
                            If InStr(iSerie.FieldName.ToUpper, ".SELL", CompareMethod.Text) > 0 OrElse InStr(iSerie.FieldName.ToUpper, ".BUY", CompareMethod.Text) > 0 Then
                                .SetSerieProp("COLOR", iSerie.Name, False, 0, ColorTranslator.ToOle(Color.Gray), "")
                            Else
                                ' The stored colour is found by the series' position in
                                ' iIndicator.Series through IndexOf. This relies on LineSeries
                                ' running in the same order as Series.
                                serieColor = iIndicator.ObjProperty.LineSeries.Item(iIndicator.Series.IndexOf(iSerie)).LineColor

                                r = serieColor.R
                                g = serieColor.G
                                b = serieColor.B
                                ' moy is the average of the R, G and B channels. The "/" operator
                                ' yields a Double that is rounded when stored in the Integer. For
                                ' example, (255+255+200)/3 = 236.67 gives 237, which is above 220,
                                ' so the series turns black. (230+210+180)/3 = 206.67 gives 207,
                                ' which turns the series grey.
                                moy = (r + g + b) / 3

                                ' Only light series are recoloured, so they stay visible on the
                                ' white background. Series with an average of 200 or less keep the
                                ' colour they already have on the component.
                                If moy > 220 Then
                                    .SetSerieProp("COLOR", iSerie.Name, False, 0, ColorTranslator.ToOle(Color.Black), "")
                                ElseIf moy > 200 Then
                                    .SetSerieProp("COLOR", iSerie.Name, False, 0, ColorTranslator.ToOle(Color.Gray), "")
                                End If
                            End If

                        Next
                    Next

                    .SetControlProp("POINTLINE_BACKGROUND", False, 0, ColorTranslator.ToOle(Color.LightGray), "")
                    .SetControlProp("POINTLINE_TIMESTAMP_COLOR", False, 0, ColorTranslator.ToOle(Color.DarkGray), "")
                    .SetControlProp("POINTLINE_OHLC_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("YGRID_FONT_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("XGRID_FONT_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("PANEL_TITLE_COLOR", False, 0, ColorTranslator.ToOle(Color.Black), "")
                    .SetControlProp("POINTLINE_GRID_COLOR", False, 0, ColorTranslator.ToOle(Color.Gray), "")
                    .SetControlProp("POINTLINE_GRIDACTIVE_COLOR", False, 0, ColorTranslator.ToOle(Color.Gray), "")
                    .SetControlProp("TICK_BG_COLOR", False, 0, ColorTranslator.ToOle(Color.LightGray), "")
                    .SetControlProp("TICK_FONT_COLOR", False, 0, ColorTranslator.ToOle(Color.White), "")

                    ' Redraws the graph after all colours are set.
                    RefreshDrawingGraph(False)

                End With
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Dark 3D theme with a black-to-blue background and candle outlines off, with fills from the
    ''' current price style. Grid, symbol series and indicator colours are left untouched, so any
    ''' values set by an earlier mode remain.
    ''' </summary>
    Private Sub SetChartTo3DBlueMode()
        Dim iPrice As PriceStyle

        Try
            If Me.ControlState = ControlStates.Idle Then

                If Me.AxStockChartX1 Is Nothing Then Exit Sub
                With Me.AxStockChartX1
                    ' Both branches start from black, so the background is a gradient either way.
                    ' Only the bottom colour depends on UseGradiantColor: DarkBlue in one case, a
                    ' hex value in the other.
                    If Me.ActiveChart.UseGradiantColor Then
                        .BackGradientTop = Color.Black
                        .BackGradientBottom = Color.DarkBlue
                    Else
                        .BackGradientTop = Color.Black
                        .BackGradientBottom = ColorTranslator.FromHtml("#004080")
                    End If
                    .ThreeDStyle = True

                    ' Is Outlined
                    .UseCandleOutlineColor = False
                    Me.ActiveChart.CurrentPriceStyle.UseCandleOutline = False
                    .CandleDownOutlineColor = Me.ActiveChart.DownOutlineColor
                    .CandleUpOutlineColor = Me.ActiveChart.UpOutlineColor

                    ' UseCandleOutlineColor is False at this point, so the Else branch always runs
                    ' and the price style's UpColor and DownColor win.
                    If .UseCandleOutlineColor Then
                        .UpColor = Me.ActiveChart.UpBgOutlineColor
                        .DownColor = Me.ActiveChart.DownBgOutlineColor

                    Else
                        .UpColor = Me.ActiveChart.UpBgOutlineColor
                        .DownColor = Me.ActiveChart.DownBgOutlineColor

                        iPrice = Me.ActiveChart.CurrentPriceStyle
                        .UpColor = iPrice.UpColor
                        .DownColor = iPrice.DownColor

                    End If

                    RefreshDrawingGraph(False)
                End With
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Dark 3D theme with candle outlines turned on, both on the component and in
    ''' CurrentPriceStyle. The no-change colour and the outline colours come from ActiveChart.
    ''' </summary>
    Private Sub SetChartTo3DOutlineStyle()
        Dim iPrice As PriceStyle

        Try
            If Me.ControlState = ControlStates.Idle Then

                If Me.AxStockChartX1 Is Nothing Then Exit Sub

                With Me.AxStockChartX1
                    ' Both branches set the same black-to-#303030 gradient.
                    If Me.ActiveChart.UseGradiantColor Then
                        .BackGradientTop = Color.Black
                        .BackGradientBottom = ColorTranslator.FromHtml("#303030")
                    Else
                        .BackGradientTop = Color.Black
                        .BackGradientBottom = ColorTranslator.FromHtml("#303030")
                    End If
                    .ThreeDStyle = True

                    ' Is Outlined
                    .UseCandleOutlineColor = True
                    Me.ActiveChart.CurrentPriceStyle.UseCandleOutline = True
                    .NoChgColor = Me.ActiveChart.NoChgColor
                    .CandleDownOutlineColor = Me.ActiveChart.DownOutlineColor
                    .CandleUpOutlineColor = Me.ActiveChart.UpOutlineColor


                    ' UseCandleOutlineColor was just set to True, so this branch always runs. The
                    ' fills come from the chart's UpBgOutlineColor and DownBgOutlineColor, and the
                    ' price style colours are not used.
                    If .UseCandleOutlineColor Then
                        .UpColor = Me.ActiveChart.UpBgOutlineColor
                        .DownColor = Me.ActiveChart.DownBgOutlineColor

                    Else
                        .UpColor = Me.ActiveChart.UpBgOutlineColor
                        .DownColor = Me.ActiveChart.DownBgOutlineColor

                        iPrice = Me.ActiveChart.CurrentPriceStyle
                        .UpColor = iPrice.UpColor
                        .DownColor = iPrice.DownColor
                    End If

                    RefreshDrawingGraph(False)
                End With

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Same steps as SetChartTo3DBlueMode, except that the background runs from black to DarkGreen
    ''' in both branches.
    ''' </summary>
    Private Sub SetChartTo3DGreenMode()
        Dim iPrice As PriceStyle

        Try
            If Me.ControlState = ControlStates.Idle Then

                If Me.AxStockChartX1 Is Nothing Then Exit Sub

                With Me.AxStockChartX1
                    If Me.ActiveChart.UseGradiantColor Then
                        .BackGradientTop = Color.Black
                        .BackGradientBottom = Color.DarkGreen
                    Else
                        .BackGradientTop = Color.Black
                        .BackGradientBottom = Color.DarkGreen
                    End If
                    .ThreeDStyle = True

                    ' Is Outlined
                    .UseCandleOutlineColor = False
                    Me.ActiveChart.CurrentPriceStyle.UseCandleOutline = False
                    .CandleDownOutlineColor = Me.ActiveChart.DownOutlineColor
                    .CandleUpOutlineColor = Me.ActiveChart.UpOutlineColor

                    ' Outlines were just turned off, so the Else branch runs and the price style's
                    ' colours become the final up and down fills.
                    If .UseCandleOutlineColor Then
                        .UpColor = Me.ActiveChart.UpBgOutlineColor
                        .DownColor = Me.ActiveChart.DownBgOutlineColor
                    Else
                        .UpColor = Me.ActiveChart.UpBgOutlineColor
                        .DownColor = Me.ActiveChart.DownBgOutlineColor

                        iPrice = Me.ActiveChart.CurrentPriceStyle
                        .UpColor = iPrice.UpColor
                        .DownColor = iPrice.DownColor

                    End If

                    RefreshDrawingGraph(False)

                End With
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Public entry point that calls only SetChartProperties(Nothing). It has no Idle check, and
    ''' unlike RestoreChartProperties it does not push the stored series, tool, annotation or symbol
    ''' colours back onto the component.
    ''' </summary>
    Public Sub ApplyChartProperties()
        Me.SetChartProperties(Nothing)
    End Sub

#End Region

End Class
