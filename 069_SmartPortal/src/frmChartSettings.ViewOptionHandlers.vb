' Event handlers for the chart settings form that push the user's choices into
' MainChart.ActiveChart and repaint the preview. When the realtime theme box is checked, the
' current swatch colors and fixed grid codes go into the chart's Old_ fields, and unchecking reads
' those grid codes back, so the two branches depend on each other. The scale handlers act on the
' panel selected in ListBoxPanel. Every handler swallows exceptions, so a failure midway leaves
' the earlier steps applied.
Imports TorneRel.Windows.Forms.StockChart
Partial Public Class frmChartSettings
    Inherits MasterForm

    Private Sub CheckBox1_CheckedChanged_1(sender As Object, e As EventArgs) Handles cbRealtimeTheme.CheckedChanged
        Try

            ' The swatch colors are saved before they are overwritten below, so the Old_ fields
            ' keep the user's colors from before the theme.
            If cbRealtimeTheme.Checked Then
                MainChart.ActiveChart.Old_Background = btnBgColor.BackColor
                MainChart.ActiveChart.Old_BGPointLine = btPointlinebox.BackColor
                MainChart.ActiveChart.Old_DatePointLine = btdatetimePointlinebox.BackColor
                MainChart.ActiveChart.Old_GridColor = btnGridColor.BackColor
                MainChart.ActiveChart.Old_OHLCColor = btOHLC.BackColor
                MainChart.ActiveChart.Old_PanelTitle = btPanelTitle.BackColor
                MainChart.ActiveChart.Old_ForeColor = btnFontColor.BackColor

                With MainChart
                    ' The stored grid codes are set to the fixed values 6 and 0, which match the
                    ' solid Y and point X radios chosen here.
                    rdYSolid.Checked = True
                    MainChart.ActiveChart.Old_YGridType = 6
                    rdXPoint.Checked = True
                    MainChart.ActiveChart.Old_XGridType = 0
                End With

                ' The theme palette is written to the swatch buttons, and the chart is switched to
                ' point grids on both axes.
                btnBgColor.BackColor = ColorTranslator.FromHtml("#525252")
                btnFontColor.BackColor = Color.White
                btPointlinebox.BackColor = ColorTranslator.FromHtml("#404040")
                btdatetimePointlinebox.BackColor = Color.White
                btnGridColor.BackColor = ColorTranslator.FromHtml("#2D2D2D")
                btOHLC.BackColor = ColorTranslator.FromHtml("#FFFF80")
                btPanelTitle.BackColor = ColorTranslator.FromHtml("#C0C0C0")
                MainChart.ActiveChart.XGRID_TYPE = Chart.TypeGrid.point
                MainChart.ActiveChart.YGRID_TYPE = Chart.TypeGrid.point
                MainChart.ActiveChart.RealtimePortalTheme = True

            Else

                ' The swatches get a fixed palette, and only the grid radios are restored from the
                ' Old_ fields.
                btnBgColor.BackColor = Color.Black
                btPointlinebox.BackColor = ColorTranslator.FromHtml("#303030")
                btdatetimePointlinebox.BackColor = Color.WhiteSmoke
                btnGridColor.BackColor = ColorTranslator.FromHtml("#2D2D2D")
                btOHLC.BackColor = Color.WhiteSmoke
                btPanelTitle.BackColor = ColorTranslator.FromHtml("#6BB6FF")
                btnFontColor.BackColor = ColorTranslator.FromHtml(" #FFFF55")
                With MainChart
                    ' Stored grid codes map to radios as 0 point, 6 solid, 1 dash, 2 dotted and 3
                    ' dash-dotted. Any other value leaves the radios as they are, for example 6 on
                    ' Y checks rdYSolid.
                    If MainChart.ActiveChart.Old_YGridType = 0 Then
                        rdYPoint.Checked = True
                    ElseIf MainChart.ActiveChart.Old_YGridType = 6 Then
                        rdYSolid.Checked = True
                    ElseIf MainChart.ActiveChart.Old_YGridType = 1 Then
                        rdYDash.Checked = True
                    ElseIf MainChart.ActiveChart.Old_YGridType = 2 Then
                        rdyDOTED.Checked = True
                    ElseIf MainChart.ActiveChart.Old_YGridType = 3 Then
                        rdYDASHDOTED.Checked = True
                    End If

                    If MainChart.ActiveChart.Old_XGridType = 0 Then
                        rdXPoint.Checked = True
                    ElseIf MainChart.ActiveChart.Old_XGridType = 6 Then
                        rdXSolid.Checked = True
                    ElseIf MainChart.ActiveChart.Old_XGridType = 1 Then
                        rdXDash.Checked = True
                    ElseIf MainChart.ActiveChart.Old_XGridType = 2 Then
                        rdXDoted.Checked = True
                    ElseIf MainChart.ActiveChart.Old_XGridType = 3 Then
                        rdXDashDoted.Checked = True
                    End If
                End With
                MainChart.ActiveChart.RealtimePortalTheme = False
            End If
            ' The preview is repainted in both branches, so the swatch changes show at once.
            pbPreview.Invalidate()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RadioButtonCarlendarView_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonCarlendarView.CheckedChanged
        ' This raises on both check and uncheck, so switching views sets the flag twice; it only
        ' records that the view choice was touched.
        ClickChangeCalendarView = True
    End Sub

    Private Sub RadioButtonRecordView_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonRecordView.CheckedChanged
        ClickChangeCalendarView = True
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            ' AutoScale is set before the Y scale reset, and then the scale type display and the
            ' chart are refreshed.
            MainChart.ActiveChart.Panels(ListBoxPanel.SelectedIndex).AutoScale = True
            MainChart.AxStockChart.ResetYScale(ListBoxPanel.SelectedIndex)
            MainChart.DisplayScaleType()
            MainChart.AxStockChart.Update()
            ' The auto box is ticked to match the chart, and then the panel's displayed values are
            ' reloaded.
            cbAuto.Checked = True
            RefreshPanelValue()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' One handler serves the four scale text boxes, and only the Enter key acts.
    ''' </summary>
    Private Sub txtInc_KeyUp(sender As Object, e As KeyEventArgs) Handles txtIncMajor.KeyUp, txtInc.KeyUp, txtMax.KeyUp, txtMin.KeyUp
        Try

            If e.KeyValue = Windows.Forms.Keys.Enter Then
                ' The typed values are taken as they are, with auto-scale off, as the tick
                ' buttons leave it.
                cbAuto.Checked = False
                UpdateScale()
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
