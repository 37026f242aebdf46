' Three tests open a KBANK Graph window with Open, wait for its chart to hold data, then open
' Chart Properties by raising the context menu's item-clicked handler. A 200 ms Windows Forms
' timer polls Application.OpenForms for the settings dialog, then sets or reads its controls and
' closes it. The checks after the click rely on that tick having run before the click call
' returns, as happens when the dialog is shown modally. Values read in the tick are kept in local
' variables, because the form is gone by the time they are checked.
Imports SmartPortal
Imports Xunit

' The chart settings (frmChartSettings) of the Graph window that ModuleWindowTests opens.
Partial Public Class ModuleWindowTests

    ''' <summary>The window's Chart Properties item opens the settings with their controls; a colour chosen there and applied is the chart's.</summary>
    <Fact>
    Public Sub ChartSettingAppliedReachesTheChart()
        ' Every test in this file sets the local cache to the same folder under the temp directory
        ' before its window opens.
        MainConfig.LocalCachePath = IO.Path.Combine(IO.Path.GetTempPath(), "ModuleWindowTests")
        Dim oWindow As ModuleController = Open(FeatureType.Graph, "KBANK")
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        ' The dialog shows values taken from the chart, so the test waits for at least one data
        ' point. On timeout, the program's log becomes the failure message.
        Assert.True(PumpUntil(Function() oChart.ActiveChart.Data.Count > 0), Logs())
        Dim frmSettings As frmChartSettings = Nothing
        ' The dialog cannot be reached from this code while the click call is running, so a tick
        ' on the UI thread finds it instead.
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    frmSettings = Application.OpenForms.OfType(Of frmChartSettings)().FirstOrDefault()
                                    If frmSettings Is Nothing Then Exit Sub
                                    ' The timer is stopped first, so a later tick cannot edit or
                                    ' close a second dialog.
                                    oTimer.Stop()
                                    Try
                                        frmSettings.btnBgColor.BackColor = Color.Navy
                                        ' The Navy background is set on the colour button, and
                                        ' Apply then carries it to the chart.
                                        frmSettings.btnApply.PerformClick()
                                    Catch ex As NullReferenceException
                                        ' A form without its controls: the chart keeps its colour.
                                    End Try
                                    ' The dialog is closed whether or not Apply threw, which lets
                                    ' the click call return.
                                    frmSettings.Close()
                                End Sub
        oTimer.Start()
        ' The item clicked on the window's menu (Mono's PerformClick raises no ItemClicked).
        Dim oMenu As ContextMenuStrip = oWindow.Form.ContextMenuStrip1
        Dim oItem As ToolStripItem = oMenu.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Chart Properties")
        ' This raises the menu's own OnItemClicked through reflection, which then opens the
        ' dialog.
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oMenu, {New ToolStripItemClickedEventArgs(oItem)})
        Assert.True(frmSettings IsNot Nothing, Logs())
        ' Colours are compared by ARGB, so a named Color and the same value as an unnamed Color
        ' count as equal.
        Assert.Equal(Color.Navy.ToArgb(), oChart.ChartBgColor.ToArgb())
    End Sub

    ''' <summary>The settings show each period's load limit, at most its maximum, and fill the controls after them.</summary>
    <Fact>
    Public Sub ChartSettingsShowTheLoadLimits()
        MainConfig.LocalCachePath = IO.Path.Combine(IO.Path.GetTempPath(), "ModuleWindowTests")
        Dim oWindow As ModuleController = Open(FeatureType.Graph, "KBANK")
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.ActiveChart.Data.Count > 0), Logs())
        ' A day limit above the box's first maximum (100000).
        Dim oDay = oChart.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.Day)
        oDay.MaxLoadHistorical = 200000
        ' The dialog has to show 150000 unchanged, so this passes only if the day box's maximum is
        ' raised to the period's 200000 before its value is set.
        oDay.LimitLoadHistorical = 150000
        Dim decDay, decIntraday, decDispYear As Decimal
        Dim frmSettings As frmChartSettings = Nothing
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    frmSettings = Application.OpenForms.OfType(Of frmChartSettings)().FirstOrDefault()
                                    If frmSettings Is Nothing Then Exit Sub
                                    oTimer.Stop()
                                    decDay = frmSettings.numLoadDay.Value
                                    decIntraday = frmSettings.numLoadIntraday.Value
                                    ' The three values are copied here because the form is closed
                                    ' on the next line.
                                    decDispYear = frmSettings.numDispYear.Value
                                    frmSettings.Close()
                                End Sub
        oTimer.Start()
        Dim oMenu As ContextMenuStrip = oWindow.Form.ContextMenuStrip1
        Dim oItem As ToolStripItem = oMenu.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Chart Properties")
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oMenu, {New ToolStripItemClickedEventArgs(oItem)})
        Assert.True(frmSettings IsNot Nothing, Logs())
        Assert.Equal(150000D, decDay)
        ' The intraday limit (300) above its maximum (200) shows the maximum.
        Dim oIntraday = oChart.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.Intraday)
        ' The expected value is computed from the chart's own intraday settings, not written as a
        ' fixed number.
        Assert.Equal(CDec(Math.Min(oIntraday.LimitLoadHistorical, oIntraday.MaxLoadHistorical)), decIntraday)
        Assert.Equal(CDec(oChart.PeriodConfiguration(TorneRel.Windows.Forms.StockChart.Chart.Period.Year).DisplayHistorical), decDispYear)
    End Sub

    ''' <summary>A maximum typed on the Scale page and taken with Enter is the chart's, with auto-scale off.</summary>
    <Fact>
    Public Sub ChartSettingsEnterTakesTheTypedScale()
        MainConfig.LocalCachePath = IO.Path.Combine(IO.Path.GetTempPath(), "ModuleWindowTests")
        Dim oWindow As ModuleController = Open(FeatureType.Graph, "KBANK")
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        Assert.True(PumpUntil(Function() oChart.ActiveChart.Data.Count > 0), Logs())
        Dim frmSettings As frmChartSettings = Nothing
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    frmSettings = Application.OpenForms.OfType(Of frmChartSettings)().FirstOrDefault()
                                    If frmSettings Is Nothing Then Exit Sub
                                    oTimer.Stop()
                                    frmSettings.txtMin.Text = "100"
                                    frmSettings.txtInc.Text = "1"
                                    frmSettings.txtIncMajor.Text = "5"
                                    ' With min 100, minor step 1 and major step 5, the maximum is
                                    ' typed as 120.
                                    frmSettings.txtMax.Text = "120"
                                    ' Only the max box receives the Enter key-up, and that is the
                                    ' key that makes the page take the scale typed on it.
                                    GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frmSettings.txtMax, {New KeyEventArgs(Keys.Enter)})
                                    frmSettings.Close()
                                End Sub
        oTimer.Start()
        Dim oMenu As ContextMenuStrip = oWindow.Form.ContextMenuStrip1
        Dim oItem As ToolStripItem = oMenu.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Chart Properties")
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oMenu, {New ToolStripItemClickedEventArgs(oItem)})
        Assert.True(frmSettings IsNot Nothing, Logs())
        ' The chart's active panel takes the page's scale (StockChart.UpdateScale).
        Dim oPanel = If(oChart.ActiveChart.ActivePanel, oChart.ActiveChart.Panels(0))
        ' 120 is the typed maximum. If the chart has no active panel, the first panel is checked
        ' instead.
        Assert.Equal(120.0, oPanel.PanelMax)
        Assert.False(oPanel.AutoScale)
    End Sub

End Class
