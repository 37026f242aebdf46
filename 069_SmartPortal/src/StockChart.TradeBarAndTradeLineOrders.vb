' Handles the events that the embedded chart control wcStockChart1 raises for bar trading and
' trade line orders. Most handlers work as a request and reply: the control raises an event, and
' the handler fills a property on the control (curPIN, strVolOnhand, strCreditBalance,
' TradeLineOrderLimit and others) from shared state such as BarTradeMain, PinTradeLineOrder,
' AccountList and frmTradeLineOrderTransection. Enabling or removing a line is passed first to the
' transaction form and then to every trade line order window in every loaded template. A moved
' line only stores its symbol on a timer, and the timer's Elapsed handler redraws the orders on
' the other charts. Each event handler catches its exceptions and writes them to AddErrorToLog
' instead of letting them reach the control.
Imports TorneRel.Windows.Forms.StockChart
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO


Partial Public Class StockChart
    Inherits frmMainModule

#Region "Drawing Trade Line Order"

    Public Enum ChartModes
        Normal
        NewChart
        LoadTemplate
    End Enum
#End Region

    Private Delegate Sub LoadTradeLineOrderToThisChartHandler(ByVal strSymbol As String, ByVal bClearAll As Boolean)

    Public Enum PermissionString
        MAX_COMPARE
        SUPPORT_FUND_DATA
    End Enum

    Private Delegate Sub ReDrawingTradeLineOrderForUserClickOtherChartHandler()
    Private Delegate Sub SetMaxTimestampDRxHandler(ByVal strTimestamp As String)

    Public Enum TypePeriod
        DEFAULT_DAY
        DEFAULT_INTRADAY
        DEFAULT_MINUTE
        DEFAULT_MONTH
        DEFAULT_QUARTER
        DEFAULT_WEEK
        DEFAULT_YEAR
    End Enum

    Private Sub wcStockChart1_SendCommandBarTrade(ByVal Symbol As String, ByVal Volume As String, ByVal Price As String, ByVal TypeBUySell As String) Handles wcStockChart1.SendCommandBarTrade
        Try
            If Not BarTradeMain Is Nothing Then
                If mdiPortal.IndexBoardSET.strMarketStatus = "O" Then
                End If
            End If
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the line that GetErrorLineNumber reports; every Catch in this class uses the
            ' same format.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcStockChart1_refreshTOCOM() Handles wcStockChart1.refreshTOCOM
        Try
            ' The timer lives on mdiPortal and is shared, so it is created and started only on the
            ' first request. Later events leave an existing timer, and its interval, unchanged.
            If mdiPortal.tmRefreshTocom Is Nothing Then
                mdiPortal.tmRefreshTocom = New Timers.Timer
                mdiPortal.tmRefreshTocom.Enabled = True
                mdiPortal.tmRefreshTocom.Interval = intevelTOCOM
                mdiPortal.tmRefreshTocom.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Captures the screen pixels under this form into a bitmap of Width by Height, encodes it as
    ''' PNG and returns the bytes as Base64. If any step throws, the error is logged and an empty
    ''' string is returned.
    ''' </summary>
    Public Function CopyFromScreenImage() As String
        Dim bmp As New Bitmap(Width, Height)
        Dim ms As New System.IO.MemoryStream
        Dim b64string As String = ""
        Try
            ' PointToScreen treats Location as a client point, so subtracting Location again gives
            ' the screen position of the client origin. For example, with the client origin at
            ' screen (100,200) and Location (10,20), PointToScreen gives (110,220) and the source
            ' point becomes (100,200).
            Dim screenPoint As Point = PointToScreen(Location)
            Using gr As Graphics = Graphics.FromImage(bmp)
            gr.CopyFromScreen(New Point(screenPoint.X - Location.X, screenPoint.Y - Location.Y), Point.Empty, Bounds.Size)
            gr.InterpolationMode = InterpolationMode.Default
            gr.SmoothingMode = SmoothingMode.Default
            gr.TextRenderingHint = TextRenderingHint.SystemDefault
            End Using
            ' The bitmap is saved to the in-memory stream, and ToArray copies the whole stream for
            ' the Base64 conversion.
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            Dim imgBytes() As Byte = ms.ToArray()
            b64string = Convert.ToBase64String(imgBytes)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' The bitmap and stream are released on both the success path and the failure path.
            bmp.Dispose()
            ms.Close()
            ms.Dispose()
        End Try
        Return b64string
    End Function
    ''' <summary>
    ''' Share FB
    ''' </summary>
    Private Sub Graph_ShareFB()
        Dim b64 As String = CopyFromScreenImage()
    End Sub
    Private Sub wcStockChart1_GetAccountTradeID() Handles wcStockChart1.GetAccountTradeID
        Try
            ' Replies to the control's request by copying this form's AccountList into it.
            wcStockChart1.AccountList = AccountList
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    Private Sub wcStockChart1_verifyPin(ByVal pin As String) Handles wcStockChart1.verifyPin
        Try
            ' PINErrorDesc is passed to VerifyPincode together with the pin. Only a successful
            ' check stores the pin, both in PinTradeLineOrder, which GetCurPinToChart later hands
            ' back to the control, and in the control's curPIN.
            wcStockChart1.booPIN = BarTradeMain.VerifyPincode(pin, wcStockChart1.PINErrorDesc)
            If wcStockChart1.booPIN = True Then
                PinTradeLineOrder = pin
                wcStockChart1.curPIN = pin
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcStockChart1_GetVolOnHand(ByVal symbol As String) Handles wcStockChart1.GetVolOnHand
        Try
            ' Replies with the on-hand equity that BarTradeMain reports for the symbol.
            wcStockChart1.strVolOnhand = BarTradeMain.GetEquity(symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcStockChart1_GetCreditBalance(ByVal accountid As String, ByVal symbol As String, ByVal isNvdr As Boolean) Handles wcStockChart1.GetCreditBalance
        Dim strMessage As String = ""
        Dim strLimitBuy As String = ""
        Dim strVolOnhand As String = ""
        Dim dtCreditInfo As DataSet = Nothing
        Dim drCreditInfo As DataRow = Nothing
        Try
            ' The outputs are reset first so that a failed lookup, a non-zero result code or an
            ' exception leaves the control with 0, 0 and an empty string, not with values from an
            ' earlier symbol.
            wcStockChart1.strCreditBalance = 0
            wcStockChart1.strVolOnhand = 0
            wcStockChart1.strCreditBalanceInfo = ""
            dtCreditInfo = BarTradeMain.GetCredit(accountid, symbol, isNvdr)
            If Not dtCreditInfo Is Nothing Then
                If Not dtCreditInfo.Tables Is Nothing Then
                    If dtCreditInfo.Tables.Count > 0 Then
                        ' Only the first row of the table named results is read. A missing table
                        ' or an empty row set throws, which ends in the Catch with the reset
                        ' values still in place.
                        drCreditInfo = dtCreditInfo.Tables("results").Rows(0)
                        ' A code of 0 marks success. Any other code leaves the outputs reset and
                        ' reads only the message.
                        If drCreditInfo("code").ToString().Trim() = "0" Then
                            wcStockChart1.strCreditBalanceInfo = drCreditInfo("lbbuylimit")
                            strLimitBuy = drCreditInfo("buylimit")
                            strVolOnhand = drCreditInfo("onhand")

                            If strVolOnhand <> "" AndAlso IsNumeric(strVolOnhand) Then
                                ' CDec normalises numeric text before it goes back into the
                                ' string. Under a culture that uses a comma as group separator,
                                ' "1,500.00" becomes "1500". Text that is not numeric is passed
                                ' through unchanged.
                                strVolOnhand = CDec(strVolOnhand)
                            End If
                            If strLimitBuy <> "" AndAlso IsNumeric(strLimitBuy) Then
                                strLimitBuy = CDec(strLimitBuy)
                            End If
                            wcStockChart1.strVolOnhand = strVolOnhand
                            wcStockChart1.strCreditBalance = strLimitBuy
                        Else
                            strMessage = drCreditInfo("message").ToString().Trim()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' This runs even after a failure, so the control always refreshes its account display
            ' with whatever values are now set.
            wcStockChart1.SetAccountInfoAfterGetCreditBalance()
        End Try

    End Sub
    Private Sub wcStockChart1_CreateIndicatorsGraph(ByVal symbol As String, ByVal period As String, ByVal NAME As String, ByVal param As String) Handles wcStockChart1.CreateIndicatorsGraph
        Try
            ' Usage is queued as one semicolon-joined record, such as symbol;period;name;param,
            ' and only when the user has the KeepLogUsageGraphIndicator permission. The timer that
            ' sends the queue to the web service is initialised in every case.
            If dictPermission.ContainsKey(FeatureType.KeepLogUsageGraphIndicator) Then
                oQueueUsageGraphIndicator.Enqueue(symbol & ";" & period & ";" & NAME & ";" & param)
            End If
            mdiPortal.InitialTimerKeepLogUsageGraphIndicatorToWebService()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
    Private Sub wcStockChart1_EnabledTradeLineOrder(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal strActive As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String) Handles wcStockChart1.EnabledTradeLineOrder
        Try
            ' Nothing happens when the transaction form does not exist. Otherwise the change goes
            ' to that form first and then to each TradeLineOrder window in every template. A
            ' window whose Form is not a frmTradeLineOrder makes DirectCast throw, and that stops
            ' the loop for any remaining windows.
            If Not frmTradeLineOrderTransection Is Nothing Then
                frmTradeLineOrderTransection.EnabledTradeLineOrder(strSymbol, strLineStudyId, strActive, Price, Vol, strSide, True)
                If Not TemplateList Is Nothing AndAlso TemplateList.Templates.Count > 0 Then
                    For Each tpl As Template In TemplateList.Templates
                        For Each tradeModule As ModuleController In tpl.Windows
                            If tradeModule.FeatureTypeId = FeatureType.TradeLineOrder Then
                                DirectCast(tradeModule.Form, frmTradeLineOrder).wcTradeLineOrder1.EnabledTradeLineOrder(strSymbol, strLineStudyId, strActive, Price, Vol, strSide, True)
                            End If
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
    Private Sub wcStockChart1_RemoveTradeLineOrder(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String) Handles wcStockChart1.RemoveTradeLineOrder
        Try
            ' Uses the same order and the same guards as EnabledTradeLineOrder: first the
            ' transaction form, then every TradeLineOrder window in every template.
            If Not frmTradeLineOrderTransection Is Nothing Then
                frmTradeLineOrderTransection.RemoveTradeLineOrder(strSymbol, strLineStudyId, Price, Vol, strSide)
                If Not TemplateList Is Nothing AndAlso TemplateList.Templates.Count > 0 Then
                    For Each tpl As Template In TemplateList.Templates
                        For Each tradeModule As ModuleController In tpl.Windows
                            If tradeModule.FeatureTypeId = FeatureType.TradeLineOrder Then
                                DirectCast(tradeModule.Form, frmTradeLineOrder).wcTradeLineOrder1.RemoveTradeLineOrder(strSymbol, strLineStudyId, Price, Vol, strSide)
                            End If
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
    Private Sub wcStockChart1_GetCurPinToChart() Handles wcStockChart1.GetCurPinToChart
        Try
            ' Gives the control the pin that was last verified through wcStockChart1_verifyPin.
            wcStockChart1.curPIN = PinTradeLineOrder
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcStockChart1_CheckTradeLineOrderLimit() Handles wcStockChart1.CheckTradeLineOrderLimit
        Try
            ' The flag and text are reset first. If the transaction form is Nothing, the row count
            ' throws, and the limit is then reported as not reached.
            wcStockChart1.TradeLineOrderLimit = False
            wcStockChart1.TradeLineOrderLimitDesc = ""
            Dim Total As Integer = frmTradeLineOrderTransection.dgvBuySellOrders.Rows.Count
            Dim Limit As Integer = GetTradeLineOrderLimitNumber()

            ' Equality already counts as reaching the limit. With 50 rows and a limit of 50, the
            ' flag is set and the text reads "50/50". With 1200 rows and a limit of 1000, it reads
            ' "1,200/1,000".
            If Total >= Limit Then
                wcStockChart1.TradeLineOrderLimit = True
                wcStockChart1.TradeLineOrderLimitDesc = Total.ToString("#,##0") & "/" & Limit.ToString("#,##0")
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    'tmMoveTradeLineOrder
    Private Sub tmMoveTradeLineOrder_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim strCurSymbol As String = ""
        Try
            ' The timer stops itself first, so each Start leads to one reload. A Tag that is
            ' Nothing or blank passes an empty symbol.
            DirectCast(sender, TaggedTimer).Stop()

            If Not DirectCast(sender, TaggedTimer).Tag Is Nothing AndAlso DirectCast(sender, TaggedTimer).Tag.ToString().Trim() <> "" Then
                strCurSymbol = DirectCast(sender, TaggedTimer).Tag.ToString()
            End If
            ' Reloads the trade line orders on every other chart for the symbol, with this chart
            ' passed as the source.
            LoadTradeLineOrderToAllOtherChart(strCurSymbol, Me, True)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcStockChart1_MovedTradeLineOrder(ByVal strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal bTradeLineConditionId As Boolean, ByVal Account As String, ByVal Side As String, ByVal LineStudyId As String, ByVal Active As String, ByVal OldPrice As Double, ByVal OldVol As Decimal) Handles wcStockChart1.MovedTradeLineOrder
        Try
            ' The timer is created and its Elapsed handler attached only once, so repeated moves
            ' never add duplicate handlers.
            If tmMoveTradeLineOrder Is Nothing Then
                tmMoveTradeLineOrder = New TaggedTimer(1000)
                AddHandler tmMoveTradeLineOrder.Elapsed, AddressOf tmMoveTradeLineOrder_Elapsed
            End If
            ' Each move overwrites the Tag, so when the timer fires it uses the symbol of the
            ' latest move.
            tmMoveTradeLineOrder.Tag = strSymbol
            tmMoveTradeLineOrder.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcStockChart1_UserGoToTradeLineForDelete(ByVal Symbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal Side As String) Handles wcStockChart1.UserGoToTradeLineForDelete
        Try
            ' The transaction dialog opens modally only when bar trade support is on, an account
            ' list is loaded, the user has the TradeLineOrder permission and the form exists.
            If bSupportefinBarTradeAndTradeLineOrder = True Then
                If AccountList <> "" AndAlso dictPermission.ContainsKey(FeatureType.TradeLineOrder) Then
                    If Not frmTradeLineOrderTransection Is Nothing Then
                        frmTradeLineOrderTransection.ShowDialog()
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcStockChart1_DisplayDrawingTimeoutWithIn(ByVal strRet As String) Handles wcStockChart1.DisplayDrawingTimeoutWithIn
        Try
            ' Nothing is treated as empty. Non-empty text is the remaining drawing time and is
            ' shown with a prefix, so a value such as 15 becomes "Trade Line: 15".
            If strRet Is Nothing Then
                strRet = ""
            End If
            strRet = strRet.Trim()
            If strRet <> "" Then
                strRet = "Trade Line: " & strRet
            Else
                'Stop ReadyDrawingTradeLineOrder
                bReadyDrawingTradeLineOrder = False
                frmMainAppRef.ResetToolButton(Nothing)
                CalcelDrawTradeLineOrderFromAllChart(Me)
            End If
            mdiPortal.SetControlText(mdiPortal.lblTimeOutReadyDrawingTradeLine, strRet)
            If strRet = "" Then
                ' The information panel is hidden only when the countdown has ended; while time
                ' remains it stays as it is.
                mdiPortal.SetControlVisible(mdiPortal.pnlDrawInformationTradeLineOrder, False)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcStockChart1_SendTradeLineOrderLinkChanged(ByVal bTradeLineOrderLink As Boolean) Handles wcStockChart1.SendTradeLineOrderLinkChanged
        Try
            ' If the user is not logged in to bar trade, the login dialog is shown and the login
            ' state checked again. If the user is still not logged in, the link state is left
            ' unchanged.
            If bBarTradeIsLogin = False Then
                frmMainAppRef.DisplayefinBarTradeLogin("", True)
                If bBarTradeIsLogin = False Then
                    Return
                End If
            End If

            ' The event carries the current link state, and the handler works with its negation.
            ' The new state is stored as Y or N in the controller parameter TRADE_LINE_ORDER_LINK
            ' and sent back to the control at the end.
            bTradeLineOrderLink = Not bTradeLineOrderLink
            If bTradeLineOrderLink = True Then
                Me.Controller.SetParameter("TRADE_LINE_ORDER_LINK", "Y")
                Me.GraphTradeLineToolStripMenuItem.Image = ImageList1.Images(3)
                ' Turning the link on loads the orders into this chart with an empty symbol and
                ' without clearing existing lines. Turning it off clears every buy and sell line
                ' from the chart.
                LoadTradeLineOrderToThisChart("", False)
            Else
                Me.Controller.SetParameter("TRADE_LINE_ORDER_LINK", "N")
                Me.GraphTradeLineToolStripMenuItem.Image = Nothing
                wcStockChart1.ClearALlBuySellLine()
            End If
            wcStockChart1.SetGraphTradeLineOrderToolStripMenuItemImage(bTradeLineOrderLink)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
End Class
