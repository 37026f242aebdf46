''' <summary>
''' What this ten-level copy of the control calls and did not hold, as 058 has it, on this copy's
''' layout: the PO cell (4,4), the premium/status cell (3,2)-(4,2) and the PO/Acc volume cell
''' (11,3)-(12,3); the constructor, the IPO price lookup, the market-status fetch (Cmd 0150), the
''' PO highlight times that the host sets, and the price click that pre-fills an order.
''' </summary>
Partial Public Class wcThreeBBO

    Public Event StartGetWsChangeState(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>The grids exist before any property or click reaches them, as in 058.</summary>
    Public Sub New()
        InitializeComponent()
        mdlFunction.frmMainAppRef = Me
        oGridList = New Libraries.StockGridView.StockGridList
        oGraphList = New Libraries.StockGridView.StockGridList
        oGridListOpenPrice = New Libraries.StockGridView.StockGridList
        strCurMarketStatus = ""
    End Sub

    ''' <summary>The IPO price of a symbol from dictIPO, which the host sets; 0 when it is not listed.</summary>
    Private Function GetIPOPrice(ByVal strSymbol As String) As Single
        Dim sngIPO As Single = 0
        If dictIPO IsNot Nothing AndAlso strSymbol IsNot Nothing Then dictIPO.TryGetValue(strSymbol, sngIPO)
        Return sngIPO
    End Function

    ''' <summary>
    ''' A left press on a bid (column 2) or offer (column 3) price of the ten levels (rows 18-27)
    ''' pre-fills an order through SendBidOff, as 058 does on its five levels.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button <> MouseButtons.Left OrElse o3BBO Is Nothing OrElse o3BBO.Symbol = "" OrElse Not oGridList.OnMouseDown(e.X, e.Y) Then Exit Sub
        ' As in 058: a drag starts from the symbol cell; the underlying's linked cell (16,1) opens its link.
        If FlagGetWs AndAlso oGridList.RowSel = 2 AndAlso oGridList.ColSel = 1 AndAlso oGridList.TextMatrix(2, 1) <> "" AndAlso oGridList.TextMatrix(2, 1) <> "Enter" Then
            RaiseEvent Drag(oGridList.TextMatrix(2, 1), oGridList.ForeColorMatrix(2, 1))
        ElseIf oGridList.RowSel = 16 AndAlso oGridList.ColSel = 1 AndAlso oGridList.TextMatrix(16, 1).Trim() <> "N/A" AndAlso o3BBO.UrlOfSecurity <> "" AndAlso bDisplayRowUnderlyingExchange Then
            RaiseEvent ClickOpenLinkUrl(o3BBO.UrlOfSecurity)
        End If
        If oGridList.RowSel >= 18 AndAlso oGridList.RowSel <= 27 AndAlso e.Clicks = 1 Then
            If oGridList.ColSel = 2 Then
                RaiseEvent SendBidOff(m_SymbolList, oGridList.TextMatrix(oGridList.RowSel, 2), TradeType.BID.ToString().ToUpper())
            ElseIf oGridList.ColSel = 3 Then
                RaiseEvent SendBidOff(m_SymbolList, oGridList.TextMatrix(oGridList.RowSel, 3), TradeType.OFF.ToString().ToUpper())
            End If
        End If
    End Sub

    ''' <summary>
    ''' As 058 does: a double-click on the last price (2,2), the change (2,3), a SET sign cell (4,3) that
    ''' shows a flag or a numeric big lot/block trade cell (14,4) reports the cell; one on the ten
    ''' bid/offer levels (rows 18-27, the hand cells) opens the bid/offer volume view.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        If Not FlagGetWs OrElse m_SymbolList = "" OrElse o3BBO Is Nothing OrElse Not oGridList.OnMouseDown(e.X, e.Y) Then Exit Sub
        Dim iRow As Integer = oGridList.RowSel, iCol As Integer = oGridList.ColSel
        If (iRow = 2 AndAlso (iCol = 2 OrElse iCol = 3)) OrElse (iRow = 4 AndAlso iCol = 3 AndAlso Trim(o3BBO.Flag) <> "" AndAlso BidOfferType = enumBidOfferType.BBOSet) OrElse (iRow = 14 AndAlso iCol = 4 AndAlso IsNumeric(oGridList.TextMatrix(14, 4))) Then
            RaiseEvent DoubleClickColumn(m_SymbolList, iRow, iCol, o3BBO.Flag, CStr(o3BBO.CommID))
        ElseIf e.Button = MouseButtons.Left AndAlso o3BBO.Symbol <> "" AndAlso iRow >= 18 AndAlso iRow <= 27 AndAlso iCol >= 1 AndAlso iCol <= 4 Then
            RaiseEvent OpenBidOffPVol(m_SymbolList)
        End If
    End Sub

    ''' <summary>"start;end" entries joined by "|": the times the PO cell is highlighted.</summary>
    Public Sub SetTimeDisplayPOBgSET(ByVal strRet As String)
        oTimeDisplayHilightPOSET = New List(Of clsItemATOATCMP)
        For Each strItem As String In Split(strRet, "|")
            Dim arr() As String = Split(strItem, ";")
            If arr.Length >= 2 Then oTimeDisplayHilightPOSET.Add(New clsItemATOATCMP With {.StartTime = arr(0), .EndTime = arr(1)})
        Next
    End Sub

    ''' <summary>
    ''' True when the order-book state (the stock's, or the market's without one) is an ATO/ATC state
    ''' whose PO cell is highlighted; starts or stops the timer that clears the highlight.
    ''' </summary>
    Private Function IsDisplayPoTime() As Boolean
        Dim bAction As Boolean
        Try
            If BidOfferType = enumBidOfferType.BBOSet AndAlso dictDisplayATOATC.Count > 0 Then
                Dim strState As String = CurMarketStatus
                If mdlFunction.bSupportOrderBookState AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then strState = o3BBO.OrderBookStateCode
                bAction = strState <> "" AndAlso dictDisplayATOATC.ContainsKey(strState) AndAlso dictDisplayATOATC(strState).DisplayBgColor
            End If
            If bAction AndAlso tmClearPoBgColor Is Nothing Then tmClearPoBgColor = New System.Windows.Forms.Timer With {.Interval = 5000}
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Enabled = bAction
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
        Return bAction
    End Function

    Private Sub SetPoBgStyle()
        RefreshBgColor(4, 4, If(BidOfferType = enumBidOfferType.BBOSet AndAlso IsDisplayPoTime(), POBgColor, BgColor))
    End Sub

    Private Sub SetPOVolAccVolBgStyle()
        RefreshBgColor(12, 3, If(IsDisplayPoTime() AndAlso ePOVolAccVolStyle = enumPOVolAccVol.POVol AndAlso BidOfferType = enumBidOfferType.BBOSet, POBgColor, BgColor))
    End Sub

    ''' <summary>
    ''' Header (11,3): "AccVol", or the PO/PC wording of the state and "Vol"; value (12,3): the PO or
    ''' the accumulated volume, in shares unless DisplayVolume.
    ''' </summary>
    Private Sub SetPOVolAccVolStyle()
        Try
            RefreshTextUnderlineMatrix(11, 3, bDisplayPOVol AndAlso BidOfferType = enumBidOfferType.BBOSet)
            If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                RefreshTextMatrix(11, 3, "AccVol")
            Else
                Dim strState As String = CurMarketStatus
                If mdlFunction.bSupportOrderBookState AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then strState = o3BBO.OrderBookStateCode
                RefreshTextMatrix(11, 3, If(strState <> "" AndAlso dictDisplayPOPC.ContainsKey(strState), dictDisplayPOPC(strState), "PO") & "Vol")
            End If
            If bLoaded AndAlso o3BBO IsNot Nothing AndAlso m_SymbolList <> "" Then
                Dim dblVol As Double = If(bDisplayPOVol AndAlso ePOVolAccVolStyle = enumPOVolAccVol.POVol AndAlso BidOfferType = enumBidOfferType.BBOSet, o3BBO.POVol, o3BBO.AccVol)
                If BidOfferType = enumBidOfferType.BBOSet AndAlso Not DisplayVolume Then dblVol *= o3BBO.BoardLot
                RefreshTextMatrix(12, 3, Format(dblVol, "#,##0"))
            End If
        Catch ex As Exception
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' For SET with order-book states shown: (3,2)-(4,2) hold the %Premium (INAV for an ETF) or the
    ''' order-book status, as PremiumOrderBookState chooses.
    ''' </summary>
    Private Sub SetPremiumOrderBookStateStyle()
        Try
            If Not mdlFunction.bDisplayOrderBookState OrElse Not mdlFunction.bSupportOrderBookState Then Exit Sub
            If Me.InvokeRequired Then
                Me.Invoke(New SetPremiumOrderBookStateStyleHandler(AddressOf SetPremiumOrderBookStateStyle))
                Exit Sub
            End If
            RefreshTextUnderlineMatrix(3, 2, BidOfferType = enumBidOfferType.BBOSet)
            If BidOfferType <> enumBidOfferType.BBOSet Then Exit Sub
            Dim bETF As Boolean = dictETFFunds.ContainsKey(m_SymbolList)
            If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                RefreshTextMatrix(3, 2, If(bETF, "INAV", "%Premium"))
                RefreshFontColor(3, 2, If(bETF, ValueColor, PremiumColor))
                RefreshFontColor(4, 2, If(bETF, ValueColor, PremiumColor))
                If o3BBO Is Nothing OrElse m_SymbolList = "" Then
                    RefreshTextMatrix(4, 2, "")
                ElseIf bETF Then
                    RefreshTextMatrix(4, 2, CDbl(o3BBO.INAV).ToString("#,##0.0000"))
                ElseIf IsNumeric(o3BBO.Premium) Then
                    RefreshTextMatrix(4, 2, CDbl(o3BBO.Premium).ToString("#,##0.000"))
                Else
                    RefreshTextMatrix(4, 2, "N/A")
                End If
            Else
                RefreshTextMatrix(3, 2, "Status")
                RefreshFontColor(3, 2, FontHeaderColor)
                RefreshFontColor(4, 2, FontHeaderColor)
                RefreshTextMatrix(4, 2, If(o3BBO Is Nothing, "", mdlFunction.GetMarketStatus(o3BBO.OrderBookStateCode)))
            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>Fetches the state and flag descriptions (Cmd 0150) once, off the UI thread.</summary>
    Private Sub GetWebServiceMarketStatus()
        If mdlFunction.dictMarketStatusSET IsNot Nothing Then Exit Sub
        Dim oWorker As New System.ComponentModel.BackgroundWorker
        AddHandler oWorker.DoWork, AddressOf bgGetWebServiceMarketStatus_DoWork
        AddHandler oWorker.RunWorkerCompleted, AddressOf bgGetWebServiceMarketStatus_RunWorkerCompleted
        oWorker.RunWorkerAsync()
    End Sub

    ''' <summary>Up to five tries; a reply counts when it says "success" and "true".</summary>
    Private Sub bgGetWebServiceMarketStatus_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        For i As Integer = 1 To 5
            Try
                Dim strRet As String = ws.ReturnValue(KeyAuth, "0150", "")
                If InStr(strRet.ToLower, "success") > 0 AndAlso InStr(strRet.ToLower, "true") > 0 Then
                    Dim oResult As clsMarketStatusResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of clsMarketStatusResult)(strRet)
                    mdlFunction.dictFlagDesc = oResult.data_flag
                    mdlFunction.dictMarketStatusSET = oResult.data_market_status
                    SetPremiumOrderBookStateStyle()
                    Exit For
                End If
            Catch ex As Exception
                mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
            End Try
        Next
    End Sub

    Private Sub bgGetWebServiceMarketStatus_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If mdlFunction.dictMarketStatusSET IsNot Nothing Then RaiseEvent UpdateMarketStatusSET(mdlFunction.dictMarketStatusSET, mdlFunction.dictFlagDesc)
        CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
    End Sub

End Class
