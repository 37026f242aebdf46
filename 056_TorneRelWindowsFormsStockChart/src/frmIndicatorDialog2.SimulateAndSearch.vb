' Lets the user restyle the dialog's area-type line series, run a delayed search, and collapse or
' expand the indicator list. The cbSimulate handler rewrites DisplayType on objProp.LineSeries
' and, only when FormStatus is Update, pushes the same change to MainChart.AxStockChart and
' redraws the active indicator. Keystrokes in TextBoxSearch start Timer1, whose tick runs
' Button1_Click once. Button2 and PanelListIndy_VisibleChanged both size the form from the list
' panel's visibility, and HideIndyList records the list's state.
Partial Public Class frmIndicatorDialog2
    Inherits MasterForm

    Private Sub cbSimulate_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSimulate.SelectedValueChanged
        Try
            ' Returns at once until b_load is True, so combo changes made while b_load is False
            ' leave the series unchanged.
            If b_load = False Then
                Exit Sub
            End If

            ' The index i addresses both objProp.LineSeries and
            ' MainChart.ActiveChart.ActiveIndicator.Series, so the two collections are matched by
            ' position.
            For i As Integer = 0 To objProp.LineSeries.Count - 1
                ' First family: any of these three types is replaced by the one chosen by index 0,
                ' 1 or 2. Series of other display types are left alone.
                If objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Area_From_Point OrElse _
                   objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Step_Area_Close OrElse _
                   objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Step_Area_Open Then

                    ' Example: a Step_Area_Open series with index 0 selected becomes
                    ' Area_From_Point.
                    If cbSimulate.SelectedIndex = 0 Then
                        objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Area_From_Point
                        If FormStatus = PropertiesState.Update Then
                            ' In any other FormStatus only objProp is changed; the chart is
                            ' updated and redrawn only when editing an existing indicator.
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name, False, 0, TorneRel.Libraries.Serialization.Graph.AttributeEnumType.Area_From_Point)
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    ElseIf cbSimulate.SelectedIndex = 1 Then
                        objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Step_Area_Close
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name, False, 0, TorneRel.Libraries.Serialization.Graph.AttributeEnumType.Step_Area_Close)
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    ElseIf cbSimulate.SelectedIndex = 2 Then
                        objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Step_Area_Open
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name, False, 0, TorneRel.Libraries.Serialization.Graph.AttributeEnumType.Step_Area_Open)
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    End If

                    ' The chart series is hidden when the indicator supports simulation but
                    ' Simulation is False, and shown in every other case.
                    If FormStatus = PropertiesState.Update Then
                        If objProp.SupportSimulation AndAlso objProp.Simulation = False Then
                            MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name) = False
                        Else
                            MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name) = True
                        End If
                    End If
                End If

                ' Second family, the close-based variants. The first block only assigns types from
                ' the first family, so a series cannot match both blocks in one pass.
                If objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Area_From_Point_Close OrElse _
                   objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Step_Area_Open_Close OrElse _
                   objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Step_Area_Close_Open Then

                    ' Same index mapping as above: 0 gives Area_From_Point_Close, 1
                    ' Step_Area_Open_Close, 2 Step_Area_Close_Open.
                    If cbSimulate.SelectedIndex = 0 Then
                        objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Area_From_Point_Close
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name, False, 0, TorneRel.Libraries.Serialization.Graph.AttributeEnumType.Area_From_Point_Close)
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    ElseIf cbSimulate.SelectedIndex = 1 Then
                        objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Step_Area_Open_Close
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name, False, 0, TorneRel.Libraries.Serialization.Graph.AttributeEnumType.Step_Area_Open_Close)
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    ElseIf cbSimulate.SelectedIndex = 2 Then
                        objProp.LineSeries(i).DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Step_Area_Close_Open
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name, False, 0, TorneRel.Libraries.Serialization.Graph.AttributeEnumType.Step_Area_Close_Open)
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    End If

                    If FormStatus = PropertiesState.Update Then
                        If objProp.SupportSimulation AndAlso objProp.Simulation = False Then
                            MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name) = False
                        Else
                            MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series.Item(i).Name) = True
                        End If
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TabControl2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl2.MouseHover
        ' Moves keyboard focus to TabControl2 when the pointer rests over it.
        TabControl2.Focus()
    End Sub

    Private Sub TextBoxSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxSearch.KeyDown
        ' The search does not run in the key handler. It runs on the next Timer1 tick.
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Runs the Button1 search, passing the timer as sender and empty event arguments.
        Button1_Click(sender, New EventArgs())
        ' Stopping the timer makes each start produce exactly one search.
        Timer1.Stop()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' HideIndyList False means the list is shown, so this branch hides it.
        If Me.HideIndyList = False Then
            PanelListIndy.Visible = False
            ' The panel width is reset to 225 in both branches, so the form width sums use a fixed
            ' list width.
            PanelListIndy.Width = 225
            Me.HideIndyList = True
            Button2.Text = "<< Show"
            ' With the list hidden, the form ends 15 pixels past TabControl3's right edge.
            Me.Width = TabControl3.Right + 15
        Else
            ' Width is set before Visible so that PanelListIndy_VisibleChanged, raised by the next
            ' line, computes the form width with 225.
            PanelListIndy.Width = 225
            PanelListIndy.Visible = True
            Me.HideIndyList = False
            Button2.Text = "<< Hide"
            ' Example: with PanelEdit 500 wide, the form becomes 225 + 500 + 15 = 740.
            Me.Width = PanelListIndy.Width + PanelEdit.Width + 15
        End If
    End Sub

    ''' <summary>
    ''' Uses the same width formulas as Button2_Click, so any change to PanelListIndy.Visible
    ''' resizes the form consistently.
    ''' </summary>
    Private Sub PanelListIndy_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelListIndy.VisibleChanged
        If PanelListIndy.Visible Then
            Me.Width = PanelListIndy.Width + PanelEdit.Width + 15
        Else
            Me.Width = TabControl3.Right + 15
        End If
    End Sub

    ''' <summary>
    ''' Dialog modes held in FormStatus; only Update makes the handlers above change the live chart.
    ''' </summary>
    Private Enum PropertiesState As Integer
        Loading = 0
        Ready = 1
        AddNew = 2
        Update = 3
    End Enum

End Class
