' Keeps the indicator's stored line settings in objProp in step with the dialog's controls, and
' does the same for the live chart when an indicator already on the chart is being edited. Six
' combo handlers each own one line, LineSeries(1) through LineSeries(6), and each follows the same
' path: turn the combo's SelectedIndex into a LineSerieTypes value, store it, send the matching
' STOCKCHARTXLib display type to that chart series by name, redraw the active indicator, then
' recheck whether the histogram colour controls should show. The simulation checkbox stores its
' flag and shows or hides the buy and sell marker series. All handlers share objProp, FormStatus
' and MainChart, and the combo handlers do nothing until b_load is True. Failures inside the Try
' blocks are discarded without a message.
Option Explicit On

Partial Public Class frmIndicatorDialog2
    Inherits TorneRel.Windows.Forms.StockChart.MasterForm

#Region " Control Event "

    ''' <summary>
    ''' Handles the line style for objProp.LineSeries(1). The same index picks the series in the
    ''' active chart indicator, so both collections must list the indicator's lines in the same
    ''' order.
    ''' </summary>
    Private Sub cmbLineType2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLineType2.SelectedValueChanged
        ' Any exception in this block is dropped by the empty catch, whether it comes from reading
        ' objProp.LineSeries(1), from the chart's active indicator or from SetSerieProp. Steps
        ' after the failing one are skipped and the user sees nothing.
        Try
            ' SelectedValueChanged also fires when items and selection are set in code while the
            ' dialog fills. Until b_load is True the handler must not write those interim values
            ' into objProp or the chart.
            If b_load = False Then Exit Sub

            ' Indices 3 to 7 are mapped by name rather than cast, so their place in the list need
            ' not match the enum's numbers. Every other index is cast directly, which holds only
            ' while the list items outside that block follow the enum order.
            If (cmbLineType2.SelectedIndex = 4) Then
                ' The named block maps list positions this way: index 3 is the square wave, 4 the
                ' kangaroo wave, 5 the dot wave, 6 the arrow wave and 7 the circle wave. Picking
                ' index 4 therefore stores LTYPE_KANGAROO_WAVE, whatever number the enum gives it.
                ' Index 4 is tested before 3, which changes nothing because the tests cannot
                ' overlap.
                objProp.LineSeries(1).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE

            ElseIf (cmbLineType2.SelectedIndex = 3) Then
                ' The index, not the item text, picks the value. Moving the square-wave item to
                ' another position in the combo list would need this test changed too, in all six
                ' handlers.
                objProp.LineSeries(1).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE

            ElseIf (cmbLineType2.SelectedIndex = 5) Then
                objProp.LineSeries(1).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
            ElseIf (cmbLineType2.SelectedIndex = 6) Then
                objProp.LineSeries(1).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
            ElseIf (cmbLineType2.SelectedIndex = 7) Then
                ' Index 7 is the highest index with a named mapping, so any higher index falls
                ' through to the direct cast below.
                objProp.LineSeries(1).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
            Else
                ' For example, index 1 is stored as enum value 1. When nothing is selected,
                ' SelectedIndex is -1 and is stored as -1.
                objProp.LineSeries(1).DisplayType() = CType(cmbLineType2.SelectedIndex, Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes)
            End If

            ' The choice is applied to the chart at once only when an indicator already on the
            ' chart is being edited. For a new indicator only objProp changes.
            If FormStatus = PropertiesState.Update Then
                ' Only the types listed here reach the chart control. Any other stored value, such
                ' as -1, leaves the chart series as it was, though the refresh below still runs.
                ' The library's histogram type is sent as the control's Ltype_Histogram_2.
                Select Case objProp.LineSeries(1).DisplayType
                    ' The Select reads the value back from objProp, so the chart receives exactly
                    ' the type just stored, not the raw combo index.
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_HISTOGRAM
                        ' The series is addressed by the name that the chart's active indicator
                        ' gives its Series(1), not by anything held in objProp. The change
                        ' therefore lands on whichever indicator is active on the chart at that
                        ' moment.
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(1).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.Ltype_Histogram_2, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_FILLING
                        ' Apart from the histogram, each case passes the STOCKCHARTXLib constant
                        ' of the same name. Adding a line type means adding a case here and in
                        ' each of the five other combo handlers.
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(1).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_FILLING, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_LINE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(1).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_LINE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(1).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_KANGAROO_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(1).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_SQUARE_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(1).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_DOT_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(1).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_ARROW_WAVE, "")

                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(1).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_CIRCLE_WAVE, "")

                End Select
                ' The redraw is skipped if SetSerieProp throws, because the empty catch below ends
                ' the handler.
                MainChart.RefreshActiveIndicator(True)
            End If


            ' This runs after every change, so the histogram colour option appears or disappears
            ' as soon as a line becomes or stops being a histogram. It does not run when an
            ' earlier step throws.
            CheckShowHistogramColor()
        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Same as cmbLineType2, for objProp.LineSeries(2) and chart Series(2).
    ''' </summary>
    Private Sub cmbLineType3_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLineType3.SelectedValueChanged
        ' A failure reading LineSeries(2) or the chart's Series(2), or any chart error, ends this
        ' handler silently. Whatever was already stored in objProp is kept.
        Try
            ' All six combo handlers share b_load, so setting that one flag switches them all on
            ' together.
            If b_load = False Then Exit Sub

            If (cmbLineType3.SelectedIndex = 4) Then
                objProp.LineSeries(2).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE

            ElseIf (cmbLineType3.SelectedIndex = 3) Then
                objProp.LineSeries(2).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE

            ElseIf (cmbLineType3.SelectedIndex = 5) Then
                objProp.LineSeries(2).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
            ElseIf (cmbLineType3.SelectedIndex = 6) Then
                objProp.LineSeries(2).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
            ElseIf (cmbLineType3.SelectedIndex = 7) Then
                objProp.LineSeries(2).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
            Else
                ' For indices 0 to 2 the stored value is the index itself; for example, index 2
                ' becomes LineSerieTypes value 2. Which drawing style that is depends on the
                ' enum's numbers.
                objProp.LineSeries(2).DisplayType() = CType(cmbLineType3.SelectedIndex, Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes)
            End If

            ' When FormStatus is anything other than Update, the chart is left alone.
            ' CheckShowHistogramColor still runs below, so the colour option still follows the new
            ' choice.
            If FormStatus = PropertiesState.Update Then
                Select Case objProp.LineSeries(2).DisplayType
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_HISTOGRAM
                        ' The chart's Series(2) must be the same line as objProp.LineSeries(2);
                        ' otherwise the new style is drawn on a different line from the one that
                        ' was stored.
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(2).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.Ltype_Histogram_2, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_FILLING
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(2).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_FILLING, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_LINE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(2).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_LINE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(2).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_KANGAROO_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(2).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_SQUARE_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(2).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_DOT_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(2).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_ARROW_WAVE, "")

                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(2).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_CIRCLE_WAVE, "")

                End Select
                ' The redraw comes after SetSerieProp, so it runs with the new display type
                ' already set on the series.
                MainChart.RefreshActiveIndicator(True)
            End If

            ' The histogram check scans every line, not just LineSeries(2). Switching this line
            ' away from histogram hides the colour option only if no other line is still a
            ' histogram.
            CheckShowHistogramColor()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same as cmbLineType2, for objProp.LineSeries(3) and chart Series(3).
    ''' </summary>
    Private Sub cmbLineType4_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLineType4.SelectedValueChanged
        ' Each combo handler has its own Try, so a failure for LineSeries(3) does not stop the
        ' other combos from working.
        Try
            If b_load = False Then Exit Sub

            ' Every combo is mapped with the same indices, so all six combos must list their items
            ' in the same order for a given index to mean the same type on every line.
            If (cmbLineType4.SelectedIndex = 4) Then
                ' The new type is stored in objProp before any chart call, so objProp holds it
                ' even if the chart update below fails.
                objProp.LineSeries(3).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE

            ElseIf (cmbLineType4.SelectedIndex = 3) Then
                objProp.LineSeries(3).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE

            ElseIf (cmbLineType4.SelectedIndex = 5) Then
                objProp.LineSeries(3).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
            ElseIf (cmbLineType4.SelectedIndex = 6) Then
                objProp.LineSeries(3).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
            ElseIf (cmbLineType4.SelectedIndex = 7) Then
                objProp.LineSeries(3).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
            Else
                objProp.LineSeries(3).DisplayType() = CType(cmbLineType4.SelectedIndex, Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes)
            End If

            ' Nothing here records the previous display type before it is overwritten, both in
            ' objProp and on the chart.
            If FormStatus = PropertiesState.Update Then
                Select Case objProp.LineSeries(3).DisplayType
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_HISTOGRAM
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(3).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.Ltype_Histogram_2, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_FILLING
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(3).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_FILLING, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_LINE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(3).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_LINE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(3).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_KANGAROO_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(3).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_SQUARE_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(3).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_DOT_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(3).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_ARROW_WAVE, "")

                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(3).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_CIRCLE_WAVE, "")

                End Select
                MainChart.RefreshActiveIndicator(True)
            End If

            ' CheckShowHistogramColor also rewrites cbUpDownStyle.SelectedIndex from objProp on
            ' every call. Any selection in that combo that does not match objProp is replaced
            ' here.
            CheckShowHistogramColor()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same as cmbLineType2, for objProp.LineSeries(4) and chart Series(4).
    ''' </summary>
    Private Sub cmbLineType5_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLineType5.SelectedValueChanged
        Try
            If b_load = False Then Exit Sub

            ' For example, choosing the sixth item (index 5) in cmbLineType5 stores
            ' LTYPE_DIGITAL_DOT_WAVE in LineSeries(4). When editing, it also sends
            ' LTYPE_DIGITAL_DOT_WAVE for the chart's Series(4).
            If (cmbLineType5.SelectedIndex = 4) Then
                objProp.LineSeries(4).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE

            ElseIf (cmbLineType5.SelectedIndex = 3) Then
                objProp.LineSeries(4).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE

            ElseIf (cmbLineType5.SelectedIndex = 5) Then
                objProp.LineSeries(4).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
            ElseIf (cmbLineType5.SelectedIndex = 6) Then
                objProp.LineSeries(4).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
            ElseIf (cmbLineType5.SelectedIndex = 7) Then
                objProp.LineSeries(4).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
            Else
                ' The cast does no range check, in this handler as in the others, so whatever
                ' index the combo reports becomes the stored type.
                objProp.LineSeries(4).DisplayType() = CType(cmbLineType5.SelectedIndex, Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes)
            End If

            If FormStatus = PropertiesState.Update Then
                Select Case objProp.LineSeries(4).DisplayType
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_HISTOGRAM
                        ' The combo number runs one ahead of the series index: cmbLineType5 drives
                        ' index 4, just as cmbLineType2 drives index 1.
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(4).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.Ltype_Histogram_2, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_FILLING
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(4).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_FILLING, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_LINE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(4).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_LINE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(4).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_KANGAROO_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(4).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_SQUARE_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(4).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_DOT_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(4).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_ARROW_WAVE, "")

                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(4).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_CIRCLE_WAVE, "")

                End Select
                MainChart.RefreshActiveIndicator(True)
            End If

            CheckShowHistogramColor()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same as cmbLineType2, for objProp.LineSeries(5) and chart Series(5).
    ''' </summary>
    Private Sub cmbLineType6_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLineType6.SelectedValueChanged

        Try
            If b_load = False Then Exit Sub

            ' cmbLineType6 drives LineSeries(5) and chart Series(5), so both collections need at
            ' least six entries before this line can be edited.
            If (cmbLineType6.SelectedIndex = 4) Then
                objProp.LineSeries(5).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE

            ElseIf (cmbLineType6.SelectedIndex = 3) Then
                objProp.LineSeries(5).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE

            ElseIf (cmbLineType6.SelectedIndex = 5) Then
                objProp.LineSeries(5).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
            ElseIf (cmbLineType6.SelectedIndex = 6) Then
                objProp.LineSeries(5).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
            ElseIf (cmbLineType6.SelectedIndex = 7) Then
                objProp.LineSeries(5).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
            Else
                objProp.LineSeries(5).DisplayType() = CType(cmbLineType6.SelectedIndex, Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes)
            End If

            ' In Update state the change shows on the chart before the dialog closes, because the
            ' redraw below runs straight away.
            If FormStatus = PropertiesState.Update Then
                Select Case objProp.LineSeries(5).DisplayType
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_HISTOGRAM
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(5).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.Ltype_Histogram_2, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_FILLING
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(5).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_FILLING, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_LINE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(5).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_LINE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(5).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_KANGAROO_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(5).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_SQUARE_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(5).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_DOT_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(5).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_ARROW_WAVE, "")

                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(5).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_CIRCLE_WAVE, "")

                End Select
                ' The refresh runs only inside the Update branch. A new indicator is not drawn by
                ' this handler at all.
                MainChart.RefreshActiveIndicator(True)
            End If

            ' The histogram check runs after the store, so the colour option reflects the type now
            ' held in objProp.
            CheckShowHistogramColor()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same as cmbLineType2, for objProp.LineSeries(6) and chart Series(6).
    ''' </summary>
    Private Sub cmbLineType7_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLineType7.SelectedValueChanged

        Try
            If b_load = False Then Exit Sub
            ' cmbLineType7 is the last combo and drives LineSeries(6), the seventh line. No
            ' handler in this code edits the display type of a line beyond index 6.
            If (cmbLineType7.SelectedIndex = 4) Then
                objProp.LineSeries(6).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE

            ElseIf (cmbLineType7.SelectedIndex = 3) Then
                objProp.LineSeries(6).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE

            ElseIf (cmbLineType7.SelectedIndex = 5) Then
                objProp.LineSeries(6).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
            ElseIf (cmbLineType7.SelectedIndex = 6) Then
                objProp.LineSeries(6).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
            ElseIf (cmbLineType7.SelectedIndex = 7) Then
                objProp.LineSeries(6).DisplayType() = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
            Else
                objProp.LineSeries(6).DisplayType() = CType(cmbLineType7.SelectedIndex, Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes)
            End If

            If FormStatus = PropertiesState.Update Then
                Select Case objProp.LineSeries(6).DisplayType
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_HISTOGRAM
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(6).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.Ltype_Histogram_2, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_FILLING
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(6).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_FILLING, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_LINE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(6).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_LINE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_KANGAROO_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(6).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_KANGAROO_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_SQUARE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(6).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_SQUARE_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_DOT_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(6).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_DOT_WAVE, "")
                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_ARROW_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(6).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_ARROW_WAVE, "")

                    Case Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_DIGITAL_CIRCLE_WAVE
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(6).Name(), False, 0, STOCKCHARTXLib.SERIE_DISPLAY_TYPES.LTYPE_DIGITAL_CIRCLE_WAVE, "")

                End Select
                MainChart.RefreshActiveIndicator(True)
            End If

            CheckShowHistogramColor()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Shows the up/down colour choice only while at least one line is drawn as a histogram, and
    ''' reloads its selection from objProp on each call. LineSeries(0) counts too, though no combo
    ''' here edits it. With no line series at all the option stays hidden.
    ''' </summary>
    Private Sub CheckShowHistogramColor()
        ' If objProp or its LineSeries cannot be read, the catch leaves both colour controls with
        ' the visibility they already had.
        Try

            Dim HistogramFound As Boolean = False
            ' The loop stops at the first histogram, so HistogramFound keeps True once set.
            For i As Integer = 0 To objProp.LineSeries.Count - 1
                ' For example, with lines of types line, histogram and filling, the loop stops at
                ' index 1 and the colour controls are shown.
                If objProp.LineSeries(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_HISTOGRAM Then
                    HistogramFound = True
                    Exit For
                Else
                    ' Setting False here only repeats the starting value, because a True always
                    ' leaves the loop first.
                    HistogramFound = False
                End If
            Next
            If HistogramFound = True Then
                ' The label and its combo are shown and hidden together, so the label never
                ' appears without the combo.
                LabelUpDownStyle.Visible = True
                cbUpDownStyle.Visible = True
                ' Each named colouring counts only while EnabledDisplayUpDownColor is True. The
                ' strings are matched exactly.
                If objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_CLOSE_PRICE" AndAlso objProp.EnabledDisplayUpDownColor = True Then
                    ' Assigning SelectedIndex raises cbUpDownStyle's SelectedIndexChanged when the
                    ' index actually changes, so any handler on that combo also runs from here.
                    cbUpDownStyle.SelectedIndex = 1

                ElseIf objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO" AndAlso objProp.EnabledDisplayUpDownColor = True Then
                    ' For example, DisplayUpDownType "DISPLAY_COLOR_BY_ZERO" with
                    ' EnabledDisplayUpDownColor True selects index 2. The same string with the
                    ' flag False falls through to index 0.
                    cbUpDownStyle.SelectedIndex = 2

                ElseIf objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE" AndAlso objProp.EnabledDisplayUpDownColor = True Then
                    ' These numbers fix the item positions: 1 for close price, 2 for zero and 3
                    ' for value, with 0 as the fallback. cbUpDownStyle must list its items in that
                    ' order.
                    cbUpDownStyle.SelectedIndex = 3
                Else
                    ' Index 0 covers both disabled colouring and any DisplayUpDownType other than
                    ' the three names above.
                    cbUpDownStyle.SelectedIndex = 0
                End If

            Else
                ' Hiding the controls leaves objProp.DisplayUpDownType and
                ' EnabledDisplayUpDownColor unchanged, so the earlier choice reappears when a line
                ' becomes a histogram again.
                LabelUpDownStyle.Visible = False
                cbUpDownStyle.Visible = False
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The simulation flag is stored in objProp for new and edited indicators alike. Only an edited
    ''' indicator's chart series change. There is no b_load guard, so setting Checked while the form
    ''' fills also runs this.
    ''' </summary>
    Private Sub chkSimulate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSimulate.CheckedChanged
        ' The flag is stored before the state test, so a new indicator keeps the choice even
        ' though its chart series are not touched here.
        objProp.Simulation = chkSimulate.Checked
        If FormStatus = PropertiesState.Update Then
            Try
                ' Every line is checked, not only the ones with a combo, so LineSeries(0) markers
                ' are shown or hidden too. A series that is neither a buy nor a sell type is never
                ' touched and keeps its visibility.
                For i As Integer = 0 To objProp.LineSeries.Count - 1
                    If FormStatus = PropertiesState.Update Then
                        ' These are the three buy-point series variants. They are hidden only when
                        ' the indicator supports simulation and it is switched off. An indicator
                        ' without SupportSimulation keeps its markers visible whatever the box
                        ' says.
                        If objProp.LineSeries(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_POLYLINE_BUY_POINT OrElse objProp.LineSeries(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_POLYLINE_BUY_POINT_2 OrElse objProp.LineSeries(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_POLYLINE_BUY_POINT_BAROMETER Then

                            If objProp.SupportSimulation = True AndAlso objProp.Simulation = False Then
                                ' The chart series is found by the same index i as
                                ' objProp.LineSeries. If the chart indicator has fewer series,
                                ' Series(i) throws, the catch ends the loop, and later series keep
                                ' their visibility.
                                MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name()) = False
                            Else
                                ' Visibility is set to True explicitly rather than left alone, so
                                ' ticking the box again brings back markers hidden by an earlier
                                ' clear.
                                MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name()) = True
                            End If

                        End If
                        ' Sell-point series follow the same visibility rule as buy points.
                        If objProp.LineSeries(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_POLYLINE_SELL_POINT OrElse objProp.LineSeries(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_POLYLINE_SELL_POINT_2 OrElse objProp.LineSeries(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.LTYPE_POLYLINE_SELL_POINT_BAROMETER Then
                            If objProp.SupportSimulation = True AndAlso objProp.Simulation = False Then
                                ' Hiding works only through the chart control's SeriesVisible,
                                ' found by series name. The objProp LineSeries entry is not
                                ' changed, so the marker type is kept for a later redraw or save.
                                MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name()) = False
                            Else
                                MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name()) = True
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
            ' This is outside the Try, so the chart is redrawn even when the loop stopped early.
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub

#End Region

End Class
