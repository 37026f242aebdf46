' Shows trade line orders in a DataGridView and keeps three stores in step: the grid rows, the
' list oTradeLineOrders.orders, and the shared dictionary mdlMain._dictTradeLineOrders, keyed by
' symbol and then by price. Each item and its row point at each other through oitem.tag and
' row.Tag, and later updates reach the row through that link. The entry points check
' InvokeRequired and run a matching ...Process method on the UI thread, either directly or through
' one of the wrappers, so callers on any thread end up in the same code. A state change sets
' active, status, matched and timestamp on the item, then redraws the check box in column 0 and
' the time in column 7, and raises events so the host can react. SaveUserAcceptTermsAndConditions
' sends an async web service request and sends it again from its completion handler when a reply
' fails, with each service instance tracked in dictSaveUserAcceptTermsAndConditions.
Imports System.ComponentModel

Public Class ucTradeLineOrder

#Region "Variables"

    ''' <summary>
    ''' Set to True in LoadControl's Finally, so the setup block in LoadControl runs at most once.
    ''' The Resize handler does nothing until this is True.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Last control width for which ResizeDataGridViewProcess computed column widths. Columns are
    ''' recomputed only when Me.Width differs from it, so repeated Resize events at the same width
    ''' do no work. Starting at 0 means the first call with a non-zero width always computes.
    ''' </summary>
    Private dblCurFormWidth As Double = 0.0
    Private bIsShowingDialog As Boolean = False
    ''' <summary>
    ''' Passphrase that UnCompressData uses when it is not given its own key.
    ''' </summary>
    Private strKeyAuth As String = ""
    Private strUserId As String = ""
    ''' <summary>
    ''' Copied into the Url of every service that SaveUserAcceptTermsAndConditionsProcess creates.
    ''' </summary>
    Private strUrl As String = ""
    ''' <summary>
    ''' Retry cap for the terms and conditions request. The handler compares the retry count against
    ''' it with &lt;=.
    ''' </summary>
    Private intMaxRequestWsTradeLineNumber As Integer = 15

#End Region

#Region "Variables - Controls"

    ''' <summary>
    ''' WithEvents service field. The SetIProxy and SetMyTimeOut setters push their values onto it
    ''' when it is not Nothing. The save method takes a parameter of the same name, which hides this
    ''' field inside that method.
    ''' </summary>
    Private WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing

#End Region

#Region "Variables - WebService"
    ''' <summary>
    ''' Bookkeeping kept per service instance while a request is in flight. The handler reads and
    ''' writes number as the count of retries already made for that instance.
    ''' </summary>
    Private Class GetWebServiceInfoItem
        Public oitem As TradeLineOrderItem = Nothing
        Public number As Integer = 0
    End Class

#End Region

#Region "Constructor - Destructor"

    ''' <summary>
    ''' Keyed by the service instance that raises the completion event. An entry is added when
    ''' SaveUserAcceptTermsAndConditionsProcess creates a service and removed only by
    ''' ReleaseUserAcceptTermsAndConditionsService. The completion handler looks up its sender here,
    ''' so the entry must exist by the time the reply arrives.
    ''' </summary>
    Dim dictSaveUserAcceptTermsAndConditions As New Dictionary(Of TorneRel.Libraries.WebService.wsRef.Service, GetWebServiceInfoItem)

    ''' <summary>
    ''' Accounts whose orders may be shown. CheckTradeLineOrderInAccount hides rows whose account is
    ''' not in this list and refuses to add new orders for such accounts.
    ''' </summary>
    Public oListAccountId As New List(Of String)
    ''' <summary>
    ''' Items are appended here only on an add_new add. RemoveTradeLineOrderFromDataGridView removes
    ''' them by their index in this list.
    ''' </summary>
    Public oTradeLineOrders As New TradeLineOrders()
    ''' <summary>
    ''' SaveExpiredTradeLineOrderProcess inserts at index 0, so the newest expired order comes
    ''' first.
    ''' </summary>
    Public oTradeLineOrdersLogs As New TradeLineOrdersLogs()


    ''' <summary>
    ''' Runs InitializeComponent, then stores this control in frmMainAppRef. An exception from
    ''' either step is swallowed, so a failed designer setup leaves the control without its child
    ''' controls and raises no error.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Try : InitializeComponent() : frmMainAppRef = Me : Catch ex As Exception : End Try

    End Sub

#End Region

#Region "Variables - WebService"

    ''' <summary>
    ''' Connection settings copied onto each service built in
    ''' SaveUserAcceptTermsAndConditionsProcess. Changing them later affects only services created
    ''' afterwards, apart from the proxy and timeout, which are also pushed onto the ws field.
    ''' </summary>
    Private _MyProxy As System.Net.WebProxy = Nothing
    Private _SetMyTimeOut As Integer
    Private bSetMyKeepAlive As Boolean = False
    Private bSetMySoapVersion As System.Web.Services.Protocols.SoapProtocolVersion = System.Web.Services.Protocols.SoapProtocolVersion.Default
    Private bSetMyHttpVersion As Version

#End Region

#Region "Variables"

    ''' <summary>
    ''' Cached limit shown in the counter label. -1 means it has not been read yet; see
    ''' GetTradeLineOrderLimitNumber.
    ''' </summary>
    Private intTradeLineOrderLimitNumber As Integer = -1
    ''' <summary>
    ''' Read only by the first GetTradeLineOrderLimitNumber call that finds the cache below zero, so
    ''' it must be set before the counter label is first drawn.
    ''' </summary>
    Public TradeLineOrderLimitNumber As Integer = 0
    ''' <summary>
    ''' Prefix of the passphrase used by EncodeRefSendOrderCode and DecodeRefSendOrderCode. Each
    ''' call appends a per-call key to it.
    ''' </summary>
    Private strSecretKey As String = "<SECRET_KEY>"

#End Region

#Region "Events"

    Public Event SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String)
    Public Event Activated()
    Public Event EnableLoading()
    Public Event Disableloading()
    ''' <summary>
    ''' intLvIdx is the row index the item had in the grid before it was removed. It falls back to
    ''' the item's idx_lv when the row was already detached.
    ''' </summary>
    Public Event SendDeleteTradeLineOrders(ByVal oitem As TradeLineOrderItem, ByVal intLvIdx As Integer)
    Public Event SendUpdateStatusTradeLineOrders(ByVal oitem As TradeLineOrderItem, ByVal intLvIdx As Integer)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Exposes the inner grid. The grid's handlers are bound with Handles clauses, so assigning a
    ''' different grid here moves those handlers to the new grid.
    ''' </summary>
    Public Property dgvTradeLineOrders As DataGridView
        Get

            Return dgvBuySellOrders

        End Get
        Set(ByVal value As DataGridView)

            dgvBuySellOrders = value

        End Set
    End Property

    ''' <summary>
    ''' The same module-level dictionary that mdlMain holds. Assigning here replaces it for every
    ''' piece of code that reads mdlMain._dictTradeLineOrders, not just this control.
    ''' </summary>
    Public Property dictTradeLineOrders As Dictionary(Of String, Dictionary(Of Double, TradeLineOrderItem))
        Get

            Return mdlMain._dictTradeLineOrders

        End Get
        Set(ByVal value As Dictionary(Of String, Dictionary(Of Double, TradeLineOrderItem)))

            mdlMain._dictTradeLineOrders = value

        End Set
    End Property

#End Region

#Region "Delegate Functions - Common"

    Private Delegate Sub ClearDataGridViewHandler()
    ''' <summary>
    ''' Wrapper pattern used throughout: off the UI thread, Me.Invoke runs the ...Process method on
    ''' the UI thread and blocks until it returns; on the UI thread the Process method is called
    ''' directly.
    ''' </summary>
    Private Sub ClearDataGridView()
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New ClearDataGridViewHandler(AddressOf ClearDataGridViewProcess))

            Else

                ClearDataGridViewProcess()

            End If
        Catch ex As Exception

            ' Each Catch in this control passes "declaring type, method signature" and the
            ' exception to DetectErrorMsg and does not rethrow, so the caller carries on after a
            ' failure.
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    Private Sub ClearDataGridViewProcess()
        Try

            dgvBuySellOrders.Rows.Clear()

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub SetControlEnebledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Only ListView, Button, TextBox and DataGridView are handled. Any other control type is
    ''' ignored without error.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SetControlEnebledHandler(AddressOf SetControlEnabledProcess), New Object() {oitem, bRet})

            Else

                SetControlEnabledProcess(oitem, bRet)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try

            If TypeOf oitem Is ListView Then

                DirectCast(oitem, ListView).Enabled = bRet

            ElseIf TypeOf oitem Is Button Then

                DirectCast(oitem, Button).Enabled = bRet

            ElseIf TypeOf oitem Is TextBox Then

                DirectCast(oitem, TextBox).Enabled = bRet

            ElseIf TypeOf oitem Is DataGridView Then

                DirectCast(oitem, DataGridView).Enabled = bRet

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub CheckefinBarTradeIsLoginHandler(ByVal bAction As Boolean)
    ''' <summary>
    ''' Public switch for login state. True enables the grid and hides the login prompt label. False
    ''' also empties the grid and the shared dictionary.
    ''' </summary>
    Public Sub CheckefinBarTradeIsLogin(ByVal bAction As Boolean)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New CheckefinBarTradeIsLoginHandler(AddressOf CheckefinBarTradeIsLoginProcess), New Object() {bAction})

            Else

                CheckefinBarTradeIsLoginProcess(bAction)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' On logout the rows and mdlMain._dictTradeLineOrders are cleared, but oTradeLineOrders.orders
    ''' is left as it is. The counter is then recomputed, and with no rows it shows 0 visible
    ''' orders.
    ''' </summary>
    Private Sub CheckefinBarTradeIsLoginProcess(ByVal bAction As Boolean)
        Try

            SetControlVisibled(Me.lblLoginBeforeUseFeature, Not bAction)
            SetControlEnabled(Me.dgvBuySellOrders, bAction)

            If bAction = False Then

                ClearDataGridView()
                mdlMain._dictTradeLineOrders.Clear()
                RefreshDataGridView()
                SetTradeLineOrdersNumber()

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

#End Region

#Region "Properties"

    Public Property KeyAuth As String
        Get

            Return strKeyAuth

        End Get
        Set(ByVal value As String)

            ' Assigns only when the value differs. Both paths leave the same result and run no
            ' other code.
            If strKeyAuth <> value Then

                strKeyAuth = value

            End If
        End Set
    End Property

    Public Property UserId As String
        Get

            Return strUserId

        End Get
        Set(ByVal value As String)

            strUserId = value

        End Set
    End Property

#End Region

#Region "Properties - WebService"

    ''' <summary>
    ''' Stores the proxy and, when the ws field exists, applies it to that service as well. Services
    ''' created later copy it from here.
    ''' </summary>
    Public Property SetIProxy() As System.Net.WebProxy
        Get
            Return _MyProxy
        End Get
        Set(ByVal Value As System.Net.WebProxy)

            _MyProxy = Value

            If (ws Is Nothing) = False Then

                ws.Proxy = Value

            End If
            _MyProxy = Value

        End Set
    End Property
    ''' <summary>
    ''' Applied to the ws field at once when that field exists. Later services read it as their
    ''' Timeout.
    ''' </summary>
    Public Property SetMyTimeOut() As Integer
        Get
            Return _SetMyTimeOut
        End Get
        Set(ByVal Value As Integer)

            If (ws Is Nothing) = False Then

                ws.Timeout = Value

            End If
            _SetMyTimeOut = Value

        End Set
    End Property
    Public Property Url As String
        Get

            Return strUrl

        End Get
        Set(ByVal value As String)

            If strUrl <> value Then

                strUrl = value

            End If
        End Set
    End Property
    Public Property SetMyKeepAlive() As Boolean
        Get
            Return bSetMyKeepAlive
        End Get
        Set(ByVal value As Boolean)
            bSetMyKeepAlive = value
        End Set
    End Property
    Public Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Get
            Return bSetMySoapVersion
        End Get
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            bSetMySoapVersion = value
        End Set
    End Property
    Public Property SetMyHttpVersion() As System.Version
        Get
            Return bSetMyHttpVersion
        End Get
        Set(ByVal value As System.Version)
            bSetMyHttpVersion = value
        End Set
    End Property

#End Region

#Region "Delegate Functions - DataGridView"

    Private Delegate Sub SetDataGridViewCheckedHandler(ByVal oitem As TradeLineOrderItem)
    Private Sub SetDataGridViewChecked(ByVal oitem As TradeLineOrderItem)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SetDataGridViewCheckedHandler(AddressOf SetDataGridViewCheckedProcess), New Object() {oitem})

            Else

                SetDataGridViewCheckedProcess(oitem)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' The row is looked up again by dr.Index rather than through a stored index, because inserting
    ''' new rows at the top shifts every index. If the row was removed from the grid, Index is -1,
    ''' the lookup throws, and the Catch logs it.
    ''' </summary>
    Private Sub SetDataGridViewCheckedProcess(ByVal oitem As TradeLineOrderItem)

        Dim dr As DataGridViewRow = Nothing

        Try

            dr = oitem.tag

            If oitem.active = "Y" Then

                dgvBuySellOrders.Rows(dr.Index).Cells(0).Value = (True)

            Else

                dgvBuySellOrders.Rows(dr.Index).Cells(0).Value = (False)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Sub RefreshDataGridViewProcesss()
        Try

            dgvBuySellOrders.Refresh()

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    Private Sub ClearDataGridViewSelectionProcess()
        Try

            dgvBuySellOrders.ClearSelection()

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub RefreshDataGridViewHandler()
    Private Sub RefreshDataGridView()
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New RefreshDataGridViewHandler(AddressOf RefreshDataGridViewProcesss))

            Else

                RefreshDataGridViewProcesss()

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub ClearDataGridViewSelectionHandler()
    Private Sub ClearDataGridViewSelection()
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New ClearDataGridViewSelectionHandler(AddressOf ClearDataGridViewSelectionProcess))

            Else

                ClearDataGridViewSelectionProcess()

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

#End Region

#Region "Delegate Functions"

    Private Delegate Sub DataInHandler(ByVal strRet As String, ByVal strMsgType As String, ByVal strSymbol As String)

    Private Delegate Sub SetDataGridViewRowValueHandler(ByVal dr As DataGridViewRow, ByVal Col As Integer, ByVal strRet As String)
    ''' <summary>
    ''' Writes the text into the given row object, not into a row index, so it still works after
    ''' other rows have shifted.
    ''' </summary>
    Private Sub SetDataGridViewRowValue(ByVal dr As DataGridViewRow, ByVal Col As Integer, ByVal strRet As String)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SetDataGridViewRowValueHandler(AddressOf SetDataGridViewRowValueProcess), New Object() {dr, Col, strRet})

            Else

                SetDataGridViewRowValueProcess(dr, Col, strRet)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    Private Sub SetDataGridViewRowValueProcess(ByVal dr As DataGridViewRow, ByVal Col As Integer, ByVal strRet As String)
        Try

            dr.Cells(Col).Value = strRet

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bAction As Boolean)
    Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bAction As Boolean)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SetControlVisibledHandler(AddressOf SetControlVisibledProcess), New Object() {oitem, bAction})

            Else

                SetControlVisibledProcess(oitem, bAction)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Nothing is ignored. Only Label, ToolStripLabel, TextBox, Button, Form and TabPage are
    ''' handled; any other type is left unchanged.
    ''' </summary>
    Private Sub SetControlVisibledProcess(ByVal oitem As Object, ByVal bAction As Boolean)
        Try

            If (oitem Is Nothing) = False Then

                If TypeOf oitem Is Label Then

                    DirectCast(oitem, Label).Visible = bAction

                ElseIf TypeOf oitem Is ToolStripLabel Then

                    DirectCast(oitem, ToolStripLabel).Visible = bAction

                ElseIf TypeOf oitem Is TextBox Then

                    DirectCast(oitem, TextBox).Visible = bAction

                ElseIf TypeOf oitem Is Button Then

                    DirectCast(oitem, Button).Visible = bAction

                ElseIf TypeOf oitem Is Form Then

                    DirectCast(oitem, Form).Visible = bAction

                ElseIf TypeOf oitem Is TabPage Then

                    DirectCast(oitem, TabPage).Visible = bAction

                End If

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), New Object() {oitem, strRet})

            Else

                SetControlTextProcess(oitem, strRet)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub SetControlForeColorHandler(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
    Private Sub SetControlForeColor(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SetControlForeColorHandler(AddressOf SetControlForeColorProcess), New Object() {oitem, oColor})

            Else

                SetControlForeColorProcess(oitem, oColor)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Same type dispatch as SetControlVisibledProcess, but it sets ForeColor.
    ''' </summary>
    Private Sub SetControlForeColorProcess(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try

            If (oitem Is Nothing) = False Then

                If TypeOf oitem Is Label Then

                    DirectCast(oitem, Label).ForeColor = oColor

                ElseIf TypeOf oitem Is ToolStripLabel Then

                    DirectCast(oitem, ToolStripLabel).ForeColor = oColor

                ElseIf TypeOf oitem Is TextBox Then

                    DirectCast(oitem, TextBox).ForeColor = oColor

                ElseIf TypeOf oitem Is Button Then

                    DirectCast(oitem, Button).ForeColor = oColor

                ElseIf TypeOf oitem Is Form Then

                    DirectCast(oitem, Form).ForeColor = oColor

                ElseIf TypeOf oitem Is TabPage Then

                    DirectCast(oitem, TabPage).ForeColor = oColor

                End If

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Same type dispatch as SetControlVisibledProcess, but it sets Text.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try

            If (oitem Is Nothing) = False Then

                If TypeOf oitem Is Label Then

                    DirectCast(oitem, Label).Text = strRet

                ElseIf TypeOf oitem Is ToolStripLabel Then

                    DirectCast(oitem, ToolStripLabel).Text = strRet

                ElseIf TypeOf oitem Is TextBox Then

                    DirectCast(oitem, TextBox).Text = strRet

                ElseIf TypeOf oitem Is Button Then

                    DirectCast(oitem, Button).Text = strRet

                ElseIf TypeOf oitem Is Form Then

                    DirectCast(oitem, Form).Text = strRet

                ElseIf TypeOf oitem Is TabPage Then

                    DirectCast(oitem, TabPage).Text = strRet

                End If

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Columns 0, 2 and 8 keep their widths, and 24 pixels are held back for a scroll bar. What is
    ''' left is split equally over Columns.Count - 3 columns; with 9 columns that is 6 columns,
    ''' namely 1 and 3 to 7. Example: grid 700, column 0 = 40, column 2 = 50, column 8 = 50 gives
    ''' 700 - 50 - 50 - 40 - 24 = 536, and 536 / 6 = 89.33, which becomes 89 when assigned to the
    ''' integer Width.
    ''' </summary>
    Private Sub ResizeDataGridViewProcess()
        Try

            ' The comparison uses the control's width, while the computation uses the grid's
            ' width.
            If dblCurFormWidth <> Me.Width Then

                Dim oitem As Object = Nothing
                Dim dblTotalWidth As Double = 0.0
                Dim dblSide As Double = 0.0
                Dim dblStatus As Double = 0.0
                Dim dblDelete As Double = 0.0
                Dim dblSubWidth As Double = 0.0
                Dim dblScroll As Double = 0.0

                dblCurFormWidth = Me.Width

                dblSide = 0.0
                dblStatus = 0.0
                dblDelete = 0.0
                dblSubWidth = 0.0
                dblScroll = 24.0

                dblStatus = dgvBuySellOrders.Columns(0).Width
                dblSide = dgvBuySellOrders.Columns(2).Width
                dblDelete = dgvBuySellOrders.Columns(8).Width

                ' Assumes the grid has at least 9 columns. Fewer makes Columns(8) throw, and the
                ' Catch logs it.
                dblTotalWidth = dgvBuySellOrders.Width - dblSide - dblDelete - dblStatus - dblScroll
                dblSubWidth = dblTotalWidth / (dgvBuySellOrders.Columns.Count - 3)

                dgvBuySellOrders.Columns(1).Width = dblSubWidth
                dgvBuySellOrders.Columns(3).Width = dblSubWidth ' Symbol
                dgvBuySellOrders.Columns(4).Width = dblSubWidth
                dgvBuySellOrders.Columns(5).Width = dblSubWidth
                dgvBuySellOrders.Columns(6).Width = dblSubWidth
                dgvBuySellOrders.Columns(7).Width = dblSubWidth

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    Private Delegate Sub ResizeDataGridViewHandler()
    Private Sub ResizeDataGridView()
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New ResizeDataGridViewHandler(AddressOf ResizeDataGridViewProcess))

            Else

                ResizeDataGridViewProcess()

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Rewrites only columns 0 (active check box), 5 (price), 6 (vol) and 7 (time) of the item's
    ''' linked row. Account, side, symbol and condition in columns 1 to 4 are not refreshed, so an
    ''' edit to those fields does not show until the row is rebuilt.
    ''' </summary>
    Private Sub RefreshDataGridRowProcess(ByVal oitem As TradeLineOrderItem)

        Dim dr As DataGridViewRow = Nothing
        Dim bcheck As Boolean = False

        bcheck = False

        Try

            dr = oitem.tag

            If oitem.active = "Y" Then

                bcheck = True

            Else

                bcheck = False

            End If

            dr.Cells(0).Value = bcheck

            ' Price is shown with thousands separators and two decimals; for example 1234.5 is
            ' shown as "1,234.50".
            If IsNumeric(oitem.price) = True Then

                dr.Cells(5).Value = CDbl(oitem.price).ToString("#,##0.00")

            Else

                dr.Cells(5).Value = oitem.price

            End If
            ' Volume is shown with thousands separators and no decimals; for example 1500 is shown
            ' as "1,500".
            dr.Cells(6).Value = oitem.vol.ToString("#,##0")
            ' The stored timestamp is written "yyyy-MM-dd HH:mm:ss". It goes through GetCDate with
            ' the display pattern "dd/MM/yyyy HH:mm:ss" and an empty fallback.
            dr.Cells(7).Value = GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", "")

            RefreshDataGridView()

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub AddTradeLineOrderToGridViewHandler(ByVal oitem As TradeLineOrderItem, ByVal oAction As enumActionAddTradeLineOrder)
    ''' <summary>
    ''' Builds a new row whose cells must be added in grid column order: 0 active check box, 1
    ''' account, 2 side, 3 symbol, 4 condition, 5 price, 6 vol, 7 time, 8 delete button. It links
    ''' the row and the item both ways, puts the row on top, and records the item in the list and
    ''' the dictionary as oAction requires.
    ''' </summary>
    Private Sub AddTradeLineOrderToGridViewProcess(ByVal oitem As TradeLineOrderItem, ByVal oAction As enumActionAddTradeLineOrder)

        Dim dtab1 As DataGridViewTextBoxCell = Nothing
        Dim dtab2 As DataGridViewButtonCell = Nothing
        Dim drownew As DataGridViewRow = Nothing
        Dim dtxtColumn1 As DataGridViewTextBoxCell = Nothing
        Dim dchkColumn As DataGridViewCheckBoxCell = Nothing
        Dim dtxtColumn2 As DataGridViewTextBoxCell = Nothing
        Dim dtxtColumn3 As DataGridViewTextBoxCell = Nothing
        Dim dtxtColumn4 As DataGridViewTextBoxCell = Nothing
        Dim dtxtColumn6 As DataGridViewTextBoxCell = Nothing
        Dim dtxtColumn7 As DataGridViewTextBoxCell = Nothing

        Try

            drownew = New DataGridViewRow
            dtab1 = New DataGridViewTextBoxCell
            dchkColumn = New DataGridViewCheckBoxCell
            dtxtColumn1 = New DataGridViewTextBoxCell
            dtxtColumn2 = New DataGridViewTextBoxCell
            dtxtColumn3 = New DataGridViewTextBoxCell
            dtxtColumn4 = New DataGridViewTextBoxCell
            dtxtColumn6 = New DataGridViewTextBoxCell
            dtxtColumn7 = New DataGridViewTextBoxCell
            dtab2 = New DataGridViewButtonCell

            If oitem.active = "Y" Then

                dchkColumn.Value = True

            Else

                dchkColumn.Value = False

            End If
            dchkColumn.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            drownew.Cells.Add(dchkColumn)

            dtab1.Value = oitem.account_id
            dtab1.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            drownew.Cells.Add(dtab1)

            dtxtColumn1.Value = oitem.side
            dtxtColumn1.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            drownew.Cells.Add(dtxtColumn1)

            dtxtColumn2.Value = oitem.symbol
            dtxtColumn2.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            drownew.Cells.Add(dtxtColumn2)

            dtxtColumn3.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' The condition flag is shown as a sign: False gives "<" and True gives ">".
            If oitem.trade_line_condition_id = False Then

                dtxtColumn3.Value = "<"

            Else

                dtxtColumn3.Value = ">"

            End If
            drownew.Cells.Add(dtxtColumn3)

            If IsNumeric(oitem.price) = True Then

                dtxtColumn4.Value = CDbl(oitem.price).ToString("#,##0.00")

            Else

                dtxtColumn4.Value = oitem.price

            End If
            dtxtColumn4.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            drownew.Cells.Add(dtxtColumn4)

            dtxtColumn6.Value = oitem.vol.ToString("#,##0")
            dtxtColumn6.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            drownew.Cells.Add(dtxtColumn6)

            dtxtColumn7.Value = GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", "")
            dtxtColumn7.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            drownew.Cells.Add(dtxtColumn7)

            ' The delete button cell has no text. dgvBuySellOrders_CellPainting draws its icon.
            dtab2.Value = ""
            dtab2.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            drownew.Cells.Add(dtab2)
            ' The row and the item reference each other. CellClick and CellMouseEnter go from row
            ' to item through Tag; every update method goes from item to row through tag.
            drownew.Tag = oitem

            oitem.tag = drownew
            ' Inserting at index 0 puts the newest order on top and shifts the index of every
            ' other row by one. That is why other methods read dr.Index afresh and never keep a
            ' row number.
            dgvBuySellOrders.Rows.Insert(0, drownew)

            ' Only add_new appends to oTradeLineOrders.orders. Other actions expect the item to be
            ' in the list already, for example when it is reloaded into the grid.
            If oAction = enumActionAddTradeLineOrder.add_new Then

                oTradeLineOrders.orders.Add(oitem)

            End If

            ' Creates the symbol's bucket on first use.
            If mdlMain._dictTradeLineOrders.ContainsKey(oitem.symbol) = False Then

                mdlMain._dictTradeLineOrders.Add(oitem.symbol, New Dictionary(Of Double, TradeLineOrderItem))

            End If
            ' Only one item per symbol and price is kept. If the price is already taken, the new
            ' item still gets a row but no dictionary entry, so the lookups that read the
            ' dictionary cannot find it.
            If mdlMain._dictTradeLineOrders(oitem.symbol).ContainsKey(oitem.price) = False Then

                mdlMain._dictTradeLineOrders(oitem.symbol).Add(oitem.price, oitem)

            End If
            ' The count is taken after the insert, so the label includes the new row.
            SetTradeLineOrdersNumber()
            ClearDataGridViewSelection()

            If oAction = enumActionAddTradeLineOrder.add_new Then

                AddTradeLineOrderToAllOtherChart(oitem)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Sub AddTradeLineOrderToAllOtherChart(ByVal oitem As TradeLineOrderItem)
        Try

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' SetTradeLineOrderActive uses this delegate because its signature matches (item, string).
    ''' </summary>
    Private Delegate Sub SetTradeLineOrderStatusHandler(ByVal oitem As TradeLineOrderItem, ByVal strStatus As String)

    Private Delegate Sub SaveUserAcceptTermsAndConditionsHandler(ByVal ws As TorneRel.Libraries.WebService.wsRef.Service)
    ''' <summary>
    ''' Pass Nothing for a first request; a new service is then created. The completion handler
    ''' passes its own sender back in to retry on the same instance, which keeps that instance's
    ''' retry count.
    ''' </summary>
    Public Sub SaveUserAcceptTermsAndConditions(Optional ByVal ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SaveUserAcceptTermsAndConditionsHandler(AddressOf SaveUserAcceptTermsAndConditionsProcess), New Object() {ws})

            Else

                SaveUserAcceptTermsAndConditionsProcess(ws)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through the wrapper and only starts the request; the reply comes back
    ''' later in wsUserAcceptTermsAndConditions_ReturnValueCompleted. The ws parameter hides the
    ''' class field of the same name, so this method never touches the WithEvents field.
    ''' </summary>
    Private Sub SaveUserAcceptTermsAndConditionsProcess(ByVal ws As TorneRel.Libraries.WebService.wsRef.Service)

        Dim strCmd As String = ""
        Dim strRelease As String = System.Windows.Forms.Application.ProductVersion.ToString().Trim().ToLower()

        Try

            ' A new instance gets the handler, the current connection settings and a dictionary
            ' entry whose retry count starts at 0. A retried instance already has all of these, so
            ' this block is skipped.
            If (ws Is Nothing) = True Then

                ws = New TorneRel.Libraries.WebService.wsRef.Service

                With ws

                    AddHandler ws.ReturnValueCompleted, AddressOf wsUserAcceptTermsAndConditions_ReturnValueCompleted
                    .Url = Url
                    .MyKeepAlive = SetMyKeepAlive
                    .SoapVersion = SetMySoapVersion
                    .Timeout = SetMyTimeOut
                    .MyHttpVersion = SetMyHttpVersion
                    .Proxy = SetIProxy

                    Dim oWs As New GetWebServiceInfoItem

                    dictSaveUserAcceptTermsAndConditions.Add(ws, oWs)

                End With
            End If
            ' The payload is UserId, a pipe, then the application's product version trimmed and
            ' lowercased.
            strCmd = UserId & "|" & strRelease

            ws.ReturnValueAsync(UserId, "TRADE_LINE_0009", strCmd)

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Handles each reply of the terms and conditions request. A readable reply releases the
    ''' service. A failed or unreadable reply sends the same request again on the same instance
    ''' until the retry cap is passed, and then shows a warning.
    ''' </summary>
    Private Sub wsUserAcceptTermsAndConditions_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
        Dim strRet As String = ""
        Dim oRet As clsSaveUserAcceptTermsAndConditionsResult = Nothing
        Dim bRet As Boolean = False
        Dim intRequestNumber As Integer = 0
        Dim exResult As Exception = Nothing

        Try

            Try

                ' Reading Result rethrows the error of a failed or cancelled async call. The error
                ' is kept and handled below like a reply that cannot be read.
                strRet = e.Result()

            Catch ex As Exception

                exResult = ex

            End Try
            ' The retry count is read from the sender's own entry, so concurrent requests on
            ' different instances each have their own budget.
            intRequestNumber = dictSaveUserAcceptTermsAndConditions(sender).number

            If strRet Is Nothing Then : strRet = "" : End If

            strRet = strRet.Trim()

            ' An empty reply from a call that did not fail counts as done: its service is released
            ' and dropped from dictSaveUserAcceptTermsAndConditions without a retry.
            If strRet <> "" OrElse (exResult Is Nothing) = False Then

                Try

                    If (exResult Is Nothing) = False Then : Throw exResult : End If

                    ' The reply is uncompressed with UserId as passphrase, not KeyAuth.
                    ' UnCompressData returns an empty string when it fails, and the next line
                    ' turns that into an exception so a bad reply takes the retry path.
                    strRet = UnCompressData(strRet, UserId)
                    If strRet = "" Then : Throw New Exception("UnCompressData returned no data") : End If
                    oRet = Newtonsoft.Json.JsonConvert.DeserializeObject(Of clsSaveUserAcceptTermsAndConditionsResult)(strRet)
                    bRet = True

                    ' A readable reply ends this instance: its entry, its handler and the service
                    ' itself are released.
                    ReleaseUserAcceptTermsAndConditionsService(sender)

                Catch ex As Exception

                    ' Retries happen when the call fails or a non-empty reply fails to uncompress
                    ' or deserialize. The count lives on this service's dictionary entry. With a cap
                    ' of 15, a reply that keeps failing means the request goes out 16 times in
                    ' all: the first call plus 15 retries. After that the warning box is shown.
                    intRequestNumber += 1

                    If intRequestNumber <= intMaxRequestWsTradeLineNumber Then

                        dictSaveUserAcceptTermsAndConditions(sender).number = intRequestNumber
                        ' The count is stored before the resend so the next reply sees it. The
                        ' public wrapper runs the resend on the UI thread when this handler is on
                        ' another thread.
                        SaveUserAcceptTermsAndConditions(sender)

                    Else

                        ' The service is released before the modal warning so it is already gone
                        ' while the box is open.
                        ReleaseUserAcceptTermsAndConditionsService(sender)
                        DisplayErrorMsg()
                        Exit Sub

                    End If

                End Try

            Else

                ReleaseUserAcceptTermsAndConditionsService(sender)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Sub ReleaseUserAcceptTermsAndConditionsService(ByVal sender As Object)
        ' Undoes everything SaveUserAcceptTermsAndConditionsProcess set up for one instance: the
        ' dictionary entry, the completion handler and the service. Each of the three paths in the
        ' completion handler that ends a request calls it once.
        Dim wsDone As TorneRel.Libraries.WebService.wsRef.Service = DirectCast(sender, TorneRel.Libraries.WebService.wsRef.Service)

        dictSaveUserAcceptTermsAndConditions.Remove(sender)
        RemoveHandler wsDone.ReturnValueCompleted, AddressOf wsUserAcceptTermsAndConditions_ReturnValueCompleted
        wsDone.Dispose()
    End Sub

    Private Sub DisplayErrorMsg()
        Try

            ' Modal message box; the calling thread waits until the user closes it.
            MsgBox("Setting trade line order is not complate / Internet connection not connect !", MsgBoxStyle.Exclamation, "Warning !")

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Copies fields one by one into an existing object, which is changed in place; the ByRef
    ''' reference itself is never replaced. The NewsBarTradeLineItem branch skips line_study_id and
    ''' param. Other destination types are left untouched. Unlike the rest of the control, this
    ''' method rethrows errors wrapped with the method name instead of logging them.
    ''' </summary>
    Public Sub CopyTradeLineOrderItem(ByVal oSourceItem As TradeLineOrderItem, ByRef oDestinationItem As Object)
        Try

            If TypeOf oDestinationItem Is prjNews.NewsBarTradeLineItem Then

                Dim ProcessItem As prjNews.NewsBarTradeLineItem = Nothing

                ProcessItem = DirectCast(oDestinationItem, prjNews.NewsBarTradeLineItem)

                ProcessItem.id = oSourceItem.id
                ProcessItem.user_id = oSourceItem.user_id
                ProcessItem.active = oSourceItem.active
                ProcessItem.account_id = oSourceItem.account_id
                ProcessItem.broker_id = oSourceItem.broker_id
                ProcessItem.side = oSourceItem.side
                ProcessItem.trade_line_condition_id = oSourceItem.trade_line_condition_id
                ProcessItem.symbol = oSourceItem.symbol
                ProcessItem.price = oSourceItem.price
                ProcessItem.vol = oSourceItem.vol
                ProcessItem.status = oSourceItem.status
                ProcessItem.timestamp = oSourceItem.timestamp
                ProcessItem.msg = oSourceItem.msg
                ProcessItem.display = oSourceItem.display

                ProcessItem = Nothing

            ElseIf TypeOf oDestinationItem Is TradeLineOrderItem Then

                Dim ProcessItem As TradeLineOrderItem = Nothing

                ProcessItem = DirectCast(oDestinationItem, TradeLineOrderItem)

                ProcessItem.id = oSourceItem.id
                ProcessItem.user_id = oSourceItem.user_id
                ProcessItem.active = oSourceItem.active
                ProcessItem.account_id = oSourceItem.account_id
                ProcessItem.broker_id = oSourceItem.broker_id
                ProcessItem.side = oSourceItem.side
                ProcessItem.trade_line_condition_id = oSourceItem.trade_line_condition_id
                ProcessItem.symbol = oSourceItem.symbol
                ProcessItem.price = oSourceItem.price
                ProcessItem.vol = oSourceItem.vol
                ProcessItem.status = oSourceItem.status
                ProcessItem.timestamp = oSourceItem.timestamp
                ProcessItem.line_study_id = oSourceItem.line_study_id
                ProcessItem.param = oSourceItem.param
                ProcessItem.msg = oSourceItem.msg
                ProcessItem.display = oSourceItem.display

                ProcessItem = Nothing

            End If

        Catch ex As Exception

            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Sub SetTradeLineOrdersNumber()
        Try

            ' Label text reads, for example, "Trade Line Order : 3 / 20 Record(s)" with 3 visible
            ' rows and a limit of 20.
            SetControlText(Me.lblBuySellOrderTransectionNumber, "Trade Line Order : " & GetTradeLineOrderNuber().ToString("#,##0") & " / " & GetTradeLineOrderLimitNumber().ToString("#,##0") & " Record(s)")

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Counts only visible rows. Rows hidden by the account filter in CheckTradeLineOrderInAccount
    ''' are left out. If enumeration fails, the count reached so far is returned.
    ''' </summary>
    Private Function GetTradeLineOrderNuber() As Integer

        Dim intRet As Integer

        intRet = 0

        Try

            For Each dr As DataGridViewRow In dgvBuySellOrders.Rows

                If dr.Visible = True Then

                    intRet += 1

                End If
            Next

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try

        Return intRet

    End Function

    Private Delegate Sub EnabledTradeLineOrderHandler(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal strActive As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal bSendEvent As Boolean)
    Public Sub EnabledTradeLineOrder(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal strActive As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal bSendEvent As Boolean)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New EnabledTradeLineOrderHandler(AddressOf EnabledTradeLineOrderProcess), New Object() {strSymbol, strLineStudyId, strActive, Price, Vol, strSide, bSendEvent})

            Else

                EnabledTradeLineOrderProcess(strSymbol, strLineStudyId, strActive, Price, Vol, strSide, bSendEvent)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Finds the item first by exact price, volume and side, then by line study id. It then sets
    ''' the new active flag and a fresh timestamp, and redraws the check box and time cell. Unlike
    ''' GetTradeLineOrder, the account is not compared and prices are compared as raw Doubles, not
    ''' as formatted text. An unknown symbol or no match changes nothing.
    ''' </summary>
    Private Sub EnabledTradeLineOrderProcess(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal strActive As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal bSendEvent As Boolean)

        Dim oitem As TradeLineOrderItem = Nothing

        Try
            If mdlMain._dictTradeLineOrders.ContainsKey(strSymbol) = True Then

                For Each otmp As TradeLineOrderItem In mdlMain._dictTradeLineOrders(strSymbol).Values

                    If otmp.price = Price AndAlso otmp.vol = Vol AndAlso otmp.side = strSide Then

                        oitem = otmp
                        Exit For

                    End If
                Next

                If oitem Is Nothing Then

                    ' Fallback for when price, volume or side no longer match, for example after
                    ' the line was moved: the line study id alone selects the first item in the
                    ' bucket that has it.
                    For Each otmp As TradeLineOrderItem In mdlMain._dictTradeLineOrders(strSymbol).Values

                        If otmp.line_study_id = strLineStudyId Then

                            oitem = otmp
                            Exit For

                        End If
                    Next

                End If
            End If
            If (oitem Is Nothing) = False Then

                oitem.active = strActive
                oitem.timestamp = Now.ToString("yyyy-MM-dd HH:mm:ss", mdlMain.oGlobalCulture)

                SetDataGridViewChecked(oitem)
                ClearDataGridViewSelection()
                RefreshDataGridView()

                ' oitem.tag is the row object, so the time cell is updated even if the row's index
                ' has shifted.
                SetDataGridViewRowValue(oitem.tag, 7, GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", ""))
                EnabledTradeLineOrderToAllOtherChart(oitem, oitem.price, oitem.vol, oitem.active)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    Private Sub EnabledTradeLineOrderToAllOtherChart(ByVal oitem As TradeLineOrderItem, ByVal dblPrice As Double, ByVal decVol As Decimal, ByVal strActive As String)
        Try

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Every click raises Activated first. Clicks on the header row (index -1) do nothing else.
    ''' Column 0 toggles active and notifies the host. Column 8 asks before deleting.
    ''' </summary>
    Private Sub dgvBuySellOrders_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvBuySellOrders.CellClick

        Dim oitem As TradeLineOrderItem = Nothing

        Try

            RaiseEvent Activated()

            If e.RowIndex >= 0 Then

                ' Assumes every data row's Tag holds a TradeLineOrderItem, as
                ' AddTradeLineOrderToGridViewProcess sets it.
                oitem = DirectCast(dgvBuySellOrders.Rows(e.RowIndex).Tag, TradeLineOrderItem)

                If e.ColumnIndex = 0 Then

                    If oitem.active = "Y" Then

                        oitem.active = "N"

                    Else

                        ' Turning an order back on clears matched, so it can match again. Turning
                        ' it off leaves matched as it is.
                        oitem.matched = False
                        oitem.active = "Y"

                    End If
                    oitem.timestamp = Now.ToString("yyyy-MM-dd HH:mm:ss", mdlMain.oGlobalCulture)

                    SetDataGridViewChecked(oitem)
                    ClearDataGridViewSelection()
                    RefreshDataGridView()

                    SetDataGridViewRowValue(oitem.tag, 7, GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", ""))
                    EnabledTradeLineOrderToAllOtherChart(oitem, oitem.price, oitem.vol, oitem.active)
                    ' Sends the row index as it was at the time of the click.
                    RaiseEvent SendUpdateStatusTradeLineOrders(oitem, e.RowIndex)

                ElseIf e.ColumnIndex = 8 Then

                    Dim strTooltipText As String = ""
                    Dim oStrBuilder As New System.Text.StringBuilder

                    If oitem.active = "Y" Then

                        oStrBuilder.Append("Status : ").Append("Active").Append(Microsoft.VisualBasic.vbCrLf)

                    Else

                        oStrBuilder.Append("Status : ").Append("Inactive").Append(Microsoft.VisualBasic.vbCrLf)

                    End If
                    oStrBuilder.Append("Account : ").Append(oitem.account_id).Append(Microsoft.VisualBasic.vbCrLf)

                    If oitem.side = "B" Then

                        oStrBuilder.Append("Side : ").Append("Buy").Append(Microsoft.VisualBasic.vbCrLf)

                    Else

                        oStrBuilder.Append("Side : ").Append("Sell").Append(Microsoft.VisualBasic.vbCrLf)

                    End If
                    oStrBuilder.Append("Symbol : ").Append(oitem.symbol).Append(Microsoft.VisualBasic.vbCrLf)

                    If IsNumeric(oitem.price) = True Then

                        oStrBuilder.Append("Price : ").Append(CDbl(oitem.price).ToString("#,##0.00")).Append(Microsoft.VisualBasic.vbCrLf)

                    Else

                        oStrBuilder.Append("Price : ").Append(oitem.price).Append(Microsoft.VisualBasic.vbCrLf)

                    End If
                    oStrBuilder.Append("Vol : ").Append(oitem.vol.ToString("#,##0")).Append(Microsoft.VisualBasic.vbCrLf)

                    strTooltipText = oStrBuilder.ToString().Trim()
                    oStrBuilder = Nothing

                    ' Button2 is the default, so pressing Enter answers No and the order is kept.
                    ' A Yes deletes it and raises SendDeleteTradeLineOrders.
                    If System.Windows.Forms.MessageBox.Show("Do you want to delete this trade line order ?" & Microsoft.VisualBasic.vbCrLf & Microsoft.VisualBasic.vbCrLf & strTooltipText, "Confirm", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

                        DeleteTradeLineOrders(oitem, True)

                    End If
                    ' Runs whatever the answer, so the label is redrawn even when nothing was
                    ' deleted.
                    SetTradeLineOrdersNumber()

                End If
            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Reads the public TradeLineOrderLimitNumber once and keeps it. Example: with 20 set before
    ''' the first call, the label shows 20 from then on, even if the field is later changed to 30. A
    ''' negative public value, such as -5, leaves the cache below zero, so the field is read again
    ''' on every call until it holds 0 or more.
    ''' </summary>
    Public Function GetTradeLineOrderLimitNumber() As Integer

        Dim intRet As Integer = 0

        Try

            If intTradeLineOrderLimitNumber < 0 Then

                intTradeLineOrderLimitNumber = 0
                intTradeLineOrderLimitNumber = TradeLineOrderLimitNumber

            End If

            intRet = intTradeLineOrderLimitNumber

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try

        Return intRet

    End Function

    Private Delegate Sub DeleteTradeLineOrdersHandler(ByVal oitem As TradeLineOrderItem, ByVal bSendEvent As Boolean)
    Public Sub DeleteTradeLineOrders(ByVal oitem As TradeLineOrderItem, ByVal bSendEvent As Boolean)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New DeleteTradeLineOrdersHandler(AddressOf DeleteTradeLineOrdersProcess), New Object() {oitem, bSendEvent})

            Else

                DeleteTradeLineOrdersProcess(oitem, bSendEvent)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

#End Region

#Region "User Functions"

    Private Delegate Sub SendTradeLineOrdersHandler(ByVal oitem As TradeLineOrderItem)

    ''' <summary>
    ''' Marks the order as sent: it becomes inactive and unmatched and gets a fresh timestamp. Then
    ''' its status is set from msg, its check box and time cell are redrawn, msg and title are
    ''' cleared, and the chart update is called. The order stays in the grid and in both stores.
    ''' </summary>
    Private Sub SendTradeLineOrdersProcess(ByVal oitem As TradeLineOrderItem)

        Dim strRet As String = ""
        Dim dsRet As DataSet = Nothing
        Dim drRet As DataRow = Nothing
        Dim strMsg As String = ""
        Dim strFuncCode As String = ""
        Dim strTradeLineOrderPrice As String = ""

        strFuncCode = "ML"

        Try

            oitem.active = "N"
            oitem.timestamp = Now.ToString("yyyy-MM-dd HH:mm:ss", mdlMain.oGlobalCulture)
            oitem.matched = False

            ' Formatted with thousands separators and two decimals; for example 1234.5 becomes
            ' "1,234.50".
            strTradeLineOrderPrice = oitem.price.ToString("#,##0.00")

            ' The item's ref is decoded with its id appended to the secret key as passphrase.
            strRet = oitem.account_id & "|" & oitem.symbol & "|" & oitem.side & "|" & CType(oitem.vol, String) & "|" & strFuncCode & "|" & oitem.nvdr & "|" & DecodeRefSendOrderCode(oitem.ref, oitem.id)

            Try

                If dsRet Is Nothing = False AndAlso dsRet.Tables Is Nothing = False AndAlso dsRet.Tables.Count > 0 Then

                    drRet = dsRet.Tables("results").Rows(0)

                    If drRet("code").ToString().Trim() <> "0" Then

                        strMsg = drRet("message").ToString().Trim()
                        oitem.msg = strMsg

                    End If
                End If
            Catch ex As Exception

                DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

            End Try
            With oitem

                ' Status "S" is set when the item carries no message, "R" when it does. msg is
                ' cleared only afterwards, so the choice uses the message as it came in.
                If .msg = "" Then

                    strRet = .account_id & "|" & .symbol & "|" & .side & "|" & CType(.vol, String) & "|" & strTradeLineOrderPrice & "|" & oitem.nvdr

                    .status = "S"

                Else

                    .status = "R"

                End If
            End With

            ' Goes through the UI thread wrapper and writes active into both the item and its
            ' check box.
            SetTradeLineOrderActive(oitem, oitem.active)
            ClearDataGridViewSelection()

            SetDataGridViewRowValue(oitem.tag, 7, GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", ""))
            RefreshDataGridView()

            Dim oBarTrade As New prjNews.NewsBarTradeLineItem

            CopyTradeLineOrderItem(oitem, oBarTrade)

            oitem.msg = ""
            oitem.title = ""

            If oitem.msg = "" Then

                strRet = oitem.user_id & ";" & oitem.account_id & ";" & oitem.symbol & ";" & oitem.vol & ";" & strTradeLineOrderPrice & ";" & oitem.side & ";" & oitem.nvdr

            End If
            EnabledTradeLineOrderToAllOtherChart(oitem, oitem.price, oitem.vol, oitem.active)

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Encrypts or compresses a string with the secret key plus strTempKey as passphrase, using
    ''' UTF-8. If the library throws, the input string is returned unchanged, because strRet is
    ''' reassigned only on success.
    ''' </summary>
    Public Function EncodeRefSendOrderCode(ByVal strRet As String, ByVal strTempKey As String) As String

        Dim oComp As TorneRel.Libraries.Compression.CompressString = Nothing

        Try

            oComp = New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            oComp.Passphrase = strSecretKey & strTempKey
            oComp.UnCompressed = strRet
            strRet = oComp.Compressed

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try

        Return strRet

    End Function

    ''' <summary>
    ''' Reverses EncodeRefSendOrderCode with the same passphrase rule. A failure logs the error and
    ''' returns the input unchanged.
    ''' </summary>
    Public Function DecodeRefSendOrderCode(ByVal strRet As String, ByVal strTempKey As String) As String

        Dim oComp As TorneRel.Libraries.Compression.CompressString = Nothing

        Try

            oComp = New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            oComp.Passphrase = strSecretKey & strTempKey
            oComp.Compressed = strRet
            strRet = oComp.UnCompressed

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try

        Return strRet

    End Function
    Public Sub SendTradeLineOrders(ByVal oitem As TradeLineOrderItem)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SendTradeLineOrdersHandler(AddressOf SendTradeLineOrdersProcess), New Object() {oitem})

            Else

                SendTradeLineOrdersProcess(oitem)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Disposes the finished worker. Setting the local sender to Nothing has no effect outside this
    ''' method.
    ''' </summary>
    Private Sub bgSendTradeLineOrders_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try

            CType(sender, BackgroundWorker).Dispose()
            sender = Nothing

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Runs on the worker thread, where InvokeRequired is True, so the send is carried out on the
    ''' UI thread and the worker waits until it finishes.
    ''' </summary>
    Private Sub bgSendTradeLineOrders_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim oitem As TradeLineOrderItem = Nothing

        Try
            oitem = CType(e.Argument, TradeLineOrderItem)

            If Me.InvokeRequired Then

                Me.Invoke(New SendTradeLineOrdersHandler(AddressOf SendTradeLineOrdersProcess), New Object() {oitem})

            Else

                SendTradeLineOrdersProcess(oitem)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Delegate Sub CancelTradeLineOrdersHandler(ByVal oitem As TradeLineOrderItem)

    ''' <summary>
    ''' Public entry that marks an order as cancelled on the UI thread; see
    ''' CancelTradeLineOrdersProcess.
    ''' </summary>
    Public Sub CancelTradeLineOrders(ByVal oitem As TradeLineOrderItem)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New CancelTradeLineOrdersHandler(AddressOf CancelTradeLineOrdersProcess), New Object() {oitem})

            Else

                CancelTradeLineOrdersProcess(oitem)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Sub RemoveTradeLineOrderToAllOtherChart(ByVal oitem As TradeLineOrderItem)
        Try

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Removes one order from the grid, from oTradeLineOrders.orders and from the shared
    ''' dictionary. intLvIdx returns the row index it had, for the delete event. The inner Try
    ''' blocks tag the log with 001, 002 and 003, so one failed step is logged and the later steps
    ''' still run.
    ''' </summary>
    Private Sub RemoveTradeLineOrderFromDataGridView(ByVal oitem As TradeLineOrderItem, ByRef intLvIdx As Integer)

        Dim dr As DataGridViewRow = oitem.tag
        Dim intDataGridViewRowIndex As Integer = -1
        Dim oTmpitem As TradeLineOrderItem = Nothing

        intDataGridViewRowIndex = -1

        Try

            Try

                ' dr.Index is -1 once the row has left the grid; in that case the item's stored
                ' idx_lv is used instead, as long as it is not -1 too.
                intDataGridViewRowIndex = dr.Index
                intLvIdx = intDataGridViewRowIndex

                If intDataGridViewRowIndex <= -1 AndAlso oitem.idx_lv <> -1 Then

                    intLvIdx = oitem.idx_lv
                    intDataGridViewRowIndex = intLvIdx

                End If
            Catch ex As Exception

                DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & ", 001", ex)

            End Try
            ' The list and the dictionary are cleaned up only when some row index was found.
            ' Otherwise only the chart removal below runs.
            If intDataGridViewRowIndex >= 0 Then

                If intDataGridViewRowIndex >= 0 Then

                    Try

                        dgvBuySellOrders.Rows.RemoveAt(intDataGridViewRowIndex)

                    Catch ex As Exception

                        DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & ", 002", ex)

                    End Try
                End If
                intDataGridViewRowIndex = -1

                Try

                    ' The list entry is found again through GetTradeLineOrder, which matches on
                    ' field values. The object removed from the list can therefore be a different
                    ' item with the same symbol, two-decimal price, volume, side and account, or,
                    ' failing that, the same line study id. The index variable now holds a list
                    ' index, not a row index.
                    oTmpitem = GetTradeLineOrder(oitem.symbol, oitem.line_study_id, oitem.price, oitem.vol, oitem.side, oitem.account_id)

                    If oTmpitem Is Nothing = False Then

                        intDataGridViewRowIndex = oTradeLineOrders.orders.IndexOf(oTmpitem)

                    End If
                Catch ex As Exception

                    DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & ", 003", ex)

                End Try
                If intDataGridViewRowIndex >= 0 Then

                    oTradeLineOrders.orders.RemoveAt(intDataGridViewRowIndex)

                End If
                If mdlMain._dictTradeLineOrders.ContainsKey(oitem.symbol) = True Then

                    If mdlMain._dictTradeLineOrders(oitem.symbol).ContainsKey(oitem.price) = True Then

                        ' Removes whatever item sits at this price, which is this order under the
                        ' one-item-per-price rule.
                        mdlMain._dictTradeLineOrders(oitem.symbol).Remove(oitem.price)

                    End If
                    ' An empty bucket is dropped, so a symbol key exists only while it still has
                    ' at least one price entry.
                    If mdlMain._dictTradeLineOrders(oitem.symbol) Is Nothing = True OrElse mdlMain._dictTradeLineOrders(oitem.symbol).Count <= 0 Then

                        mdlMain._dictTradeLineOrders.Remove(oitem.symbol)

                    End If
                End If
            End If
            RemoveTradeLineOrderToAllOtherChart(oitem)

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Marks the order deleted (status "D", inactive, unmatched, new timestamp) and then removes it
    ''' from the grid and both stores. SendDeleteTradeLineOrders is raised only when bSendEvent is
    ''' True; CellClick passes True. msg and title are cleared after the event, so handlers still
    ''' see their values.
    ''' </summary>
    Private Sub DeleteTradeLineOrdersProcess(ByVal oitem As TradeLineOrderItem, ByVal bSendEvent As Boolean)

        Dim intRet As Integer = -1
        Dim intLvIdx As Integer = -1

        Try
            oitem.status = "D"
            oitem.active = "N"
            oitem.matched = False
            oitem.timestamp = Now.ToString("yyyy-MM-dd HH:mm:ss", mdlMain.oGlobalCulture)

            RemoveTradeLineOrderFromDataGridView(oitem, intLvIdx)
            ClearDataGridViewSelection()

            If bSendEvent = True Then

                RaiseEvent SendDeleteTradeLineOrders(oitem, intLvIdx)

            End If
            oitem.msg = ""
            oitem.title = ""
            SetTradeLineOrdersNumber()

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Marks the order cancelled (status "C"), clears its check box and refreshes its time. Unlike
    ''' delete, the row and the store entries stay, so the order is still listed and counted.
    ''' </summary>
    Private Sub CancelTradeLineOrdersProcess(ByVal oitem As TradeLineOrderItem)

        Try

            oitem.status = "C"
            oitem.active = "N"
            oitem.matched = False
            oitem.timestamp = Now.ToString("yyyy-MM-dd HH:mm:ss", mdlMain.oGlobalCulture)

            SetTradeLineOrderActive(oitem, oitem.active)

            SetDataGridViewRowValue(oitem.tag, 7, GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", ""))

            Dim oBarTrade As New prjNews.NewsBarTradeLineItem

            CopyTradeLineOrderItem(oitem, oBarTrade)
            ClearDataGridViewSelection()

            oitem.msg = ""
            oitem.title = ""

            RefreshDataGridView()

            EnabledTradeLineOrderToAllOtherChart(oitem, oitem.price, oitem.vol, oitem.active)
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Marks the order expired (status "E"). Like cancel, it keeps the row and redraws its check
    ''' box and time. It also redraws the counter.
    ''' </summary>
    Private Sub RemoveExpiredTradeLineOrderProcess(ByVal oitem As TradeLineOrderItem)
        Try

            oitem.status = "E"
            oitem.active = "N"
            oitem.matched = False
            oitem.timestamp = Now.ToString("yyyy-MM-dd HH:mm:ss", mdlMain.oGlobalCulture)

            SetTradeLineOrderActive(oitem, oitem.active)
            SetDataGridViewRowValue(oitem.tag, 7, GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", ""))
            ClearDataGridViewSelection()
            SetTradeLineOrdersNumber()
            RefreshDataGridView()
            EnabledTradeLineOrderToAllOtherChart(oitem, oitem.price, oitem.vol, oitem.active)

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Writes the check box straight into the linked row object rather than through Rows(dr.Index),
    ''' so it works without looking up the row's current index.
    ''' </summary>
    Private Sub SetTradeLineOrderActiveProcess(ByVal oitem As TradeLineOrderItem, ByVal strActive As String)

        Dim dr As DataGridViewRow = Nothing

        Try

            oitem.active = strActive
            dr = oitem.tag

            If strActive = "Y" Then

                dr.Cells(0).Value = True

            Else

                dr.Cells(0).Value = False

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    Private Sub SetTradeLineOrderActive(ByVal oitem As TradeLineOrderItem, ByVal strActive As String)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SetTradeLineOrderStatusHandler(AddressOf SetTradeLineOrderActiveProcess), New Object() {oitem, strActive})

            Else

                SetTradeLineOrderActiveProcess(oitem, strActive)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

#End Region

#Region "Delegate Functions"

    Private Delegate Sub RemoveExpiredTradeLineOrdersHandler(ByVal oitem As TradeLineOrderItem)
    Public Sub RemoveExpiredTradeLineOrder(ByVal oitem As TradeLineOrderItem)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New RemoveExpiredTradeLineOrdersHandler(AddressOf RemoveExpiredTradeLineOrderProcess), New Object() {oitem})

            Else

                RemoveExpiredTradeLineOrderProcess(oitem)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

#End Region

#Region "User Functions"

    ''' <summary>
    ''' Raises Activated on a press in any cell. A click on a cell can therefore raise Activated
    ''' here, in the grid's MouseDown handler and again in CellClick.
    ''' </summary>
    Private Sub dgvBuySellOrders_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvBuySellOrders.CellMouseDown

        RaiseEvent Activated()

    End Sub

    ''' <summary>
    ''' Builds the hover tooltip for the cell under the mouse from the row's item. It shows the same
    ''' fields as the delete dialog plus the timestamp. It is rebuilt on each enter, so it always
    ''' shows the item's current values. Header rows (index -1) are skipped.
    ''' </summary>
    Private Sub dgvBuySellOrders_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvBuySellOrders.CellMouseEnter

        Dim oitem As TradeLineOrderItem = Nothing

        Try

            If e.RowIndex >= 0 Then

                oitem = DirectCast(dgvBuySellOrders.Rows(e.RowIndex).Tag, TradeLineOrderItem)

                Dim strTooltipText As String = ""
                Dim oStrBuilder As New System.Text.StringBuilder

                oStrBuilder.Append("Trade Line Order :")
                oStrBuilder.Append(Microsoft.VisualBasic.vbCrLf).Append(Microsoft.VisualBasic.vbCrLf)

                If oitem.active = "Y" Then

                    oStrBuilder.Append("Status : Active").Append(Microsoft.VisualBasic.vbCrLf)

                Else

                    oStrBuilder.Append("Status : Inactive").Append(Microsoft.VisualBasic.vbCrLf)

                End If
                oStrBuilder.Append("Account : ").Append(oitem.account_id).Append(Microsoft.VisualBasic.vbCrLf)

                If oitem.side = "B" Then

                    oStrBuilder.Append("Side : ").Append("Buy").Append(Microsoft.VisualBasic.vbCrLf)

                Else

                    oStrBuilder.Append("Side : ").Append("Sell").Append(Microsoft.VisualBasic.vbCrLf)

                End If
                oStrBuilder.Append("Symbol : ").Append(oitem.symbol).Append(Microsoft.VisualBasic.vbCrLf)

                If IsNumeric(oitem.price) = True Then

                    oStrBuilder.Append("Price : ").Append(CDbl(oitem.price).ToString("#,##0.00")).Append(Microsoft.VisualBasic.vbCrLf)

                Else

                    oStrBuilder.Append("Price : ").Append(oitem.price).Append(Microsoft.VisualBasic.vbCrLf)

                End If
                oStrBuilder.Append("Vol : ").Append(oitem.vol.ToString("#,##0")).Append(Microsoft.VisualBasic.vbCrLf)
                oStrBuilder.Append("Timestamp : ").Append(GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", "")).Append(Microsoft.VisualBasic.vbCrLf)

                strTooltipText = oStrBuilder.ToString().Trim()
                oStrBuilder = Nothing

                dgvBuySellOrders.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = strTooltipText

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' For data rows in the delete column, paints the cell normally and then draws the red delete
    ''' icon at 13 by 13 pixels, 21 pixels in from the left and 5 pixels down. Setting Handled stops
    ''' the grid from painting over it.
    ''' </summary>
    Private Sub dgvBuySellOrders_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvBuySellOrders.CellPainting

        Try
            If e.ColumnIndex = 8 AndAlso e.RowIndex >= 0 Then

                e.Paint(e.CellBounds, DataGridViewPaintParts.All)

                Dim img As Image = Nothing

                ' Each read of a My.Resources image property returns a new Image, so disposing it
                ' after drawing does not affect later paints.
                img = My.Resources.New_DeleteHS_Red
                e.Graphics.DrawImage(img, e.CellBounds.Left + 21, e.CellBounds.Top + 5, 13, 13)
                img.Dispose()

                e.Handled = True
            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the symbol already has an entry at exactly this price. The one exception
    ''' is an entry with the same side while OldPrice equals Price, meaning an order kept at its own
    ''' price. Example: a Buy stored at 10.00; a Sell at 10.00 gives True; a Buy with OldPrice 10
    ''' and Price 10 gives False; a Buy moved from 9.5 to 10 gives True. Vol, OldVol and
    ''' strLineStudyId do not change the result.
    ''' </summary>
    Public Function CheckTradeLineOrderDuplicatePrice(ByVal strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal strLineStudyId As String, ByVal OldPrice As Double, ByVal OldVol As Decimal) As Boolean

        Dim bRet As Boolean = False

        Try
            If (mdlMain._dictTradeLineOrders Is Nothing) = False AndAlso mdlMain._dictTradeLineOrders.ContainsKey(strSymbol) = True AndAlso mdlMain._dictTradeLineOrders(strSymbol).ContainsKey(Price) = True Then

                bRet = True

                If bRet = True AndAlso strSide = mdlMain._dictTradeLineOrders(strSymbol)(Price).side AndAlso OldPrice = Price Then

                    bRet = False

                End If
            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try

        Return bRet

    End Function
    ''' <summary>
    ''' Looks up a stored order in two passes. The first pass compares price as text with two
    ''' decimals plus volume, side and account, so 10.004 and 10.00 both become "10.00" and match.
    ''' The second pass takes the first item with the same line study id, whatever its price or
    ''' account. It returns Nothing when the symbol is unknown or neither pass matches.
    ''' </summary>
    Public Function GetTradeLineOrder(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal strAccount As String) As TradeLineOrderItem

        Dim oitem As TradeLineOrderItem = Nothing

        Try
            If (mdlMain._dictTradeLineOrders Is Nothing) = False AndAlso mdlMain._dictTradeLineOrders.ContainsKey(strSymbol) = True Then

                For Each otmp As TradeLineOrderItem In mdlMain._dictTradeLineOrders(strSymbol).Values

                    If otmp.price.ToString("#,##0.00") = Price.ToString("#,##0.00") AndAlso otmp.vol = Vol AndAlso otmp.side = strSide AndAlso otmp.account_id = strAccount Then

                        oitem = otmp
                        Exit For

                    End If
                Next

                If oitem Is Nothing Then

                    For Each otmp As TradeLineOrderItem In mdlMain._dictTradeLineOrders(strSymbol).Values

                        If otmp.line_study_id = strLineStudyId Then

                            oitem = otmp
                            Exit For

                        End If
                    Next
                End If
            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try

        Return oitem

    End Function

    ''' <summary>
    ''' Same two-pass lookup as GetTradeLineOrder, but without the account, followed by the common
    ''' removal. No delete event is raised and the item's status is left unchanged. The counter is
    ''' redrawn even when nothing was found.
    ''' </summary>
    Private Sub RemoveTradeLineOrderProcess(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String)

        Dim oitem As TradeLineOrderItem = Nothing
        Dim intIdx As Integer = -1
        Dim intLvIdx As Integer = -1

        Try
            If (mdlMain._dictTradeLineOrders Is Nothing) = False AndAlso mdlMain._dictTradeLineOrders.ContainsKey(strSymbol) = True Then

                For Each otmp As TradeLineOrderItem In mdlMain._dictTradeLineOrders(strSymbol).Values

                    If otmp.price.ToString("#,##0.00") = Price.ToString("#,##0.00") AndAlso otmp.vol = Vol AndAlso otmp.side = strSide Then

                        oitem = otmp
                        Exit For

                    End If
                Next

                If oitem Is Nothing Then

                    For Each otmp As TradeLineOrderItem In mdlMain._dictTradeLineOrders(strSymbol).Values

                        If otmp.line_study_id = strLineStudyId Then

                            oitem = otmp
                            Exit For

                        End If
                    Next
                End If
            End If
            If oitem Is Nothing = False Then

                RemoveTradeLineOrderFromDataGridView(oitem, intLvIdx)

            End If
            SetTradeLineOrdersNumber()

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    Private Delegate Sub RemoveTradeLineOrderHandler(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String)
    Public Sub RemoveTradeLineOrder(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New RemoveTradeLineOrderHandler(AddressOf RemoveTradeLineOrderProcess), New Object() {strSymbol, strLineStudyId, Price, Vol, strSide})

            Else

                RemoveTradeLineOrderProcess(strSymbol, strLineStudyId, Price, Vol, strSide)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Lets outside code raise SendErrorMsg through this control.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    Private Delegate Sub EditTradeLineOrderHandler(ByVal oitem As TradeLineOrderItem, ByVal OldPrice As Double)
    Public Sub EditTradeLineOrder(ByVal oitem As TradeLineOrderItem, ByVal OldPrice As Double)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New EditTradeLineOrderHandler(AddressOf EditTradeLineOrderProcess), New Object() {oitem, OldPrice})

            Else

                EditTradeLineOrderProcess(oitem, OldPrice)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Sets the control background and every Panel reached from the top-level controls to the
    ''' system Control color. Other top-level controls keep their own colors.
    ''' </summary>
    Private Sub SetBgColor()

        Dim oColor As System.Drawing.Color

        Try
            oColor = System.Drawing.SystemColors.Control

            For Each oControl As Object In Me.Controls

                SetPanelBgColor(oControl, oColor)

            Next

            Me.BackColor = oColor

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Recurses only into Panels, so a Panel inside a non-Panel container is not reached. Children
    ''' are colored before their parent Panel.
    ''' </summary>
    Private Sub SetPanelBgColor(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)

        Dim opanel As Panel = Nothing

        Try

            If TypeOf oitem Is Panel Then

                opanel = DirectCast(oitem, Panel)

                If opanel.Controls.Count > 0 Then

                    For Each oChildItem As Object In opanel.Controls

                        SetPanelBgColor(oChildItem, oColor)

                    Next
                End If

                opanel.BackColor = oColor

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' One-time setup. Finally sets bLoaded even if a step throws, so a failed setup is not retried
    ''' and resizing is enabled anyway.
    ''' </summary>
    Public Sub LoadControl()
        Try

            If bLoaded = False Then

                Try
                    RaiseEvent EnableLoading()
                    SetBgColor()
                    ' Called before bLoaded is True, so this first resize runs directly and not
                    ' through the Resize handler.
                    ResizeDataGridView()
                    SetTradeLineOrdersNumber()

                    Panel1.Visible = True
                    Panel2.Visible = True
                    Panel3.Visible = True
                    Panel4.Visible = True
                    Panel5.Visible = True
                    Panel6.Visible = True
                    Panel7.Visible = True

                    ' EditProgrammatically stops clicks from editing cells, including the check
                    ' box. CellClick toggles column 0 in code instead.
                    dgvBuySellOrders.EditMode = DataGridViewEditMode.EditProgrammatically

                    ClearDataGridViewSelection()
                    RefreshDataGridView()
                Catch ex As Exception

                    DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

                End Try
            End If
        Finally
            bLoaded = True
        End Try
    End Sub
    ''' <summary>
    ''' Moves the item's dictionary entry from OldPrice to its new oitem.price. Example: bucket
    ''' {10.0: A}, A.price now 10.5, OldPrice 10.0: key 10.0 is removed and 10.5 added. If 10.5 is
    ''' already taken, the old key is still removed but nothing is added. When OldPrice is not a
    ''' key, the key is looked up by line study id and moved the same way.
    ''' </summary>
    Private Sub EditTradeLineOrderProcess(ByVal oitem As TradeLineOrderItem, ByVal OldPrice As Double)

        Dim bChanged As Boolean = False
        Dim dblOldPrice As Double = -1
        Dim itmp As TradeLineOrderItem = Nothing

        Try

            If mdlMain._dictTradeLineOrders.ContainsKey(oitem.symbol) Then

                ' When OldPrice equals the new price, the entry is removed and added back under
                ' the same key, and bChanged becomes True.
                If mdlMain._dictTradeLineOrders(oitem.symbol).ContainsKey(OldPrice) Then

                    mdlMain._dictTradeLineOrders(oitem.symbol).Remove(OldPrice)

                    If Not mdlMain._dictTradeLineOrders(oitem.symbol).ContainsKey(oitem.price) Then

                        mdlMain._dictTradeLineOrders(oitem.symbol).Add(oitem.price, oitem)
                        bChanged = True

                    End If
                End If
                If bChanged = False Then

                    ' The loop only finds the key; removing and adding happen after the loop,
                    ' because changing a Dictionary while enumerating its keys throws.
                    For Each Key As Double In mdlMain._dictTradeLineOrders(oitem.symbol).Keys

                        itmp = mdlMain._dictTradeLineOrders(oitem.symbol)(Key)

                        If oitem.line_study_id = itmp.line_study_id Then

                            dblOldPrice = Key
                            Exit For

                        End If
                    Next

                    If dblOldPrice <> -1 Then

                        If mdlMain._dictTradeLineOrders(oitem.symbol).ContainsKey(dblOldPrice) Then

                            mdlMain._dictTradeLineOrders(oitem.symbol).Remove(dblOldPrice)

                            If Not mdlMain._dictTradeLineOrders(oitem.symbol).ContainsKey(oitem.price) Then

                                mdlMain._dictTradeLineOrders(oitem.symbol).Add(oitem.price, oitem)

                            End If

                        End If
                    End If
                End If
            End If
            ' Runs even when the symbol is unknown, so the row always shows the item's current
            ' price, volume, state and time.
            RefreshDataGridRow(oitem)

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    Private Delegate Sub RefreshDataGridRowHandler(ByVal oitem As TradeLineOrderItem)
    Private Sub RefreshDataGridRow(ByVal oitem As TradeLineOrderItem)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New RefreshDataGridRowHandler(AddressOf RefreshDataGridRowProcess), New Object() {oitem})

            Else

                RefreshDataGridRowProcess(oitem)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' An order is added only if CheckTradeLineOrderInAccount allows it. If not, that check may
    ''' instead show or hide an existing row. The default action add_new also appends to the list
    ''' and calls the chart update.
    ''' </summary>
    Public Sub AddTradeLineOrder(ByVal oitem As TradeLineOrderItem, Optional ByVal oAction As enumActionAddTradeLineOrder = enumActionAddTradeLineOrder.add_new)

        Try

            If CheckTradeLineOrderInAccount(oitem) = True Then

                AddTradeLineOrderToGridView(oitem, oAction)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Decides whether a new row is needed. Found in this grid with its account listed: the row is
    ''' shown and the result is False. Found here with its account not listed: the row is hidden and
    ''' the result is False. Not found and account not listed: False. Otherwise True. A match whose
    ''' row belongs to another grid also leaves True.
    ''' </summary>
    Private Function CheckTradeLineOrderInAccount(ByVal oitem As TradeLineOrderItem)

        Dim bRet As Boolean = True
        Dim dr As DataGridViewRow = Nothing
        Dim oTmpitem As TradeLineOrderItem = Nothing

        Try
            oTmpitem = GetTradeLineOrder(oitem.symbol, oitem.line_study_id, oitem.price, oitem.vol, oitem.side, oitem.account_id)

            If (oTmpitem Is Nothing) = False AndAlso (oTmpitem.tag Is Nothing) = False Then

                If oListAccountId.Contains(oTmpitem.account_id) = False Then

                    dr = oTmpitem.tag

                    If dr.DataGridView Is dgvBuySellOrders Then

                        dr.Visible = False
                        bRet = False

                    End If
                Else

                    dr = oTmpitem.tag

                    If dr.DataGridView Is dgvBuySellOrders Then

                        dr.Visible = True
                        bRet = False

                    End If
                End If
                ' The visible count may have changed with the hide or show above, so the label is
                ' redrawn.
                SetTradeLineOrdersNumber()

            Else

                If oListAccountId.Contains(oitem.account_id) = False Then

                    bRet = False
                    SetTradeLineOrdersNumber()

                End If
            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try

        Return bRet

    End Function
    Private Sub AddTradeLineOrderToGridView(ByVal oitem As TradeLineOrderItem, ByVal oAction As enumActionAddTradeLineOrder)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New AddTradeLineOrderToGridViewHandler(AddressOf AddTradeLineOrderToGridViewProcess), New Object() {oitem, oAction})

            Else

                AddTradeLineOrderToGridViewProcess(oitem, oAction)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Bound to Resize, so it runs on every size change. bLoaded and the width check in
    ''' ResizeDataGridViewProcess limit the work.
    ''' </summary>
    Private Sub frmBuySellOrderTransectionsF_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try

            If bLoaded = True Then

                ResizeDataGridView()

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Returns 0 for Nothing, blank or non-numeric input; otherwise the trimmed text converted to
    ''' Double. Examples: "12.5" gives 12.5, "  " gives 0, "abc" gives 0.
    ''' </summary>
    Private Function ChkVal(ByVal strValue As String) As Double

        If strValue Is Nothing Then : strValue = "" : End If
        strValue = strValue.Trim()

        If strValue = "" OrElse Not IsNumeric(strValue) Then

            strValue = 0

        Else

            strValue = strValue

        End If

        Return strValue

    End Function

    Private Delegate Sub SaveExpiredTradeLineOrdersHandler(ByVal oitem As TradeLineOrderItem, ws As TorneRel.Libraries.WebService.wsRef.Service)
    ''' <summary>
    ''' Public entry for recording an order as expired on the UI thread; see
    ''' SaveExpiredTradeLineOrderProcess.
    ''' </summary>
    Public Sub SaveExpiredTradeLineOrder(ByVal oitem As TradeLineOrderItem, Optional ByVal ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing)
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New SaveExpiredTradeLineOrdersHandler(AddressOf SaveExpiredTradeLineOrderProcess), New Object() {oitem, ws})

            Else

                SaveExpiredTradeLineOrderProcess(oitem, ws)

            End If
        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
    ''' <summary>
    ''' Stamps the order expired (status "E", inactive, unmatched, new time), updates its time cell
    ''' and puts it at the top of the log list. Unlike RemoveExpiredTradeLineOrderProcess, it leaves
    ''' the check box and the counter as they are. The log holds the same object, so clearing msg
    ''' and title afterwards also clears them in the log entry.
    ''' </summary>
    Private Sub SaveExpiredTradeLineOrderProcess(ByVal oitem As TradeLineOrderItem, ByVal ws As TorneRel.Libraries.WebService.wsRef.Service)
        Try

            oitem.timestamp = Now.ToString("yyyy-MM-dd HH:mm:ss", mdlMain.oGlobalCulture)
            oitem.status = "E"
            oitem.active = "N"
            oitem.matched = False

            SetDataGridViewRowValue(oitem.tag, 7, GetCDate(oitem.timestamp, "dd/MM/yyyy HH:mm:ss", ""))

            Dim oBarTrade As New prjNews.NewsBarTradeLineItem

            CopyTradeLineOrderItem(oitem, oBarTrade)

            oTradeLineOrdersLogs.orders.Insert(0, oitem)

            oitem.msg = ""
            oitem.title = ""

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Reverses compression or encryption with UTF-8. The passphrase is strTempKeyAuth when given,
    ''' otherwise KeyAuth. On any failure it logs the error and returns an empty string, which the
    ''' completion handler treats as an unreadable reply.
    ''' </summary>
    Public Function UnCompressData(ByVal Text As String, Optional ByVal strTempKeyAuth As String = "") As String

        Dim ret As String = ""

        Try

            Dim oComp As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))

            If strTempKeyAuth = "" Then

                oComp.Passphrase = KeyAuth

            Else

                oComp.Passphrase = strTempKeyAuth

            End If
            oComp.Compressed = Text
            ret = oComp.UnCompressed()

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try

        Return ret

    End Function

#End Region

    ''' <summary>
    ''' Raises Activated for any mouse press on the grid, including areas outside cells.
    ''' </summary>
    Private Sub dgvBuySellOrders_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles dgvBuySellOrders.MouseDown
        Try

            RaiseEvent Activated()

        Catch ex As Exception

            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)

        End Try
    End Sub
End Class
