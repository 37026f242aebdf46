' Seeds the per-period load and display settings, builds a semicolon-delimited snapshot of the
' latest bars and indicator values, and handles menu, timer and visibility events that lead to
' chart redraws. Redrawing goes through RefreshDrawingGraph: it checks parent visibility, startup
' and timer state, the drawing-timeout timer and template loading, then applies pending indicator
' refreshes via RefreshSnapOptimze and repaints via UpdateAX. RefreshSnapOptimze reads the
' doRefreshIndi, dobNewRecord, doChangedOHLC and doChangedVolValue flags and clears them after one
' pass. Errors in these methods are logged through AddErrorToLog with type, method, message and
' line number instead of being rethrown.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Text
Imports TorneRel.Libraries.Serialization.Graph
Imports TorneRel.Libraries
Imports Newtonsoft.Json.Linq
Imports System.Threading
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Replaces the contents of ChartPermission.PeriodConfigs with seven fixed PeriodConfig entries
    ''' keyed 1 through 7. Clearing first means a repeated call starts from an empty collection
    ''' rather than adding onto earlier entries. Every entry counts its displayed history in
    ''' Records. Entries 4, 6 and 7 load history in YearUnit, and the rest use DayUnit. Entry 1 is
    ''' the only one drawn as a Line; the others use Candle.
    ''' </summary>
    Public Sub InitialPeriodConfig()
        Try
            If Me.ChartPermission.PeriodConfigs.Count > 0 Then
                Me.ChartPermission.PeriodConfigs.Clear()
            End If

            Dim config As PeriodConfig
            config = New PeriodConfig
            With config
                ' Entry 1 displays 50 records and loads 3 day units. Its LimitLoadHistorical of
                ' 300 is above its MaxLoadHistorical of 200, and the same holds for entry 5 (100
                ' against 50).
                .DisplayHistorical = 50
                .DisplayHistoricalUnit = PeriodConfig.PeriodUnits.Records
                .LoadHistorical = 3
                .LoadHistoricalUnit = PeriodConfig.PeriodUnits.DayUnit
                .LimitLoadHistorical = 300
                .LimitLoadCompressHistorical = 50
                .MaxLoadHistorical = 200
                .PeriodPriceStyle = PriceStyle.PriceStyles.Line
                .PriceStyleInitialed = True
            End With
            ' Each entry gets a new PeriodConfig instance, so later changes to one key's settings
            ' do not alter another's.
            Me.ChartPermission.PeriodConfigs.Add(1, config)

            config = New PeriodConfig
            With config
                .DisplayHistorical = 60
                .DisplayHistoricalUnit = PeriodConfig.PeriodUnits.Records
                .LoadHistorical = 5
                .LoadHistoricalUnit = PeriodConfig.PeriodUnits.DayUnit
                .LimitLoadHistorical = 400
                .LimitLoadCompressHistorical = 40
                .MaxLoadHistorical = 2000
                .PeriodPriceStyle = PriceStyle.PriceStyles.Candle
                .PriceStyleInitialed = True
            End With
            Me.ChartPermission.PeriodConfigs.Add(2, config)


            ' Entry 3 loads the largest day-based history, 250 day units, and displays 100
            ' records.
            config = New PeriodConfig
            With config
                .DisplayHistorical = 100
                .DisplayHistoricalUnit = PeriodConfig.PeriodUnits.Records
                .LoadHistorical = 250
                .LoadHistoricalUnit = PeriodConfig.PeriodUnits.DayUnit
                .LimitLoadHistorical = 200
                .LimitLoadCompressHistorical = 50
                .MaxLoadHistorical = 400
                .PeriodPriceStyle = PriceStyle.PriceStyles.Candle
                .PriceStyleInitialed = True
            End With
            Me.ChartPermission.PeriodConfigs.Add(3, config)


            config = New PeriodConfig
            With config
                .DisplayHistorical = 100
                .DisplayHistoricalUnit = PeriodConfig.PeriodUnits.Records
                .LoadHistorical = 10
                .LoadHistoricalUnit = PeriodConfig.PeriodUnits.YearUnit
                .LimitLoadHistorical = 400
                .LimitLoadCompressHistorical = 40
                .MaxLoadHistorical = 2000
                .PeriodPriceStyle = PriceStyle.PriceStyles.Candle
                .PriceStyleInitialed = True
            End With
            Me.ChartPermission.PeriodConfigs.Add(4, config)


            config = New PeriodConfig
            With config
                .DisplayHistorical = 40
                .DisplayHistoricalUnit = PeriodConfig.PeriodUnits.Records
                .LoadHistorical = 10
                .LoadHistoricalUnit = PeriodConfig.PeriodUnits.DayUnit
                .LimitLoadHistorical = 100
                .LimitLoadCompressHistorical = 50
                .MaxLoadHistorical = 50
                .PeriodPriceStyle = PriceStyle.PriceStyles.Candle
                .PriceStyleInitialed = True
            End With
            Me.ChartPermission.PeriodConfigs.Add(5, config)

            config = New PeriodConfig
            With config
                .DisplayHistorical = 70
                .DisplayHistoricalUnit = PeriodConfig.PeriodUnits.Records
                .LoadHistorical = 50
                .LoadHistoricalUnit = PeriodConfig.PeriodUnits.YearUnit
                .LimitLoadHistorical = 200
                .LimitLoadCompressHistorical = 20
                .MaxLoadHistorical = 2000
                .PeriodPriceStyle = PriceStyle.PriceStyles.Candle
                .PriceStyleInitialed = True
            End With
            Me.ChartPermission.PeriodConfigs.Add(6, config)


            ' Entry 7 uses 10 for display count, load amount, limit and compress limit, with a
            ' MaxLoadHistorical of 2000.
            config = New PeriodConfig
            With config
                .DisplayHistorical = 10
                .DisplayHistoricalUnit = PeriodConfig.PeriodUnits.Records
                .LoadHistorical = 10
                .LoadHistoricalUnit = PeriodConfig.PeriodUnits.YearUnit
                .LimitLoadHistorical = 10
                .LimitLoadCompressHistorical = 10
                .MaxLoadHistorical = 2000
                .PeriodPriceStyle = PriceStyle.PriceStyles.Candle
                .PriceStyleInitialed = True
            End With
            Me.ChartPermission.PeriodConfigs.Add(7, config)


        Catch ex As Exception
            ' If an Add fails, the entries added before it remain in the collection and the rest
            ' are skipped.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the chart properties dialog; the handler does nothing else with the menu item.
    ''' </summary>
    Private Sub ShowSerieNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowSerieNameToolStripMenuItem.Click
        Try

            ShowChartPropertiesDialog()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds "Key=Value;" pairs for the first data source: the symbol(s), then timestamps,
    ''' Open/High/Low/Close and every indicator serie for the last bar and up to RTDPrevLimit
    ''' earlier bars. Suffix -i means i bars back, at index GetRecordCount-(i+1). Example: 5 records
    ''' and RTDPrevLimit 2 give Timestamp from index 4, Timestamp-1 from 3 and Timestamp-2 from 2.
    ''' With 2 records, only i=1 passes the GetRecordCount &gt; i check.
    ''' </summary>
    Public Function GetLastRecordString() As String
        Dim sText As New StringBuilder
        Dim intTotalRecord As Integer
        ' The look-back count comes from the chart, so the number of "-i" keys can vary from chart
        ' to chart.
        intTotalRecord = ActiveChart.RTDPrevLimit
        Try
            ' With several symbols the keys are numbered Symbol1..SymbolN, mapping 1-based s to
            ' Symbols.Item(s-1). A single symbol uses the plain "Symbol=" key.
            If ActiveChart.Symbols.Count > 1 Then
                For s As Integer = 1 To ActiveChart.Symbols.Count
                    sText.Append("Symbol" & s & "=").Append(ActiveChart.Symbols.Item(s - 1)).Append(";")
                Next
            Else
                sText.Append("Symbol=").Append(ActiveChart.Symbols.Item(0)).Append(";")
            End If

            Dim objDatabase As Database = Nothing
            Dim objRecordSet As Recordset = Nothing
            ' Only the first entry of ActiveChart.Data is read, so all prices and the record count
            ' come from that database.
            objDatabase = ActiveChart.Data.Item(0)
            objRecordSet = objDatabase.GetRecordSet()
            ' Minute and Intraday periods include the time of day in timestamps. All other periods
            ' format the date only.
            If ActiveChart.PeriodType = Chart.Period.Minute OrElse ActiveChart.PeriodType = Chart.Period.Intraday Then
                sText.Append("Timestamp=" & Format(CDate(objRecordSet.GetField("Date").Items.Item(objDatabase.GetRecordCount - 1)), "dd/MM/yy HH:mm:ss")).Append(";")
                For i As Integer = 1 To intTotalRecord
                    If objDatabase.GetRecordCount > i Then
                        sText.Append("Timestamp-" & i & "=" & Format(CDate(objRecordSet.GetField("Date").Items.Item(objDatabase.GetRecordCount - (i + 1))), "dd/MM/yy HH:mm:ss")).Append(";")
                    End If

                Next
            Else
                sText.Append("Timestamp=" & Format(CDate(objRecordSet.GetField("Date").Items.Item(objDatabase.GetRecordCount - 1)), "dd/MM/yy")).Append(";")
                For i As Integer = 1 To intTotalRecord
                    If objDatabase.GetRecordCount > i Then
                        sText.Append("Timestamp-" & i & "=" & Format(CDate(objRecordSet.GetField("Date").Items.Item(objDatabase.GetRecordCount - (i + 1))), "dd/MM/yy")).Append(";")
                    End If
                Next
            End If


            ' FormatNumber gives prices three decimals and a leading zero (TriState.True).
            ' Negative-number style and digit grouping use the system defaults. All four prices
            ' are read at the last record index.
            sText.Append("Open=").Append(FormatNumber(objRecordSet.GetValue("Open", objDatabase.GetRecordCount - 1), 3, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
            sText.Append("High=").Append(FormatNumber(objRecordSet.GetValue("High", objDatabase.GetRecordCount - 1), 3, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
            sText.Append("Low=").Append(FormatNumber(objRecordSet.GetValue("Low", objDatabase.GetRecordCount - 1), 3, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
            sText.Append("Close=").Append(FormatNumber(objRecordSet.GetValue("Close", objDatabase.GetRecordCount - 1), 3, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")


            ' This loop uses the same bound check as the timestamp loop, so each earlier bar gets
            ' all four price keys or none.
            For i As Integer = 1 To intTotalRecord
                If objDatabase.GetRecordCount > i Then
                    sText.Append("Open-" & i & "=").Append(FormatNumber(objRecordSet.GetValue("Open", objDatabase.GetRecordCount - (i + 1)), 3, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
                    sText.Append("High-" & i & "=").Append(FormatNumber(objRecordSet.GetValue("High", objDatabase.GetRecordCount - (i + 1)), 3, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
                    sText.Append("Low-" & i & "=").Append(FormatNumber(objRecordSet.GetValue("Low", objDatabase.GetRecordCount - (i + 1)), 3, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
                    sText.Append("Close-" & i & "=").Append(FormatNumber(objRecordSet.GetValue("Close", objDatabase.GetRecordCount - (i + 1)), 3, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
                End If

            Next

            ' Every serie of every indicator is written under its DisplayName. Series with no Data
            ' are skipped entirely, including their look-back keys.
            For Each objIndicator As Indicator In ActiveChart.Indicators
                For Each objSerie As Serie In objIndicator.Series
                    If objSerie.Data Is Nothing Then Continue For
                    ' A value equal to Technical.NULL_VALUE is written as "-" instead of a number.
                    ' Real values use the indicator's own DecimalPlaces rather than the fixed 3
                    ' used for prices.
                    If objSerie.Data.GetValue(objDatabase.GetRecordCount - 1) = Technical.NULL_VALUE Then
                        sText.Append(objSerie.DisplayName).Append("=-").Append(";")
                    Else
                        sText.Append(objSerie.DisplayName).Append("=").Append(FormatNumber(objSerie.Data.GetValue(objDatabase.GetRecordCount - 1), CType(objIndicator.ObjProperty, Technical).DecimalPlaces, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
                    End If

                    ' Look-back keys for a serie are named DisplayName-s. Because of the bound
                    ' check, a short database yields fewer keys instead of reading below index 0.
                    For s As Integer = 1 To intTotalRecord

                        If objDatabase.GetRecordCount > s Then
                            If objSerie.Data.GetValue(objDatabase.GetRecordCount - (s + 1)) = Technical.NULL_VALUE Then
                                sText.Append(objSerie.DisplayName).Append("-" & s & "=-").Append(";")
                            Else
                                sText.Append(objSerie.DisplayName).Append("-" & s & "=").Append(FormatNumber(objSerie.Data.GetValue(objDatabase.GetRecordCount - (s + 1)), CType(objIndicator.ObjProperty, Technical).DecimalPlaces, TriState.True, TriState.UseDefault, TriState.UseDefault)).Append(";")
                            End If
                        End If
                    Next


                Next

            Next

        Catch ex As Exception
            ' On an exception, the text appended so far is still returned, so callers may receive
            ' a partial snapshot.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

        ' Removing all spaces affects names and values alike. For example, a serie named "Moving
        ' Average" is written as "MovingAverage".
        Return sText.ToString.Replace(" ", "")
    End Function

    ''' <summary>
    ''' On each tick while a navigator exists, marks the scroll as user-driven and advances the
    ''' navigator by one DoScroll step. Holding the mouse therefore scrolls once per timer interval.
    ''' </summary>
    Private Sub tmMouseDownScroll_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            If Not ActiveNavigator Is Nothing Then
                Me.ActiveChart.UserMouseDownScroll = True
                ActiveNavigator.DoScroll()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the menu item's checked state into the active tool's Revert flag, then redraws that
    ''' line study so the change shows. Nothing happens when no tool is active.
    ''' </summary>
    Private Sub ContextTool_Revert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Not ActiveChart.ActiveTool Is Nothing Then
                ActiveChart.ActiveTool.Revert = ContextTool_Revert.Checked
                RedrawLineStudy(Me.ActiveChart.ActiveTool, True)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each LinkWindowN handler passes its own number, 1 to 4, to SetLinkWindow.
    ''' </summary>
    Private Sub LinkWindow1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkWindow1.Click
        Try
            SetLinkWindow(1)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub LinkWindow2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkWindow2.Click
        Try
            SetLinkWindow(2)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub LinkWindow3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkWindow3.Click
        Try
            SetLinkWindow(3)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub LinkWindow4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkWindow4.Click
        Try
            SetLinkWindow(4)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub


    Private Sub ContextChart_AddMoving_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Using disposes the wizard form once the modal dialog closes. Its dialog result is
            ' not read here.
            Using objfrmMAWizard As New frmMAWizard
                objfrmMAWizard.ShowDialog()
            End Using
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws only when the control turns visible and the chart control exists. Becoming hidden
    ''' triggers nothing.
    ''' </summary>
    Private Sub StockChart_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            If Not Me.AxStockChartX1 Is Nothing Then
                If Me.Visible = True Then
                    RefreshDrawingGraph()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub AcceptDataInToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Delegates to ResetZoom, logging any failure instead of letting it reach the menu.
    ''' </summary>
    Private Sub ResetZoomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ResetZoom()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Counts drawing-timeout ticks and shows the remaining count in the status bar. Example: with
    ''' ToolDrawingTimeout 10, the third tick shows "Drawing timeout within 7 sec(s)."
    ''' </summary>
    Private Sub tmTooltimeout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim strTimeoutMsg As String = ""
            countTooltimeout += 1

            strTimeoutMsg = "Drawing timeout within " & ActiveChart.ToolDrawingTimeout - countTooltimeout & " sec(s)."
            ActiveStatus.Message = strTimeoutMsg

            ' When the count reaches ToolDrawingTimeout exactly, the line study and timeout are
            ' cancelled, ToolCancelled is raised, and the message is emptied.
            If countTooltimeout = ActiveChart.ToolDrawingTimeout Then
                CancelLineStudy()
                CancelTimeout()
                strTimeoutMsg = ""
                RaiseEvent ToolCancelled()
            End If
            ' DisplayDrawingTimeoutWithIn is raised only while the tool state is a buy or sell
            ' line. On the cancelling tick it carries an empty string, which lets listeners clear
            ' their countdown.
            If ActiveChart.ToolState = Chart.ToolStateType.ST_BUYLINE OrElse ActiveChart.ToolState = Chart.ToolStateType.ST_SELLLINE Then
                RaiseEvent DisplayDrawingTimeoutWithIn(strTimeoutMsg)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Background worker whose DoWork marshals a repaint onto the UI thread.
    ''' </summary>
    Private WithEvents BGWorkScroll As BackgroundWorker

    Private Sub BackgroundDrawing_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWorkScroll.DoWork
        Try
            ' DoWork runs off the UI thread, so InvokeRequired is normally true. Invoke then
            ' blocks the worker until UpdateAX has run on the UI thread. If the check were false,
            ' no repaint would happen.
            If Me.InvokeRequired Then
                Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf UpdateAX))
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Control.Update repaints any invalidated areas of the chart control synchronously instead of
    ''' waiting for queued paint messages. It must run on the UI thread, which is why the worker
    ''' uses Invoke.
    ''' </summary>
    Public Sub UpdateAX()
        Try
            AxStockChartX1.Update()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' The tick does no work beyond stopping the timer in Finally. Each Start therefore produces at
    ''' most one tick.
    ''' </summary>
    Private Sub TimerPaintAX_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPaintAX.Tick
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        Finally
            TimerPaintAX.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes every indicator on the active chart when a refresh is pending. All indicators
    ''' receive the same new-record, OHLC-changed and volume-changed flags.
    ''' </summary>
    Private Sub RefreshSnapOptimze()
        Dim objIndicator As Indicator
        Try
            ' doRefreshIndi is cleared before the loop and the three change flags after it. Each
            ' batch of pending changes is therefore applied once, and a later refresh sees no work
            ' until the flags are set again.
            If doRefreshIndi Then
                doRefreshIndi = False
                For Each objIndicator In Me.ActiveChart.Indicators
                    RefreshIndicator(CType(objIndicator.ObjProperty, Technical), True, dobNewRecord, doChangedOHLC, doChangedVolValue, False)
                Next

                dobNewRecord = False
                doChangedOHLC = False
                doChangedVolValue = False
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Redraw gate with two paths. If startup is done (booStartUpGraph) and tmUpdateGraph is not
    ''' running, it continues. Otherwise it continues only when ForceUpdate is True. Example: with
    ''' tmUpdateGraph enabled and ForceUpdate False, it exits without drawing. A parent that is
    ''' Nothing raises an exception, which is logged.
    ''' </summary>
    Public Sub RefreshDrawingGraph(Optional ByVal ForceUpdate As Boolean = False)
        Try
            If Me.Parent.Visible Then
                If booStartUpGraph AndAlso Not tmUpdateGraph.Enabled Then
                ElseIf Not ForceUpdate Then
                    Exit Sub
                End If
                ' Drawing is skipped while the drawing-timeout timer runs or a template is
                ' loading. When it proceeds, indicator refresh comes before UpdateAX so the
                ' repaint shows the recomputed values.
                If Not tmTooltimeout.Enabled AndAlso Not LoadingTemplate Then
                    RefreshSnapOptimze()
                    UpdateAX()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
End Class
