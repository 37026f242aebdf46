' The settings dialog holds the chosen look in its own controls: each colour button's BackColor,
' the check boxes, the two size lists, and the _fontName/_fontSize pair that the font dialog sets.
' Colour and option changes only invalidate pbPreview so that the preview repaints, and no chart
' changes until Apply. SetChartLook copies those values onto one chart and then calls
' ApplyChartProperties. Apply uses MainChart, while Apply All runs it on each StockChart child of
' the portal. Restore resets the charts to their defaults and reloads the controls through
' GetChartProperties.
Imports TorneRel.Windows.Forms.StockChart

''' <summary>
''' The buttons and boxes of the chart settings: the colour buttons pick their colour, the look
''' options redraw the preview, Apply writes the look to the chart (Apply All to every Graph
''' window), Restore puts back the chart's default look.
''' </summary>
Partial Public Class frmChartSettings
    Inherits MasterForm

    ''' <summary>Each colour button holds its colour as its BackColor; the colour dialog changes it.</summary>
    Private Sub ColorButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btActivePointlineBox.Click, btBgLasttick.Click, btBorderPointline.Click, btForeLastTick.Click,
            btOHLC.Click, btPanelTitle.Click, btPointlinebox.Click, btYScale.Click, btdatetimePointlinebox.Click, btnBgColor.Click, btnBgGradiantBottom.Click, btnBgGradiantTop.Click,
            btnDownBgOutlineColor.Click, btnDownColor.Click, btnDownOutlineColor.Click, btnFontColor.Click, btnGridColor.Click, btnNoChgColor.Click, btnUpBgOutlineColor.Click,
            btnUpColor.Click, btnUpOutlineColor.Click, btxScale.Click
        Dim button As Button = DirectCast(sender, Button)
        ' The colour dialog opens on the button's current colour, and Cancel leaves the button as
        ' it was.
        ColorDialog1.Color = button.BackColor
        If ColorDialog1.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        button.BackColor = ColorDialog1.Color
        pbPreview.Invalidate()
    End Sub

    ''' <summary>
    ''' The three boxes repaint on Click, but chkXGrid repaints on CheckedChanged, so only chkXGrid
    ''' also repaints when code sets its state.
    ''' </summary>
    Private Sub Preview_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles chk3DStyle.Click, chkCandleOutline.Click, chkGradiant.Click, chkXGrid.CheckedChanged
        pbPreview.Invalidate()
    End Sub

    Private Sub ButtonCLose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCLose.Click
        Close()
    End Sub

    ''' <summary>The font of the chart's texts, shown on the button as GetChartProperties shows it.</summary>
    Private Sub btSetFont_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSetFont.Click
        Using dialog As New FontDialog
            ' Until a font has been picked, _fontName is Nothing and _fontSize is 0, so the dialog
            ' starts from the active chart's font.
            dialog.Font = New Font(If(_fontName, MainChart.ActiveChart.FontName), If(_fontSize > 0, _fontSize, MainChart.ActiveChart.FontNormalSize))
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            _fontName = dialog.Font.Name
            ' CInt rounds the size to whole points, so 9.75 is stored as 10.
            _fontSize = CInt(dialog.Font.Size)
            btSetFont.Text = "FONT : " & _fontName & " , " & _fontSize
        End Using
    End Sub

    ''' <summary>The Graph windows of the portal, for Apply All and Restore All.</summary>
    Private Function GraphCharts() As List(Of TorneRel.Windows.Forms.StockChart.StockChart)
        ' Only MDI children of type StockChart are counted, and each gives its wcStockChart1
        ' control.
        Return My.Forms.mdiPortal.MdiChildren.OfType(Of StockChart)().Select(Function(f) f.wcStockChart1).ToList()
    End Function

    ''' <summary>The look chosen in the dialog (the controls GetChartProperties fills), written to a chart.</summary>
    Private Sub SetChartLook(ByVal chart As TorneRel.Windows.Forms.StockChart.StockChart)
        With chart
            .ChartBgColor = btnBgColor.BackColor
            .ChartForeColor = btnFontColor.BackColor
            .GridColor = btnGridColor.BackColor
            .ThreeDStyle = chk3DStyle.Checked
            .XGrid = chkXGrid.Checked
            .YGrid = chkYGrid.Checked
            .UseGradiantColor = chkGradiant.Checked
            .ChartGradiantTop = btnBgGradiantTop.BackColor
            .ChartGradiantBottom = btnBgGradiantBottom.BackColor
            ' SelectedIndex is -1 when nothing is selected, and the chart then keeps its own
            ' setting. Otherwise the index itself becomes the value.
            If cmbFontSize.SelectedIndex >= 0 Then .DecFontSizeValue = cmbFontSize.SelectedIndex
            .UpColor = btnUpColor.BackColor
            .DownColor = btnDownColor.BackColor
            .UseCandleOutline = chkCandleOutline.Checked
            .UpOutlineColor = btnUpOutlineColor.BackColor
            .DownOutlineColor = btnDownOutlineColor.BackColor
            ' The line size list is one-based: index 0 gives BarWidth 1, and index 2 gives 3.
            If cmbLineSize.SelectedIndex >= 0 Then .BarWidth = cmbLineSize.SelectedIndex + 1
            .NoChgColor = btnNoChgColor.BackColor
            .UpBgOutlineColor = btnUpBgOutlineColor.BackColor
            .DownBgOutlineColor = btnDownBgOutlineColor.BackColor
            ' These colours go to the chart's ActiveChart rather than to the outer control.
            .ActiveChart.BgPointlineBox = btPointlinebox.BackColor
            .ActiveChart.BgOHLC = btOHLC.BackColor
            .ActiveChart.BgDateTimePointlineBox = btdatetimePointlinebox.BackColor
            .ActiveChart.PanelTitleColor = btPanelTitle.BackColor
            .ActiveChart.ActivePointlineBox = btActivePointlineBox.BackColor
            .ActiveChart.BorderPointlineBox = btBorderPointline.BackColor
            .ActiveChart.YScaleColor = btYScale.BackColor
            .ActiveChart.XScaleColor = btxScale.BackColor
            .ActiveChart.ForeLastTickColor = btForeLastTick.BackColor
            .ActiveChart.BGLastTickColor = btBgLasttick.BackColor
            ' The font is only written once the font dialog has set it, so the chart otherwise
            ' keeps its own font.
            If _fontName <> "" Then .ActiveChart.FontName = _fontName
            If _fontSize > 0 Then .ActiveChart.FontNormalSize = _fontSize
            ' This call comes after every property is set, so the chart applies them all together.
            .ApplyChartProperties()
        End With
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
        Try
            SetChartLook(MainChart)
        Catch ex As Exception
            ' A failure is only logged, and the dialog stays open.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnApplyAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApplyAll.Click
        Try
            ' An exception on one chart stops the loop: the charts before it keep the new look and
            ' the later ones are left unchanged.
            For Each chart As TorneRel.Windows.Forms.StockChart.StockChart In GraphCharts()
                SetChartLook(chart)
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>The chart's default look, shown again in the dialog.</summary>
    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRestore.Click
        MainChart.RestoreDefaultSettings()
        ' The controls are reloaded from the chart so that they show the default look, and a later
        ' Apply then writes that look.
        GetChartProperties()
        pbPreview.Invalidate()
    End Sub

    Private Sub btnRestoreAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRestoreAll.Click
        For Each chart As TorneRel.Windows.Forms.StockChart.StockChart In GraphCharts()
            chart.RestoreDefaultSettings()
        Next
        GetChartProperties()
        pbPreview.Invalidate()
    End Sub

    Private Sub ListBoxPanel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxPanel.SelectedIndexChanged
        RefreshPanelValue()
    End Sub

    ''' <summary>A locked scale keeps the selected panel's maximum and minimum (no automatic scale).</summary>
    Private Sub cbLockScale_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbLockScale.CheckedChanged
        ' Without a selected panel there is no scale to lock.
        If ListBoxPanel.SelectedIndex < 0 Then Exit Sub
        ' Lock and auto are kept opposite: checking Lock turns AutoScale off and unchecks cbAuto.
        MainChart.ActiveChart.Panels(ListBoxPanel.SelectedIndex).AutoScale = Not cbLockScale.Checked
        cbAuto.Checked = Not cbLockScale.Checked
    End Sub

End Class
