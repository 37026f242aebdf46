' Shows a confirmation dialog for one TradeLineOrderItem and turns the user's choice, or a
' timeout, into a single outcome recorded in ConfirmDialogResult. When the form is shown it fills
' its labels from OrderItem, then starts a one-second System.Timers.Timer. Its ticks count down on
' the OK button and, after ConfirmSecondsNumber ticks, save the order as expired. OK sends the
' order, Cancel cancels it, and closing the window any other way is treated as a cancel in
' FormClosing. Because the timer ticks on a worker thread, text, colour and closing changes go
' through wrappers that marshal to the UI thread with Invoke, and oResultLock lets only the first
' of OK or expiry claim the result.
Imports TorneRel.Windows.Forms.TradeLineOrder

Public Class frmConfirmTradeLineSignalMatchedF
    ''' <summary>
    ''' Created by the first InitialTimer call and then reused; it stays Nothing when
    ''' intTradeLineOrderExpiredSecond is not positive, which is why each stop call checks it first.
    ''' </summary>
    Private tmTimer As Timers.Timer = Nothing

    Private Delegate Sub SetControlEnabledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Sets Enabled from any thread: off the UI thread it blocks in Invoke until the UI thread has
    ''' run SetControlEnabledProcess; any exception, including one from Invoke, is logged and
    ''' swallowed.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlEnabledHandler(AddressOf SetControlEnabledProcess), New Object() {oitem, bRet})
            Else
                SetControlEnabledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Casts to the first matching type and sets Enabled; a null item returns early and an unlisted
    ''' type is left unchanged. ToolStripStatusLabel, ToolStripMenuItem and ToolStripButton are
    ''' themselves ToolStripItems, so the broader ToolStripItem test comes after them and catches
    ''' any other tool strip item.
    ''' </summary>
    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If oitem Is Nothing Then
                Exit Sub
            End If

            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Panel Then
                CType(oitem, System.Windows.Forms.Panel).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                CType(oitem, System.Windows.Forms.ToolStripLabel).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                CType(oitem, System.Windows.Forms.TabPage).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                CType(oitem, System.Windows.Forms.Button).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                CType(oitem, System.Windows.Forms.TextBox).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripMenuItem Then
                CType(oitem, System.Windows.Forms.ToolStripMenuItem).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripButton Then
                CType(oitem, System.Windows.Forms.ToolStripButton).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripItem Then
                CType(oitem, System.Windows.Forms.ToolStripItem).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStrip Then
                CType(oitem, System.Windows.Forms.ToolStrip).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ComboBox Then
                CType(oitem, System.Windows.Forms.ComboBox).Enabled = bRet
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Countdown length in timer ticks, one tick per second. It must be set before the form is
    ''' shown: left at 0, the first tick already meets the limit and expires the order.
    ''' </summary>
    Private intConfirmSecondsNumber As Integer = 0
    ''' <summary>
    ''' Set/Get Confirm Dialog Second Number
    ''' </summary>
    Public Property ConfirmSecondsNumber() As Integer
        Get
            Return intConfirmSecondsNumber
        End Get
        Set(ByVal value As Integer)
            intConfirmSecondsNumber = value
        End Set
    End Property
    ''' <summary>
    ''' The order this dialog confirms; it is passed unchanged to the send, cancel and expiry calls,
    ''' and when it is Nothing the labels show dashes.
    ''' </summary>
    Private oOrderItem As TradeLineOrderItem = Nothing
    ''' <summary>
    ''' Get Trade Line Order Item
    ''' </summary>
    Public Property OrderItem() As TradeLineOrderItem
        Get
            Return oOrderItem
        End Get
        Set(ByVal value As TradeLineOrderItem)
            oOrderItem = value
        End Set
    End Property
    ''' <summary>
    ''' Starts the countdown only when the shared intTradeLineOrderExpiredSecond is positive;
    ''' otherwise no timer exists and the dialog waits for a button or a close. The handler is
    ''' attached only when the timer is created, so a second call restarts it without a second
    ''' subscription. Timers.Timer repeats by default, so Elapsed fires every 1000 ms until stopped.
    ''' </summary>
    Private Sub InitialTimer()
        Try
            If intTradeLineOrderExpiredSecond > 0 Then
                If tmTimer Is Nothing Then
                    tmTimer = New Timers.Timer
                    tmTimer.Interval = 1000
                    AddHandler tmTimer.Elapsed, AddressOf tmTimer_Elapsed
                End If
                tmTimer.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetControlVisibleHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Thread-safe counterpart of SetControlVisibleProcess, marshalled with Invoke the same way as
    ''' SetControlEnabled.
    ''' </summary>
    Private Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlVisibleHandler(AddressOf SetControlVisibleProcess), New Object() {oitem, bRet})
            Else
                SetControlVisibleProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' There is no null check here, but Nothing fails every TypeOf test, so nothing changes; tool
    ''' strip items and menu items are not handled in this list.
    ''' </summary>
    Private Sub SetControlVisibleProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Panel Then
                CType(oitem, System.Windows.Forms.Panel).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                CType(oitem, System.Windows.Forms.ToolStripLabel).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                CType(oitem, System.Windows.Forms.TabPage).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                CType(oitem, System.Windows.Forms.Button).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                CType(oitem, System.Windows.Forms.TextBox).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ComboBox Then
                CType(oitem, System.Windows.Forms.ComboBox).Visible = bRet
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Fills the order labels, window caption and OK button text from OrderItem and colours the
    ''' panel by side. Worked example: price 12.50 and vol 1000 give a total of 12500, shown as
    ''' "Total Amount : 12,500 (Commission and VAT not included)"; the "#,##0" format drops the
    ''' fraction, so 12500.6 would show 12,501.
    ''' </summary>
    Private Sub SetOrderInformation()
        Dim dTotalAmount As Decimal = 0
        Dim oUpColor As Color = MainColor.Up
        Dim oDownColor As Color = MainColor.Down
        Dim oNonChgColor As Color = MainColor.NoChg

        Dim strSideInfo As String = ""

        Try
            ' With no order every label shows a dash and the caption and OK text are left as they
            ' were; the Shown handler still starts the timer afterwards.
            If OrderItem Is Nothing Then
                SetControlText(lblAccountInfo, "Account : -")
                SetControlText(lblSideInfo, "Side : -")
                SetControlText(lblVolumeInfo, "Volume : -")
                SetControlText(lblPriceInfo, "Price : -")
                SetControlText(lblTotalAmountInfo, "Total Amount : -")
                Exit Sub
            End If

            dTotalAmount = oOrderItem.price * oOrderItem.vol

            SetControlText(lblAccountInfo, "Account : " & OrderItem.account_id)
            ' B and S are the only recognised sides; any other value shows "-" with the neutral
            ' colour and leaves strSideInfo empty, so the caption reads "Order Confirmation :  : "
            ' followed by the symbol.
            If oOrderItem.side = "B" Then
                strSideInfo = "Buy"
                SetControlText(lblSideInfo, "Buy : " & oOrderItem.symbol)
                SetSideForeColor(oUpColor)
            ElseIf oOrderItem.side = "S" Then
                strSideInfo = "Sell"
                SetControlText(lblSideInfo, "Sell : " & OrderItem.symbol)
                SetSideForeColor(oDownColor)
            Else
                SetControlText(lblSideInfo, "- : " & oOrderItem.symbol)
                SetSideForeColor(oNonChgColor)
            End If
            SetControlText(Me, "Order Confirmation : " & strSideInfo & " : " & oOrderItem.symbol & ", Price : " & oOrderItem.price.ToString("#,##0.00") & ", Vol : " & oOrderItem.vol.ToString("#,##0"))
            SetControlText(lblVolumeInfo, "Volume : " & oOrderItem.vol.ToString("#,##0"))
            SetControlText(lblPriceInfo, "Price : " & oOrderItem.price.ToString("#,##0.00"))
            SetControlText(lblTotalAmountInfo, "Total Amount : " & dTotalAmount.ToString("#,##0") & " (Commission and VAT not included)")
            ' The initial OK text uses intTradeLineOrderExpiredSecond, the same value that decides
            ' whether the timer starts; the first tick replaces it with a count based on
            ' ConfirmSecondsNumber.
            If intTradeLineOrderExpiredSecond > 0 Then
                SetControlText(btnOK, "OK : " & intTradeLineOrderExpiredSecond.ToString("#,##0") & " (s)")
            Else
                SetControlText(btnOK, "OK")
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Colours only the direct children of pnlMain, not controls nested inside them; children whose
    ''' type SetControlForeColorProcess does not list keep their colour.
    ''' </summary>
    Private Sub SetSideForeColor(ByVal oColor As Color)
        Try
            Dim oControl As Object
            For Each oControl In pnlMain.Controls
                SetControlForeColor(oControl, oColor)
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Sets Text on the first matching type; the Form branch is what lets SetOrderInformation pass
    ''' Me to change the window caption. A ToolStripStatusLabel is caught by the ToolStripLabel
    ''' test, and other types are ignored.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If oitem Is Nothing Then Exit Sub

            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                CType(oitem, System.Windows.Forms.ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                CType(oitem, System.Windows.Forms.TextBox).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                CType(oitem, System.Windows.Forms.Button).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Form Then
                CType(oitem, System.Windows.Forms.Form).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                CType(oitem, System.Windows.Forms.TabPage).Text = strRet
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same type list and order as SetControlTextProcess, applied to ForeColor; null and unlisted
    ''' types are ignored.
    ''' </summary>
    Private Sub SetControlForeColorProcess(ByVal oitem As Object, ByVal oColor As Color)
        Try
            If oitem Is Nothing Then Exit Sub

            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).ForeColor = oColor
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                CType(oitem, System.Windows.Forms.ToolStripLabel).ForeColor = oColor
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                CType(oitem, System.Windows.Forms.TextBox).ForeColor = oColor
            ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                CType(oitem, System.Windows.Forms.Button).ForeColor = oColor
            ElseIf TypeOf oitem Is System.Windows.Forms.Form Then
                CType(oitem, System.Windows.Forms.Form).ForeColor = oColor
            ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                CType(oitem, System.Windows.Forms.TabPage).ForeColor = oColor
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetCloseFormHandler()
    ''' <summary>
    ''' Closes the form on the UI thread, which is how the timer thread ends the dialog after
    ''' expiry. Close raises FormClosing, which relies on the caller having already set
    ''' ConfirmDialogResult.
    ''' </summary>
    Private Sub SetCloseForm()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetCloseFormHandler(AddressOf SetCloseFormProcess))
            Else
                SetCloseFormProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetCloseFormProcess()
        Try
            Me.Close()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetControlForeColorHandler(ByVal oitem As Object, ByVal oColor As Color)
    Private Sub SetControlForeColor(ByVal oitem As Object, ByVal oColor As Color)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlForeColorHandler(AddressOf SetControlForeColorProcess), New Object() {oitem, oColor})
            Else
                SetControlForeColorProcess(oitem, oColor)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Called from the timer thread for the countdown text, so during a countdown the Invoke path
    ''' is the usual one and each tick waits until the UI thread has updated the button.
    ''' </summary>
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' None means no outcome yet; each exit path sets its own value, and FormClosing uses None to
    ''' detect a close that came from neither button nor the timer.
    ''' </summary>
    Public Enum enumConfirmDialogResult
        None = 0
        Cancel = 1
        OK = 2
        Expired = 3
        Close = 4
    End Enum

    ''' <summary>
    ''' Written from both the UI thread and the timer thread; OK and expiry claim it under
    ''' oResultLock only while it is still None.
    ''' </summary>
    Public ConfirmDialogResult As enumConfirmDialogResult = enumConfirmDialogResult.None
    ''' <summary>
    ''' Runs for every close, including those started by SetCloseForm. The timer is stopped first so
    ''' no later tick can expire an order while the form closes, then the dialog is dropped from the
    ''' shared dictDisplayConfirmOrderDialogs collection if it is there.
    ''' </summary>
    Private Sub frmConfirmTradeLineSignalMatchedF_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            If tmTimer IsNot Nothing Then
                tmTimer.Stop()
            End If

            If dictDisplayConfirmOrderDialogs.ContainsKey(Me) Then
                dictDisplayConfirmOrderDialogs.Remove(Me)
            End If
            ' Still None means the window was closed without OK, Cancel or expiry, for example
            ' from the title bar; that close is saved as a cancellation and marked Close. Setting
            ' the result before SetCloseForm keeps this branch from running again if that Close
            ' call re-enters this handler.
            If ConfirmDialogResult = enumConfirmDialogResult.None Then
                SetSaveTradeLineOrderCancel()
                ConfirmDialogResult = enumConfirmDialogResult.Close
                SetCloseForm()
            End If
            ' Registers hot keys on the main portal window each time this dialog closes, whatever
            ' the outcome, unless an earlier step threw.
            RegisterHotKey(mdiPortal.Handle)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the labels are filled before the timer starts, so the OK text shows the full
    ''' count before the first tick, and OK receives focus so keyboard activation confirms the order
    ''' by default.
    ''' </summary>
    Private Sub frmTradeLineSignalMatchedF_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            SetOrderInformation()
            InitialTimer()
            Me.btnOK.Focus()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetSaveTradeLineOrderSendHandler()
    ''' <summary>
    ''' Hands the order to frmTradeLineOrderTransection.SendTradeLineOrders on the UI thread; only
    ''' btnOK_Click calls it, after claiming the OK result.
    ''' </summary>
    Private Sub SetSaveTradeLineOrderSend()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetSaveTradeLineOrderSendHandler(AddressOf SetSaveTradeLineOrderSendProcess))
            Else
                SetSaveTradeLineOrderSendProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetSaveTradeLineOrderSendProcess()
        Try
            frmTradeLineOrderTransection.SendTradeLineOrders(oOrderItem)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetSaveTradeLineOrderCancelHandler()
    ''' <summary>
    ''' Called from both the Cancel button and FormClosing; the result checks in those paths keep it
    ''' from running twice for one close.
    ''' </summary>
    Private Sub SetSaveTradeLineOrderCancel()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetSaveTradeLineOrderCancelHandler(AddressOf SetSaveTradeLineOrderCancelProcess))
            Else
                SetSaveTradeLineOrderCancelProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetSaveTradeLineOrderCancelProcess()
        Try
            frmTradeLineOrderTransection.CancelTradeLineOrders(oOrderItem)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetSaveTradeLineOrderExpiredHandler()
    Private Sub SetSaveTradeLineExpiredOrder()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetSaveTradeLineOrderExpiredHandler(AddressOf SetSaveTradeLineOrderExpiredProcess))
            Else
                SetSaveTradeLineOrderExpiredProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through Invoke from the timer; SaveExpiredTradeLineOrder is called
    ''' with Nothing as its second argument and before RemoveExpiredTradeLineOrder, both for the
    ''' same item. If the save throws, the remove is skipped and the exception is logged.
    ''' </summary>
    Private Sub SetSaveTradeLineOrderExpiredProcess()
        Try
            frmTradeLineOrderTransection.SaveExpiredTradeLineOrder(oOrderItem, Nothing)
            frmTradeLineOrderTransection.RemoveExpiredTradeLineOrder(oOrderItem)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Ticks counted since the countdown began; it is never reset, so a restarted timer continues
    ''' from the current count.
    ''' </summary>
    Private intCurCountNumber As Integer = 0
    ''' <summary>
    ''' Guards the first assignment of ConfirmDialogResult between the timer thread and OK.
    ''' </summary>
    Private ReadOnly oResultLock As New Object
    ''' <summary>
    ''' Runs on a thread-pool thread once per second. Worked example with ConfirmSecondsNumber = 10:
    ''' tick 1 shows "OK : 9 (s)", tick 10 shows "OK : 0 (s)" and, since 10 &gt;= 10, expires the
    ''' order about ten seconds after the form was shown.
    ''' </summary>
    Private Sub tmTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim intSecondNumber As Integer = 0
        Try
            intCurCountNumber = intCurCountNumber + 1
            intSecondNumber = intConfirmSecondsNumber - intCurCountNumber
            SetControlText(btnOK, "OK : " & intSecondNumber.ToString("#,##0") & " (s)")
            If intCurCountNumber >= intConfirmSecondsNumber Then
                ' Stopping before taking the lock ends further ticks; a tick already in flight
                ' reaches the None check below and leaves.
                tmTimer.Stop()
                SyncLock oResultLock
                    ' If OK won the race the order has already been sent, so expiry must not save
                    ' or close anything; Exit Sub inside SyncLock still releases the lock.
                    If ConfirmDialogResult <> enumConfirmDialogResult.None Then Exit Sub
                    ConfirmDialogResult = enumConfirmDialogResult.Expired
                End SyncLock
                SetSaveTradeLineExpiredOrder()
                SetCloseForm()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The result is set to Cancel before the cancellation is saved and the form closed, so the
    ''' FormClosing raised by Close sees a non-None result and does not save a second cancellation.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            If tmTimer IsNot Nothing Then
                tmTimer.Stop()
            End If
            ConfirmDialogResult = enumConfirmDialogResult.Cancel
            SetSaveTradeLineOrderCancel()
            SetCloseForm()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Stops the countdown, then claims the result under oResultLock; if expiry got there first the
    ''' click does nothing, because the order is already being saved as expired and the form is
    ''' closing. Only the winner sends the order, and since the result is set before SetCloseForm,
    ''' FormClosing will not cancel it.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If tmTimer IsNot Nothing Then
                tmTimer.Stop()
            End If
            SyncLock oResultLock
                If ConfirmDialogResult <> enumConfirmDialogResult.None Then Exit Sub
                ConfirmDialogResult = enumConfirmDialogResult.OK
            End SyncLock
            SetSaveTradeLineOrderSend()
            SetCloseForm()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
