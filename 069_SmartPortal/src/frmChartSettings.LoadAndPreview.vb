' Shows a stock chart's current settings in this settings form and draws a small preview from
' them. The Load handler first copies every value from MainChart into the form's controls through
' GetChartProperties, then opens the tab chosen by the Open* flags and calls the other setup
' routines. pbPreview_Paint takes its colours, grid switches, font size, outline and 3D choices
' from those controls, not from the chart, so it shows choices that have not been applied yet.
' MainChart must therefore be assigned before the form loads, because both the Load path and the
' paint handler read it.
Imports TorneRel.Windows.Forms.StockChart

Partial Public Class frmChartSettings
    Inherits MasterForm

    Private WithEvents wsChart As TorneRel.Libraries.WebService.wsRef.Service

    ''' <summary>
    ''' Must be set before the form is shown; GetChartProperties and pbPreview_Paint read it, and if
    ''' it is Nothing the exception is caught and the controls keep their designer defaults.
    ''' </summary>
    Property MainChart() As TorneRel.Windows.Forms.StockChart.StockChart
    ''' <summary>
    ''' The controls are filled first and the tab is chosen afterwards. Because GetChartProperties
    ''' catches its own errors, the later setup calls still run even when only some controls were
    ''' filled.
    ''' </summary>
    Private Sub frmChartSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            userResizable = False
            pnlClient = Panel1
            Me.GetChartProperties()
            ' Only the first flag that is True takes effect; if none is set, the tab selected in
            ' the designer stays.
            If OpenPriceStyle Then
                TabControl1.SelectedTab = PriceStyle
            ElseIf OpenScaleX Then
                TabControl1.SelectedTab = TabScale
                TabControl2.SelectedTab = ScaleX
            ElseIf OpenScaleY Then
                TabControl1.SelectedTab = TabScale
                TabControl2.SelectedTab = ScaleY
            End If
            ' This runs again after GetChartProperties has refreshed the price-style control with
            ' the chart's own ChartPriceStyle.
            Me.UcPriceStyle1.RefreshChartPriceStyle(-1)
            Me.frmAdjustScale_Load()
            SetValue()
            RefreshPanelValue()
            ' The checked state came from ActiveChart.useAutoSnapOHLC in GetChartProperties; here
            ' the box is only enabled or disabled to match MagentBT on the main MDI form.
            cbAutoSnapOHLC.Enabled = My.Forms.mdiPortal.MagentBT.Enabled
        Catch oEx As Exception
            ' Any exception skips the remaining setup steps. The log entry combines the declaring
            ' type, the method signature, the message and the value from GetErrorLineNumber.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & oEx.Message & ", " & GetErrorLineNumber(oEx))
        End Try
    End Sub
    Private Sub GetChartProperties()
        Try
            ' The price-style control is given the chart before it is asked to refresh with the
            ' chart's current style.
            UcPriceStyle1.MainChart = MainChart
            UcPriceStyle1.RefreshChartPriceStyle(MainChart.ChartPriceStyle)

            'Update UI
            With MainChart
                btnBgColor.BackColor = .ChartBgColor
                btnFontColor.BackColor = .ChartForeColor
                btnGridColor.BackColor = .GridColor
                chk3DStyle.Checked = .ThreeDStyle
                chkXGrid.Checked = .XGrid
                chkYGrid.Checked = .YGrid
                chkGradiant.Checked = .UseGradiantColor
                btnBgGradiantTop.BackColor = .ChartGradiantTop
                btnBgGradiantBottom.BackColor = .ChartGradiantBottom
                ' The stored value is used directly as a list index; pbPreview_Paint maps indexes
                ' 0, 1 and 2 to 6, 8 and 10 points. An index outside the list throws, and the
                ' Catch then leaves every later control unfilled.
                cmbFontSize.SelectedIndex = .DecFontSizeValue
                btnUpColor.BackColor = .UpColor
                btnDownColor.BackColor = .DownColor
                chkCandleOutline.Checked = .UseCandleOutline
                btnUpOutlineColor.BackColor = .UpOutlineColor
                btnDownOutlineColor.BackColor = .DownOutlineColor
                ' Bar widths start at 1 while list indexes start at 0, so a BarWidth of 3 selects
                ' item 2.
                cmbLineSize.SelectedIndex = .BarWidth - 1
                btnNoChgColor.BackColor = .NoChgColor
                btnUpBgOutlineColor.BackColor = .UpBgOutlineColor
                btnDownBgOutlineColor.BackColor = .DownBgOutlineColor
                cbRealtimeTheme.Checked = .ActiveChart.RealtimePortalTheme
                cbAutoMoveBoxValue.Checked = .autoMoveBoxValue
                cbAutoShowMenuPanel.Checked = .autoShowMenuPanel
                cbAutotoolPeriod.Checked = .autoToolChangePeriod
                cbCalFiboLog.Checked = .ActiveChart.calculateFiboLogscale


                ' A single variable is reused for all seven periods. When a period has no
                ' configuration, its controls keep their designer values and the next period is
                ' still filled.
                Dim oConfig As PeriodConfig = Nothing

                oConfig = MainChart.PeriodConfiguration(Chart.Period.Intraday)
                If Not oConfig Is Nothing Then
                    ' Maximum is assigned before Value, and a limit above the stored Maximum shows
                    ' the Maximum. NumericUpDown throws when Value falls outside
                    ' Minimum..Maximum, and the Catch then leaves every later control in this
                    ' method unfilled. The same order is used for each period below.
                    numLoadIntraday.Maximum = oConfig.MaxLoadHistorical
                    numLoadIntraday.Value = Math.Min(oConfig.LimitLoadHistorical, oConfig.MaxLoadHistorical)
                    numDispIntraday.Value = oConfig.DisplayHistorical
                    ' LoadHistoricalUnit and PeriodPriceStyle are used as indexes, so each combo's
                    ' items must stay in the same order as those values.
                    cmbUnitLoadIntraday.SelectedIndex = oConfig.LoadHistoricalUnit
                    cmbPriceStyleIntraday.SelectedIndex = oConfig.PeriodPriceStyle
                End If

                oConfig = MainChart.PeriodConfiguration(Chart.Period.Minute)
                If Not oConfig Is Nothing Then
                    numLoadMinute.Maximum = oConfig.MaxLoadHistorical
                    numLoadMinute.Value = Math.Min(oConfig.LimitLoadHistorical, oConfig.MaxLoadHistorical)
                    numDispMinute.Value = oConfig.DisplayHistorical
                    cmbUnitLoadMinute.SelectedIndex = oConfig.LoadHistoricalUnit
                    cmbPriceStyleMinute.SelectedIndex = oConfig.PeriodPriceStyle
                End If

                oConfig = MainChart.PeriodConfiguration(Chart.Period.Day)
                If Not oConfig Is Nothing Then
                    numLoadDay.Maximum = oConfig.MaxLoadHistorical
                    numLoadDay.Value = Math.Min(oConfig.LimitLoadHistorical, oConfig.MaxLoadHistorical)
                    numDispDay.Value = oConfig.DisplayHistorical
                    cmbUnitLoadDay.SelectedIndex = oConfig.LoadHistoricalUnit
                    cmbPriceStyleDay.SelectedIndex = oConfig.PeriodPriceStyle
                End If

                oConfig = MainChart.PeriodConfiguration(Chart.Period.Week)
                If Not oConfig Is Nothing Then
                    numLoadWeek.Maximum = oConfig.MaxLoadHistorical
                    numLoadWeek.Value = Math.Min(oConfig.LimitLoadHistorical, oConfig.MaxLoadHistorical)
                    numDispWeek.Value = oConfig.DisplayHistorical
                    cmbUnitLoadWeek.SelectedIndex = oConfig.LoadHistoricalUnit
                    cmbPriceStyleWeek.SelectedIndex = oConfig.PeriodPriceStyle
                End If


                oConfig = MainChart.PeriodConfiguration(Chart.Period.Month)
                If Not oConfig Is Nothing Then
                    numLoadMonth.Maximum = oConfig.MaxLoadHistorical
                    numLoadMonth.Value = Math.Min(oConfig.LimitLoadHistorical, oConfig.MaxLoadHistorical)
                    numDispMonth.Value = oConfig.DisplayHistorical
                    cmbUnitLoadMonth.SelectedIndex = oConfig.LoadHistoricalUnit
                    cmbPriceStyleMonth.SelectedIndex = oConfig.PeriodPriceStyle
                End If

                oConfig = MainChart.PeriodConfiguration(Chart.Period.Quarter)
                If Not oConfig Is Nothing Then
                    numLoadQuarter.Maximum = oConfig.MaxLoadHistorical
                    numLoadQuarter.Value = Math.Min(oConfig.LimitLoadHistorical, oConfig.MaxLoadHistorical)
                    numDispQuarter.Value = oConfig.DisplayHistorical
                    cmbUnitLoadQuarter.SelectedIndex = oConfig.LoadHistoricalUnit
                    cmbPriceStyleQuarter.SelectedIndex = oConfig.PeriodPriceStyle
                End If

                oConfig = MainChart.PeriodConfiguration(Chart.Period.Year)
                If Not oConfig Is Nothing Then
                    numLoadYear.Maximum = oConfig.MaxLoadHistorical
                    numLoadYear.Value = Math.Min(oConfig.LimitLoadHistorical, oConfig.MaxLoadHistorical)
                    numDispYear.Value = oConfig.DisplayHistorical
                    cmbUnitLoadYear.SelectedIndex = oConfig.LoadHistoricalUnit
                    cmbPriceStyleYear.SelectedIndex = oConfig.PeriodPriceStyle
                End If


                ' Exactly one of the two view radio buttons is checked, depending on the flag.
                If MainChart.useCarlendarView Then
                    RadioButtonCarlendarView.Checked = True
                Else
                    RadioButtonRecordView.Checked = True
                End If

                chkAutoChangePriceStyle.Checked = MainChart.AutoChangePriceStyleByPeriod


                chkAutoDisplayRealtimeRecord.Checked = .ActiveChart.AutoDisplayRealtimeRecord
                chkAutoPointlineRealtimeRecord.Checked = .ActiveChart.AutoPointlineToLastRecord
                cbDisplayLastTickUpDown.Checked = .ActiveChart.UseLastTickUpDownColor
                cbAutoSizeCandle.Checked = .ActiveChart.useAutoSizeCandle
                cbAutoSnapOHLC.Checked = .ActiveChart.useAutoSnapOHLC
                cbDisplayAlignRight.Checked = .ActiveChart.DisplayAsRight
                ' The name is copied into a local variable, so mapping "MS Sans Serif" to its
                ' display name only changes the button caption, never the chart's FontName. The
                ' comparison ignores case and surrounding spaces.
                Dim fontName As String = .ActiveChart.FontName
                If fontName.Trim().ToLower() = "MS Sans Serif".Trim().ToLower() Then fontName = "Microsoft Sans Serif"
                ' Produces captions such as "FONT : Tahoma , 8", with the size taken from
                ' FontNormalSize.
                btSetFont.Text = "FONT : " & fontName & " , " & MainChart.ActiveChart.FontNormalSize
                NumericUpDownSpaceRight.Value = MainChart.spaceRight
                btPointlinebox.BackColor = .ActiveChart.BgPointlineBox
                btOHLC.BackColor = .ActiveChart.BgOHLC
                btdatetimePointlinebox.BackColor = .ActiveChart.BgDateTimePointlineBox
                btPanelTitle.BackColor = .ActiveChart.PanelTitleColor
                btActivePointlineBox.BackColor = .ActiveChart.ActivePointlineBox
                btBorderPointline.BackColor = .ActiveChart.BorderPointlineBox
                btYScale.BackColor = .ActiveChart.YScaleColor
                btxScale.BackColor = .ActiveChart.XScaleColor
                btForeLastTick.BackColor = .ActiveChart.ForeLastTickColor
                btBgLasttick.BackColor = .ActiveChart.BGLastTickColor
                ' Each supported grid type checks one radio button. A type outside these five
                ' leaves the Y-grid radios as the designer set them; the X-grid and date-type
                ' blocks below follow the same rule.
                If .ActiveChart.YGRID_TYPE = Chart.TypeGrid.ThinDotRound Then
                    rdYPoint.Checked = True
                ElseIf .ActiveChart.YGRID_TYPE = Chart.TypeGrid.Solid Then
                    rdYSolid.Checked = True
                ElseIf .ActiveChart.YGRID_TYPE = Chart.TypeGrid.Dash Then
                    rdYDash.Checked = True
                ElseIf .ActiveChart.YGRID_TYPE = Chart.TypeGrid.ThinDotSmall Then
                    rdyDOTED.Checked = True
                ElseIf .ActiveChart.YGRID_TYPE = Chart.TypeGrid.DashDotRound Then
                    rdYDASHDOTED.Checked = True
                End If

                If .ActiveChart.XGRID_TYPE = Chart.TypeGrid.ThinDotRound Then
                    rdXPoint.Checked = True
                ElseIf .ActiveChart.XGRID_TYPE = Chart.TypeGrid.Solid Then
                    rdXSolid.Checked = True
                ElseIf .ActiveChart.XGRID_TYPE = Chart.TypeGrid.Dash Then
                    rdXDash.Checked = True
                ElseIf .ActiveChart.XGRID_TYPE = Chart.TypeGrid.ThinDotSmall Then
                    rdXDoted.Checked = True
                ElseIf .ActiveChart.XGRID_TYPE = Chart.TypeGrid.DashDotRound Then
                    rdXDashDoted.Checked = True
                End If
                ' Any date type other than FullDate or ShortDate leaves both radio buttons
                ' unchanged.
                If .ActiveChart.DateTypeXScale = Chart.DateType.FullDate Then
                    rd_fulldate.Checked = True
                ElseIf .ActiveChart.DateTypeXScale = Chart.DateType.ShortDate Then
                    rd_shortDate.Checked = True
                End If

            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The preview draws a plot area across the left 90% of the width, from 5% to 95% of the
    ''' height, with Y labels in the right-hand 10%. Every colour comes from a control's BackColor
    ''' except the volume ticks, which use MainChart.VolumeColor.
    ''' </summary>
    Private Sub pbPreview_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbPreview.Paint
        Try

            Dim g As Graphics = e.Graphics
            Dim rect As New Rectangle(0, 0, pbPreview.Width, pbPreview.Height)

            '--[DRAW BACKGROUND AND GRID]------------------------------------
            Dim bsh As Brush
            ' The gradient runs vertically from the top colour to the bottom colour across the
            ' whole picture box.
            If chkGradiant.Checked Then
                bsh = New Drawing2D.LinearGradientBrush(rect, btnBgGradiantTop.BackColor, btnBgGradiantBottom.BackColor, Drawing2D.LinearGradientMode.Vertical)
            Else
                bsh = New SolidBrush(btnBgColor.BackColor)
            End If
            g.FillRectangle(bsh, rect)
            bsh.Dispose()

            Dim pngrid As New Pen(btnGridColor.BackColor)
            pngrid.DashStyle = Drawing2D.DashStyle.Dot
            If chkXGrid.Checked Then
                ' The step is rounded to an Integer. For a width of 200 it is 180 / 5 = 36, so
                ' lines are drawn at 36, 72, 108 and 144; the fifth one, at 180, fails the < test,
                ' leaving four lines inside the plot area.
                Dim stepx As Integer = (pbPreview.Width * 0.9) / 5
                Dim xpos As Integer = 0
                For i As Int16 = 1 To 5
                    xpos += stepx
                    If xpos < CInt(pbPreview.Width * 0.9) Then
                        g.DrawLine(pngrid, xpos, CSng(pbPreview.Height * 0.05), xpos, CSng(pbPreview.Height * 0.95))
                    End If
                Next
            End If
            If chkYGrid.Checked Then
                ' Built the same way as the X grid: a height of 100 gives a step of 19, lines at
                ' 19, 38, 57 and 76, and the fifth, at 95, is skipped.
                Dim stepy As Integer = (pbPreview.Height * 0.95) / 5
                Dim ypos As Integer = 0
                For i As Int16 = 1 To 5
                    ypos += stepy
                    If ypos < CInt(pbPreview.Height * 0.95) Then
                        g.DrawLine(pngrid, 0, ypos, CSng(pbPreview.Width * 0.9), ypos)
                    End If
                Next
            End If

            pngrid.Dispose()
            Dim pen As New Pen(btnFontColor.BackColor)
            ' The lines at 85% and 95% of the height bound the bottom strip where the volume ticks
            ' are drawn; the third line marks the right edge of the plot area at 90% of the width.
            g.DrawLine(pen, 0, CSng(pbPreview.Height * 0.85), CSng(pbPreview.Width * 0.9), CSng(pbPreview.Height * 0.85))
            g.DrawLine(pen, 0, CSng(pbPreview.Height * 0.95), CSng(pbPreview.Width * 0.9), CSng(pbPreview.Height * 0.95))
            g.DrawLine(pen, CSng(pbPreview.Width * 0.9), CSng(pbPreview.Height * 0.05), CSng(pbPreview.Width * 0.9), CSng(pbPreview.Height * 0.95))
            '-------------------------------------
            Dim countx As Int16 = 0
            Dim fontsize As Single = 0
            ' Labels run from 5 down to 1 while countx counts up, so 5 is at the top. With a
            ' height of 100, CInt(15) * countx puts them at y = 15, 30, 45, 60 and 75.
            For i As Int16 = 5 To 1 Step -1
                countx += 1
                ' An index outside 0 to 2, such as -1 when nothing is selected, leaves fontsize at
                ' 0. Creating a Font of size 0 throws, and the empty Catch ends the drawing at
                ' that point.
                Select Case cmbFontSize.SelectedIndex
                    Case Is = 0
                        fontsize = 6
                    Case Is = 1
                        fontsize = 8
                    Case Is = 2
                        fontsize = 10
                End Select
                Using fnt As New Font("Arial", fontsize, FontStyle.Regular), bshText As New SolidBrush(btYScale.BackColor)
                    ' The Int16 label is turned into a string implicitly, and its colour comes
                    ' from the Y-scale colour button.
                    g.DrawString(i, fnt, bshText, CInt(pbPreview.Width * 0.91), CInt(pbPreview.Height * 0.15) * countx)
                End Using
            Next


            ' A width of 200 gives 180 / 20 = 9, so ticks are drawn at 9 through 171; the
            ' twentieth, at 180, is skipped, giving 19 ticks.
            Dim stepmo As Integer = (pbPreview.Width * 0.9) / 20
            Dim xposmo As Integer = 0
            ' The axis pen is disposed before the variable is reused for the volume pen, which is
            ' disposed at the end of the method.
            pen.Dispose()
            pen = New Pen(MainChart.VolumeColor)
            For i As Int16 = 1 To 20
                xposmo += stepmo
                If xposmo < CInt(pbPreview.Width * 0.9) Then
                    g.DrawLine(pen, xposmo, CSng(pbPreview.Height * 0.9), xposmo, CSng(pbPreview.Height * 0.95))
                End If
            Next

            '--[DRAW DOWN CANDLE]------------------------------------
            rect = New Rectangle(pbPreview.Width * 0.35, pbPreview.Height * 0.35, pbPreview.Width * 0.15, pbPreview.Height * 0.25)
            ' The down candle is at 35% across and 35% down, sized 15% by 25%; in a 200 × 100 box
            ' that is (70, 35, 30, 25). The up candle below starts higher and further right, at
            ' (104, 25, 30, 25). SmoothingMode is set again for each candle so the 3D choice
            ' applies to both.
            If chk3DStyle.Checked Then
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Bump)
            Else
                g.SmoothingMode = Drawing2D.SmoothingMode.None
            End If

            ' With outlines on, the candle is filled with the outline background colour and then
            ' bordered with the outline colour; with outlines off, it gets a plain fill in the
            ' down colour. The up candle follows the same rule.
            If chkCandleOutline.Checked Then
                Using bshCandle As New SolidBrush(btnDownBgOutlineColor.BackColor)
                    g.FillRectangle(bshCandle, rect)
                End Using
                Using pnCandle As New Pen(btnDownOutlineColor.BackColor)
                    g.DrawRectangle(pnCandle, rect)
                End Using
            Else
                Using bshCandle As New SolidBrush(btnDownColor.BackColor)
                    g.FillRectangle(bshCandle, rect)
                End Using
            End If

            '--[DRAW UP CANDLE]-----------------------------------------
            rect = New Rectangle(pbPreview.Width * 0.52, pbPreview.Height * 0.25, pbPreview.Width * 0.15, pbPreview.Height * 0.25)
            If chk3DStyle.Checked Then
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' The up candle uses a RaisedInner border, while the down candle uses Bump.
                ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner)
            Else
                g.SmoothingMode = Drawing2D.SmoothingMode.None
            End If

            If chkCandleOutline.Checked Then
                Using bshCandle As New SolidBrush(btnUpBgOutlineColor.BackColor)
                    g.FillRectangle(bshCandle, rect)
                End Using
                Using pnCandle As New Pen(btnUpOutlineColor.BackColor)
                    g.DrawRectangle(pnCandle, rect)
                End Using
            Else
                Using bshCandle As New SolidBrush(btnUpColor.BackColor)
                    g.FillRectangle(bshCandle, rect)
                End Using
            End If
            ' The Catch below is empty, so a failure in paint leaves the preview partly drawn and
            ' writes nothing to the log, unlike the other methods, which call AddErrorToLog.
            pen.Dispose()

        Catch ex As Exception

        End Try
    End Sub


End Class
