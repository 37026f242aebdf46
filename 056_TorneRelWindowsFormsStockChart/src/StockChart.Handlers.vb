' Menu items follow one of three routes: they run a command from the command list that is mapped
' to a system key, open a modal dialog on this chart, or raise an event that the host answers. The
' theme items all go through SetTheme. The click-trading panel steps its volume by the board lot
' and raises buy or sell events priced from TPBPrice and TPSPrice. Both floating panels are
' dragged through one shared pair of grab offsets and two flags. The simulator timer takes records
' off the end of RS_SIM and appends them as bars, and TimerQ drains queued real-time lines only
' while ControlState is Idle.
Imports TorneRel.Libraries.TechnicalAnalysis

''' <summary>The handlers of the control's menus, buttons, panels, timers and workers.</summary>
Partial Public Class StockChart

#Region "Menus"
    ''' <summary>Runs the command of the command list that maps to a system command (SYS_...).</summary>
    Private Function RunMappedCommand(ByVal mapping As String) As Boolean
        ' With no command list there is nothing to map, so False lets the caller fall back to its
        ' built-in action.
        If CommandList Is Nothing Then Return False
        ' List.Find returns the first command whose Mapping equals the key, so if two commands
        ' share a mapping the earlier one wins and Nothing means no mapping exists.
        Dim c As TorneRel.Libraries.TechnicalAnalysis.Command = CommandList.Lists.Find(Function(x) x.Mapping = mapping)
        If c Is Nothing Then Return False
        ' The mapped command is run by its name, just as if it had been entered, and True tells
        ' the caller to skip its own action.
        EnterCommand(c.Name, True)
        Return True
    End Function

    Private Sub AddIndicatorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddIndicatorToolStripMenuItem.Click
        ShowIndicatorDialog()
    End Sub

    Private Sub AnnoTextToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AnnoTextToolStripMenuItem.Click
        CreateLineStudy(LineStudy.AnnoTationText)
    End Sub

    Private Sub HorizontalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalToolStripMenuItem.Click
        CreateLineStudy(LineStudy.Horizontal)
    End Sub

    Private Sub PointLineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PointLineToolStripMenuItem.Click
        ' The flag is flipped first, so the event carries the new state to the host.
        DisplayVerticalLine = Not DisplayVerticalLine
        RaiseEvent PointLineChanged(DisplayVerticalLine)
    End Sub

    Private Sub CandleToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CandleToolStripMenuItem.Click
        ' A command mapped to SYS_CANDLE replaces the built-in switch entirely; only when none
        ' exists are the price style and the view type changed here.
        If RunMappedCommand(SYS_CANDLE) Then Exit Sub
        ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.Candle)
        ChangeChartType(Chart.ChartViewStyleType.Candle)
    End Sub

    Private Sub BackTestAnalysisByScriptToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackTestAnalysisByScriptToolStripMenuItem.Click
        ' Using disposes the consult dialog once ShowDialog returns.
        Using f As New frmExpertConsult(TS_Backtest, Me)
            f.ShowDialog()
        End Using
    End Sub

    ''' <summary>The debug menu's trial of the function indicator dialog on this chart.</summary>
    Private Sub TESTFunctionIndyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TESTFunctionIndyToolStripMenuItem.Click
        Using f As New frmFunctionIndicatorDialog
            f.MainChart = Me
            f.ShowDialog()
        End Using
    End Sub

    ''' <summary>The host puts the chart's window behind the others.</summary>
    Private Sub ContextChart_SendToBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ContextChart_SendToBack.Click
        RaiseEvent ClickSendToBack()
    End Sub

    Private Sub IndicatorBuilderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IndicatorBuilderToolStripMenuItem.Click, ScriptOutputToolStripMenuItem.Click
        ' Both menu items open the same builder. The field gets a fresh form each time, and it is
        ' disposed explicitly because a form shown with ShowDialog is not disposed when it closes.
        frmIndyBuilderList = New frmIndicatorCustom(TS_OUTPUT, Me)
        frmIndyBuilderList.ShowDialog()
        frmIndyBuilderList.Dispose()
    End Sub

    Private Sub ContextChart_PriceStyleProperties_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ContextChart_PriceStyleProperties.Click
        RaiseEvent ShowPriceStyleSetting()
    End Sub

    Private Sub ContextChart_Properties_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ContextChart_Properties.Click
        ShowChartPropertiesDialog()
    End Sub

    ''' <summary>Takes the active compared symbol off the chart and reloads the others.</summary>
    Private Sub ContextChart_RemoveSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ContextChart_RemoveSymbol.Click
        ' The last remaining symbol is never removed, which keeps Symbols(0) valid below.
        If ActiveChart.Symbols.Count <= 1 Then Exit Sub
        ' Data, DataPChg and DataPChgTic are parallel to Symbols by index but may be shorter,
        ' which is why each removal is bounds-checked.
        Dim i As Integer = ActiveChart.DataIndex
        ActiveChart.Symbols.RemoveAt(i)
        If i < ActiveChart.Data.Count Then ActiveChart.Data.RemoveAt(i)
        If i < ActiveChart.DataPChg.Count Then ActiveChart.DataPChg.RemoveAt(i)
        If i < ActiveChart.DataPChgTic.Count Then ActiveChart.DataPChgTic.RemoveAt(i)
        ' Every series is dropped and the remaining symbols are re-entered as one comma-joined
        ' command. For example, with A,B,C and B active (index 1), the command is "A,C" and A
        ' becomes active.
        AxStockChartX1.RemoveAllSeries()
        ActiveChart.DataIndex = 0
        ActiveChart.ActiveSymbol = ActiveChart.Symbols(0)
        EnterCommand(String.Join(",", ActiveChart.Symbols), True)
    End Sub

    Private Sub SetTheme(ByVal theme As Chart.Theme)
        ActiveChart.CurrentTheme = theme
        ' Only the None theme restores the saved properties before they are applied; any other
        ' theme is applied over the current ones.
        If theme = Chart.Theme.None Then RestoreChartProperties()
        ApplyChartProperties()
    End Sub

    Private Sub MonoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MonoToolStripMenuItem.Click
        SetTheme(Chart.Theme.Mono)
    End Sub

    Private Sub OutlineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OutlineToolStripMenuItem.Click
        SetTheme(Chart.Theme.OutlineStyle)
    End Sub

    Private Sub DBlueToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DBlueToolStripMenuItem.Click
        SetTheme(Chart.Theme.ThreeDBlue)
    End Sub

    Private Sub DGreenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DGreenToolStripMenuItem.Click
        SetTheme(Chart.Theme.ThreeDGreen)
    End Sub

    Private Sub WhiteSmokeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WhiteSmokeToolStripMenuItem.Click
        SetTheme(Chart.Theme.WhiteSmoke)
    End Sub

    Private Sub NoneThemeMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NoneThemeMenuItem.Click
        SetTheme(Chart.Theme.None)
    End Sub

    ''' <summary>The theme menu ticks the chart's theme.</summary>
    Private Sub ContextMenuTheme_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenuTheme.VisibleChanged
        If ActiveChart Is Nothing Then Exit Sub
        ' Each item compares against the same single CurrentTheme value, so at most one item ends
        ' up ticked.
        MonoToolStripMenuItem.Checked = ActiveChart.CurrentTheme = Chart.Theme.Mono
        OutlineToolStripMenuItem.Checked = ActiveChart.CurrentTheme = Chart.Theme.OutlineStyle
        DBlueToolStripMenuItem.Checked = ActiveChart.CurrentTheme = Chart.Theme.ThreeDBlue
        DGreenToolStripMenuItem.Checked = ActiveChart.CurrentTheme = Chart.Theme.ThreeDGreen
        WhiteSmokeToolStripMenuItem.Checked = ActiveChart.CurrentTheme = Chart.Theme.WhiteSmoke
        NoneThemeMenuItem.Checked = ActiveChart.CurrentTheme = Chart.Theme.None
    End Sub

    Private Sub DisplayDefaultViewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DisplayDefaultViewToolStripMenuItem.Click
        DisplayDefaultView()
    End Sub

    ''' <summary>Turns the order of the selected trade line on or off.</summary>
    Private Sub EnableTradeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EnableTradeToolStripMenuItem.Click
        Dim t As Tool = ActiveChart.ActiveTool
        ' Only buy and sell lines carry an order; any other tool, or no tool, leaves the tick
        ' unchanged and raises nothing.
        If t Is Nothing OrElse (t.ToolType <> LineStudy.BuyLine AndAlso t.ToolType <> LineStudy.SellLine) Then Exit Sub
        EnableTradeToolStripMenuItem.Checked = Not EnableTradeToolStripMenuItem.Checked
        ' The event carries the symbol, the tool name, "Y" or "N" from the new tick, the line's
        ' StartValue as the price, a fixed 0, and "B" or "S" from the tool type.
        RaiseEvent EnabledTradeLineOrder(ActiveChart.ActiveSymbol, t.ToolName, If(EnableTradeToolStripMenuItem.Checked, "Y", "N"), t.StartValue, 0D, If(t.ToolType = LineStudy.BuyLine, "B", "S"))
    End Sub

    Private Sub FeedRealtimeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FeedRealtimeToolStripMenuItem.Click
        ActiveChart.AutoDisplayRealtimeRecord = Not ActiveChart.AutoDisplayRealtimeRecord
        FeedRealtimeToolStripMenuItem.Checked = ActiveChart.AutoDisplayRealtimeRecord
    End Sub

    ''' <summary>The list of the symbol's trade-line orders, with the accounts and the volume on hand the host gives.</summary>
    Private Sub GraphTradeLineOrderMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GraphTradeLineOrderMenuItem.Click
        ' These events are raised synchronously before the form is built, so whatever the host's
        ' handlers set is in place when CurrentAccountBarTrade and strVolOnhand are read by the
        ' constructor.
        RaiseEvent GetAccountTradeID()
        RaiseEvent GetVolOnHand(ActiveChart.ActiveSymbol)
        ' An open order form is reused; a new one is built only when none exists or the old one
        ' was disposed.
        If frmOrder Is Nothing OrElse frmOrder.IsDisposed Then
            frmOrder = New FormOredrList(CurrentAccountBarTrade, CStr(LastPrice), Me, strVolOnhand, LastPrice, "")
        End If
        frmOrder.Show()
    End Sub

    ''' <summary>The properties of the selected drawing tool.</summary>
    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PropertiesToolStripMenuItem.Click
        If ActiveChart.ActiveTool Is Nothing Then Exit Sub
        Using f As New frmToolPropertiesDialog
            f.MainChart = Me
            f.ShowDialog()
        End Using
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem3.Click
        RefreshWebService()
    End Sub

    ''' <summary>Gives the price panel half the height and shares the rest among the other panels.</summary>
    Private Sub ToolStripMenuItem4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem4.Click
        ' Example: a height of 600 with 3 panels gives the price panel 0 to 300 and the others 300
        ' to 450 and 450 to 600. With a single panel, it takes the whole height.
        Dim h As Double = AxStockChartX1.Height
        Dim n As Integer = ActiveChart.Panels.Count
        If n = 0 Then Exit Sub
        Dim priceHeight As Double = If(n = 1, h, h / 2)
        Dim other As Double = If(n = 1, 0, (h - priceHeight) / (n - 1))
        ActiveChart.Panels(0).PanelY1 = 0 : ActiveChart.Panels(0).PanelY2 = priceHeight
        For i As Integer = 1 To n - 1
            ActiveChart.Panels(i).PanelY1 = priceHeight + other * (i - 1)
            ActiveChart.Panels(i).PanelY2 = priceHeight + other * i
        Next
        ' The panels are redrawn from their new bounds before the host is told the resize
        ' finished.
        UpdatePanel(True)
        RaiseEvent ResizePanelCompleted()
    End Sub

    ''' <summary>Shows or hides the click-trading panel; shown, it takes the host's accounts, volume on hand and PIN.</summary>
    Private Sub TradeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TradeToolStripMenuItem.Click
        ' The host is asked for accounts, volume and PIN only when the panel is about to be shown,
        ' not when it is hidden.
        If Not PanelTrade.Visible Then
            RaiseEvent GetAccountTradeID()
            RaiseEvent GetVolOnHand(ActiveChart.ActiveSymbol)
            RaiseEvent GetCurPinToChart()
        End If
        PanelTrade.Visible = Not PanelTrade.Visible
        ' CanPanelTrade always mirrors the panel's visibility after the toggle.
        CanPanelTrade = PanelTrade.Visible
    End Sub

    Private Sub ToolStripClickSimTick_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripClickSimTick.Click
        PanelSimTick.Visible = True
        PanelSimTick.BringToFront()
    End Sub

    Private Sub btAddSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btAddSymbol.Click
        ShowCompareDialog()
    End Sub

    Private Sub pbStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbStatus.Click
        AxStockChartX1.Focus()
    End Sub
#End Region

#Region "Panel properties and annotation text"
    Private Sub btUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btUp.Click
        ' The active panel's edge moves by 20 per click, up here and down in the next handler.
        ResizePanelUp(ActiveChart.ActivePanelIndex, 20)
    End Sub

    Private Sub btDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDown.Click
        ResizePanelDown(ActiveChart.ActivePanelIndex, 20)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        RaiseEvent ClickProperties()
    End Sub

    ''' <summary>Enter puts the typed text on the annotation being written; Escape drops it.</summary>
    Private Sub tbAnnoText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles tbAnnoText.KeyPress
        ' ChrW(Keys.Enter) is the carriage-return character that a KeyPress for Enter delivers,
        ' and Keys.Escape maps to the escape character in the same way.
        If e.KeyChar = ChrW(Keys.Enter) Then
            If ActiveChart.ActiveAnotation IsNot Nothing Then
                ActiveChart.ActiveAnotation.Caption = tbAnnoText.Text
                UpdateAnotation(ActiveChart.ActiveAnotation)
                RaiseEvent DrawAnotationCompleted(ActiveChart.ActiveAnotation.Key)
            End If
            PanelAnnoText.Visible = False
            ' Marking the key handled keeps it from reaching the text box as input.
            e.Handled = True
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            PanelAnnoText.Visible = False
            e.Handled = True
        End If
    End Sub
#End Region

#Region "Click trading"
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        PanelTrade.Visible = False
        CanPanelTrade = False
    End Sub

    Private Sub StepTradeVolume(ByVal direction As Integer)
        ' A numeric, positive board lot is the step, and anything else steps by 1. Example: with a
        ' lot of 100 and "150" in the box, down gives 50, then a second down gives 0 because the
        ' result is clamped, and a non-numeric box counts as 0.
        Dim lot As Decimal = If(IsNumeric(ActiveChart.BoardLot) AndAlso CDec(ActiveChart.BoardLot) > 0, CDec(ActiveChart.BoardLot), 1D)
        Dim v As Decimal = If(IsNumeric(TextBoxTP.Text), CDec(TextBoxTP.Text), 0D)
        TextBoxTP.Text = CStr(Math.Max(0D, v + direction * lot))
    End Sub

    Private Sub btTradeUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btTradeUp.Click
        StepTradeVolume(1)
    End Sub

    Private Sub btTradeDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btTradeDown.Click
        StepTradeVolume(-1)
    End Sub

    ''' <summary>Buy at the best bid, for the volume in the trade box.</summary>
    Private Sub PanelBuy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PanelBuy.Click
        ' The volume goes as the box's raw text and the price as the best buy price shown on the
        ' button; the generic Buy_TRADE event follows the order event.
        RaiseEvent SendCommandBarTrade(ActiveChart.ActiveSymbol, TextBoxTP.Text, CStr(TPBPrice), "B")
        RaiseEvent Buy_TRADE()
    End Sub

    Private Sub PanelSell_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PanelSell.Click
        RaiseEvent SendCommandBarTrade(ActiveChart.ActiveSymbol, TextBoxTP.Text, CStr(TPSPrice), "S")
        RaiseEvent Sell_TRADE()
    End Sub

    Private Sub TradePanel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PanelBuy.MouseDown, PanelSell.MouseDown
        ' The three handlers give both trade buttons a pressed look on mouse down, a raised border
        ' on release and no border once the mouse leaves.
        CType(sender, System.Windows.Forms.Panel).BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub TradePanel_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PanelBuy.MouseUp, PanelSell.MouseUp
        CType(sender, System.Windows.Forms.Panel).BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub TradePanel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PanelBuy.MouseLeave, PanelSell.MouseLeave
        CType(sender, System.Windows.Forms.Panel).BorderStyle = BorderStyle.None
    End Sub

    ''' <summary>The buy and sell buttons show the best price and volume of their side.</summary>
    Private Sub PanelBuy_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PanelBuy.Paint
        DrawTradeButton(e.Graphics, PanelBuy, "BUY", TPBPrice, TPBVol)
    End Sub

    Private Sub PanelSell_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PanelSell.Paint
        DrawTradeButton(e.Graphics, PanelSell, "SELL", TPSPrice, TPSVol)
    End Sub

    Private Sub DrawTradeButton(ByVal g As Graphics, ByVal p As System.Windows.Forms.Panel, ByVal caption As String, ByVal price As Double, ByVal vol As Double)
        Using f As New Font("Tahoma", 8, FontStyle.Bold), b As New SolidBrush(Color.White)
            Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            ' Three centred lines are drawn: the caption, the price with two decimals and the
            ' volume with none, e.g. "BUY", "1,234.50", "10,000" in a culture that groups with
            ' commas.
            g.DrawString(caption & vbLf & price.ToString("#,##0.00") & vbLf & vol.ToString("#,##0"), f, b, New RectangleF(0, 0, p.Width, p.Height), sf)
        End Using
    End Sub

    Private Sub PanelTopTrade_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PanelTopTrade.Paint
        Using f As New Font("Tahoma", 8, FontStyle.Bold), b As New SolidBrush(Color.White)
            e.Graphics.DrawString(If(ActiveChart Is Nothing, "", ActiveChart.ActiveSymbol), f, b, 2, 2)
        End Using
    End Sub

    ' The title bars of the trade and simulator panels move their panel.
    Private Sub TitleBar_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PanelTopTrade.MouseDown, PanelTopSimTick.MouseDown
        ' One pair of grab offsets serves both panels, and only the flag for the pressed title bar
        ' is set.
        y_MovePTrade_X = e.X : y_MovePTrade_Y = e.Y
        If sender Is PanelTopTrade Then ClickMovePanelTrade = True Else ClickMovePanelSimTick = True
    End Sub

    Private Sub TitleBar_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PanelTopTrade.MouseMove, PanelTopSimTick.MouseMove
        Dim moving As System.Windows.Forms.Panel = Nothing
        If sender Is PanelTopTrade AndAlso ClickMovePanelTrade Then moving = PanelTrade
        If sender Is PanelTopSimTick AndAlso ClickMovePanelSimTick Then moving = PanelSimTick
        If moving Is Nothing Then Exit Sub
        ' The title bar moves with its panel, so e.X minus the grab point is the drag distance. A
        ' grab at X 10 with the mouse now at 25 moves the panel 15 right, and the result is
        ' clamped so the panel stays inside the control.
        moving.Left = Math.Max(0, Math.Min(Width - moving.Width, moving.Left + e.X - CInt(y_MovePTrade_X)))
        moving.Top = Math.Max(0, Math.Min(Height - moving.Height, moving.Top + e.Y - CInt(y_MovePTrade_Y)))
    End Sub

    Private Sub TitleBar_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PanelTopTrade.MouseUp, PanelTopSimTick.MouseUp
        ' Both flags are cleared on any release, whichever panel was being dragged.
        ClickMovePanelTrade = False
        ClickMovePanelSimTick = False
    End Sub

    Private Sub TitleBar_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles PanelTopTrade.MouseHover, PanelTopSimTick.MouseHover
        CType(sender, Control).Cursor = Cursors.SizeAll
    End Sub

    Private Sub TitleBar_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PanelTopTrade.MouseLeave, PanelTopSimTick.MouseLeave
        CType(sender, Control).Cursor = Cursors.Default
    End Sub
#End Region

#Region "Chart simulator"
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        ' Closing the simulator also stops any replay in progress.
        TimerSim.Enabled = False
        PanelSimTick.Visible = False
        LabelSimulate.Visible = False
    End Sub

    ''' <summary>Hides the last records (as many as the count box says) so they can be replayed.</summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        LoadChartProcess()
    End Sub

    Private Sub ButtonSim_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSim.Click
        ' When the timer is running, Not makes this False and stops it; when stopped, it starts
        ' only if records remain to replay.
        TimerSim.Enabled = Not TimerSim.Enabled AndAlso RS_SIM IsNot Nothing AndAlso RS_SIM.Count > 0
        ButtonSim.Text = If(TimerSim.Enabled, "Stop", "Play")
    End Sub

    Private Sub TextBoxSimCount_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxSimCount.TextChanged
        ' Only the digits are kept, e.g. "1a2" becomes "12". The reassignment fires TextChanged
        ' again, but the text then equals the digits, so it stops.
        Dim digits As String = New String(TextBoxSimCount.Text.Where(Function(c) Char.IsDigit(c)).ToArray())
        If digits <> TextBoxSimCount.Text Then TextBoxSimCount.Text = digits
    End Sub

    ''' <summary>Replays the next hidden record ("date;open;high;low;close;volume", oldest last in the list) as a new bar.</summary>
    Private Sub TimerSim_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerSim.Tick
        ' Running out of records ends playback and resets the button, just as pressing Stop would.
        If RS_SIM Is Nothing OrElse RS_SIM.Count = 0 Then
            TimerSim.Enabled = False
            ButtonSim.Text = "Play"
            Exit Sub
        End If
        ' Records are taken from the end of the list and removed, so the list is consumed last to
        ' first. Only fields 1 to 4 are used here, and CDbl reads them in the current culture.
        Dim f() As String = RS_SIM(RS_SIM.Count - 1).Split(";"c)
        RS_SIM.RemoveAt(RS_SIM.Count - 1)
        Dim prefix As String = ActiveChart.ActiveSymbol & "."
        ' The new bar takes the record number one past the current count, e.g. record 501 when 500
        ' are loaded, and all four prices are appended under that number.
        Dim record As Double = AxStockChartX1.RecordCount + 1
        AxStockChartX1.AppendValue(prefix & "Open", record, CDbl(f(1)))
        AxStockChartX1.AppendValue(prefix & "High", record, CDbl(f(2)))
        AxStockChartX1.AppendValue(prefix & "Low", record, CDbl(f(3)))
        AxStockChartX1.AppendValue(prefix & "Close", record, CDbl(f(4)))
        ' The view scrolls so the newest bar is the last one visible before the chart is redrawn.
        AxStockChartX1.LastVisibleRecord = AxStockChartX1.RecordCount
        AxStockChartX1.Update()
    End Sub
#End Region

#Region "Timers and workers"
    Private Sub TimerCheckSizePanel_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerCheckSizePanel.Tick
        ' Both timers act as one-shots: each disables itself first, so its work runs once for each
        ' time it is enabled.
        TimerCheckSizePanel.Enabled = False
        UpdatePanel(False)
    End Sub

    Private Sub TimerRefreshIndicatorNewRecord_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerRefreshIndicatorNewRecord.Tick
        TimerRefreshIndicatorNewRecord.Enabled = False
        RefreshActiveIndicator(True)
    End Sub

    ''' <summary>Real-time lines queued while the chart was busy are handed on one at a time.</summary>
    Private Sub TimerQ_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerQ.Tick
        ' A line is dequeued only while the control is idle, and only one per tick, so a backlog
        ' drains at the timer's interval.
        If Queue Is Nothing OrElse CInt(Queue.Count) = 0 OrElse ControlState <> ControlStates.Idle Then Exit Sub
        DataIn(Queue.DeQueue)
    End Sub

    ''' <summary>The cache is written to its file away from the UI thread.</summary>
    Private Sub UpdateProxyWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles UpdateProxyWorker.DoWork
        ' The cache is saved to the proxy's own Filename, and only when a proxy exists and
        ' CachePath is set.
        If ActiveProxy IsNot Nothing AndAlso CachePath <> "" Then ActiveProxy.Save(ActiveProxy.Filename)
    End Sub

    ''' <summary>Loads the symbol that LoadSymbol set up: the cache check, then the records still missing.</summary>
    Private Sub Worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Worker.DoWork
        ' CacheChecking runs on the worker's thread, not on the UI thread.
        CacheChecking()
    End Sub
#End Region
End Class
