' Runs the indicator dialog's simulation controls, the show/hide toggle for the indicator list
' panel, a timer-delayed search, and the launch of the custom-formula and expert sub-dialogs. The
' simulation checkbox and combo handlers always write into objProp first. Only when FormStatus is
' Update do they copy the change onto the live chart through MainChart.AxStockChart and refresh
' the active indicator. Both handlers walk objProp.LineSeries and the active indicator's Series
' with the same index, so the two collections must line up item for item. Sub-dialogs are shown
' modally, disposed, and followed by a tree view reload, and the events one of them raises are
' routed back to MainChart or to the custom tree view.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg.Broadcast
Imports System.Threading

Partial Public Class frmIndicatorDialog
    Inherits MasterForm

    ''' <summary>
    ''' Dialog mode read through FormStatus. In this file only Update lets a handler touch the
    ''' chart; in every other state the handlers edit objProp alone.
    ''' </summary>
    Private Enum PropertiesState
        Loading
        Ready
        AddNew
        Update
    End Enum

    Private Sub chkSimulate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSimulate.CheckedChanged
        ' The flag is stored before the state check, so the visibility tests below, and any later
        ' save of objProp, see the new value even when the chart is not updated.
        objProp.Simulation = Me.chkSimulate.Checked
        If FormStatus = PropertiesState.Update Then
            Try
                For i As Integer = 0 To objProp.LineSeries.Count - 1

                    If FormStatus = PropertiesState.Update Then
                        ' Only conditioned buy trigger bars, in any of their three variants, have
                        ' their visibility tied to the simulation flag. Other series are left as
                        ' they are.
                        If objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee OrElse _
                            objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee2 OrElse _
                            objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee4 Then

                            ' A series is hidden only when the indicator supports simulation and
                            ' simulation is off. For example, SupportSimulation True with
                            ' Simulation False gives hidden. If SupportSimulation is False, the
                            ' series stays visible whatever the checkbox says.
                            If objProp.SupportSimulation AndAlso Not objProp.Simulation Then
                                MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name) = False
                            Else
                                MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name) = True
                            End If
                        End If
                        ' Sell-side counterpart of the buy test above, using the same visibility
                        ' rule.
                        If objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee OrElse _
                            objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee2 OrElse _
                            objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee4 Then
                            If objProp.SupportSimulation AndAlso Not objProp.Simulation Then
                                MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name) = False
                            Else
                                MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name) = True
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
            ' This refresh still runs when the loop above threw partway, so the chart shows
            ' whatever visibility changes were applied before the exception.
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub

    ''' <summary>
    ''' Switches every conditioned buy or sell trigger series to the variant chosen in cbSimulate,
    ''' keeping its buy or sell side.
    ''' </summary>
    Private Sub cbSimulate_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' While b_load is False, selection changes are ignored, so neither objProp nor the
            ' chart changes.
            If Not b_load Then Exit Sub
            For i As Integer = 0 To objProp.LineSeries.Count - 1

                If objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee OrElse _
                   objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee2 OrElse _
                   objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee4 Then
                    ' Index 0 selects the base variant, 1 the "2" variant and 2 the "4" variant.
                    ' Any other index, such as -1 with no selection, leaves DisplayType as it was.
                    If Me.cbSimulate.SelectedIndex = 0 Then
                        objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee
                        If FormStatus = PropertiesState.Update Then
                            ' Each index and side pairs with its own numeric argument to
                            ' SetSerieProp, for both buy and sell. Keep these numbers in step with
                            ' the DisplayType assigned just above.
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(i).Name, False, 0.0, 508, "")
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    ElseIf Me.cbSimulate.SelectedIndex = 1 Then
                        objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee2
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(i).Name, False, 0.0, 519, "")
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    ElseIf Me.cbSimulate.SelectedIndex = 2 Then
                        objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Achat_conditionnee4
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(i).Name, False, 0.0, 521, "")
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    End If
                    ' Visibility is reapplied after the type change, with the same
                    ' SupportSimulation/Simulation rule as the checkbox handler.
                    If FormStatus = PropertiesState.Update Then
                        If objProp.SupportSimulation AndAlso Not objProp.Simulation Then
                            MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name) = False
                        Else
                            MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name) = True
                        End If
                    End If
                End If

                ' The buy branch only ever assigns buy variants, so a series handled above can
                ' never also match this sell test in the same pass.
                If objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee OrElse _
                    objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee2 OrElse _
                    objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee4 Then
                    If Me.cbSimulate.SelectedIndex = 0 Then
                        objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(i).Name, False, 0.0, 509, "")
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    ElseIf Me.cbSimulate.SelectedIndex = 1 Then
                        objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee2
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(i).Name, False, 0.0, 520, "")
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    ElseIf Me.cbSimulate.SelectedIndex = 2 Then
                        objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.Barre_Declenchement_Vente_conditionnee4
                        If FormStatus = PropertiesState.Update Then
                            MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(i).Name, False, 0.0, 522, "")
                            MainChart.RefreshActiveIndicator(True)
                        End If
                    End If
                    If FormStatus = PropertiesState.Update Then
                        If objProp.SupportSimulation AndAlso Not objProp.Simulation Then
                            MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name) = False
                        Else
                            MainChart.AxStockChart.SeriesVisible(MainChart.ActiveChart.ActiveIndicator.Series(i).Name) = True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TabControl2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl2.MouseHover
        TabControl2.Focus()
    End Sub

    Private Sub TextBoxSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxSearch.KeyDown
        ' A keystroke only starts the timer. The search itself runs on the next tick.
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Runs the search as if Button1 were clicked, with the timer as sender. The timer is then
        ' stopped, so each start produces one search.
        Button1_Click(sender, New EventArgs())
        Timer1.Stop()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' HideIndyList records the current panel state, and the button caption names the action
        ' the next click will take.
        If Not HideIndyList Then
            Me.PanelListIndy.Visible = False
            HideIndyList = True
            Me.Button2.Text = "<< Show"

            ' Collapsed width ends 15 pixels past cmbSource's right edge, so the edit controls
            ' stay fully visible.
            Me.Width = Me.cmbSource.Right + 15
        Else
            PanelListIndy.Visible = True
            HideIndyList = False

            Me.Button2.Text = "<< Hide"
            ' Expanded width is the sum of both panels plus 15. For example, panels of 200 and 400
            ' pixels give a width of 615.
            Width = PanelListIndy.Width + PanelEdit.Width + 15
        End If
    End Sub

    ''' <summary>
    ''' Uses the same two width formulas as Button2_Click, so the form size follows the panel's
    ''' visibility however it is changed.
    ''' </summary>
    Private Sub PanelListIndy_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.PanelListIndy.Visible Then
            Me.Width = Me.PanelListIndy.Width + Me.PanelEdit.Width + 15
        Else
            Me.Width = Me.cmbSource.Right + 15
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            MainChart.TS_OUTPUT.License = "YOUR_LICENSE_KEY"

            ' The builder is stored in the event-handling field frmIndyBuilderList, so
            ' ChangeFormular and OpenIndicator raised while it is open reach the handlers below.
            frmIndyBuilderList = New frmIndicatorCustom(MainChart.TS_OUTPUT, MainChart)
            frmIndyBuilderList.formDialog = True
            frmIndyBuilderList.ShowDialog()
            frmIndyBuilderList.Dispose()
            ' The custom tree view is reloaded only after the modal builder closes, so formulas
            ' created or edited there appear in the list.
            Me.LoadCustomTreeview()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            MainChart.TS_Backtest.License = "YOUR_LICENSE_KEY"

            ' The expert dialog gets the backtest engine and follows the same modal, dispose, then
            ' reload sequence as the builder.
            frmIndyExpert = New frmExpertConsult(MainChart.TS_Backtest, MainChart)
            frmIndyExpert.formDialog = True
            frmIndyExpert.ShowDialog()
            frmIndyExpert.Dispose()
            Me.LoadExpertTreeview()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmIndyBuilderList_ChangeFormular(ByVal fName As String) Handles frmIndyBuilderList.ChangeFormular
        Try

            ' The formula name is forwarded unchanged to MainChart, which applies the change.
            MainChart.frmIndyBuilderList_ChangeFormular(fName)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmIndyBuilderList_OpenIndicator(ByVal strName As String) Handles frmIndyBuilderList.OpenIndicator
        Try

            ' The node is looked up by key strName among the children of the first root node. If
            ' the tree has no root, the exception is caught and nothing is selected.
            Me.TreeViewCustom.SelectedNode = Me.TreeViewCustom.Nodes(0).Nodes(strName)
            ClickTreeView(Me.TreeViewCustom.SelectedNode)
        Catch ex As Exception

        End Try
    End Sub

End Class
