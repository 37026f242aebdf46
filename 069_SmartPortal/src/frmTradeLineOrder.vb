' Hosts a trade line order user control inside a SmartPortal module form, configures it with the
' user's web service connection settings, and relays its events to the rest of the application.
' Assigning a controller to an authorized module runs LoadTemplate. LoadTemplate prepares the
' control and starts a short one-shot timer whose handler switches to the UI thread to rebuild the
' order list from oTradeLineOrders. The loading indicator is shown when the control raises
' EnableLoading and hidden once that rebuild ends. Each Sub catches its own exceptions and writes
' them to the error log instead of rethrowing.
Imports TorneRel.Windows.Forms.TradeLineOrder
Imports TorneRel.Libraries.Serialization

Public Class frmTradeLineOrder
    Inherits SmartPortal.frmMainModule
    ''' <summary>
    ''' A new GUID string is generated for each form instance when the form is constructed.
    ''' </summary>
    Public MyGuId As String = Guid.NewGuid.ToString.Trim

    Public Overrides Sub NewControl()
        Try
            With Me
                ' The control is built and fully configured before it is added, docked and
                ' registered as RefControl, so later calls such as LoadTemplate can rely on its
                ' connection settings.
                .wcTradeLineOrder1 = New ucTradeLineOrder
                ' Both KeyAuth and UserId receive the same user ID.
                .wcTradeLineOrder1.KeyAuth = MainConfig.UserID
                .wcTradeLineOrder1.UserId = MainConfig.UserID
                .wcTradeLineOrder1.SetIProxy = MainConfig.Myproxy
                .wcTradeLineOrder1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcTradeLineOrder1.Url = MainConfig.WebService
                .wcTradeLineOrder1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcTradeLineOrder1.SetMySoapVersion = MainConfig.SoapVersion
                .wcTradeLineOrder1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .Name = "frmTradeLineOrder"
                .AddControl(.wcTradeLineOrder1)
                CType(.wcTradeLineOrder1, System.Windows.Forms.Control).Dock = System.Windows.Forms.DockStyle.Fill
                Me.RefControl = .wcTradeLineOrder1
                MyBase.AddContextMenu()
                .AllowDrop = False
            End With
        Catch ex As Exception
            ' Logs as "DeclaringType, method signature : message, line" and swallows the
            ' exception, so a failure partway leaves the control only partly set up.
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            ' Loading is a side effect of assigning the controller, and it runs again each time a
            ' controller is set while Authorize is True.
            If Me.Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property

    Public Overrides Sub BackGroundProcess()
        Try

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Try
            MyBase.OnActivated(e)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub LoadTemplate()
        Try
            ' The limit and the account setup are applied before LoadControl, and population of
            ' the grid is started last.
            Me.wcTradeLineOrder1.TradeLineOrderLimitNumber = mdlFunctions.GetTradeLineOrderLimitNumber()
            mdlFunctions.SetAccountToTradeLineOrderProcess(Me)
            Me.wcTradeLineOrder1.LoadControl()
            InitializeTradeLineOrders()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    Private WithEvents tm As System.Timers.Timer
    Public Sub InitializeTradeLineOrders()
        Try

            ' A new local timer is created on each call; its Elapsed handler stops it on the first
            ' tick, so it acts as a single 100 ms deferral.
            Dim tm As System.Timers.Timer = New System.Timers.Timer()
            tm.Interval = 100
            AddHandler tm.Elapsed, AddressOf tmInitializeTradeLineOrders_Elapsed
            tm.Start()

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub InitializeTradeLineOrdersHandler()
    Private Sub InitializeTradeLineOrdersProcess()
        Try
            ' The dictionary, the control's order list and the grid rows are all cleared first, so
            ' a repeated load does not duplicate rows.
            wcTradeLineOrder1.dictTradeLineOrders.Clear()
            wcTradeLineOrder1.oTradeLineOrders.orders.Clear()
            wcTradeLineOrder1.dgvTradeLineOrders.Rows.Clear()
            ' With no stored orders the loop is skipped, but the login check and SetHideLoading
            ' still run.
            If oTradeLineOrders IsNot Nothing AndAlso oTradeLineOrders.orders IsNot Nothing AndAlso oTradeLineOrders.orders.Count() > 0 Then
                For Each tItem As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem In oTradeLineOrders.orders
                    ' When oListOfAccounts is Nothing the loop still runs but adds no rows.
                    If oListOfAccounts IsNot Nothing Then
                        Dim newtradelineorder As New TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem
                        ' A new item filled by CopyTradeLineOrderItem is added, not tItem itself.
                        frmTradeLineOrderTransection.CopyTradeLineOrderItem(tItem, newtradelineorder)
                        wcTradeLineOrder1.AddTradeLineOrder(newtradelineorder, TorneRel.Windows.Forms.TradeLineOrder.enumActionAddTradeLineOrder.FirstLoad)
                    End If
                Next
            End If
            wcTradeLineOrder1.CheckefinBarTradeIsLogin(mdlMain.bBarTradeIsLogin)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs even after an exception, so the indicator shown by EnableLoading is always
            ' cleared at the end of a rebuild.
            SetHideLoading()
        End Try
    End Sub
    Private Sub wcTraceLineOrder_Activated() Handles wcTradeLineOrder1.Activated
        Try
            ' Forwards the control's Activated event to this module's Active routine.
            Active()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub tmInitializeTradeLineOrders_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            ' System.Timers.Timer raises Elapsed on a thread-pool thread; stopping it here makes
            ' the rebuild happen once.
            DirectCast(sender, System.Timers.Timer).Stop()
            sender = Nothing
            ' The rebuild touches grid rows, so it must run on the form's UI thread; Invoke blocks
            ' this timer thread until it finishes.
            If Me.InvokeRequired = True Then
                ' Call Invoke and specify the method that will be fired.
                Me.Invoke(New InitializeTradeLineOrdersHandler(AddressOf InitializeTradeLineOrdersProcess))
            Else
                InitializeTradeLineOrdersProcess()
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcTradeLineOrder_EnableLoading() Handles wcTradeLineOrder1.EnableLoading
        Try
            ' Shows the module's loading indicator only while the control exists.
            If Not wcTradeLineOrder1 Is Nothing Then
                SetShowLoading()
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
            & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
            & " : " & ex.Message _
            & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcTradeLineOrder_SendDeleteTradeLineOrders(ByVal oitem As TradeLineOrderItem, ByVal intLvIdx As Integer) Handles wcTradeLineOrder1.SendDeleteTradeLineOrders
        Try
            If Not oitem Is Nothing AndAlso Not frmTradeLineOrderTransection Is Nothing Then

                ' Net effect is idx_lv = intLvIdx, for example 5 gives 5 and -1 stays -1.
                oitem.idx_lv = -1
                If intLvIdx <> -1 Then oitem.idx_lv = intLvIdx
                ' The transaction form is updated first, then the deletion is passed to all trade
                ' line order modules with this form as the source.
                frmTradeLineOrderTransection.DeleteTradeLineOrders(oitem, False)
                mdlFunctions.DeleteTradeLineOrderToAllTradeLineOrder(oitem, Me)

            End If

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
             & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
             & " : " & ex.Message _
             & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcTradeLineOrder_SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String) Handles wcTradeLineOrder1.SendErrorMsg
        Try
            ' Passes the control's method name and message on to the base module's SendErrorMsg.
            SendErrorMsg(strMethodName, strErrorMsg)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
             & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
             & " : " & ex.Message _
             & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcTradeLineOrder_SendUpdateStatusTradeLineOrders(ByVal oitem As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem, ByVal intLvIdx As Integer) Handles wcTradeLineOrder1.SendUpdateStatusTradeLineOrders
        Try
            If Not oitem Is Nothing AndAlso Not frmTradeLineOrderTransection Is Nothing Then

                ' Only symbol, line_study_id, active, price, vol and side are passed, so other
                ' fields of oitem do not reach the transaction form.
                frmTradeLineOrderTransection.EnabledTradeLineOrder(oitem.symbol, _
                                                oitem.line_study_id, oitem.active, _
                                                oitem.price, oitem.vol, _
                                                oitem.side, False)
                ' After the transaction form is updated, the change is passed on to the other
                ' trade line order modules, with this form given as the source.
                mdlFunctions.EnableTradeLineOrderToAllOtherTradeLineOrder(oitem, Me)
            End If

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
             & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString _
             & " : " & ex.Message _
             & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
