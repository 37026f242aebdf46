' Sets up the embedded stock-chart control and relays its events and live market data to the rest
' of the portal. CreateStockChartControl builds the chart, applies connection settings and Graph
' permission values, and docks it into the form. Once it runs, RefControl points at the chart, so
' DataInText and TimerDataIn_Tick can feed it either directly or through the queue Q. The
' trade-line-order handlers copy the chart's values into TradeLineOrderItem objects and pass them
' to frmTradeLineOrderTransection, other charts and every open trade-line-order window.
' SetValueToPeriod is a shared helper that fills a PeriodConfig from one encoded admin string.
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Windows.Forms.StockChart.PeriodConfig
Imports TorneRel.Windows.Forms.StockChart.PriceStyle

Partial Public Class StockChart
    Inherits frmMainModule

    ''' <summary>
    ''' Any exception not caught by the inner Try blocks stops the setup at that step and is logged.
    ''' Every step after it is skipped, including AddControl, so a failure can leave the chart
    ''' created but not shown.
    ''' </summary>
    Private Sub CreateStockChartControl()
        Try
            With Me
                ' Decoded permission value, passed to the chart as text with no numeric check.
                Dim strLimitAddIndicatorNumber As String
                'Create new StockChart

                .wcStockChart1 = New TorneRel.Windows.Forms.StockChart.StockChart
                .wcStockChart1.Name = "wcStockChart1"
                .wcStockChart1.KeyAuth = MainConfig.UserID
                .wcStockChart1.SetIProxy = MainConfig.Myproxy
                .wcStockChart1.Url = MainConfig.WebService
                .wcStockChart1.FundUrl = MainConfig.WebServiceFundUrl

                .wcStockChart1.SetIProxy = MainConfig.Myproxy
                .wcStockChart1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcStockChart1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcStockChart1.SetMySoapVersion = MainConfig.SoapVersion
                .wcStockChart1.SetMyTimeOut = MainConfig.TimeoutWS

                ' A trailing backslash is added to each folder path.
                .wcStockChart1.CachePath = MainConfig.LocalCachePath & "\"
                .wcStockChart1.ConfigOldToolPath = MainConfig.LocalConfigPath & "\"
                .wcStockChart1.ConfigPath = MainConfig.LocalConfigToolPath & "\"

                .wcStockChart1.DictTradeScripts = dictTradeScripts

                .wcStockChart1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .wcStockChart1.Dock = DockStyle.Fill
                ' The chart's commands (".WEEK;SYS_WEEK|...") are the Graph feature's command list.
                CommandString = Decode(GetValuePermission(FeatureType.Graph, mdiPortal.PermissionString.TEXT_GRAPH_COMMAND_LIST.ToString()))
                .wcStockChart1.CommandString = CommandString
                .wcStockChart1.SETTHSIUseName = strSETTHSIUseName
                .wcStockChart1.IsSupportSETTHSIChangeName = bSupportSETTHSIChangeNewName
                .wcStockChart1.SET50FFUseName = strSET50FFUseName
                .wcStockChart1.SET100FFUseName = strSET100FFUseName
                .wcStockChart1.IsSupportSET50FF = bIsSupportSET50FF
                .wcStockChart1.IsSupportSET100FF = bIsSupportSET100FF
                .wcStockChart1.booBudistDate = booBudistDate
                .wcStockChart1.pathTrdescript = MainConfig.LocalTemplateUserTradescript
                .wcStockChart1.pathBackTest = MainConfig.LocalTemplateUserBackTest

                ' Only a non-empty SPREAD permission overrides the built-in table below.
                If GetValuePermission(FeatureType.Graph, "SPREAD") <> "" Then
                    SpreadValue = Decode(GetValuePermission(FeatureType.Graph, "SPREAD"))
                Else
                    ' Fallback table used when no SPREAD permission is set. Each "|"-separated
                    ' entry holds three ";"-separated numbers.
                    SpreadValue = "0.00;2.00;0.01|2.00;5.00;0.02|5.00;10.00;0.05|10.00;25.00;0.10|25.00;100.00;0.25|100.00;200.00;0.50|200.00;400.00;1.00|400.00;1000.00;2.00"
                End If

                .wcStockChart1.ServerDate = FormatDateForDateTimeServer(MainConfig.DateTimeServer, "yyyy-MM-dd")
                ' A non-numeric value makes CType throw. The empty Catch swallows it, LimitMonths
                ' keeps its previous value, and the setup continues.
                Try
                    If GetValuePermission(FeatureType.Graph, "LIMIT_PERIOD_MONTH") <> "" Then
                        wcStockChart1.LimitMonths = CType(GetValuePermission(FeatureType.Graph, "LIMIT_PERIOD_MONTH"), Integer)
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' The raw permission value is compared with "N" before decoding. Any other
                    ' value turns the limited calendar view on.
                    If GetValuePermission(FeatureType.Graph, "OPTIMIZE_MINUTE") <> "N" Then
                        ' The decoded value is read as two ";"-separated fields: the period first,
                        ' then the record count.
                        Dim optimizeMinuteCalendarView As String = Decode(GetValuePermission(FeatureType.Graph, "OPTIMIZE_MINUTE"))
                        ' This flag is set before the Split indexing. If the value has fewer than
                        ' two fields, the flag stays True and the record count is never assigned.
                        wcStockChart1.UseLimitCalendarView = True
                        wcStockChart1.PeriodLimitCalendarView = optimizeMinuteCalendarView.Split(";"c)(0)
                        wcStockChart1.PeriodLimitRecordCalendarView = optimizeMinuteCalendarView.Split(";"c)(1)

                    End If
                Catch ex As Exception
                End Try

                ' Not wrapped in its own Try, so a failure here goes to the outer handler and ends
                ' the whole setup.
                strLimitAddIndicatorNumber = Decode(GetValuePermission(FeatureType.Graph, "LIMIT_ADD_INDICATOR_NUMBER"))
                wcStockChart1.LimitAddIndicatorNumber = strLimitAddIndicatorNumber

                Try
                    ' Only the exact string "Y" turns either feature on. Any other value,
                    ' including an empty one, turns it off.
                    If GetValuePermission(FeatureType.Graph, "SUPPORT_TRADESCRIPT_2") = "Y" Then
                        wcStockChart1.SupportTradescript = True
                    Else
                        wcStockChart1.SupportTradescript = False
                    End If
                    If GetValuePermission(FeatureType.Graph, "SUPPORT_BACKTEST_2") = "Y" Then
                        wcStockChart1.SupportBackTest = True
                    Else
                        wcStockChart1.SupportBackTest = False
                    End If

                    ' Help paths are relative to MainConfig.MainWeb. When the permission is empty,
                    ' the chart keeps its existing path.
                    If GetValuePermission(FeatureType.Graph, "PATH_HELP_TRADESCRIPT") <> "" Then
                        wcStockChart1.PathHelpTradescript = MainConfig.MainWeb & Decode(GetValuePermission(FeatureType.Graph, "PATH_HELP_TRADESCRIPT"))
                    End If
                    If GetValuePermission(FeatureType.Graph, "PATH_HELP_BACKTEST") <> "" Then
                        wcStockChart1.PathHelpBackTest = MainConfig.MainWeb & Decode(GetValuePermission(FeatureType.Graph, "PATH_HELP_BACKTEST"))
                    End If

                Catch ex As Exception

                End Try
                .wcStockChart1.AccountList = AccountList
                Try
                    ' The saved PIN is copied only when the bar-trade form exists and has PIN
                    ' saving turned on. Otherwise curPIN is left unchanged, and both
                    ' trade-line-order handlers read it when they build the order reference.
                    If (BarTradeMain IsNot Nothing) AndAlso BarTradeMain.BSBoxSavePincode = True Then
                        .wcStockChart1.curPIN = PinTradeLineOrder
                    End If
                Catch ex As Exception

                End Try

                .wcStockChart1.CurrentAccountBarTrade = strCurrentBarTradeAccount
                ' The chart is added to the form before Initial runs. The context menu is attached
                ' after it is added.
                .AddControl(.wcStockChart1)
                AddContextMenu()

                Me.ChartMode = ChartModes.Normal
                'Ref Control
                Me.RefControl = .wcStockChart1
                .wcStockChart1.Initial()
                BackGroundProcess()
                AddComboBoxForSetColor()
                ImportFormular()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The Static generator is created once and reused on later calls, so quick repeated calls do
    ''' not restart the sequence. Random.Next excludes Max: GetRandom(1, 6) returns 1 to 5. Min
    ''' greater than Max throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        Static Generator As System.Random = New System.Random()
        Return Generator.Next(Min, Max)
    End Function
    ''' <summary>
    ''' The answer is passed back by writing it into the chart's bCheckTradeLineOrderDuplicatePrice
    ''' property. When the transaction form is Nothing, or the check throws, that property is left
    ''' as it was.
    ''' </summary>
    Private Sub wcStockChart1_CheckTradeLineOrderDuplicatePrice(ByVal strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal strLineStudyId As String, ByVal OldPrice As Double, ByVal OldVol As Decimal) Handles wcStockChart1.CheckTradeLineOrderDuplicatePrice
        Try
            If frmTradeLineOrderTransection IsNot Nothing Then
                wcStockChart1.bCheckTradeLineOrderDuplicatePrice = frmTradeLineOrderTransection.CheckTradeLineOrderDuplicatePrice(strSymbol, Price, Vol, strSide, strLineStudyId, OldPrice, OldVol)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub SetMaxTimestampDRx(ByVal strTimestamp As String)
        Try
            ' Calls from another thread re-enter this method on the UI thread through Invoke.
            ' Invoke blocks until the property is set.
            If Me.InvokeRequired Then
                Dim d As New SetMaxTimestampDRxHandler(AddressOf SetMaxTimestampDRx)
                Me.Invoke(d, New Object() {strTimestamp})
            Else
                wcStockChart1.MaxTimestampDRx = strTimestamp
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The existing order is matched on the old price and volume, because the chart reports the new
    ''' values separately. If no match is found, nothing is sent or refreshed.
    ''' </summary>
    Private Sub wcStockChart1_EditTradeLineOrder(ByVal strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal bTradeLineConditionId As Boolean, ByVal strAccountId As String, ByVal strSide As String, ByVal strLineStudyId As String, ByVal strActive As String, ByVal strTempValue As String, ByVal OldPrice As Double, ByVal OldVol As Decimal, ByVal bIsMovePricePosition As Boolean) Handles wcStockChart1.EditTradeLineOrder
        Try
            If frmTradeLineOrderTransection IsNot Nothing Then

                Dim pin = wcStockChart1.curPIN

                Dim strParam As String = ""
                Dim tlo As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem = Nothing

                tlo = GetTradeLineOrder(strSymbol, strLineStudyId, OldPrice, OldVol, strSide, strAccountId)
                If tlo IsNot Nothing Then
                    With tlo
                        .account_id = strAccountId
                        .old_price = OldPrice
                        .price = Price
                        .vol = Vol
                        .symbol = strSymbol
                        .trade_line_condition_id = bTradeLineConditionId
                        .user_id = MainConfig.UserID
                        .side = strSide
                        .active = strActive
                        .line_study_id = strLineStudyId
                        strParam = GetTradeLineOrderValueByName(.line_study_id, strTempValue)
                        .param = strParam
                        ' The reference combines the chart's current PIN with the item's id.
                        .ref = frmTradeLineOrderTransection.EncodeRefSendOrderCode(pin, .id)
                        .timestamp = Now.ToString("yyyy-MM-dd HH:mm:ss", oGlobalCulture)
                    End With

                    ' OldPrice is passed again so the transaction form can tell which price level
                    ' is being replaced.
                    frmTradeLineOrderTransection.EditTradeLineOrder(tlo, OldPrice)

                    EditTradeLineOrderToAllOtherChart(tlo, OldPrice, OldVol, tlo.active, bIsMovePricePosition, Me)
                    ' Every TradeLineOrder window in every template reloads its list, so the grids
                    ' show the edited order.
                    For Each tp As Template In TemplateList.Templates
                        For Each Win As ModuleController In tp.Windows
                            If Win.FeatureTypeId = FeatureType.TradeLineOrder Then
                                ' Win.Form is assigned to frmTradeLineOrder without a check. A
                                ' window whose form is not that type throws, and the error is
                                ' logged by the Catch below.
                                Dim tlof As frmTradeLineOrder = Win.Form
                                tlof.InitializeTradeLineOrders()
                            End If
                        Next
                    Next

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new item from the chart's values, registers it with the transaction form as
    ''' NewTradeLineOrder, and then copies it to the other trade-line-order holders.
    ''' </summary>
    Private Sub wcStockChart1_AddNewTradeLineOrder(ByVal strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal bTradeLineConditionId As Boolean, ByVal strAccountId As String, ByVal strSide As String, ByVal strLineStudyId As String, ByVal strActive As String, ByVal strTempValue As String) Handles wcStockChart1.AddNewTradeLineOrder
        Try
            If frmTradeLineOrderTransection IsNot Nothing Then

                Dim pin = wcStockChart1.curPIN

                Dim strParam As String = ""
                Dim tlo As New TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem

                ' tlo was just created with New, so this test always passes.
                If tlo IsNot Nothing Then
                    With tlo
                        .account_id = strAccountId
                        .price = Price
                        .vol = Vol
                        .symbol = strSymbol
                        .trade_line_condition_id = bTradeLineConditionId
                        .user_id = MainConfig.UserID
                        .side = strSide
                        .active = strActive
                        .line_study_id = strLineStudyId
                        strParam = GetTradeLineOrderValueByName(.line_study_id, strTempValue)
                        .param = strParam
                        .ref = frmTradeLineOrderTransection.EncodeRefSendOrderCode(pin, .id)
                    End With

                    frmTradeLineOrderTransection.AddTradeLineOrder(tlo, Me, TorneRel.Windows.Forms.TradeLineOrder.enumActionAddTradeLineOrder.NewTradeLineOrder)

                    AddTradeLineOrderToAllOtherTradeLineOrder(tlo)


                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' strTempValue is a "|"-separated list of entries, each starting with a comma-separated name.
    ''' The first entry whose name matches strName, ignoring case, is returned whole. Example:
    ''' "TREND,1,2|HLINE,5" with "hline" gives "HLINE,5". A missing name, or an empty or Nothing
    ''' strTempValue, gives "".
    ''' </summary>
    Private Function GetTradeLineOrderValueByName(ByVal strName As String, ByVal strTempValue As String) As String
        Dim strArrValuePair() As String
        Dim strValue As String = ""
        Dim strArrTradeLineValue() As String = Nothing
        Dim strArrPair() As String = Nothing
        Dim i As Integer
        Try
            If strTempValue Is Nothing Then strTempValue = ""
            strTempValue = strTempValue.Trim
            If strTempValue <> "" Then
                strArrTradeLineValue = Split(strTempValue, "|", -1, CompareMethod.Text)
                If strArrTradeLineValue IsNot Nothing AndAlso strArrTradeLineValue.Length > 0 Then

                    For i = 0 To UBound(strArrTradeLineValue)
                        ' Blank entries, such as the one after a trailing "|", are skipped.
                        If strArrTradeLineValue(i).Trim <> "" Then
                            strArrPair = Split(strArrTradeLineValue(i).Trim, ",", -1, CompareMethod.Text)
                            ' A Nothing strName throws here. The Catch logs it and "" is returned.
                            If strArrPair(0).Trim.ToUpper = strName.Trim.ToUpper Then
                                strValue = strArrTradeLineValue(i).Trim
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strValue
    End Function

    Private Sub wcStockChart1_RegisSpacebar() Handles wcStockChart1.RegisSpacebar
        RegisSpacebar()
    End Sub

    Private Sub wcStockChart1_UnRegisSpacebar() Handles wcStockChart1.UnRegisSpacebar
        UnRegisSpacebar()
    End Sub
    ''' <summary>
    ''' A message passes four stages: the type filter, parsing into the shared oMsg, the active
    ''' chart's acceptance test, and then queued or direct delivery.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If CheckMsg(MsgType) Then
                oMsg.DataInMsg(Text)
                If wcStockChart1.ActiveChart.IsAcceptMessage(oMsg) Then
                    ' "LE" messages also update trade-line orders when combined bar-trade and
                    ' trade-line-order support is on. This happens before the message is queued.
                    If bSupportefinBarTradeAndTradeLineOrder AndAlso MsgType = "LE" Then
                        'Auto update form tradeLineOrders
                        wcStockChart1.DataInUpdateFormTradeLineOrders(oMsg, Text, Symbol)
                    End If
                    ' TPB and TPS messages, and all messages when there is no timer or queueing is
                    ' off, go straight to the chart. Everything else waits in Q until the next
                    ' timer tick.
                    If (Not TimerDataIn Is Nothing) AndAlso (MainVar.UseQueue AndAlso MsgType <> "TPB" AndAlso MsgType <> "TPS") Then
                        ' The lock keeps the enqueue from overlapping other access to Q.
                        SyncLock Q
                            Q.Enqueue(Text)
                        End SyncLock
                        TimerDataIn.Start()
                    Else
                        RefControl.DataIn(Text)
                    End If
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub TimerDataIn_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Try
                ' While doGetWS is set, the tick does nothing. The timer keeps running and queued
                ' messages stay until a later tick.
                If doGetWS Then Return
                ' An empty queue stops the timer. DataInText starts it again on the next enqueue.
                If Q.Count = 0 Then TimerDataIn.Stop() : Return
                ' The loop bound is read once at the start. Items added during the drain wait for
                ' the next tick.
                For i = 0 To Q.Count - 1
                    RefControl.DataIn(Q.Dequeue)
                Next
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' The decoded admin value must have at least seven "|"-separated fields. The order is limit,
    ''' max, display, price style, load, load unit and compress limit (fields 0 to 6). The fields
    ''' are assigned as strings through implicit conversion.
    ''' </summary>
    Private Shared Sub SetValueToPeriod(ByVal ValueFormAdmin As String, ByRef PeriodConfig As TorneRel.Windows.Forms.StockChart.PeriodConfig)
        Try
            Dim strArrValue() As String
            Dim strvalue As String = Decode(ValueFormAdmin)
            strArrValue = strvalue.Split(CType("|", Char))

            PeriodConfig.DisplayHistorical = strArrValue(2)
            ' The display unit is always minutes, whatever the admin string says.
            PeriodConfig.DisplayHistoricalUnit = PeriodUnits.Min
            PeriodConfig.LimitLoadHistorical = strArrValue(0)
            PeriodConfig.MaxLoadHistorical = strArrValue(1)
            PeriodConfig.PeriodPriceStyle = strArrValue(3)
            PeriodConfig.LoadHistorical = strArrValue(4)
            PeriodConfig.LoadHistoricalUnit = strArrValue(5)
            PeriodConfig.LimitLoadCompressHistorical = strArrValue(6)
        Catch ex As Exception
            ' With fewer than seven fields, the index error is logged here. Any fields assigned
            ' before the failure keep their new values.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
