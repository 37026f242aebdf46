' Handles the chart's period menus, the navigator strip under the chart, its scroll callbacks, and
' the line-study and snap context menus. Period items send a command string to EnterCommand. The
' navigator strip passes its mouse and paint events to ActiveNavigator, and the
' ActiveNavigator_OnScroll handlers move the AxStockChartX1 view and copy its visible range into
' ActiveChart. Snap items set ActiveTool.SnapType, then call DisplaySnapChanged to keep the four
' snap check items in step with the tool. Each non-empty handler catches its own exceptions and
' logs them through AddErrorToLog instead of letting them leave the UI event.
Imports Newtonsoft.Json
Imports System.Threading
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms.CustomGrid
Imports TorneRel.Libraries.Compression
Imports System.Xml.Serialization
Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Events"

    ''' <summary>
    ''' Change Period of Chart
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextDebug_SetPeriod.Click
        ' The dialog is seeded with ActiveChart's current start and end dates, so it opens on the
        ' range already shown. The chart is changed only when the user confirms with OK.
        Try
            Dim fCPeriod As New frmChangePeriod
            fCPeriod.StartDate = ActiveChart.StartDate
            fCPeriod.EndDate = ActiveChart.EndDate
            ' Cancel or closing the dialog leaves the chart period as it was. On OK, the dialog's
            ' dates are converted with CDate before they go to ChangeChartPeriod.
            If fCPeriod.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ChangeChartPeriod(CDate(fCPeriod.StartDate), CDate(fCPeriod.EndDate))
            End If

        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the line number from GetErrorLineNumber. The exception is swallowed here, so a
            ' failure in the dialog never reaches the menu's click dispatch.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Change Period Of Chart
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DayToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DayToolStripMenuItem.Click, ToolStripMenuItem17.Click
        Try
            ' Both DayToolStripMenuItem and ToolStripMenuItem17 run this handler. The period
            ' change goes through EnterCommand as the text command ".DAY" with False, not through
            ' ChangeChartPeriod as the date-range dialog above does.
            EnterCommand(".DAY", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Change Period Of Chart
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub WeekToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WeekToolStripMenuItem.Click, ToolStripMenuItem18.Click
        Try
            ' Same pattern as the day handler, using ".WEEK". It is shared by
            ' WeekToolStripMenuItem and ToolStripMenuItem18.
            EnterCommand(".WEEK", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Change Period Of Chart
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MonthToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MonthToolStripMenuItem.Click, ToolStripMenuItem19.Click
        Try
            ' Same pattern, using ".MONTH". It is shared by MonthToolStripMenuItem and
            ' ToolStripMenuItem19.
            EnterCommand(".MONTH", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Change Period Of Chart
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub QuarterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuarterToolStripMenuItem.Click, ToolStripMenuItem20.Click
        Try
            ' Same pattern, using ".QUARTER". It is shared by QuarterToolStripMenuItem and
            ' ToolStripMenuItem20.
            EnterCommand(".QUARTER", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Change Period Of Chart
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub YearToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles YearToolStripMenuItem.Click, ToolStripMenuItem21.Click
        Try
            ' Same pattern, using ".YEAR". It is shared by YearToolStripMenuItem and
            ' ToolStripMenuItem21.
            EnterCommand(".YEAR", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mouse press on the navigator strip (pbBottom). This handler and pbBottom_MouseUp form a
    ''' pair: this one turns tmMouseDownScroll on and MouseUp turns it off.
    ''' </summary>
    Private Sub pbBottom_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbBottom.MouseDown
        Try
            If ActiveNavigator IsNot Nothing Then
                ' The navigator gets the press first. Refresh then repaints pbBottom at once, not
                ' later, so the new press state is drawn before the timer starts.
                ActiveNavigator.OnMouseDown(e)
                pbBottom.Refresh()
                tmMouseDownScroll.Enabled = True
            End If

            ' Actived is raised even when there is no navigator, so any press on the strip counts
            ' as activating this chart.
            RaiseEvent Actived()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub pbBottom_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbBottom.MouseMove
        Try
            ' Moves go to the navigator without a repaint here. Unlike press and release, any
            ' redraw during a move is left to the navigator.
            If ActiveNavigator IsNot Nothing Then
                ActiveNavigator.OnMouseMove(e)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub pbBottom_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbBottom.MouseUp
        Try
            ' The release runs in a fixed order: the navigator finishes its drag, the strip
            ' repaints, the timer stops, and ActiveChart.UserMouseDownScroll is cleared, so the
            ' chart no longer treats the user as scrolling.
            ActiveNavigator.OnMouseUp(e)
            pbBottom.Refresh()
            tmMouseDownScroll.Enabled = False
            ActiveChart.UserMouseDownScroll = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub pbBottom_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbBottom.Paint
        Try
            ' With no navigator assigned, nothing is drawn and the strip shows only its
            ' background.
            If ActiveNavigator IsNot Nothing Then
                ' The navigator is given pbBottom and ImageList1 on its first paint, and only if
                ' they are still unset. A navigator that already holds its own references keeps
                ' them.
                If ActiveNavigator.PictureBoxRef Is Nothing Then
                    ActiveNavigator.PictureBoxRef = pbBottom
                End If
                If ActiveNavigator.ImageListIcon Is Nothing Then
                    ActiveNavigator.ImageListIcon = ImageList1
                End If
                ActiveNavigator.OnPaint(e.Graphics)

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles when scoll left
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ActiveNavigator_OnScrollLeft()
        Try
            ' Steps the chart view toward earlier records when the navigator asks to scroll left.
            ' After the scroll, the new visible range is written back to ActiveChart and
            ' DataScrollChanged is raised.
            With AxStockChartX1
                .ChartLoading = False

                Dim dir As Double
                ' If reading the visible records throws, the error is ignored and dir keeps its
                ' default value of 0. That gives a scroll amount of 0.
                Try
                    ' The step multiplier is 1% of the visible record span, but never less than 1.
                    ' For example, a visible range of 100 to 400 gives a span of 300 and a
                    ' multiplier of 3, while any span under 100 gives 1.
                    dir = (AxStockChartX1.LastVisibleRecord - AxStockChartX1.FirstVisibleRecord) * 0.01
                    If dir < 1 Then dir = 1
                Catch ex As Exception

                End Try

                ' A quarter of ScrollRecords is rounded with CInt before it is multiplied. For
                ' example, ScrollRecords 10 gives 2.5, and CInt uses banker's rounding, so that
                ' becomes 2; with a multiplier of 3 the chart scrolls 6. The right-scroll handler
                ' does not round, so the same settings scroll it 7.5.
                .ScrollLeft(CInt(ActiveChart.ScrollRecords * 0.25) * dir)

                ' ActiveChart's stored visible range is copied from the control after the scroll,
                ' so the chart's state matches what is actually shown before listeners react to
                ' DataScrollChanged.
                ActiveChart.FirstVisibleRecord = AxStockChartX1.FirstVisibleRecord
                ActiveChart.LastVisibleRecord = AxStockChartX1.LastVisibleRecord
            End With
            RaiseEvent DataScrollChanged()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' No action while the navigator moves left or right. Cursor and queue changes during a drag
    ''' come only from OnScrollMoving and OnScrollStopMoving.
    ''' </summary>
    Private Sub ActiveNavigator_OnScrollMovingLeft()
    End Sub

    Private Sub ActiveNavigator_OnScrollMovingRight()
    End Sub

    ''' <summary>
    ''' Reverses OnScrollMoving: the shared Queue.GetDeQueue flag goes back to True and the cursor
    ''' returns to the default.
    ''' </summary>
    Private Sub ActiveNavigator_OnScrollStopMoving()
        Try
            Queue.GetDeQueue = True
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' While the navigator is dragging, Queue.GetDeQueue is held False and the cursor shows a hand.
    ''' OnScrollStopMoving sets both back.
    ''' </summary>
    Private Sub ActiveNavigator_OnScrollMoving()
        Try
            Queue.GetDeQueue = False
            Me.Cursor = Cursors.Hand


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles when scroll right
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ActiveNavigator_OnScrollRight()

        Try

            ' Mirrors ActiveNavigator_OnScrollLeft, with the same 1% span multiplier (at least 1)
            ' and the same ignored read failure, which leaves dir at 0.
            With AxStockChartX1
                .ChartLoading = False

                Dim dir As Double
                Try
                    dir = (AxStockChartX1.LastVisibleRecord - AxStockChartX1.FirstVisibleRecord) * 0.01
                    If dir < 1 Then dir = 1
                Catch ex As Exception

                End Try

                ' Here the quarter of ScrollRecords is not rounded before the multiplier is
                ' applied. For example, ScrollRecords 10 with a multiplier of 3 asks for 7.5
                ' records.
                .ScrollRight((ActiveChart.ScrollRecords * 0.25) * dir)

                ' The visible range is synced back to ActiveChart before DataScrollChanged is
                ' raised, the same as after a left scroll.
                ActiveChart.FirstVisibleRecord = AxStockChartX1.FirstVisibleRecord
                ActiveChart.LastVisibleRecord = AxStockChartX1.LastVisibleRecord
            End With
            RaiseEvent DataScrollChanged()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub pbBottom_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbBottom.Resize
        Try
            ' Invalidating on resize makes pbBottom_Paint run again, so the navigator is redrawn
            ' at the strip's new size.
            pbBottom.Invalidate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' CLick Setting Debugging
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDebugging_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The ContextDebugging menu pops up at the current mouse position, taken from
            ' Control.MousePosition.
            ContextDebugging.Show(Me, MousePosition)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Try
            ' Opens the compare dialog. Its outcome is handled entirely inside ShowCompareDialog.
            ShowCompareDialog()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub TrendLineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrendLineToolStripMenuItem.Click
        Try
            ' Each line-study menu item in this region only passes its LineStudy value to
            ' CreateLineStudy. Creating and placing the drawing is left to that method.
            CreateLineStudy(LineStudy.TrendLine)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Display Snap Changed
    ''' </summary>
    ''' <param name="tl"></param>
    ''' <remarks></remarks>
    Private Sub DisplaySnapChanged(ByVal tl As Tool)
        ' Brings the four snap check items in line with the tool's SnapType.
        Try

            ' Exactly one snap item ends up checked for each of the four known SnapType values.
            ' Any other value leaves the check marks as they were.
            Select Case tl.SnapType
                Case Tool.SnapTypes.None
                    ContextTool_NoneSnap.Checked = True
                    ContextTool_ShadowSnap.Checked = False
                    ContextTool_BodySnap.Checked = False
                    ContextTool_CustomSnap.Checked = False
                Case Tool.SnapTypes.SnapShadow
                    ContextTool_NoneSnap.Checked = False
                    ContextTool_ShadowSnap.Checked = True
                    ContextTool_BodySnap.Checked = False
                    ContextTool_CustomSnap.Checked = False

                Case Tool.SnapTypes.SnapBody
                    ContextTool_NoneSnap.Checked = False
                    ContextTool_ShadowSnap.Checked = False
                    ContextTool_BodySnap.Checked = True
                    ContextTool_CustomSnap.Checked = False
                Case Tool.SnapTypes.SnapCustom
                    ContextTool_NoneSnap.Checked = False
                    ContextTool_ShadowSnap.Checked = False
                    ContextTool_BodySnap.Checked = False
                    ContextTool_CustomSnap.Checked = True

            End Select

            ' Fibonacci retracement and projection tools hide the shadow and body snap items, and
            ' every other tool shows them again. The None and Custom items stay visible for all
            ' tools. For example, selecting a TrendLine after a FiboRet brings both items back.
            If tl.ToolType = LineStudy.FiboRet OrElse tl.ToolType = LineStudy.FiboPro Then
                ContextTool_ShadowSnap.Visible = False
                ContextTool_BodySnap.Visible = False

            Else
                ContextTool_ShadowSnap.Visible = True
                ContextTool_BodySnap.Visible = True

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ContextTool_ShadowSnap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextTool_ShadowSnap.Click
        Try
            ' Checked is read after the click has changed it. If it is now False, the user clicked
            ' the snap already in use, so it is re-checked and that choice cannot be cleared. With
            ' no active tool, the click changes nothing on the chart.
            If ContextTool_ShadowSnap.Checked Then
                If ActiveChart.ActiveTool IsNot Nothing Then
                    ActiveChart.ActiveTool.SnapType = Tool.SnapTypes.SnapShadow
                    ' DisplaySnapChanged unchecks the other three items, then RedrawLineStudy with
                    ' True redraws the tool with its new snap.
                    DisplaySnapChanged(ActiveChart.ActiveTool)
                    RedrawLineStudy(ActiveChart.ActiveTool, True)
                End If
            Else
                ContextTool_ShadowSnap.Checked = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ContextTool_NoneSnap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextTool_NoneSnap.Click
        Try
            ' Same toggle rule as shadow snap, but for no snapping. Clicking it when it is already
            ' checked keeps it checked.
            If ContextTool_NoneSnap.Checked Then
                If ActiveChart.ActiveTool IsNot Nothing Then
                    ActiveChart.ActiveTool.SnapType = Tool.SnapTypes.None
                    DisplaySnapChanged(ActiveChart.ActiveTool)
                    RedrawLineStudy(ActiveChart.ActiveTool, True)
                End If
            Else
                ContextTool_NoneSnap.Checked = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ContextTool_BodySnap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextTool_BodySnap.Click
        Try
            ' Same toggle rule, for body snap. On a Fibonacci retracement or projection this item
            ' is hidden by DisplaySnapChanged, so it cannot be clicked there.
            If ContextTool_BodySnap.Checked Then
                If ActiveChart.ActiveTool IsNot Nothing Then
                    ActiveChart.ActiveTool.SnapType = Tool.SnapTypes.SnapBody
                    DisplaySnapChanged(ActiveChart.ActiveTool)
                    RedrawLineStudy(ActiveChart.ActiveTool, True)
                End If
            Else
                ContextTool_BodySnap.Checked = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ContextTool_CustomSnap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextTool_CustomSnap.Click
        Try
            ' Custom snap is forced on at once, without the re-check branch the other snap items
            ' use. Clicking it again therefore reopens the properties dialog instead of clearing
            ' it.
            ContextTool_CustomSnap.Checked = True
            If ActiveChart.ActiveTool IsNot Nothing Then
                ActiveChart.ActiveTool.SnapType = Tool.SnapTypes.SnapCustom
                If ContextTool_CustomSnap.Checked Then
                    DisplaySnapChanged(ActiveChart.ActiveTool)
                End If
                ' The tool properties dialog is modal and gets this chart as MainChart.
                ' RefreshToolProperties fills it before it is shown, and Using disposes it after
                ' it closes. Unlike the other snap items, no RedrawLineStudy call is made here.
                Using tempForm = New frmToolPropertiesDialog
                    tempForm.MainChart = Me
                    tempForm.RefreshToolProperties()

                    tempForm.ShowDialog()
                End Using
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub FiboRetToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FiboRetToolStripMenuItem.Click
        Try
            ' Starts a Fibonacci retracement line study.
            CreateLineStudy(LineStudy.FiboRet)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub RToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RToolStripMenuItem.Click
        Try
            ' RToolStripMenuItem starts a rectangle line study.
            CreateLineStudy(LineStudy.Rectangle)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub FiboArcToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FiboArcToolStripMenuItem.Click
        Try
            ' Starts a Fibonacci arc line study.
            CreateLineStudy(LineStudy.FiboArc)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub EclipseToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EclipseToolStripMenuItem.Click
        Try
            ' EclipseToolStripMenuItem maps to LineStudy.Ellipse.
            CreateLineStudy(LineStudy.Ellipse)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub FiboFanToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FiboFanToolStripMenuItem.Click
        Try
            ' Starts a Fibonacci fan line study.
            CreateLineStudy(LineStudy.FiboFan)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub SpeedLineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpeedLineToolStripMenuItem.Click
        Try
            ' Starts a speed line study.
            CreateLineStudy(LineStudy.SpeedLine)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub FiboTimeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FiboTimeToolStripMenuItem.Click
        Try
            ' Starts a Fibonacci time line study, the last of the line-study menu items.
            CreateLineStudy(LineStudy.FiboTime)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#End Region

#Region "Properties"

#End Region

End Class
