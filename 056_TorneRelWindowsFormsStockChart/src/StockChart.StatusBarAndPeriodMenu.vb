' Wires the stock chart control's status strip, annotation list, line-study context items and
' period menus to chart operations. Most handlers wrap a single call in a Try block that logs the
' declaring type, method, message and line number through AddErrorToLog instead of letting the
' exception escape. The status picture box draws and hit-tests through ActiveStatus. Its doClick
' flag is set on MouseDown and cleared on MouseUp, and clicks in its rectangles either raise
' stock-focus events or reset panel 0's Y scale. RefreshGraphCandle and the tmUpdateGraph handler
' share one counter to limit repeated repaints, and both run RefreshGraphCandleProcess, which
' moves to the UI thread when needed.
Imports TorneRel.libraries.technicalAnalysis
Imports TorneRel.Windows.Forms.CustomGrid
Imports System.Threading

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Global variables"
#End Region
#Region "Menu Handle"
    Private Sub RestoreChartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreChartToolStripMenuItem.Click
        Try
            RestoreChartProperties()
        Catch ex As Exception
            ' The exception is logged and swallowed here, so a failing restore does not reach the
            ' menu's click dispatch; every handler below that has a Try block repeats this
            ' pattern.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The color print item passes False to PrintChart and the black-and-white item below passes
    ''' True, so the flag selects monochrome output.
    ''' </summary>
    Private Sub ColorToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorToolStripMenuItem.Click
        Try
            PrintChart(False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub BlackWhiteToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlackWhiteToolStripMenuItem1.Click
        Try
            PrintChart(True)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
#End Region
#Region "Open Stock Focus"
#End Region

#Region "status"
    ''' <summary>
    ''' Actived is raised before the Try block, so it fires even when ActiveStatus is Nothing and
    ''' any exception from its handlers is not logged here.
    ''' </summary>
    Private Sub pbStatus_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbStatus.MouseDown
        RaiseEvent Actived()
        Try
            If ActiveStatus IsNot Nothing Then
                ActiveStatus.doClick = True
                ' Refresh repaints synchronously, so the pressed state set in doClick is drawn
                ' before any focus event below runs.
                pbStatus.Refresh()
                ' The right display rectangle only responds when strDisplayContentAdjust is
                ' non-empty, the same condition MouseMove uses to show the hand cursor.
                If strDisplayContentAdjust <> "" Then
                    If ActiveStatus.RecTDisplayRight.Contains(e.X, e.Y) Then
                        ' A sign of "PC" routes to OpenStockFocusParChange, and any other sign
                        ' routes to OpenStockFocusRight; both events receive SymbolList and the
                        ' sign unchanged.
                        If signAdjustPrice <> "PC" Then
                            RaiseEvent OpenStockFocusRight(SymbolList, signAdjustPrice)
                        Else
                            RaiseEvent OpenStockFocusParChange(SymbolList, signAdjustPrice)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub pbStatus_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbStatus.MouseMove
        Try
            If ActiveStatus IsNot Nothing Then
                ActiveStatus.OnMouseMove(e)
                ' The hand cursor covers exactly the area MouseDown treats as clickable. When
                ' ActiveStatus is Nothing, the cursor is left as it was.
                If strDisplayContentAdjust <> "" AndAlso ActiveStatus.RecTDisplayRight.Contains(e.X, e.Y) Then
                    Me.Cursor = Cursors.Hand
                Else
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub pbStatus_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbStatus.MouseUp
        Try
            If ActiveStatus IsNot Nothing Then
                ' Clearing doClick ends the pressed state that MouseDown set; the Refresh at the
                ' end of this block redraws it whether or not the scale area was hit.
                ActiveStatus.doClick = False
                ' The scale-type area acts on release, not on press. It puts panel 0 back into
                ' automatic scaling by clearing MajorUnit, Inc and the minimum tick, resetting the
                ' Y scale, updating the scale-type display, and only then repainting the chart.
                If ActiveStatus.RectScaleType.Contains(e.X, e.Y) Then
                    ActiveChart.Panels(0).AutoScale = True
                    ActiveChart.Panels(0).MajorUnit = 0
                    ActiveChart.Panels(0).Inc = 0
                    AxStockChart.SetYScaleMinTick(0, 0)
                    AxStockChart.ResetYScale(0)
                    DisplayScaleType()
                    AxStockChart.Update()
                End If
                pbStatus.Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Matches RefreshGraphCandleProcess's empty signature so the method can marshal itself onto
    ''' the UI thread through Invoke.
    ''' </summary>
    Private Delegate Sub RefreshGraphCandleHandler()
    Private Sub RefreshGraphCandleProcess()
        Try
            ' Invoke blocks until the UI thread has run this same method. Exit Sub stops the
            ' calling thread from also touching the controls.
            If Me.InvokeRequired Then
                Me.Invoke(New RefreshGraphCandleHandler(AddressOf RefreshGraphCandleProcess))
                Exit Sub
            End If
            ' The indicators take the live bar's changes (doRefreshIndi) before the repaint.
            RefreshSnapOptimze()
            ' The chart is updated before the status strip is refreshed, so the strip paints after
            ' the chart.
            AxStockChart.Update()
            pbStatus.Refresh()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Each call creates a new Windows Forms timer with a 180 ms interval and resets the shared
    ''' counter to 0. With one timer running, ticks raise the counter to 1 through 6, and the sixth
    ''' tick stops the timer but still refreshes, giving six repaints over about 1080 ms. A call
    ''' made while an earlier timer is still ticking resets the count that both timers advance.
    ''' </summary>
    Public Sub RefreshGraphCandle()
        Try
            intRefreshGraphCandleNumber = 0
            Dim tmRefreshGraphCandle As New System.Windows.Forms.Timer
            AddHandler tmRefreshGraphCandle.Tick, AddressOf tmRefreshGraphCandle_Tick
            tmRefreshGraphCandle.Interval = 180
            tmRefreshGraphCandle.Start()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub tmRefreshGraphCandle_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The counter is incremented before the limit is checked, so the tick that reaches 6
            ' stops the timer and still performs its refresh below.
            intRefreshGraphCandleNumber += 1
            If intRefreshGraphCandleNumber >= 6 Then
                CType(sender, System.Windows.Forms.Timer).Stop()
                ' Assigning Nothing only affects the local parameter; stopping is what ends
                ' further ticks.
                sender = Nothing
            End If
            RefreshGraphCandleProcess()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' tmUpdateGraph's Elapsed can be raised off the UI thread, which is why
    ''' RefreshGraphCandleProcess checks InvokeRequired. With a limit of 1, any count of 0 or more
    ''' reaches the limit after the increment, so this timer stops on its first Elapsed and
    ''' refreshes once.
    ''' </summary>
    Private Sub tmRefreshGraphCandle_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmUpdateGraph.Elapsed
        Try
            intRefreshGraphCandleNumber += 1
            If intRefreshGraphCandleNumber >= 1 Then
                CType(sender, System.Timers.Timer).Stop()
                sender = Nothing
            End If
            RefreshGraphCandleProcess()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub pbStatus_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbStatus.Paint
        Try
            If ActiveStatus IsNot Nothing Then
                ' ChartPermission is copied from the active chart on every paint so the strip
                ' reflects the current chart. The enabled state of tmRefreshing is passed to
                ' OnPaint so the strip can draw differently while refreshing.
                ActiveStatus.ChartPermission = ActiveChart.ChartPermission
                ActiveStatus.OnPaint(e.Graphics, Me, tmRefreshing.Enabled)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ActiveStatus_Changed()
        ' Invalidate queues an asynchronous repaint, unlike the immediate Refresh used by the
        ' mouse handlers.
        pbStatus.Invalidate()
    End Sub
    Private Sub ActiveStatus_TitleChanged()
        Try
            pbStatus.Invalidate()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ContextTool_ExtendLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextTool_ExtendLeft.Click
        Try
            ' The item acts only when a line study is selected. Its Checked state is copied into
            ' ExtLeft before RedrawLineStudy is asked to redraw that tool.
            If ActiveChart.ActiveTool IsNot Nothing Then
                ActiveChart.ActiveTool.ExtLeft = ContextTool_ExtendLeft.Checked
                RedrawLineStudy(ActiveChart.ActiveTool, True)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ContextTool_ExtendRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextTool_ExtendRight.Click
        Try
            ' Mirrors the left-extension handler, setting ExtRight from this item's Checked state
            ' and redrawing the selected tool.
            If ActiveChart.ActiveTool IsNot Nothing Then
                ActiveChart.ActiveTool.ExtRight = ContextTool_ExtendRight.Checked
                RedrawLineStudy(ActiveChart.ActiveTool, True)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Starts a parallel line study through CreateLineStudy. Unlike its neighbours, this handler
    ''' carries no Handles clause.
    ''' </summary>
    Private Sub ParellelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            CreateLineStudy(LineStudy.Parellel)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
#End Region
#Region "Anotation"
    Private Sub AnotationListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnotationListToolStripMenuItem.Click
        Try
            ShowAnotationList(Nothing)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Any open annotation form is closed before a new one is created, so this control keeps one at
    ''' a time in frmAnotation. Ano may be Nothing, as it is when the list is opened from the menu.
    ''' </summary>
    Public Sub ShowAnotationList(ByVal Ano As AnotationText)
        Try
            If frmAnotation IsNot Nothing Then frmAnotation.Close()
            frmAnotation = New frmAnotationTextManager
            frmAnotation.MainChart = Me
            frmAnotation.Anotation = Ano
            frmAnotation.TopMost = True
            ' Show is non-modal and TopMost keeps the form above the chart. SetFocusText is called
            ' after Show because focus can only move into a visible window.
            frmAnotation.Show()
            frmAnotation.SetFocusText()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
#End Region
#Region "Stock Chart properties"
    Private Sub ActiveChart_PointLineChanged()
    End Sub
    Private Sub ActiveChart_RequestServerDate()
        Try
            ' globalServerDate is requested only when it is empty. Whatever it holds afterwards is
            ' copied to the chart, even if the request left it unchanged.
            If globalServerDate = "" Then
                RequestServerDate()
            End If
            ActiveChart.ServerDate = globalServerDate
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#End Region
#Region "Command"
    Private Sub PeriodsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PeriodsToolStripMenuItem.Click
        Try
            ' MousePosition is in screen coordinates, so the period context menu opens at the
            ' cursor wherever the menu item was.
            ShowPeriodContext(Control.MousePosition.X, Control.MousePosition.Y)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Each period handler serves two menu items and passes EnterCommand a period string with
    ''' False. Intraday sends "0", and the minute items send "1", "3", "5", "10", "15", "30", "60",
    ''' "120", "240" or "300".
    ''' </summary>
    Private Sub IntradayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IntradayToolStripMenuItem.Click, IntradayToolStripMenuItem2.Click
        Try
            EnterCommand("0", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub MinuteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinuteToolStripMenuItem.Click, MinuteToolStripMenuItem2.Click
        Try
            EnterCommand("1", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub MinutesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem1.Click, ToolStripMenuItem7.Click
        Try
            EnterCommand("3", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub MinutesToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem3.Click, ToolStripMenuItem8.Click
        Try
            EnterCommand("5", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub MinutesToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem4.Click, ToolStripMenuItem9.Click
        Try
            EnterCommand("10", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub MinutesToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem5.Click, ToolStripMenuItem10.Click
        Try
            EnterCommand("15", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub MinutesToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem6.Click, ToolStripMenuItem11.Click
        Try
            EnterCommand("30", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' This handler sends "300", although it sits between the 30 and 60 handlers.
    ''' </summary>
    Private Sub MinutesToolStripMenuItem2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem2.Click, ToolStripMenuItem15.Click
        Try
            EnterCommand("300", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub MinutesToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem7.Click, ToolStripMenuItem12.Click
        Try
            EnterCommand("60", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub MinutesToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem8.Click, ToolStripMenuItem13.Click
        Try
            EnterCommand("120", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub MinutesToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem9.Click, ToolStripMenuItem14.Click
        Try
            EnterCommand("240", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog accepts whole periods from 1 to 500. On OK the value is converted with CStr and
    ''' passed with True, the only period path that sets that flag; for example, entering 45 calls
    ''' EnterCommand("45", True). Cancel does nothing, and Using disposes the dialog either way.
    ''' </summary>
    Private Sub CustomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomToolStripMenuItem.Click, ToolStripMenuItem16.Click
        Try
            Using f As New TorneRel.Windows.Forms.StockChart.frmCustomInput
                f.Text = "Custom period"
                f.MinValidValue = 1
                f.MaxValidValue = 500
                f.Title = "Please enter valid period (1-500)."
                If f.ShowDialog = DialogResult.OK Then
                    EnterCommand(CStr(f.InputValue), True)
                    f.Close()
                End If
            End Using
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#End Region
#Region "Public Variables"
#End Region
End Class
