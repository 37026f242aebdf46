' Adds context-menu and chart-option behaviour to the StockChart user control. Most handlers wrap
' one action in a Try/Catch that logs any exception through AddErrorToLog instead of letting it
' escape the click event. The actions are creating a line study, raising a request event for the
' host to handle, zooming, removing tools, toggling Darvas boxes or switching the active tool's
' method. The file also exposes an indexed PeriodConfiguration property over
' ActiveChart.PeriodConfigs and a reset of chart settings. A trade-line-order entry point either
' processes the order line immediately on the UI thread or hands it to a one-off BackgroundWorker
' whose DoWork marshals back to the UI thread with Invoke.
Imports System.ComponentModel

Imports TorneRel.Windows.Forms.CustomGrid
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Windows.Forms.StockChart.mdlGlobal
Imports System.Runtime.InteropServices
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Starts a Quadrant line study. Every handler here that calls CreateLineStudy follows this
    ''' same shape and differs only in the LineStudy value passed.
    ''' </summary>
    Private Sub QuadrantToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuadrantToolStripMenuItem.Click
        Try
            CreateLineStudy(LineStudy.Quadrant)
        Catch ex As Exception
            ' The log text is built by reflection from the declaring type, the method signature,
            ' the exception message and GetErrorLineNumber(ex), so each entry identifies the
            ' handler that failed; the same expression is repeated in every Catch block of this
            ' file.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the Quadrant handler, passing LineStudy.RaffRegress.
    ''' </summary>
    Private Sub RaffRegressionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RaffRegressionToolStripMenuItem.Click
        Try
            CreateLineStudy(LineStudy.RaffRegress)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes LineStudy.ErrorChannel to CreateLineStudy.
    ''' </summary>
    Private Sub ErrorChannelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ErrorChannelToolStripMenuItem.Click
        Try
            CreateLineStudy(LineStudy.ErrorChannel)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes LineStudy.GannFan to CreateLineStudy.
    ''' </summary>
    Private Sub GannFanToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GannFanToolStripMenuItem.Click
        Try
            CreateLineStudy(LineStudy.GannFan)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes LineStudy.TironLevels to CreateLineStudy.
    ''' </summary>
    Private Sub TironLevelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TironLevelToolStripMenuItem.Click
        Try
            CreateLineStudy(LineStudy.TironLevels)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes LineStudy.Text to CreateLineStudy.
    ''' </summary>
    Private Sub TextToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextToolStripMenuItem.Click
        Try
            CreateLineStudy(LineStudy.Text)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Listeners of LinkChanged are told the item's Checked value before the window link is changed
    ''' locally, so they run while the previous link setting is still in effect.
    ''' </summary>
    Private Sub LinkToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkToolStripMenuItem.Click
        Try
            RaiseEvent LinkChanged(LinkToolStripMenuItem.Checked)
            ' Maps the check state onto SetLinkWindow's integer argument: unchecked gives 0 and
            ' checked gives 1.
            If LinkToolStripMenuItem.Checked = False Then
                SetLinkWindow(0)
            Else
                SetLinkWindow(1)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises LinkPointLineChanged with the item's Checked value; nothing in this control
    ''' changes here, so any effect depends on the event's subscribers.
    ''' </summary>
    Private Sub LinkPointLineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkPointLineToolStripMenuItem.Click
        Try
            RaiseEvent LinkPointLineChanged(LinkPointLineToolStripMenuItem.Checked)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the tool properties dialog modally on tab index 1.
    ''' </summary>
    Private Sub ContextTool_FibonacciOption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextTool_FibonacciOption.Click
        Try

            ' The Using block disposes the dialog once ShowDialog returns, so a new instance is
            ' built on every click.
            Using ToolProperties As New frmToolPropertiesDialog

                ' MainChart is assigned before RefreshToolProperties and ShowTab, so the dialog is
                ' linked to this chart before those calls run and before it is shown.
                ToolProperties.MainChart = Me
                ToolProperties.RefreshToolProperties()
                ToolProperties.ShowTab(1)
                ToolProperties.ShowDialog()

            End Using

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates entirely to ShowDataPointWindow; failures there are logged rather than propagated
    ''' to the menu.
    ''' </summary>
    Private Sub ContextChart_PointLineWindow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextChart_PointLineWindow.Click
        Try
            ShowDataPointWindow()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Invalidating on every resize makes the whole status box repaint at its new size.
    ''' </summary>
    Private Sub pbStatus_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbStatus.Resize
        Try
            pbStatus.Invalidate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The enum member is spelled Parellel as declared; this handler adds that line study through
    ''' CreateLineStudy.
    ''' </summary>
    Private Sub PararelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PararelToolStripMenuItem.Click
        Try
            CreateLineStudy(LineStudy.Parellel)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Removes one indicator through RemoveLastIndicator; which indicator counts as last is decided
    ''' there.
    ''' </summary>
    Private Sub RemoveLastIndicatorToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveLastIndicatorToolStripMenuItem1.Click
        Try
            RemoveLastIndicator()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The chart does no import work itself; it only raises RequestImportTemplate, so nothing
    ''' happens unless the host subscribes.
    ''' </summary>
    Private Sub ImportTemplateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportTemplateToolStripMenuItem.Click
        Try
            RaiseEvent RequestImportTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Raises RequestExportTemplate for the host to perform the export, mirroring the import
    ''' handler.
    ''' </summary>
    Private Sub TeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TeToolStripMenuItem.Click
        Try
            RaiseEvent RequestExportTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Zoom handlers call ZoomIn and ZoomOut directly.
    ''' </summary>
    Private Sub ZoomInToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomInToolStripMenuItem.Click
        Try
            ZoomIn()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub ZoomOutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomOutToolStripMenuItem.Click
        Try
            ZoomOut()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Raises RequestSetAsDefault. Saving the current window as the default is left to the event's
    ''' subscribers.
    ''' </summary>
    Private Sub SetAsDefaultNewWindowToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetAsDefaultNewWindowToolStripMenuItem.Click
        Try
            RaiseEvent RequestSetAsDefault()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the selected tool via RemoveTool, while the All item below calls RemoveAllTool.
    ''' </summary>
    Private Sub SelectedToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedToolStripMenuItem.Click
        Try
            RemoveTool()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Private Sub AllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllToolStripMenuItem.Click
        Try
            RemoveAllTool()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Raises RequestRemoveDefault; as with set-as-default, the host owns the stored default.
    ''' </summary>
    Private Sub RemoveDefaultToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveDefaultToolStripMenuItem.Click
        Try
            RaiseEvent RequestRemoveDefault()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the DarvasBox field in step with the menu check, pushes it to the AxStockChartX1
    ''' control and then calls Update. The field and the control hold the same value after a
    ''' successful click.
    ''' </summary>
    Private Sub DarvasBoxesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DarvasBoxesToolStripMenuItem.Click
        Try

            DarvasBox = DarvasBoxesToolStripMenuItem.Checked

            AxStockChartX1.DarvasBoxes = DarvasBox

            AxStockChartX1.Update()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the active tool's method to Midpoint in two places: the Tool object and the control's
    ''' ObjectMethodStyle for the OBJECT_TOOL entry named by ToolName. It then redraws with
    ''' RefreshDrawingGraph(False). If ActiveChart or ActiveTool is Nothing, the resulting exception
    ''' is caught and logged and nothing changes.
    ''' </summary>
    Private Sub ContextTool_Midpoint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextTool_Midpoint.Click
        Try
            ActiveChart.ActiveTool.MethodType = Tool.Methods.Midpoint
            AxStockChartX1.ObjectMethodStyle(STOCKCHARTXLib.ObjectType.OBJECT_TOOL, ActiveChart.ActiveTool.ToolName) = ActiveChart.ActiveTool.MethodType
            RefreshDrawingGraph(False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Identical to the Midpoint handler but with Tool.Methods.Mean. The Tool object is written
    ''' first because its MethodType is then read back into the control.
    ''' </summary>
    Private Sub ContextTool_Mean_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextTool_Mean.Click
        Try
            ActiveChart.ActiveTool.MethodType = Tool.Methods.Mean
            AxStockChartX1.ObjectMethodStyle(STOCKCHARTXLib.ObjectType.OBJECT_TOOL, ActiveChart.ActiveTool.ToolName) = ActiveChart.ActiveTool.MethodType
            RefreshDrawingGraph(False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Indexed property over the active chart's PeriodConfigs dictionary, keyed by Chart.Period.
    ''' </summary>
    Public Property PeriodConfiguration(ByVal PeriodTypeConfig As Chart.Period) As PeriodConfig
        Get
            ' Starts as Nothing, so the getter returns Nothing when there is no ActiveChart, when
            ' the key is absent or when the lookup throws.
            Dim periodConfig As PeriodConfig = Nothing
            Try
                If Not ActiveChart Is Nothing Then

                    If ActiveChart.PeriodConfigs.ContainsKey(PeriodTypeConfig) Then
                        periodConfig = ActiveChart.PeriodConfigs(PeriodTypeConfig)
                    End If
                End If

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            End Try

            Return periodConfig

        End Get
        Set(ByVal value As PeriodConfig)
            Try
                If Not ActiveChart Is Nothing Then

                    ' The setter only replaces an entry whose key already exists; assigning for a
                    ' period not yet in the dictionary is ignored without error. For example, with
                    ' an empty PeriodConfigs, any assignment leaves it empty and a later Get for
                    ' that period still returns Nothing.
                    If ActiveChart.PeriodConfigs.ContainsKey(PeriodTypeConfig) Then
                        ActiveChart.PeriodConfigs(PeriodTypeConfig) = value

                    End If
                End If
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Resets the chart to its stored settings and re-applies properties.
    ''' </summary>
    Public Sub RestoreDefaultSettings()

        Try

            ' The chart's own settings are restored before SetChartProperties(Nothing) applies
            ' properties to the control. If ActiveChart is Nothing, this line throws, so the two
            ' auto flags below keep their old values.
            ActiveChart.RestoreChartSettings()

            SetChartProperties(Nothing)

            ' Both flags are forced back to True as part of the reset, whatever they were before.
            autoMoveBoxValue = True
            autoShowMenuPanel = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub

#Region "ADD TRADE LINE ORDER FROM OTHER CHART"

    ''' <summary>
    ''' Public entry point for adding a trade line order passed in from another chart. All arguments
    ''' are first packed into one AddTardeLineOrderParamItem so they can travel as a single
    ''' BackgroundWorker argument.
    ''' </summary>
    Public Sub AddTradeLineOrderFromOtherChart(ByVal Symbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal Side As String, ByVal TradeLineOrderConditionId As Boolean, ByVal Active As String, ByVal AccountId As String, ByVal Pincode As String, Optional ByVal bLoadAction As Boolean = False, Optional ByVal bIsLastLine As Boolean = True)

        Dim paramItem As New AddTardeLineOrderParamItem

        Try

            With paramItem

                .symbol = Symbol
                .price = Price
                .vol = Vol
                .side = Side
                .trade_line_order_condition_id = TradeLineOrderConditionId
                .active = Active
                .account_id = AccountId
                .pincode = Pincode
                .is_last_line = bIsLastLine
                .load_action = bLoadAction

            End With


            ' With bLoadAction False, the call returns at once and the order is processed later
            ' via a new BackgroundWorker created for this call. With bLoadAction True, the order
            ' is processed before this method returns.
            If bLoadAction = False Then

                ' Each call gets its own worker. Both handlers are attached before RunWorkerAsync
                ' so completion always reaches the disposal handler.
                Dim backgroundWorker = New BackgroundWorker
                AddHandler backgroundWorker.DoWork, AddressOf bgAddTradeLineOrderFromOtherChart_DoWork
                AddHandler backgroundWorker.RunWorkerCompleted, AddressOf bgAddTradeLineOrderFromOtherChart_RunWorkerCompleted

                backgroundWorker.RunWorkerAsync(paramItem)

            Else

                ' On the load path, a call from a non-UI thread is marshalled with Invoke, which
                ' waits for the processing to finish; a call from the UI thread runs it directly.
                If Me.InvokeRequired Then
                    ' The object array must match AddTradeLineOrderFromOtherChartHandler's
                    ' parameter order exactly: symbol, price, vol, side, condition flag, active,
                    ' account, pincode, then load_action before is_last_line. Swapping the two
                    ' Booleans would compile but pass them to the wrong parameters.
                    Me.Invoke(New AddTradeLineOrderFromOtherChartHandler(AddressOf AddTradeLineOrderFromOtherChartProcess), New Object() {paramItem.symbol, paramItem.price, paramItem.vol, paramItem.side, paramItem.trade_line_order_condition_id, paramItem.active, paramItem.account_id, paramItem.pincode, paramItem.load_action, paramItem.is_last_line})
                Else

                    AddTradeLineOrderFromOtherChartProcess(paramItem.symbol, paramItem.price, paramItem.vol, paramItem.side, paramItem.trade_line_order_condition_id, paramItem.active, paramItem.account_id, paramItem.pincode, paramItem.load_action, paramItem.is_last_line)

                End If

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the worker's thread; its only job is to get AddTradeLineOrderFromOtherChartProcess
    ''' executed, switching to the UI thread when InvokeRequired says so.
    ''' </summary>
    Private Sub bgAddTradeLineOrderFromOtherChart_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)

        Dim paramItem As AddTardeLineOrderParamItem = Nothing

        Try
            ' A DoWork argument that is not an AddTardeLineOrderParamItem makes this cast throw;
            ' the exception is logged and no order line is added.
            paramItem = CType(e.Argument, AddTardeLineOrderParamItem)


            ' Invoke blocks the worker thread until processing on the UI thread ends, so
            ' RunWorkerCompleted fires only after the order has been handled. Exceptions from the
            ' process are caught by the Catch below and logged.
            If Me.InvokeRequired Then
                Me.Invoke(New AddTradeLineOrderFromOtherChartHandler(AddressOf AddTradeLineOrderFromOtherChartProcess), New Object() {paramItem.symbol, paramItem.price, paramItem.vol, paramItem.side, paramItem.trade_line_order_condition_id, paramItem.active, paramItem.account_id, paramItem.pincode, paramItem.load_action, paramItem.is_last_line})
            Else

                AddTradeLineOrderFromOtherChartProcess(paramItem.symbol, paramItem.price, paramItem.vol, paramItem.side, paramItem.trade_line_order_condition_id, paramItem.active, paramItem.account_id, paramItem.pincode, paramItem.load_action, paramItem.is_last_line)

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Disposes the worker that finished, since a new one is created for each non-load call. DoWork
    ''' already logs its own exceptions, so the completion arguments are not inspected.
    ''' </summary>
    Private Sub bgAddTradeLineOrderFromOtherChart_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try

            Dim bgSender = CType(sender, BackgroundWorker)

            bgSender.Dispose()
            ' Clears only the local reference; the worker's lifetime was ended by Dispose above.
            bgSender = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#End Region

End Class
