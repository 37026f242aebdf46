' Handles events raised by the wcStockChart1 chart control: activation, error reports and symbol
' changes. On activation, the form becomes active, first redrawing a pending trade-line order
' unless a trade-line tool is in use. It then focuses the chart and pushes _StartDate and _EndDate
' into the portal's date pickers and the tools-graph form's date pickers. Error messages go to the
' log, but messages marked as log tests are kept only for two specific user IDs. A symbol change
' reapplies the vertical-line parameter and the default-view text, and resets zoom unless the
' chart keeps a default view.
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Windows.Forms.StockChart

Imports System.Windows.Forms
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class StockChart
    Inherits frmMainModule

    Sub wcStockChart1_Actived() Handles wcStockChart1.Actived
        Try
            ' The second test lets activation run when the active and inactive colors are set the
            ' same, because then the color comparison cannot show whether the form is already
            ' active.
            If Me.FormColor <> MainColor.ActiveFormColor OrElse MainColor.ActiveFormColor = MainColor.DeActiveFormColor Then
                If bReadyDrawingTradeLineOrder = True Then
                    If wcStockChart1.ActiveChart.ToolState <> TorneRel.Windows.Forms.StockChart.Chart.ToolStateType.DrawingTradeLine AndAlso wcStockChart1.ActiveChart.ToolState <> TorneRel.Windows.Forms.StockChart.Chart.ToolStateType.DrawingTradeLine2 Then
                        ReDrawingTradeLineOrderForUserClickOtherChart()
                    End If
                End If
                Active()
            End If
            If wcStockChart1 IsNot Nothing Then wcStockChart1.AxStockChart.Focus()

            Dim bCheck As Boolean = False

            Try
                mdiPortal.dtStartDate.Value = _StartDate
                mdiPortal.dtEndDate.Value = _EndDate
                bCheck = True
            Catch ex As Exception

            End Try

            ' If a picker rejected the stored dates, for example by throwing because they fall
            ' outside its allowed range, both dates are reset to today. The format round-trip
            ' drops the time part.
            If bCheck = False Then
                _StartDate = CDate(Now.ToString("yyyy-MM-dd"))
                _EndDate = CDate(Now.ToString("yyyy-MM-dd"))
                mdiPortal.dtStartDate.Value = _StartDate
                mdiPortal.dtEndDate.Value = _EndDate
            End If

            Call ChangeTEXTDisplayDefaultView()

            ' Tag is Nothing while Checked changes, so any handler that reads Tag during the
            ' change finds no owning form; it is restored to this form afterwards.
            mdiPortal.PointLineButton.Tag = Nothing
            mdiPortal.PointLineButton.Checked = wcStockChart1.DisplayVerticalLine
            mdiPortal.PointLineButton.Tag = Me

            Try
                If mdiPortal.frmToolsGraph IsNot Nothing Then
                    mdiPortal.frmToolsGraph.dtStartDate.Value = _StartDate
                    mdiPortal.frmToolsGraph.dtEndDate.Value = _EndDate
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub wcStockChart1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcStockChart1.SendErrorMsg
        If InStr(ErrorMsg, "LogTest : ", CompareMethod.Text) > 0 Then
            If InStr(MainConfig.UserID.ToLower, "98-testuser1", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.ToLower, "98-testuser2", CompareMethod.Text) > 0 Then
                AddErrorToLog(SubName & " : " & ErrorMsg)
            End If
        Else
            AddErrorToLog(SubName & " : " & ErrorMsg)
        End If
    End Sub

    Private Sub wcStockChart1_ItemChanged(ByVal Symbol As String) Handles wcStockChart1.ItemChanged
        Try
            userChanged = True
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_POINTLINE_GRAPH, Nothing) <> "" Then
                wcStockChart1.AxStockChart.DisplayVerticalLine = CBool(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_POINTLINE_GRAPH, Nothing))
            End If
            If (Controller.ParentTemplate.ToUpper = "@GRAPH") AndAlso (Not mdiPortal.frmDebugTimeGraph Is Nothing) Then
                mdiPortal.frmDebugTimeGraph.ClearValue()
            End If

            Call ChangeTEXTDisplayDefaultView()

            If Me.wcStockChart1.AlwayDisplayDefaultRecord = False AndAlso Me.wcStockChart1.LoadingTemplateUseDefaultView = False Then
                Me.wcStockChart1.ResetZoom()
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
