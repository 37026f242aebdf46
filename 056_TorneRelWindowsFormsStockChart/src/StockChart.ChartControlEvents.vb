' Handles the events raised by the hosted AxStockChartX1 charting control: series selection and
' hover, resizing, key presses, clicks, control errors and right-button presses. Series names that
' start with "@" are indicator series. Selecting or hovering one updates ActiveChart's indicator
' state and sets the context-menu items from the indicator's Technical object and the
' ChartPermission flags. A right-click on a panel box sets ActivePanelIndex and then calls
' ShowMenuChart, which rebuilds the menu from that state and promotes any hovered indicator to the
' active one. The two key handlers share the usingKeyUpDown flag so that neither runs inside the
' other, and most handlers log exceptions through AddErrorToLog rather than letting them escape.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports Microsoft.Win32
Imports TorneRel.LogDataPoint.Ds
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.TechnicalAnalysis.Technical
Imports TorneRel.Libraries.Serialization.Graph
Imports System.Drawing.Printing
Imports TorneRel.Libraries.WebServiceAPI


Partial Public Class StockChart
    Inherits UserControl

    ''' <summary>
    ''' Sets up the context menu for a clicked series. The remove-symbol and alert items are
    ''' switched off first, so each branch below only turns on what applies to the clicked series.
    ''' An empty series name makes Substring throw, and the Catch below logs it.
    ''' </summary>
    Private Sub AxStockChartX1_SelectSeries(ByVal sender As System.Object, ByVal e As AxSTOCKCHARTXLib._DStockChartXEvents_SelectSeriesEvent) Handles AxStockChartX1.SelectSeries

        Try
            ContextChart_RemoveSymbol.Visible = False
            ContextChart_RemoveSymbol.Enabled = False
            ContextChart_AlertSimulate.Enabled = False
            ' Names starting with "@" take the indicator path. SelectSerie is relied on to set
            ' ActiveIndicator, which every following line reads.
            If e.name.Substring(0, 1) = "@" Then
                ActiveChart.SelectSerie(e.name)
                ' The stored index is the indicator's position in ActiveChart.Indicators, or -1 if
                ' IndexOf does not find it.
                ActiveChart.SelectedIndicatorIndex = ActiveChart.Indicators.IndexOf(ActiveChart.ActiveIndicator)
                ContextChart_RemoveIndicator.Text = String.Format("{0} '{1}' ", STR_REMOVE_INDICATOR, ActiveChart.ActiveIndicator.Name)
                ' The active panel comes from the control's lookup by series name, so it follows
                ' the panel the clicked indicator sits on.
                ActiveChart.ActivePanelIndex = AxStockChartX1.GetPanelBySeriesName(e.name)
                ContextChart_RemoveIndicator.Enabled = True
                ContextChart_RemoveIndicator.Visible = True

                ' The Simulate item can be used only when the indicator supports simulation, and
                ' it then shows the indicator's current Simulation flag.
                If DirectCast(ActiveChart.ActiveIndicator.ObjProperty, Technical).SupportSimulation Then
                    ContextChart_Simulate.Enabled = True
                    ContextChart_Simulate.Checked = DirectCast(ActiveChart.ActiveIndicator.ObjProperty, Technical).Simulation
                Else
                    ContextChart_Simulate.Enabled = False
                    ContextChart_Simulate.Checked = False
                End If

                ' The alert item has three states: if the indicator supports alerts and the
                ' permission allows it, the item is enabled and checked from Alert. If alerts are
                ' supported but not permitted, it is disabled, still shows the current Alert value
                ' and has the "(Optional)" label. If alerts are not supported, it is disabled and
                ' unchecked.
                If DirectCast(ActiveChart.ActiveIndicator.ObjProperty, Technical).SupportAlert Then
                    If ChartPermission.EnabledAlertSimulate Then
                        ContextChart_AlertSimulate.Enabled = True
                        ContextChart_AlertSimulate.Checked = DirectCast(ActiveChart.ActiveIndicator.ObjProperty, Technical).Alert
                        ContextChart_AlertSimulate.Text = STR_ALERT_SIMULATE
                    Else
                        ContextChart_AlertSimulate.Enabled = False
                        ContextChart_AlertSimulate.Checked = DirectCast(ActiveChart.ActiveIndicator.ObjProperty, Technical).Alert
                        ContextChart_AlertSimulate.Text = "Alert Simulate (Optional)"
                    End If
                Else
                    ContextChart_AlertSimulate.Enabled = False
                    ContextChart_AlertSimulate.Checked = False
                    ContextChart_AlertSimulate.Text = STR_ALERT_SIMULATE
                End If


                ' When signal price is supported, the checkmark always mirrors DisplaySignalPrice,
                ' even if the permission keeps the item disabled. SignalPriceList is disabled when
                ' the permission is off or support is missing, and it is left as it was when
                ' permitted.
                If DirectCast(ActiveChart.ActiveIndicator.ObjProperty, Technical).SupportSignalPrice Then
                    If ChartPermission.EnabledSignalPrice Then
                        ContextChart_SignalPrice.Enabled = True
                        ContextChart_SignalPrice.Text = STR_FORECAST_SIGNAL
                    Else
                        ContextChart_SignalPrice.Enabled = False
                        ContextChart_SignalPriceList.Enabled = False
                        ContextChart_SignalPrice.Text = "Forecast Signal (Optional)"
                    End If
                    ContextChart_SignalPrice.Checked = DirectCast(ActiveChart.ActiveIndicator.ObjProperty, Technical).DisplaySignalPrice
                Else
                    ContextChart_SignalPrice.Enabled = False
                    ContextChart_SignalPrice.Checked = False
                    ContextChart_SignalPrice.Text = STR_FORECAST_SIGNAL
                    ContextChart_SignalPriceList.Enabled = False
                End If
                ' Only the enabled state and the label of the best-case item are set here, never
                ' its Checked state.
                If DirectCast(ActiveChart.ActiveIndicator.ObjProperty, Technical).SupportBestCase Then
                    If ChartPermission.EnabledBestCaseSimulate Then
                        ContextChart_BestCase.Enabled = True
                        ContextChart_BestCase.Text = STR_BESTCASE_SIMULATE
                    Else
                        ContextChart_BestCase.Enabled = False
                        ContextChart_BestCase.Text = "Best Case Simulate (Optional)"
                    End If
                Else
                    ContextChart_BestCase.Enabled = False
                    ContextChart_BestCase.Text = STR_BESTCASE_SIMULATE
                End If
            Else
                ' A non-indicator series clears the selected serie and falls back to the first
                ' panel, which the later menu logic treats as the main price panel.
                ActiveChart.ActiveSerie = Nothing
                ActiveChart.ActivePanel = ActiveChart.Panels.Item(0)
                ContextChart_RemoveIndicator.Enabled = False
                ContextChart_RemoveIndicator.Visible = False
                ContextChart_RemoveIndicator.Text = STR_REMOVE_INDICATOR
                ' Removing a symbol is only offered when more than one symbol is loaded and the
                ' clicked series is one of its price fields. For example, "ABC.close" splits into
                ' "ABC", which is selected and shown as "Remove 'ABC'". If a symbol itself
                ' contains a dot, only the part before the first dot is used.
                If ActiveChart.Symbols.Count > 1 Then
                    If (e.name.IndexOf(".close") <> -1 OrElse e.name.IndexOf(".open") <> -1 OrElse e.name.IndexOf(".high") <> -1 OrElse e.name.IndexOf(".low") <> -1) Then
                        ContextChart_RemoveSymbol.Enabled = True
                        ContextChart_RemoveSymbol.Visible = True
                        Dim sym() As String
                        sym = e.name.Split(".")
                        ActiveChart.SelectSymbol(sym(0))
                        ContextChart_RemoveSymbol.Text = String.Format("{0} '{1}'", STR_REMOVE, sym(0))
                    End If
                End If
            End If
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the value from GetErrorLineNumber.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The hover counterpart of SelectSeries. It records the indicator under the mouse in
    ''' ActiveOverIndicator instead of ActiveIndicator, and ShowMenuChart later promotes it to the
    ''' active indicator.
    ''' </summary>
    Private Sub AxStockChartX1_SerieOvered(ByVal sender As System.Object, ByVal e As AxSTOCKCHARTXLib._DStockChartXEvents_SeriesOveredEvent) Handles AxStockChartX1.SeriesOvered
        Try
            If e.name.Substring(0, 1) = "@" Then
                ActiveChart.OverSerie(e.name)
                ' OverSerie can leave ActiveOverIndicator as Nothing, for example when the name
                ' matches no indicator. The remove item is then hidden and its label reset.
                If ActiveChart IsNot Nothing AndAlso ActiveChart.ActiveOverIndicator IsNot Nothing Then
                    ContextChart_RemoveIndicator.Text = String.Format("{0} '{1}' ", STR_REMOVE_INDICATOR, ActiveChart.ActiveOverIndicator.Name)
                    ActiveChart.ActivePanelIndex = AxStockChartX1.GetPanelBySeriesName(e.name)
                    ContextChart_RemoveIndicator.Enabled = True
                    ContextChart_RemoveIndicator.Visible = True
                Else
                    ContextChart_RemoveIndicator.Enabled = False
                    ContextChart_RemoveIndicator.Visible = False
                    ContextChart_RemoveIndicator.Text = STR_REMOVE_INDICATOR
                End If
            Else
                ' Moving over a non-indicator series clears the hovered indicator and resets the
                ' active panel to the first one.
                ActiveChart.ActiveOverIndicator = Nothing
                ActiveChart.ActivePanel = ActiveChart.Panels.Item(0)
                ContextChart_RemoveIndicator.Enabled = False
                ContextChart_RemoveIndicator.Visible = False
                ContextChart_RemoveIndicator.Text = STR_REMOVE_INDICATOR
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' After the user drags a panel boundary, the control's new height is kept in HeightTemp,
    ''' ChartLoading is cleared and UpdatePanel(False) redraws the panels. Exit Try leaves the inner
    ''' block once this succeeds.
    ''' </summary>
    Private Sub AxStockChartX1_ResizePanelComplete(sender As Object, e As EventArgs) Handles AxStockChartX1.ResizePanelComplete
        Try
            Try
                HeightTemp = AxStockChartX1.Height
                AxStockChartX1.ChartLoading = False
                UpdatePanel(False)
                Exit Try
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            End Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same redraw as after a panel resize, but HeightTemp is not updated here.
    ''' </summary>
    Private Sub AxStockChartX1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxStockChartX1.Resize
        Try
            AxStockChartX1.ChartLoading = False

            UpdatePanel(False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Builds and shows the chart context menu from ActiveChart's current symbols, indicators,
    ''' selected serie, hovered indicator and active panel. It is called after ActivePanelIndex has
    ''' been set by the right-click handler, and then raises Actived.
    ''' </summary>
    Private Sub ShowMenuChart()
        Try
            ' Adding indicators is allowed with a single symbol, or in compare mode when the
            ' permission allows it and the compare limit is positive. Otherwise the add, simulate
            ' and signal items are disabled in the Else branch below.
            If ActiveChart.Symbols.Count = 1 OrElse (ActiveChart.ChartPermission.AllowAddIndicatorCompareMode AndAlso ActiveChart.ChartPermission.LimitCompareSymbol > 0) Then
                ' On the first panel with no selected serie, both add items are shown and simulate
                ' and signal are reset to unchecked and disabled. Their labels are still set from
                ' the permission flags.
                If ActiveChart.ActivePanelIndex = 0 AndAlso (ActiveChart.ActiveSerie Is Nothing) Then
                    ContextChart_AddIndicator.Visible = True
                    ContextChart_AddIndicatorMoving.Visible = True
                    ContextChart_AddIndicator.Text = "Add Indicator to new Panel"
                    ContextChart_AddIndicatorMoving.Text = "Add Indicator to this Panel"
                    ContextChart_Simulate.Checked = False
                    ContextChart_Simulate.Enabled = False
                    ContextChart_SignalPrice.Checked = False
                    ContextChart_SignalPrice.Enabled = False
                    If ChartPermission.EnabledSignalPrice Then
                        ContextChart_SignalPrice.Text = STR_FORECAST_SIGNAL
                    Else
                        ContextChart_SignalPrice.Text = "Forecast Signal (Optional)"
                    End If

                    If ChartPermission.EnabledAlertSimulate Then
                        ContextChart_AlertSimulate.Text = STR_ALERT_SIMULATE
                    Else
                        ContextChart_AlertSimulate.Text = "Alert Simulate (Optional)"
                    End If

                    If ChartPermission.EnabledBestCaseSimulate Then
                        ContextChart_BestCase.Text = STR_BESTCASE_SIMULATE
                    Else
                        ContextChart_BestCase.Text = "Best Case Simulate (Optional)"
                    End If
                ElseIf ActiveChart.ActiveSerie Is Nothing Then
                    ContextChart_AddIndicator.Text = "Add Indicator to new Panel"
                    ContextChart_AddIndicatorMoving.Text = "Add Indicator to this Panel"
                Else
                    ' With a serie selected, only the "this panel" item changes: it names that
                    ' serie as the indicator's source.
                    ContextChart_AddIndicatorMoving.Text = String.Format("Add Indicator(Source:{0}) to this Panel", ActiveChart.ActiveSerie.DisplayName)
                End If

                If ChartPermission.EnabledSignalPrice Then
                    Dim bShowedSignal As Boolean = False
                    For Each indicator As Indicator In ActiveChart.Indicators
                        Dim objT As Technical = DirectCast(indicator.ObjProperty, Technical)
                        If objT.SupportSignalPrice Then
                            If objT.DisplaySignalPrice Then
                                bShowedSignal = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            Else
                ' Compare mode without indicator permission: every add and signal action is
                ' disabled, and the signal label still follows the permission.
                ContextChart_AddIndicator.Enabled = False
                ContextChart_AddIndicatorMoving.Enabled = False
                ContextChart_Simulate.Enabled = False
                ContextChart_SignalPrice.Enabled = False
                If ChartPermission.EnabledSignalPrice Then
                    ContextChart_SignalPrice.Text = STR_FORECAST_SIGNAL
                Else
                    ContextChart_SignalPrice.Text = "Forecast Signal (Optional)"
                End If

                ContextChart_SignalPriceList.Enabled = False
            End If
            ' With no indicators there is nothing to remove or analyse, so those items and the
            ' signal item are disabled.
            If ActiveChart.Indicators.Count = 0 Then
                ContextChart_RemoveAllIndicators.Enabled = False
                ContextChart_SimulateAnalysis.Enabled = False
                ContextChart_SignalPrice.Enabled = False
                If ChartPermission.EnabledSignalPrice Then
                    ContextChart_SignalPrice.Text = STR_FORECAST_SIGNAL
                Else
                    ContextChart_SignalPrice.Text = "Forecast Signal (Optional)"
                End If
            Else
                ContextChart_RemoveAllIndicators.Enabled = True
                ' The same item means "Remove All Indicators" on the first panel and "Remove
                ' Panel" on any other panel.
                If ActiveChart.ActivePanel.Index = 0 Then
                    ContextChart_RemoveAllIndicators.Text = "Remove All Indicators"
                Else
                    ContextChart_RemoveAllIndicators.Text = "Remove Panel"
                End If
                'SimulateAnalysis sẽ enable khi có indicator thuộc nhóm FundametalAnalysis hoặc đang Simulation
                Dim bEnable As Boolean = False
                ' The loop stops at the first indicator that qualifies, so one
                ' fundamental-analysis or simulating indicator is enough to enable the analysis
                ' item.
                For Each ind As Indicator In ActiveChart.Indicators
                    If ind.ObjProperty.Group = TorneRel.Libraries.TechnicalAnalysis.Technical.GroupTypes.FundamentalAnalysis OrElse (DirectCast(ind.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical).SupportSimulation _
                         AndAlso DirectCast(ind.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical).Simulation) Then
                        bEnable = True
                        Exit For
                    End If
                Next
                ContextChart_SimulateAnalysis.Enabled = bEnable
            End If

            ' The remove dropdown is rebuilt on every opening, so items and their Click handlers
            ' from an earlier opening do not carry over.
            ContextChart_RemoveIndicator.DropDownItems.Clear()
            If ActiveChart.ActiveSerie Is Nothing Then
                If ActiveChart.Indicators.Count > 0 Then
                    ' Each indicator gets at most one item if any of its series lies on the active
                    ' panel. The inner Exit For stops a multi-series indicator being listed twice.
                    ' For example, with indicators [MA on panel 0, MACD with three series on panel
                    ' 1] and panel 1 active, there is one item "MACD" with Tag 1, its index in
                    ' ActiveChart.Indicators.
                    For i As Int32 = 0 To ActiveChart.Indicators.Count - 1
                        For j As Int32 = 0 To ActiveChart.Indicators(i).Series.Count - 1
                            If ActiveChart.ActivePanelIndex = ActiveChart.Indicators(i).Series(j).Panel.Index Then
                                ContextChart_RemoveIndicator.Text = STR_REMOVE_INDICATOR
                                Dim objItem As ToolStripItem = ContextChart_RemoveIndicator.DropDownItems.Add(String.Format("{0}", ActiveChart.Indicators(i).Name))
                                objItem.Tag = i
                                AddHandler objItem.Click, AddressOf ContextChart_RemoveIndicatorDropDown_Click
                                ContextChart_RemoveIndicator.Enabled = True
                                ContextChart_RemoveIndicator.Visible = True
                                Exit For
                            End If
                        Next
                    Next
                End If
                ' If no indicator lives on the active panel, the remove item is hidden rather than
                ' shown empty.
                If ContextChart_RemoveIndicator.DropDownItems.Count = 0 Then
                    ContextChart_RemoveIndicator.Visible = False
                End If
            End If

            ' A hovered indicator becomes the active and selected one, so menu actions work on
            ' what is under the mouse. Without one, the selection is fully cleared and the index
            ' set to -1.
            If ActiveChart.ActiveOverIndicator IsNot Nothing Then
                ActiveChart.ActiveIndicator = ActiveChart.ActiveOverIndicator
                ActiveChart.SelectedIndicatorIndex = ActiveChart.Indicators.IndexOf(ActiveChart.ActiveOverIndicator)
            Else
                ActiveChart.ActiveIndicator = Nothing
                ActiveChart.ActiveSerie = Nothing
                ActiveChart.SelectedIndicatorIndex = -1
            End If
            ' The menu opens 10 pixels to the right of the cursor, and only while the tool menu is
            ' not showing.
            If ContextTool.Visible = False Then
                ContextChart.Show(MousePosition.X + 10, MousePosition.Y)
            End If

            RaiseEvent Actived()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Right-press on a panel box. It is ignored while PointLineChangeStat is set. The panel from
    ''' the event must be made active before ShowMenuChart, because the menu is built from
    ''' ActivePanelIndex.
    ''' </summary>
    Private Sub AxStockChartX1_OnBoxRButtonDown(ByVal sender As Object, ByVal e As AxSTOCKCHARTXLib._DStockChartXEvents_OnBoxRButtonDownEvent) Handles AxStockChartX1.OnBoxRButtonDown
        Try
            If PointLineChangeStat = True Then
                Exit Sub
            End If
            ActiveChart.ActivePanelIndex = e.panel
            ShowMenuChart()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' usingKeyUpDown is shared with OnKeyUp and set before any work, so a key event raised during
    ''' this handler returns at once. Every branch and the Catch reset it, so a failure cannot block
    ''' later key handling.
    ''' </summary>
    Private Sub AxStockChartX1_OnKeyDown(ByVal sender As Object, ByVal e As AxSTOCKCHARTXLib._DStockChartXEvents_OnKeyDownEvent) Handles AxStockChartX1.OnKeyDown
        Try
            If usingKeyUpDown = True Then
                Exit Sub
            End If
            usingKeyUpDown = True
            ' Every key goes to UserKeyDown, and an open data-point window is refreshed to match.
            UserKeyDown(e.nChar, e.nFlags, e.nRepCnt)
            If frmDataPoint IsNot Nothing Then
                frmDataPoint.RefreshPanel()
            End If
            ' Enter opens the news or activity for the current bar. Both the date and the
            ' indicator value are read at index GetCurrentRecord - 1, so with current record 5
            ' both come from item 4.
            If e.nChar = 13 Then
                Dim objIND As Indicator = Nothing
                Dim isEventNews As Boolean = False
                objIND = ActiveChart.GetIndicatorBySymbol("NEWS")
                If objIND IsNot Nothing Then
                    Dim rs As Recordset = ActiveChart.Data.Item(0).GetRecordSet
                    Dim sDate As String = rs.GetField("Date").Items(AxStockChartX1.GetCurrentRecord - 1)
                    Dim sNews As String = DirectCast(objIND.ObjProperty, Technical).CalculateFields.Item("News").Items(AxStockChartX1.GetCurrentRecord - 1)
                    ' A value equal to Technical.NULL_VALUE means the bar has no news. A value
                    ' that CDbl cannot parse throws and lands in the Catch.
                    If CDbl(sNews) <> Technical.NULL_VALUE Then
                        ' When NEWS fires, the HOTNEWS and EXCLUSIVE checks are skipped. ACTIVITY
                        ' is checked in every case.
                        RaiseEvent OpenNews(ActiveChart.Symbols.Item(0), sDate, sDate, "")
                        isEventNews = True
                    End If
                End If
                'Hotnews
                If isEventNews = False Then
                    ' HOTNEWS and EXCLUSIVE are checked independently, so one bar can raise
                    ' OpenNews twice, once with each fixed fourth argument.
                    objIND = ActiveChart.GetIndicatorBySymbol("HOTNEWS")
                    If objIND IsNot Nothing Then
                        Dim rs As Recordset = ActiveChart.Data.Item(0).GetRecordSet
                        Dim sDate As String = rs.GetField("Date").Items(AxStockChartX1.GetCurrentRecord - 1)
                        Dim sHotNews As String = DirectCast(objIND.ObjProperty, Technical).CalculateFields.Item("Hotnews").Items(AxStockChartX1.GetCurrentRecord - 1)
                        If CDbl(sHotNews) <> Technical.NULL_VALUE Then
                            RaiseEvent OpenNews(ActiveChart.Symbols.Item(0), sDate, sDate, "6700")
                        End If
                    End If
                    'Exclusive
                    objIND = ActiveChart.GetIndicatorBySymbol("EXCLUSIVE")
                    If objIND IsNot Nothing Then
                        Dim rs As Recordset = ActiveChart.Data.Item(0).GetRecordSet
                        Dim sDate As String = rs.GetField("Date").Items(AxStockChartX1.GetCurrentRecord - 1)
                        Dim sExclusive As String = DirectCast(objIND.ObjProperty, Technical).CalculateFields.Item("Exclusive").Items(AxStockChartX1.GetCurrentRecord - 1)
                        If CDbl(sExclusive) <> Technical.NULL_VALUE Then
                            RaiseEvent OpenNews(ActiveChart.Symbols.Item(0), sDate, sDate, "7300")
                        End If
                    End If
                End If
                'Activity
                objIND = ActiveChart.GetIndicatorBySymbol("ACTIVITY")
                If objIND IsNot Nothing Then
                    Dim rs As Recordset = ActiveChart.Data.Item(0).GetRecordSet
                    Dim sDate As String = rs.GetField("Date").Items(AxStockChartX1.GetCurrentRecord - 1)
                    Dim sActivity As String = DirectCast(objIND.ObjProperty, Technical).CalculateFields.Item("Activity").Items(AxStockChartX1.GetCurrentRecord - 1)
                    If CDbl(sActivity) <> Technical.NULL_VALUE Then
                        RaiseEvent OpenActivity(ActiveChart.Symbols.Item(0), sDate, sDate)
                    End If
                End If
                usingKeyUpDown = False
            ElseIf e.nChar >= 48 AndAlso e.nChar <= 57 OrElse (e.nChar >= 65 AndAlso e.nChar <= 90) Then '"0"->"9" , "A"->"Z" 
                m_MouseWheel = True
                cmbSymbol.Visible = True
                cmbSymbol.Focus()
                Dim st As String = Chr(e.nChar)
                cmbSymbol.Text = st.ToLower
                cmbSymbol.SelectionStart = 1
                m_MouseWheel = False
                usingKeyUpDown = False
            Else
                usingKeyUpDown = False
            End If

        Catch ex As Exception
            usingKeyUpDown = False
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A left click hides the tool menu before passing the click on through AxMouseClick.
    ''' </summary>
    Private Sub AxStockChartX1_OnClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxStockChartX1.OnClick
        Try
            ContextTool.Hide()
            RaiseEvent AxMouseClick()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Errors from the control are forwarded with a fixed source name. There is no Try here, so
    ''' this handler does not use AddErrorToLog.
    ''' </summary>
    Private Sub AxStockChartX1_OnError(ByVal sender As Object, ByVal e As AxSTOCKCHARTXLib._DStockChartXEvents_OnErrorEvent) Handles AxStockChartX1.OnError
        RaiseEvent SendErrorMsg("AxStockChartX_OnError", e.description)
    End Sub

    ''' <summary>
    ''' Shares the usingKeyUpDown guard with OnKeyDown. Key codes 33, 34, 37, 38, 39, 40, 45 and 46
    ''' (Windows virtual keys for page, arrow, Insert and Delete) reach UserKeyDown only from
    ''' OnKeyDown. Every other key is passed on from both the down and the up event.
    ''' </summary>
    Private Sub AxStockChartX1_OnKeyUp(ByVal sender As Object, ByVal e As AxSTOCKCHARTXLib._DStockChartXEvents_OnKeyUpEvent) Handles AxStockChartX1.OnKeyUp
        Try
            If usingKeyUpDown = True Then
                Exit Sub
            End If
            usingKeyUpDown = True
            If e.nChar <> 37 AndAlso e.nChar <> 39 AndAlso e.nChar <> 46 AndAlso e.nChar <> 33 AndAlso e.nChar <> 34 _
                AndAlso e.nChar <> 45 AndAlso e.nChar <> 40 AndAlso e.nChar <> 38 Then
                UserKeyDown(e.nChar, e.nFlags, e.nRepCnt)
            End If

            If frmDataPoint IsNot Nothing Then
                frmDataPoint.RefreshPanel()
            End If
            usingKeyUpDown = False
        Catch ex As Exception
            usingKeyUpDown = False
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when ControlState is Idle. The panel under the last mouse move becomes both the
    ''' mouse-down panel and the active panel, and the current record is stored before the press
    ''' position decides what opens.
    ''' </summary>
    Private Sub AxStockChartX1_OnRButtonDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxStockChartX1.OnRButtonDown
        Try
            Try

                If ControlState = ControlStates.Idle Then
                    ActiveChart.MouseState = Chart.MouseStateType.RightMouseDown
                    Queue.GetDeQueue = False
                    ActiveChart.CurrentPanelMouseDown = ActiveChart.CurrentPanelMouseMove
                    ActiveChart.ActivePanelIndex = ActiveChart.CurrentPanelMouseDown
                    ActiveChart.CurrentRecord = AxStockChartX1.GetCurrentRecord
                    ' A press to the right of the Y-scale position raises openScaleY for the
                    ' active panel and gives focus back to the chart.
                    If ActiveChart.MouseX > AxStockChartX1.GetXScalePosition AndAlso ActiveChart.MouseState <> Chart.MouseStateType.Zooming Then
                        ActiveChart.ActivePanelIndex = ActiveChart.CurrentPanelMouseMove
                        If modeTablet = False Then
                            RaiseEvent openScaleY()
                        Else
                            RaiseEvent openScaleY()
                        End If
                        AxStockChartX1.Focus()
                        ActiveChart.MouseState = Chart.MouseStateType.Idle
                    ElseIf ActiveChart.MouseY > AxStockChartX1.Height - 22 AndAlso ActiveChart.MouseY < AxStockChartX1.Height Then
                        RaiseEvent openScaleX()
                    Else
                        ' Any other press point is kept in LastPointMoudeXR and LastPointMoudeYR.
                        LastPointMoudeXR = ActiveChart.MouseX
                        LastPointMoudeYR = ActiveChart.MouseY
                        ActiveChart.MouseState = Chart.MouseStateType.Zooming
                    End If
                End If
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            End Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        Finally
            ' Whatever path was taken, the handler always ends with both the chart's mouse state
            ' and ControlState set back to Idle.
            ActiveChart.MouseState = Chart.MouseStateType.Idle
            ControlState = ControlStates.Idle
        End Try
    End Sub
End Class
