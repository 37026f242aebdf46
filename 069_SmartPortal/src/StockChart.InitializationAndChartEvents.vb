' The form links the embedded chart control to the portal. Most edit events from the chart set
' userChanged so the layout counts as modified, while link, period, tool and view events copy
' chart state onto mdiPortal buttons and Controller. Trade-line orders for the shown symbol load
' in stages. LoadTradeLineOrderToThisChart starts a BackgroundWorker whose DoWork splits a
' "symbol|flag" string and calls LoadTradeLineOrderToThisChartProcess on the UI thread. That
' method may add the first queued order at once and leaves the rest to a one-second timer that
' adds one order per tick. A bDoLoadTradeLineOrderAction flag, kept on both the form and the chart
' control, blocks a second load from starting while one is in progress.
Imports System.Xml
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Windows.Forms
Imports nsoftware.IPWorks

Partial Public Class StockChart
    Inherits frmMainModule

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.BackgroundMovePoint = New System.ComponentModel.BackgroundWorker
        Me.SuspendLayout()
        '
        'StockChart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Black
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(501, 281)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "StockChart"
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Indicator, panel, scroll, tool and removal events only set userChanged. The chart's Changed
    ''' event further down differs because it ignores changes made while a template is loading.
    ''' </summary>
    Private Sub wcStockChart1_AddIndicatorCompleted() Handles wcStockChart1.AddIndicatorCompleted
        userChanged = True
    End Sub

    Private Sub wcStockChart1_UpdateIndicatorCompleted() Handles wcStockChart1.UpdateIndicatorCompleted
        userChanged = True
    End Sub

    Private Sub wcStockChart1_ResizePanelCompleted() Handles wcStockChart1.ResizePanelCompleted
        userChanged = True
    End Sub
#Region "Trade Line Order"
    ''' <summary>
    ''' Each guard exits quietly: the feature switch must be on, AccountList must not be empty, this
    ''' chart must not be the one that sent the orders, and the chart must allow trade-line orders.
    ''' </summary>
    Public Sub LoadTradeLineOrderToThisChart(ByVal strSymbol As String, Optional ByVal bClearAll As Boolean = False)
        If bSupportefinBarTradeAndTradeLineOrder = True Then
            If mdlMain.AccountList = "" Then
                Exit Sub
            End If
            If Me.bThisStockChartIsSender = True Then
                Exit Sub
            End If
            If CheckThisChartEnableTradeLineOrder() = False Then
                Exit Sub
            End If

            Dim strTemp As String = ""
            ' A BackgroundWorker takes one argument, so the symbol and flag are joined with "|".
            ' For example "ABC" and True become "ABC|True", which DoWork splits again and turns
            ' back into a Boolean.
            strTemp = strSymbol & "|" & bClearAll.ToString

            ' While a load is in progress the flag stays set, and new requests are dropped rather
            ' than queued. The same flag is set on the chart control so it knows a load is
            ' running.
            If Me.bDoLoadTradeLineOrderAction = True Then
                Exit Sub
            End If
            Me.bDoLoadTradeLineOrderAction = True
            wcStockChart1.bDoLoadTradeLineOrderAction = True
            ' A new worker is made for each request, and its RunWorkerCompleted handler disposes
            ' it.
            Dim bg As System.ComponentModel.BackgroundWorker
            Try
                bg = New System.ComponentModel.BackgroundWorker
                AddHandler bg.DoWork, AddressOf bgLoadTradeLineOrderToThisChart_DoWork
                AddHandler bg.RunWorkerCompleted, AddressOf bgLoadTradeLineOrderToThisChart_RunWorkerCompleted
                bg.RunWorkerAsync(strTemp)
            Catch ex As Exception
                mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread, called through Invoke from DoWork, because it works on the chart
    ''' control and its buy/sell lines directly.
    ''' </summary>
    Private Sub LoadTradeLineOrderToThisChartProcess(ByVal strTempSymbol As String, Optional ByVal bClearAll As Boolean = False)
        Dim strCurSymbol As String = ""
        Dim bLoadFinish As Boolean = False
        Try
            If strTempSymbol Is Nothing Then
                strTempSymbol = ""
            End If
            ' Both symbols are trimmed and upper-cased before they are compared, so a request for
            ' "abc " matches a chart showing "ABC".
            strTempSymbol = strTempSymbol.Trim().ToUpper
            strCurSymbol = wcStockChart1.ActiveChart.ActiveSymbol.Trim().ToUpper
            If strCurSymbol Is Nothing Then
                strCurSymbol = ""
            End If
            strCurSymbol = strCurSymbol.Trim().ToUpper
            ' The load stops only when both symbols are non-empty and differ. For example "XYZ"
            ' against "ABC" exits, while an empty request goes on and uses the chart's current
            ' symbol.
            If strTempSymbol <> "" Then
                If strCurSymbol <> "" Then
                    If strTempSymbol <> strCurSymbol Then
                        Exit Sub
                    End If
                End If
            End If

            ' Orders are looked up by the chart's current symbol, not the requested one. The load
            ' goes ahead only when the chart shows exactly one symbol, so compare charts with
            ' several symbols get nothing.
            If Not mdlMain.dictTradeLineOrders Is Nothing Then
                If mdlMain.dictTradeLineOrders.Count > 0 Then
                    If mdlMain.dictTradeLineOrders.ContainsKey(strCurSymbol) = True Then

                        If wcStockChart1.ActiveChart.Symbols.Count = 1 Then
                            ' Existing buy/sell lines are cleared first so that a reload does not
                            ' draw the same orders twice.
                            wcStockChart1.ClearALlBuySellLine()
                            Dim iCount As Integer = 0
                            Dim oTradeLineOrderItem As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem
                            Dim oTempTradeLineOrderItem As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem
                            ' The timer sets the queue to Nothing when it empties, so it may need
                            ' to be created again here before it is reused.
                            If Me.oListOfTradeLineOrder Is Nothing Then
                                Me.oListOfTradeLineOrder = New Queue(Of TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem)
                            End If
                            Me.oListOfTradeLineOrder.Clear()
                            ' Only orders whose account_id is in oListOfAccounts are queued. If
                            ' oListOfAccounts is Nothing, nothing is queued, because the Enqueue
                            ' sits inside that check.
                            For Each oTradeLineOrderItem In mdlMain.dictTradeLineOrders(strCurSymbol).Values
                                If mdlMain.oListOfAccounts Is Nothing = False Then
                                    If mdlMain.oListOfAccounts.Contains(oTradeLineOrderItem.account_id) = False Then
                                        Continue For
                                    Else
                                        Me.oListOfTradeLineOrder.Enqueue(oTradeLineOrderItem)
                                    End If
                                End If
                            Next
                            If Me.oListOfTradeLineOrder Is Nothing = False Then
                                If Me.oListOfTradeLineOrder.Count > 0 Then
                                    ' With bClearAll False, the first order is added at once, and
                                    ' bLoadFinish tells the control whether it is also the last.
                                    ' With bClearAll True this immediate add is skipped, but any
                                    ' orders still queued are added by the timer below.
                                    If bClearAll = False Then
                                        oTempTradeLineOrderItem = oListOfTradeLineOrder.Dequeue
                                        If Me.oListOfTradeLineOrder.Count = 0 Then
                                            bLoadFinish = True
                                        End If
                                        wcStockChart1.AddTradeLineOrderFromOtherChart(oTempTradeLineOrderItem.symbol, oTempTradeLineOrderItem.price, oTempTradeLineOrderItem.vol, oTempTradeLineOrderItem.side, oTempTradeLineOrderItem.trade_line_condition_id, oTempTradeLineOrderItem.active, oTempTradeLineOrderItem.account_id, oTempTradeLineOrderItem.ref, True, bLoadFinish)
                                    End If
                                    ' Example: with three orders and bClearAll False, one is added
                                    ' now and two stay queued; the timer adds one per second and
                                    ' flags the second as the finish. SynchronizingObject = Me
                                    ' makes Elapsed run on the form's thread, so the handler can
                                    ' touch the chart.
                                    If Me.oListOfTradeLineOrder.Count > 0 Then
                                        Dim timer As New Timers.Timer()
                                        timer.SynchronizingObject = Me
                                        AddHandler timer.Elapsed, New Timers.ElapsedEventHandler(AddressOf tmLoadAddTradeLineOrder_Elapsed)
                                        timer.Interval = 1000
                                        timer.Start()
                                    Else
                                        Me.bDoLoadTradeLineOrderAction = False
                                        wcStockChart1.bDoLoadTradeLineOrderAction = False
                                    End If
                                    ' Leaving here skips the flag reset below, because the timer
                                    ' handler now clears the flags when the queue drains, or they
                                    ' were just cleared in the Else branch.
                                    Exit Sub
                                End If
                            End If

                        End If
                    End If
                End If
            End If
            ' Reached when there was nothing to load: no dictionary entry for the symbol, more
            ' than one symbol on the chart, or no order left after the account filter. Clearing
            ' the flags lets later requests run.
            Me.bDoLoadTradeLineOrderAction = False
            wcStockChart1.bDoLoadTradeLineOrderAction = False
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' bInitializingAddTradeLineOrder stops a tick from running while the previous one is still
    ''' inside the handler. The Finally block clears it even when adding an order throws.
    ''' </summary>
    Private Sub tmLoadAddTradeLineOrder_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If Me.bInitializingAddTradeLineOrder = True Then
            Exit Sub
        End If
        Me.bInitializingAddTradeLineOrder = True
        Dim bLoadFinish As Boolean = False
        Dim oTradeLineOrderItem As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem = Nothing
        Try
            ' One order is taken per tick. When the queue becomes empty, that order is sent with
            ' bLoadFinish True, the queue is released, both load flags are cleared and this timer
            ' is stopped.
            oTradeLineOrderItem = Me.oListOfTradeLineOrder.Dequeue
            If oListOfTradeLineOrder.Count = 0 Then
                bLoadFinish = True
            End If
            wcStockChart1.AddTradeLineOrderFromOtherChart(oTradeLineOrderItem.symbol, oTradeLineOrderItem.price, oTradeLineOrderItem.vol, oTradeLineOrderItem.side, oTradeLineOrderItem.trade_line_condition_id, oTradeLineOrderItem.active, oTradeLineOrderItem.account_id, oTradeLineOrderItem.ref, True, bLoadFinish)
            If Me.oListOfTradeLineOrder.Count = 0 Then
                Me.oListOfTradeLineOrder = Nothing
                Me.bDoLoadTradeLineOrderAction = False
                wcStockChart1.bDoLoadTradeLineOrderAction = False
                CType(sender, Timers.Timer).Stop()
                sender = Nothing
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            Me.bInitializingAddTradeLineOrder = False
        End Try
    End Sub
    ''' <summary>
    ''' The work here is done mostly on the UI thread: the argument is parsed on the worker thread,
    ''' then Invoke blocks the worker until LoadTradeLineOrderToThisChartProcess has finished on the
    ''' form's thread.
    ''' </summary>
    Private Sub bgLoadTradeLineOrderToThisChart_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim bClearAll As Boolean = False
        Dim strTempSymbol As String = ""
        Dim strTemp As String = ""
        Dim arr() As String = Nothing
        Try
            strTemp = CType(e.Argument, String)
            If strTemp <> "" Then
                ' Only the first part is the symbol. A second part is read as a Boolean only when
                ' it is not blank, so an argument of just "ABC" leaves bClearAll False.
                arr = Split(strTemp, "|", -1, CompareMethod.Text)
                strTempSymbol = arr(0)
                If arr.Length >= 2 Then
                    If arr(1).Trim <> "" Then
                        bClearAll = CType(arr(1), Boolean)
                    End If
                End If
            End If

            If Me.InvokeRequired Then
                Dim dg As New LoadTradeLineOrderToThisChartHandler(AddressOf LoadTradeLineOrderToThisChartProcess)
                Me.Invoke(dg, New Object() {strTempSymbol, bClearAll})
            Else
                LoadTradeLineOrderToThisChartProcess(strTempSymbol, bClearAll)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Disposes the per-request worker that LoadTradeLineOrderToThisChart created; errors are only
    ''' logged.
    ''' </summary>
    Private Sub bgLoadTradeLineOrderToThisChart_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' When a symbol load finishes, template loading is over, so later Changed events count as user
    ''' edits again. The IR link is also refreshed from the new symbol list.
    ''' </summary>
    Private Sub wcStockChart1_LoadSymbolCompleted() Handles wcStockChart1.LoadSymbolCompleted
        Try
            userLoadingTemplate = False
            userChanged = True
            mdiPortal.SetLinkIR(wcStockChart1.SymbolList)
            ' A comma means several symbols are compared in one window. For example "AAA,BBB" sets
            ' NewWindowForCompare False, while "AAA" or an empty list sets it True.
            If wcStockChart1.SymbolList <> "" Then
                If InStr(wcStockChart1.SymbolList, ",") > 0 Then
                    wcStockChart1.NewWindowForCompare = False
                Else
                    wcStockChart1.NewWindowForCompare = True
                End If
            Else
                wcStockChart1.NewWindowForCompare = True
            End If
            ' The whole SymbolList is passed as the requested symbol. The Process step compares it
            ' against the chart's active symbol before loading any orders.
            LoadTradeLineOrderToThisChart(wcStockChart1.SymbolList)
            LoadComplete("", "")
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when the chart control is not there; errors are logged, not thrown.
    ''' </summary>
    Public Overrides Sub ChangePriceStyle(ByVal Type As TorneRel.Windows.Forms.StockChart.Chart.ChartPriceStyleType)
        Try
            If wcStockChart1 Is Nothing = False Then
                wcStockChart1.ChangePriceStyle(Type)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Function GetSymbolControl() As String
        Return wcStockChart1.SymbolList
    End Function

    Public Overrides Sub ShowChartIndicatorContext(ByVal X As Integer, ByVal Y As Integer)
        wcStockChart1.ShowIndicatorContext(X, Y)
    End Sub

    ''' <summary>
    ''' Clearing both tool flags and the portal's tool button means the next toolbar click starts a
    ''' new drawing instead of carrying on the finished one. Errors from repositioning tools are
    ''' ignored.
    ''' </summary>
    Private Sub wcStockChart1_DrawToolCompleted(ByVal ToolName As String, ByVal ToolType As TorneRel.Windows.Forms.StockChart.LineStudy) Handles wcStockChart1.DrawToolCompleted
        mdiPortal.ResetToolButton(Nothing)
        SelectedTool = False
        ToolButtonClicked = False

        userChanged = True
        Try
            wcStockChart1.UpdateAllToolPosition()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub wcStockChart1_DataScrollChanged() Handles wcStockChart1.DataScrollChanged
        userChanged = True
    End Sub

    Public Overrides Sub GraphBar()
        wcStockChart1.ShowFunctionContext(MousePosition.X, MousePosition.Y)
    End Sub

    Private Sub wcStockChart1_ToolMoved() Handles wcStockChart1.ToolMoved
        userChanged = True
    End Sub

    ''' <summary>
    ''' Symbols listed in arrSymbolListFund are always requested with type "FUND", whatever type the
    ''' chart reported.
    ''' </summary>
    Private Sub wcStockChart1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcStockChart1.StartGetWs
        Dim tempType As String = TypeSymbol
        If mdlMain.arrSymbolListFund.Contains(Symbol) Then
            tempType = "FUND"
        End If
        StartGetWs(Symbol, tempType)
    End Sub

    ''' <summary>
    ''' Stores the new range in the form fields and shows it in the portal's date pickers, so the
    ''' main window reflects this chart's period.
    ''' </summary>
    Private Sub wcStockChart1_PeriodChanged(ByVal StartDate As Date, ByVal EndDate As Date) Handles wcStockChart1.PeriodChanged
        Try
            _StartDate = StartDate
            _EndDate = EndDate
            mdiPortal.dtStartDate.Value = StartDate
            mdiPortal.dtEndDate.Value = EndDate
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Public Overrides Sub ShowData()
        wcStockChart1.ShowData()
    End Sub

    ''' <summary>
    ''' Opens a separate graph form in the active template for the chosen symbol, using fixed size
    ''' and position arguments.
    ''' </summary>
    Private Sub wcStockChart1_OpenNewWindow(ByVal Symbol As String) Handles wcStockChart1.OpenNewWindow
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.Graph, 20.0, 20, 50, 50, False, Symbol, False)
    End Sub

    ''' <summary>
    ''' Set-up that needs a ready chart waits for this event. Modes other than NewChart and
    ''' LoadTemplate only set the InitialCompleted flag.
    ''' </summary>
    Private Sub wcStockChart1_InitialCompleted() Handles wcStockChart1.InitialCompleted
        InitialCompleted = True
        If ChartMode = ChartModes.NewChart Then
            NewChartProcess()
            Exit Sub
        End If
        If ChartMode = ChartModes.LoadTemplate Then
            LoadTemplateProcess()
            Exit Sub
        End If
    End Sub

    Public Overrides Sub ShowContextTime(ByVal X As Integer, ByVal y As Integer)
        wcStockChart1.ShowPeriodContext(X, y)
    End Sub

    Private Sub wcStockChart1_RemoveAnotationCompleted() Handles wcStockChart1.RemoveAnotationCompleted
        userChanged = True
    End Sub

    Private Sub wcStockChart1_RemoveLineStudyCompleted() Handles wcStockChart1.RemoveLineStudyCompleted
        userChanged = True
    End Sub
    ''' <summary>
    ''' Once the window shows, and again after a layout is loaded into it (mdiPortal), the chart
    ''' lays its panels out for the window's size and the symbol box takes the keyboard.
    ''' </summary>
    Public Sub StockChart_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            If wcStockChart1 Is Nothing Then Exit Sub
            wcStockChart1.UpdatePanel(False)
            wcStockChart1.ComboBox.Focus()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' b_loaded makes the IR symbols and the decoded ATO/ATC time go to the chart once, even if
    ''' Load is raised again. Errors here are swallowed.
    ''' </summary>
    Private Sub StockChart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Me.b_loaded = False Then

                With Me
                    For Each str_item As String In dicListedIR.Keys
                        .wcStockChart1.ActiveChart.IRPlusSymbol.Add(str_item)
                    Next
                    Dim str_atoatc As String = Decode(GetATOATCTIME)
                    .wcStockChart1.ActiveChart.SetATO_ATC_Time(str_atoatc)
                End With
                Me.b_loaded = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Link groups 1 to 4 are exclusive. For example, GetLinkWindow = 2 sets FormLink2 and
    ''' Controller.Link2 True, sets the other three False and shows the marker image only on
    ''' itemLink2. Any other value clears all four.
    ''' </summary>
    Private Sub wcStockChart1_LinkChanged(ByVal Linked As Boolean) Handles wcStockChart1.LinkChanged
        Try
            If wcStockChart1.GetLinkWindow = 1 Then
                FormLink = True
                Controller.Link1 = True

                FormLink2 = False
                Controller.Link2 = False

                FormLink3 = False
                Controller.Link3 = False

                FormLink4 = False
                Controller.Link4 = False

                itemLink1.Image = ImageList1.Images(3)
                itemLink2.Image = Nothing
                itemLink3.Image = Nothing
                itemLink4.Image = Nothing

            ElseIf wcStockChart1.GetLinkWindow = 2 Then
                FormLink = False
                Controller.Link1 = False

                FormLink2 = True
                Controller.Link2 = True

                FormLink3 = False
                Controller.Link3 = False

                FormLink4 = False
                Controller.Link4 = False

                itemLink1.Image = Nothing
                itemLink2.Image = ImageList1.Images(3)
                itemLink3.Image = Nothing
                itemLink4.Image = Nothing

            ElseIf wcStockChart1.GetLinkWindow = 3 Then
                FormLink = False
                Controller.Link1 = False

                FormLink2 = False
                Controller.Link2 = False

                FormLink3 = True
                Controller.Link3 = True

                FormLink4 = False
                Controller.Link4 = False

                itemLink1.Image = Nothing
                itemLink2.Image = Nothing
                itemLink3.Image = ImageList1.Images(3)
                itemLink4.Image = Nothing

            ElseIf wcStockChart1.GetLinkWindow = 4 Then
                FormLink = False
                Controller.Link1 = False

                FormLink2 = False
                Controller.Link2 = False

                FormLink3 = False
                Controller.Link3 = False

                FormLink4 = True
                Controller.Link4 = True

                itemLink1.Image = Nothing
                itemLink2.Image = Nothing
                itemLink3.Image = Nothing
                itemLink4.Image = ImageList1.Images(3)

            Else

                FormLink = False
                Controller.Link1 = False

                FormLink2 = False
                Controller.Link2 = False

                FormLink3 = False
                Controller.Link3 = False

                FormLink4 = False
                Controller.Link4 = False

                itemLink1.Image = Nothing
                itemLink2.Image = Nothing
                itemLink3.Image = Nothing
                itemLink4.Image = Nothing

            End If
            ' The caption is rebuilt with a leading space, then the change is marked and the
            ' template updated, so the new link group is stored with the layout.
            SetTextForm(Chr(32) & Controller.Caption & Controller.FullName)
            userChanged = True
            UpdateTemplate()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The point-line link setting is stored in the Controller's parameters as the text form of the
    ''' Boolean.
    ''' </summary>
    Private Sub wcStockChart1_LinkPointLineChanged(ByVal Linked As Boolean) Handles wcStockChart1.LinkPointLineChanged
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_LINKPOINTLINE, CStr(Linked))
    End Sub

    ''' <summary>
    ''' Passes the direction and this form's Controller to the active template; nothing happens when
    ''' there is no active template.
    ''' </summary>
    Private Sub wcStockChart1_MovingPointLine(ByVal Direction As Byte) Handles wcStockChart1.MovingPointLine
        Try
            If TemplateList.ActiveTemplate Is Nothing = False Then
                TemplateList.ActiveTemplate.MovePointLine(Direction, Controller)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Changes raised while a template is loading are not counted as user edits;
    ''' LoadSymbolCompleted clears userLoadingTemplate.
    ''' </summary>
    Private Sub wcStockChart1_Changed() Handles wcStockChart1.Changed
        If userLoadingTemplate = True Then Exit Sub
        userChanged = True
    End Sub

    ''' <summary>
    ''' Base activation runs first, then the portal's toolbar buttons are set from this chart's
    ''' state. Errors during that syncing are swallowed.
    ''' </summary>
    Public Overrides Sub Active()
        MyBase.Active()
        Try
            wcStockChart1_Actived()
            ChangeTEXTDisplayDefaultView()
            ChangeEventAutoSnap()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Sets the portal's magnet and draw-mode buttons, and the floating tools window's magnet
    ''' button if that window is open, from this chart's auto-snap setting.
    ''' </summary>
    Private Sub ChangeEventAutoSnap()
        Try
            mdiPortal.MagentBT.Checked = wcStockChart1.ActiveChart.useAutoSnapOHLC
            mdiPortal.ToolStripDrawMode.Checked = wcStockChart1.DrawMode

            If Not mdiPortal.frmToolsGraph Is Nothing Then
                mdiPortal.frmToolsGraph.MagentBT.Checked = mdiPortal.MagentBT.Checked
            End If
        Catch ex As Exception


        End Try
    End Sub
    ''' <summary>
    ''' doingSelectChangeView is False while the default-view image is swapped and True again before
    ''' the crosshair and point-line buttons are set. The icon shows calendar view or record view
    ''' depending on useCarlendarView.
    ''' </summary>
    Private Sub ChangeTEXTDisplayDefaultView()
        Try
            mdiPortal.doingSelectChangeView = False
            If wcStockChart1.useCarlendarView = True Then
                mdiPortal.defaultView.Image = My.Resources.calendar
            Else
                mdiPortal.defaultView.Image = My.Resources.recordview
            End If
            mdiPortal.doingSelectChangeView = True
            mdiPortal.CrossHairBT.Checked = wcStockChart1.UseCrosshair
            mdiPortal.PointLineButton.Checked = wcStockChart1.AxStockChart.DisplayVerticalLine

            If mdiPortal.frmToolsGraph Is Nothing = False Then
                If wcStockChart1.useCarlendarView = True Then
                    mdiPortal.frmToolsGraph.defaultView.Image = My.Resources.calendar
                Else
                    mdiPortal.frmToolsGraph.defaultView.Image = My.Resources.recordview
                End If
                mdiPortal.frmToolsGraph.CrossHairBT.Checked = wcStockChart1.UseCrosshair
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passes the mouse leaving the form on to the chart; errors are ignored.
    ''' </summary>
    Private Sub StockChart_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Try
            wcStockChart1.GraphonMouseLeave()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub StockChart_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll


    End Sub

    ''' <summary>
    ''' For TypeID 1, a selection event that comes right after a toolbar tool click, with no tool
    ''' yet selected, only uses up the click flag. Any other TypeID 1 event resets the toolbar. The
    ''' parallel button is enabled only while a tool is selected.
    ''' </summary>
    Private Sub wcStockChart1_SelectedTool(ByVal Selected As Boolean, ByVal TypeID As Integer) Handles wcStockChart1.SelectedTool
        Try
            If SelectedTool = False AndAlso ToolButtonClicked = True AndAlso TypeID = 1 Then
                ToolButtonClicked = False
            ElseIf TypeID = 1 Then
                mdiPortal.ResetToolButton(Nothing)
            End If
            SelectedTool = Selected
            mdiPortal.ParellelButton.Enabled = SelectedTool
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Bringing the chart to the front makes it the active form; sending it back deactivates it and
    ''' passes activation to the next form.
    ''' </summary>
    Private Sub wcStockChart1_ClickBringToFront() Handles wcStockChart1.ClickBringToFront
        Me.BringToFront()
        Active()
    End Sub

    Private Sub wcStockChart1_ClickSendToBack() Handles wcStockChart1.ClickSendToBack
        Me.SendToBack()
        Deactive()
        ActiveNextForm()
    End Sub

    ''' <summary>
    ''' Resets tool state the same way as DrawToolCompleted, so the next toolbar click starts a new
    ''' annotation.
    ''' </summary>
    Private Sub wcStockChart1_DrawAnotationCompleted(ByVal AnotationName As String) Handles wcStockChart1.DrawAnotationCompleted
        mdiPortal.ResetToolButton(Nothing)
        SelectedTool = False
        ToolButtonClicked = False
        userChanged = True
    End Sub

    Private Sub wcStockChart1_PointLineChanged(ByVal Display As Boolean) Handles wcStockChart1.PointLineChanged
        mdiPortal.PointLineButton.Checked = Display
    End Sub

    Private Sub wcStockChart1_RemoveIndicatorCompleted() Handles wcStockChart1.RemoveIndicatorCompleted
        userChanged = True
    End Sub

    Private Sub wcStockChart1_RequestSetAsDefault() Handles wcStockChart1.RequestSetAsDefault
        CreateDefaultXML()
    End Sub
    ''' <summary>
    ''' UpdateController runs first so the saved file holds the chart's current state. "default" is
    ''' added to the portal's chart list only once, and the file is written to LocalCacheChart as
    ''' default.xml.
    ''' </summary>
    Private Sub CreateDefaultXML()
        Try
            If Controller Is Nothing = False Then
                UpdateController()
                If Not mdiPortal.ComboBoxChart.Items.Contains("default") Then
                    mdiPortal.ComboBoxChart.Items.Add("default")
                End If
                Controller.Save(MainConfig.LocalCacheChart & "\" & "default" & ".xml")
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
