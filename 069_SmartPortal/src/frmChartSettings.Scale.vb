' The Scale page of the chart settings: the chart's panels, their Y scale and size.

Partial Public Class frmChartSettings

    ''' <summary>Joins the Scale page's controls (the tick buttons, auto, scale type, panel title and size).</summary>
    Private Sub frmAdjustScale_Load()
        AddHandler btnIncInc.Click, Sub(s, e) ChangeTextValueTick(txtInc, btnIncInc.Text, True)
        AddHandler btnDecInc.Click, Sub(s, e) ChangeTextValueTick(txtInc, btnDecInc.Text, True)
        AddHandler btnIncMajor.Click, Sub(s, e) ChangeTextValueTick(txtIncMajor, btnIncMajor.Text, True)
        AddHandler btnDecMajor.Click, Sub(s, e) ChangeTextValueTick(txtIncMajor, btnDecMajor.Text, True)
        For Each oControl As Control In New Control() {cbAuto, rdLinear, rdLog, rdPChange, rdPChangeTic}
            AddHandler oControl.Click, Sub(s, e)
                                           UpdateScale()
                                           RefreshPanelValue()
                                       End Sub
        Next
        AddHandler cbTitle.Click, Sub(s, e) MainChart.ActiveChart.Panels(ListBoxPanel.SelectedIndex).DisplayPanelTitle = cbTitle.Checked
        AddHandler btnUp.Click, Sub(s, e) MainChart.ResizePanelUp(ListBoxPanel.SelectedIndex, 20)
        AddHandler btnDown.Click, Sub(s, e) MainChart.ResizePanelDown(ListBoxPanel.SelectedIndex, 20)
    End Sub

    ''' <summary>Lists the chart's panels ("Panel n" is panel n) and selects the active one.</summary>
    Private Sub SetValue()
        ListBoxPanel.Items.Clear()
        For i As Integer = 0 To MainChart.ActiveChart.Panels.Count - 1
            ListBoxPanel.Items.Add("Panel " & i)
        Next
        If ListBoxPanel.Items.Count > 0 Then ListBoxPanel.SelectedIndex = Math.Min(Math.Max(MainChart.ActiveChart.ActivePanelIndex, 0), ListBoxPanel.Items.Count - 1)
    End Sub

    ''' <summary>
    ''' Shows the selected panel's scale; the tick buttons step by a tenth of the tick (at least
    ''' 0.01). Only panel 0 (the price) has a scale type; the others can be resized.
    ''' </summary>
    Private Sub RefreshPanelValue()
        Dim i As Integer = ListBoxPanel.SelectedIndex
        If i < 0 Then Exit Sub
        Dim oPanel As TorneRel.Windows.Forms.StockChart.Panel = MainChart.ActiveChart.Panels(i)
        txtMax.Text = MainChart.GetChartPanelMax(i).ToString("0.00")
        txtMin.Text = MainChart.GetChartPanelMin(i).ToString("0.00")
        txtInc.Text = MainChart.GetChartPanelTick(i).ToString()
        txtIncMajor.Text = MainChart.GetChartPanelMajorTick(i).ToString()
        txtInc.Tag = Math.Max(CDbl(txtInc.Text) * 0.1, 0.01)
        txtIncMajor.Tag = Math.Max(CDbl(txtIncMajor.Text) * 0.1, 0.01)
        cbAuto.Checked = oPanel.AutoScale
        rdLinear.Checked = oPanel.ScaleType = TorneRel.Windows.Forms.StockChart.Panel.UserScaleType.Linear
        rdLog.Checked = oPanel.ScaleType = TorneRel.Windows.Forms.StockChart.Panel.UserScaleType.Log
        rdPChange.Checked = oPanel.ScaleType = TorneRel.Windows.Forms.StockChart.Panel.UserScaleType.PChange
        rdPChangeTic.Checked = oPanel.ScaleType = TorneRel.Windows.Forms.StockChart.Panel.UserScaleType.PChangeByTic
        cbTitle.Checked = oPanel.DisplayPanelTitle
        MainChart.ActiveChart.ActivePanelIndex = i
        gbScaleType.Visible = (i = 0)
        btnUp.Visible = (i > 0)
        btnDown.Visible = (i > 0)
    End Sub

    ''' <summary>A tick button ("+" or "-") steps the tick by its step and turns auto-scale off; the chart takes it when bUpdateChart.</summary>
    Private Sub ChangeTextValueTick(ByVal Sender As TextBox, ByVal sType As String, ByVal bUpdateChart As Boolean)
        If Sender.Text = "" OrElse Not IsNumeric(Sender.Text) Then Exit Sub
        Dim nVal As Double = CDbl(Sender.Tag)
        Sender.Text = CStr(If(sType = "+", CDbl(Sender.Text) + nVal, CDbl(Sender.Text) - nVal))
        cbAuto.Checked = False
        If bUpdateChart Then UpdateScale()
    End Sub

    ''' <summary>The selected panel takes the page's scale; a max below the min or a tick not above zero is not taken.</summary>
    Private Sub UpdateScale()
        If Not (IsNumeric(txtMax.Text) AndAlso IsNumeric(txtMin.Text) AndAlso IsNumeric(txtInc.Text) AndAlso IsNumeric(txtIncMajor.Text)) Then Exit Sub
        If CDbl(txtMax.Text) < CDbl(txtMin.Text) OrElse CDbl(txtInc.Text) <= 0 OrElse CDbl(txtIncMajor.Text) <= 0 Then Exit Sub
        Dim scaleType As TorneRel.Windows.Forms.StockChart.Panel.UserScaleType = TorneRel.Windows.Forms.StockChart.Panel.UserScaleType.Linear
        If rdLog.Checked Then
            scaleType = TorneRel.Windows.Forms.StockChart.Panel.UserScaleType.Log
        ElseIf rdPChange.Checked Then
            scaleType = TorneRel.Windows.Forms.StockChart.Panel.UserScaleType.PChange
        ElseIf rdPChangeTic.Checked Then
            scaleType = TorneRel.Windows.Forms.StockChart.Panel.UserScaleType.PChangeByTic
        End If
        MainChart.UpdateScale(CDbl(txtMax.Text), CDbl(txtMin.Text), CDbl(txtInc.Text), CDbl(txtIncMajor.Text), cbAuto.Checked, scaleType)
        MainChart.RefreshDrawingGraph(False)
    End Sub

End Class
