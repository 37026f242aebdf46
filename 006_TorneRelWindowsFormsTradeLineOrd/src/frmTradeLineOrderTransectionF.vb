''' <summary>
''' The trade-line order window that the charts and the Trade menu open (069
''' mdlMain.frmTradeLineOrderTransection): a dialog hosting ucTradeLineOrder, through which the
''' charts add, edit, enable and remove their trade-line orders.
''' </summary>
Public Class frmTradeLineOrderTransectionF
    Inherits Form

    ''' <summary>
    ''' The window's single order control, filling it. Every method below forwards to it, so the
    ''' form keeps no order state of its own.
    ''' </summary>
    Public ReadOnly ucTradeLineOrder1 As New ucTradeLineOrder With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Trade Line Order"
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(760, 420)
        ' Added after the size and position are set; docked Fill, it resizes with the window.
        Controls.Add(ucTradeLineOrder1)
    End Sub

    Public ReadOnly Property dgvBuySellOrders As DataGridView
        Get
            ' Gives callers the control's own grid under this name, so changes they make show in
            ' the window.
            Return ucTradeLineOrder1.dgvTradeLineOrders
        End Get
    End Property

    ''' <summary>An order drawn on a chart (oSource, the chart window) joins the list.</summary>
    Public Sub AddTradeLineOrder(ByVal oitem As TradeLineOrderItem, ByVal oSource As Object, ByVal oAction As enumActionAddTradeLineOrder)
        ' oSource is not passed on: only the item and the action reach the control.
        ucTradeLineOrder1.AddTradeLineOrder(oitem, oAction)
    End Sub

    Public Sub EditTradeLineOrder(ByVal oitem As TradeLineOrderItem, ByVal OldPrice As Double)
        ucTradeLineOrder1.EditTradeLineOrder(oitem, OldPrice)
    End Sub

    Public Sub EnabledTradeLineOrder(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal strActive As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal bSendEvent As Boolean)
        ucTradeLineOrder1.EnabledTradeLineOrder(strSymbol, strLineStudyId, strActive, Price, Vol, strSide, bSendEvent)
    End Sub

    Public Sub RemoveTradeLineOrder(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String)
        ucTradeLineOrder1.RemoveTradeLineOrder(strSymbol, strLineStudyId, Price, Vol, strSide)
    End Sub

    Public Function CheckTradeLineOrderDuplicatePrice(ByVal strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal strLineStudyId As String, ByVal OldPrice As Double, ByVal OldVol As Decimal) As Boolean
        ' Returns the control's answer unchanged; OldPrice and OldVol are forwarded together with
        ' the new price and volume.
        Return ucTradeLineOrder1.CheckTradeLineOrderDuplicatePrice(strSymbol, Price, Vol, strSide, strLineStudyId, OldPrice, OldVol)
    End Function

    Public Function EncodeRefSendOrderCode(ByVal strRet As String, ByVal strTempKey As String) As String
        ' The result comes straight from the control; the form adds nothing to the encoding.
        Return ucTradeLineOrder1.EncodeRefSendOrderCode(strRet, strTempKey)
    End Function

    ''' <summary>
    ''' The caller supplies the web-service proxy, as with SaveExpiredTradeLineOrder; the window
    ''' holds none of its own.
    ''' </summary>
    Public Sub SaveUserAcceptTermsAndConditions(ByVal ws As TorneRel.Libraries.WebService.wsRef.Service)
        ucTradeLineOrder1.SaveUserAcceptTermsAndConditions(ws)
    End Sub
    Public Sub SendTradeLineOrders(ByVal oitem As TradeLineOrderItem)
        ucTradeLineOrder1.SendTradeLineOrders(oitem)
    End Sub

    Public Sub CancelTradeLineOrders(ByVal oitem As TradeLineOrderItem)
        ucTradeLineOrder1.CancelTradeLineOrders(oitem)
    End Sub

    Public Sub DeleteTradeLineOrders(ByVal oitem As TradeLineOrderItem, ByVal bSendEvent As Boolean)
        ' bSendEvent is passed through untouched, as in EnabledTradeLineOrder.
        ucTradeLineOrder1.DeleteTradeLineOrders(oitem, bSendEvent)
    End Sub

    Public Sub RemoveExpiredTradeLineOrder(ByVal oitem As TradeLineOrderItem)
        ucTradeLineOrder1.RemoveExpiredTradeLineOrder(oitem)
    End Sub

    Public Sub SaveExpiredTradeLineOrder(ByVal oitem As TradeLineOrderItem, ByVal ws As TorneRel.Libraries.WebService.wsRef.Service)
        ucTradeLineOrder1.SaveExpiredTradeLineOrder(oitem, ws)
    End Sub

    Public Sub CopyTradeLineOrderItem(ByVal oSourceItem As TradeLineOrderItem, ByRef oDestinationItem As Object)
        ' oDestinationItem is ByRef here, but the caller's variable can be replaced only if the
        ' control's own parameter is ByRef as well.
        ucTradeLineOrder1.CopyTradeLineOrderItem(oSourceItem, oDestinationItem)
    End Sub
End Class
