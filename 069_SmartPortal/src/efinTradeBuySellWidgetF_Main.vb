' Hosts one trade-bar control that fills the form, and relays calls in both directions. Public
' methods pass the symbol, account, realtime status, session lock and trade-feed data down to that
' control, and the control's events are forwarded to BarTradeMain, frmMainAppRef and the active
' template. NewControl must run first, because the forwarding methods do nothing while
' wcefinBarTrade1 is Nothing. Every method catches its own exceptions and logs the declaring type,
' method, message and line number instead of rethrowing. When the form is shown, its width is
' nudged by one pixel and restored 15 ms later from a timer.
Partial Public Class efinTradeBuySellWidgetF
    Inherits frmMainModule
    ''' <summary>
    ''' Last symbol either pushed to the control or reported by it. It is shared by SetCurrentStock
    ''' and the stock-changed handler, so a symbol the control just reported is not sent back to it.
    ''' Starting empty means the first non-empty symbol gets through the duplicate check.
    ''' </summary>
    Private strCurrentSymbol As String = ""
    ''' <summary>
    ''' -1 means the width has not been captured yet. RefreshForm records it once, and every later
    ''' refresh restores that first value rather than the current width.
    ''' </summary>
    Private dblOriginalWidth As Double = -1

    ''' <summary>
    ''' Creates the control and wires it into the form. It shares this form's ContextMenuStrip1,
    ''' fills the client area and becomes RefControl before the base context menu is added.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                wcefinBarTrade1 = New eFinBarTrade.BarTrade_NewDesign()
                wcefinBarTrade1.SetParentForm(frmMainAppRef)
                wcefinBarTrade1.Default_Font = New Font("Microsoft Sans Serif", 10)
                ' This instance is not flagged as the main node. When it raises OnStartMain, the
                ' handler at the end of the class asks BarTradeMain to start the main node
                ' instead.
                wcefinBarTrade1.MainNode = False
                .Name = "efinTradeBuySell1"
                .wcefinBarTrade1.ContextMenuStrip = ContextMenuStrip1
                .AddControl(wcefinBarTrade1)
                wcefinBarTrade1.Dock = DockStyle.Fill
                .RefControl = wcefinBarTrade1
                MyBase.AddContextMenu()
                .AllowDrop = False
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Assigning a controller also loads the template when Authorize is true. An unauthorized form
    ''' keeps an uninitialised control until InitTrade or LoadTemplate runs.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            If Authorize Then LoadTemplate()
        End Set
    End Property

    Public Overrides Sub BackGroundProcess()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub LoadTemplate()
        Try
            ' Init takes a one-element array holding strBarTradeParam. Unlike InitTrade, this path
            ' calls Init without checking loadInfoComplete.
            wcefinBarTrade1.Init(New String() {strBarTradeParam})
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub OnActivated(e As System.EventArgs)
        Try
            ' Wrapped so that an exception from base activation is logged rather than escaping the
            ' activation event.
            MyBase.OnActivated(e)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Public Sub SetCurrentStock(ByVal stock As String)
        Try
            ' Skips duplicates. With strCurrentSymbol = "ABC", a call with "ABC" does nothing,
            ' while "XYZ" is forwarded and stored.
            If wcefinBarTrade1 IsNot Nothing AndAlso stock <> strCurrentSymbol Then
                wcefinBarTrade1.SetCurrentStock(stock)
                ' Stored only after the control accepted the call. If SetCurrentStock throws, the
                ' same symbol will be forwarded again on the next attempt.
                strCurrentSymbol = stock
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub SwitchAccount(ByVal account As String, ByVal account_type As String)
        Try
            ' Before NewControl has built the control, this call and the pass-throughs below are
            ' silently ignored.
            If wcefinBarTrade1 IsNot Nothing Then
                wcefinBarTrade1.SwitchAccount(account, account_type)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub UpdateRealtimeStatus(ByVal connected As Boolean, ByVal is_active As Boolean)
        Try
            If wcefinBarTrade1 IsNot Nothing Then
                wcefinBarTrade1.UpdateRealtimeStatus(connected, is_active)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub SetSessionLocked(ByVal is_lock As Boolean)
        Try
            If wcefinBarTrade1 IsNot Nothing Then
                ' The control's method is named SetSessionLock, not SetSessionLocked.
                wcefinBarTrade1.SetSessionLock(is_lock)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub DataInTradeFeed(ByVal strMsg As String)
        Try
            If wcefinBarTrade1 IsNot Nothing Then
                ' The raw feed message is passed unchanged; any parsing happens inside the
                ' control.
                wcefinBarTrade1.DataIn(strMsg)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub InitTrade()
        Try
            If wcefinBarTrade1 IsNot Nothing Then
                ' Guards against re-initialising once the control reports its info load complete.
                ' Repeated calls after loading are no-ops.
                If wcefinBarTrade1.loadInfoComplete = False Then
                    wcefinBarTrade1.Init(New String() {strBarTradeParam})
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub efinTradeBuySellF_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' Starts the width nudge that RefreshFormProcess later undoes.
            RefreshForm()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub RefreshFormProcess()
        Try
            ' Runs on the UI thread, either through Invoke from the timer handler or directly. It
            ' sets the width back to the captured value, removing the extra pixel RefreshForm
            ' added.
            Me.Width = dblOriginalWidth
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' When the control exists, all four form links are switched off and the link menu item and its
    ''' separator are hidden, so the link options are not offered on this widget.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcefinBarTrade1 IsNot Nothing Then
                Me.FormLink = False
                Me.FormLink2 = False
                Me.FormLink3 = False
                Me.FormLink4 = False
                Me.LinkToolStripMenuItem.Visible = False
                Me.ToolStripSeparatorMain1.Visible = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' Parameterless delegate used to marshal RefreshFormProcess onto the UI thread.
    ''' </summary>
    Private Delegate Sub RefreshForProcessHandler()

    Private Sub tmRefresh_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        Try
            ' The timer is stopped on its first tick, so each timer fires once. Clearing sender
            ' only clears the local parameter.
            DirectCast(sender, System.Timers.Timer).Stop()
            sender = Nothing
            ' System.Timers.Timer raises Elapsed on a thread-pool thread, so the width change must
            ' be invoked on the form's thread.
            If Me.InvokeRequired Then
                Me.Invoke(New RefreshForProcessHandler(AddressOf RefreshFormProcess))
            Else
                RefreshFormProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Sub RefreshForm()
        Try
            ' Worked example: first shown at width 400, so 400 is captured, the width becomes 401,
            ' and 15 ms later it returns to 400. If the user later widens the form to 500, the
            ' next show sets 401 and then 400, because the captured value never changes.
            If dblOriginalWidth = -1 Then
                dblOriginalWidth = Me.Width
            End If
            Me.Width = dblOriginalWidth + 1

            ' Each call creates its own timer, and each timer stops itself in tmRefresh_Elapsed.
            Dim tmRefresh As New System.Timers.Timer
            tmRefresh.Interval = 15
            AddHandler tmRefresh.Elapsed, AddressOf tmRefresh_Elapsed
            tmRefresh.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinTradeBuySell_OnAccountChanged(ByVal account As String, ByVal accountType As String) Handles wcefinBarTrade1.OnAccountChanged
        Try
            ' An account change made in the control is echoed to BarTradeMain when it exists.
            If BarTradeMain IsNot Nothing Then
                BarTradeMain.SwitchAccount(account, accountType)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinTradeBuySell_OnLoadInfoComplete(ds As DataSet) Handles wcefinBarTrade1.OnLoadInfoComplete
        Try
            ' The loaded dataset goes to SetLoadInfoCompleted before BarTradeMain.Init runs. Init
            ' is skipped when BarTradeMain is Nothing.
            SetLoadInfoCompleted(ds)
            If BarTradeMain IsNot Nothing Then BarTradeMain.Init()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinBarTrade1_OnLogin() Handles wcefinBarTrade1.OnLogin
        Try
            ' A login is reported to the main application through the process variant, with an
            ' empty message and True.
            frmMainAppRef.efinBarTradeOnSessionLockProcess("", True)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinBarTrade1_OnLogout() Handles wcefinBarTrade1.OnLogout
        Try
            If BarTradeMain IsNot Nothing Then
                ' A logout is passed on to BarTradeMain only; nothing on this form changes.
                BarTradeMain.SetLogout()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinBarTrade_OnMouseDown() Handles wcefinBarTrade1.OnMouseDown
        Try
            ' Clicking inside the control activates this widget, because the control consumes the
            ' mouse event itself.
            Me.Active()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinBarTrade_OnSessionLock(ByVal isLock As Boolean, ByVal message As String) Handles wcefinBarTrade1.OnSessionLock
        Try
            ' Lock state and message go to the main application with False as the third argument.
            ' Login uses the separate efinBarTradeOnSessionLockProcess call instead.
            frmMainAppRef.efinBarTradeOnSessionLock(isLock, message, False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinTradeBuySell_OnStartMain() Handles wcefinBarTrade1.OnStartMain
        Try
            If BarTradeMain IsNot Nothing Then
                BarTradeMain.StartMainNode()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinTradeBuySell_OnStockChanged(ByVal stock As String) Handles wcefinBarTrade1.OnStockChanged
        Try
            ' Everything here depends on BarTradeMain. When it is Nothing, strCurrentSymbol is not
            ' updated either, so a later SetCurrentStock with the same symbol is still forwarded.
            If BarTradeMain IsNot Nothing Then
                BarTradeMain.SetCurrentStock(stock)
                strCurrentSymbol = stock
                ' The new symbol is sent through the active template's link, and this form's
                ' controller then becomes that template's active window.
                TemplateList.ActiveTemplate.SendSymbolSETLink(stock, True)
                TemplateList.ActiveTemplate.ActiveWindow = Me.Controller
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
