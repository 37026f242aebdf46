' Part of a user control that draws a best bid/offer grid and keeps its status cells, PO/AccVol
' cells and highlight colours in step with market state. The market-status dictionary is loaded
' once into the shared mdlFunction module by a background worker, which retries the web service up
' to five times, restyles the status cells and then raises UpdateMarketStatusSET on completion.
' The status code for highlighting and labels comes from the header market status when order book
' state is unsupported or no stock is loaded, and from the stock's own OrderBookStateCode
' otherwise. IsDisplayPoTime decides PO highlighting and, as a side effect, starts or stops a 5000
' ms timer. Mouse handlers hit-test grid cells through oGridList and turn the row and column into
' events or display toggles.
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Progress
Imports System.Math
Imports Newtonsoft.Json
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.EncryptCharacter
Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region "Method: CLS Method for get Market Status SET"

    ''' <summary>
    ''' Colours the PO/AccVol value cell (8,7) with POBgColor only while PO volume is shown for a
    ''' SET quote and the current state is flagged for highlighting; otherwise it restores
    ''' m_BgColor.
    ''' </summary>
    Private Sub SetPOVolAccVolBgStyle()
        Try
            
            ' IsDisplayPoTime is evaluated first, so its timer start or stop side effect happens
            ' on every call, whatever the other two conditions are.
            If IsDisplayPoTime() AndAlso ePOVolAccVolStyle = enumPOVolAccVol.POVol AndAlso BidOfferType = enumBidOfferType.BBOSet Then
                Call RefreshBgColor(8, 7, POBgColor)
            Else
                Call RefreshBgColor(8, 7, m_BgColor)
            End If

        Catch ex As Exception
            ' An error here only stops the highlight timer; it is not logged.
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Starts a load only while the shared dictionary is Nothing, so once any instance's worker
    ''' fills it, later calls from any control do nothing.
    ''' </summary>
    Private Sub GetWebServiceMarketStatus()
        Try
            If mdlFunction.dictMarketStatusSET Is Nothing Then
                Dim backgroundWorkerap1 As New System.ComponentModel.BackgroundWorker
                AddHandler backgroundWorkerap1.DoWork, AddressOf Me.bgGetWebServiceMarketStatus_DoWork
                AddHandler backgroundWorkerap1.RunWorkerCompleted, AddressOf Me.bgGetWebServiceMarketStatus_RunWorkerCompleted
                ' The worker is created on the calling thread, so RunWorkerCompleted is raised
                ' back on that thread's synchronization context.
                backgroundWorkerap1.RunWorkerAsync()
            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stock's order book state description in brackets, or an empty string when
    ''' display or support is off, the quote is not SET, no symbol or state code is loaded, or the
    ''' code is not in the dictionary.
    ''' </summary>
    Public Function GetMarketSETStatusDesc() As String
        Dim strRet As String = ""
        Try
            If mdlFunction.bDisplayOrderBookState AndAlso _
               mdlFunction.bSupportOrderBookState AndAlso _
               BidOfferType = enumBidOfferType.BBOSet AndAlso _
               Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.OrderBookStateCode <> "" AndAlso _
               Not mdlFunction.dictMarketStatusSET Is Nothing AndAlso mdlFunction.dictMarketStatusSET.ContainsKey(o3BBO.OrderBookStateCode) Then
                ' If the dictionary maps the stock's state code to description D, the result is "[
                ' D ]".
                strRet = "[ " & mdlFunction.dictMarketStatusSET.Item(o3BBO.OrderBookStateCode) & " ]"
            End If

        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
        Return strRet
    End Function

#End Region

#Region "Event: Background for get Market Status SET"

    ''' <summary>
    ''' Runs on a worker thread and builds its own service proxy, copying transport settings from
    ''' the control's proxy when one exists.
    ''' </summary>
    Private Sub bgGetWebServiceMarketStatus_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim ws As New TorneRel.Libraries.WebService.wsRef.Service
            Dim strRet As String = ""
            Dim i As Integer = 0
            Dim oMarketStatusResult As clsMarketStatusResult = Nothing
            Dim bSuccess As Boolean = False

            ws.Url = URL
            If Not Me.ws Is Nothing Then
                ws.MyHttpVersion = Me.ws.MyHttpVersion
                ws.MyKeepAlive = Me.ws.MyKeepAlive
                ws.SoapVersion = Me.ws.SoapVersion
                ws.Timeout = Me.ws.Timeout
                ws.Proxy = Me.ws.Proxy
            End If
            ' Tries at most five times: i is incremented before each call, and the loop ends when
            ' a response has been parsed or i reaches 5.
            Do
                Try
                    i += 1
                    ' A failed call is logged, and strRet keeps its value from the previous
                    ' attempt, which starts as empty.
                    strRet = ws.ReturnValue(KeyAuth, "0150", "")
                Catch ex As Exception
                    mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
                End Try

                ' A response counts as usable only when it is non-empty and contains both
                ' "success" and "true" in any case.
                If strRet <> "" AndAlso InStr(strRet.ToLower, "success", CompareMethod.Text) > 0 AndAlso InStr(strRet.ToLower, "true", CompareMethod.Text) > 0 Then
                    Try
                        ' If parsing or the assignment throws, bSuccess stays False and the loop
                        ' tries again.
                        oMarketStatusResult = JsonConvert.DeserializeObject(Of clsMarketStatusResult)(strRet)
                        mdlFunction.dictMarketStatusSET = oMarketStatusResult.data_market_status
                        bSuccess = True
                    Catch ex As Exception

                    End Try

                    Try
                        ' Flag descriptions are copied whenever an object was deserialized. This
                        ' sits in its own Try so that a failure here cannot undo the success
                        ' already recorded.
                        If Not oMarketStatusResult Is Nothing Then mdlFunction.dictFlagDesc = oMarketStatusResult.data_flag
                    Catch ex As Exception
                    End Try

                End If
            Loop Until bSuccess OrElse i >= 5

            ' This is still the worker thread; SetPremiumOrderBookStateStyle marshals itself to
            ' the UI thread through Invoke.
            If bSuccess Then Call SetPremiumOrderBookStateStyle()

        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises UpdateMarketStatusSET whenever the shared dictionary exists, even if this worker's
    ''' attempts failed but an earlier load succeeded, and then disposes the finished worker.
    ''' </summary>
    Private Sub bgGetWebServiceMarketStatus_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If mdlFunction.dictMarketStatusSET IsNot Nothing Then
                RaiseEvent UpdateMarketStatusSET(mdlFunction.dictMarketStatusSET, mdlFunction.dictFlagDesc)
            End If
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

#Region "Method Set Premium Status"

    ''' <summary>
    ''' Renders the header cell (3,2) and value cell (4,2) either as premium or INAV, or as order
    ''' book status, depending on oPremiumOrderBookState. It does nothing unless order book state is
    ''' both displayed and supported.
    ''' </summary>
    Private Sub SetPremiumOrderBookStateStyle()
        Try

            If Not mdlFunction.bDisplayOrderBookState Then Exit Sub

            If mdlFunction.bSupportOrderBookState Then

                ' Calls from the background worker land here off the UI thread and are re-entered
                ' on it through Invoke before any cell is touched.
                If Me.InvokeRequired Then
                    Dim d As New SetPremiumOrderBookStateStyleHandler(AddressOf SetPremiumOrderBookStateStyle)
                    Me.Invoke(d, New Object() {})
                Else

                    If BidOfferType = enumBidOfferType.BBOSet Then
                        ' The header is underlined only for SET quotes, the same condition under
                        ' which PictureBox1_MouseDown toggles the mode at (3,2).
                        Call RefreshTextUnderlineMatrix(3, 2, True)
                    Else
                        Call RefreshTextUnderlineMatrix(3, 2, False)
                    End If

                    If BidOfferType = enumBidOfferType.BBOSet Then
                        If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                            ' Premium
                            If Not dictETFFunds.ContainsKey(m_SymbolList) Then
                                ' Symbols not in dictETFFunds show a premium percentage; ETF
                                ' symbols switch to INAV with ValueColor.
                                Call RefreshTextMatrix(3, 2, "%Premium")
                                Call RefreshFontColor(3, 2, PremiumColor)
                                Call RefreshFontColor(4, 2, PremiumColor)
                            Else
                                Call RefreshTextMatrix(3, 2, "INAV")
                                Call RefreshFontColor(3, 2, ValueColor)
                                Call RefreshFontColor(4, 2, ValueColor)
                            End If

                            If Not o3BBO Is Nothing Then
                                If Not dictETFFunds.ContainsKey(m_SymbolList) AndAlso o3BBO.Premium <> "" AndAlso IsNumeric(o3BBO.Premium) Then
                                    ' The premium is shown to three decimals, so "1.5" is
                                    ' displayed as "1.500", and INAV is shown to four. A
                                    ' non-numeric premium falls through to "N/A" when a symbol is
                                    ' set and to blank when none is.
                                    Call RefreshTextMatrix(4, 2, CDbl(o3BBO.Premium).ToString("#,##0.000"))
                                ElseIf dictETFFunds.ContainsKey(m_SymbolList) Then
                                    Call RefreshTextMatrix(4, 2, CDbl(o3BBO.INAV).ToString("#,##0.0000"))
                                Else
                                    If m_SymbolList <> "" Then
                                        Call RefreshTextMatrix(4, 2, "N/A")
                                    Else
                                        Call RefreshTextMatrix(4, 2, "")
                                    End If
                                End If
                            Else
                                Call RefreshTextMatrix(4, 2, "")
                            End If
                        Else
                            ' OrderBookState
                            Call RefreshTextMatrix(3, 2, "Status")
                            ' Order book state mode shows the mapped status text for the stock's
                            ' code in header colours.
                            Call RefreshFontColor(3, 2, FontHeaderColor)
                            Call RefreshFontColor(4, 2, FontHeaderColor)
                            If Not o3BBO Is Nothing Then
                                Call RefreshTextMatrix(4, 2, mdlFunction.GetMarketStatus(o3BBO.OrderBookStateCode))
                            Else
                                Call RefreshTextMatrix(4, 2, "")
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

#Region "Method: Set POVOL and ACCVOL Style"

    ''' <summary>
    ''' Sets the label at (7,7) and the volume at (8,7). The label is underlined as clickable only
    ''' when the PO/AccVol toggle in PictureBox1_MouseDown is allowed.
    ''' </summary>
    Private Sub SetPOVolAccVolStyle()
        Try
            If bDisplayPOVol AndAlso BidOfferType = enumBidOfferType.BBOSet Then
                Call RefreshTextUnderlineMatrix(7, 7, True)
            Else
                Call RefreshTextUnderlineMatrix(7, 7, False)
            End If

            If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                'AccVol
                Call RefreshTextMatrix(7, 7, "AccVol")
            Else
                'Po
                Dim strPo As String = "PO"
                ' The PO prefix defaults to "PO" and is replaced through dictDisplayPOPC. The
                ' lookup uses the header status when order book state is unsupported or no stock
                ' is loaded, and the stock's own state code otherwise; an unknown key keeps "PO".
                If Not mdlFunction.bSupportOrderBookState OrElse o3BBO Is Nothing OrElse o3BBO.Symbol = "" Then 'Use Main Status From Header
                    If CurMarketStatus <> "" Then
                        If dictDisplayPOPC.ContainsKey(CurMarketStatus) Then
                            strPo = dictDisplayPOPC.Item(CurMarketStatus)
                        End If
                    End If
                ElseIf Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.OrderBookStateCode <> "" Then 'Use Status from Each Stock
                    If dictDisplayPOPC.ContainsKey(o3BBO.OrderBookStateCode) Then
                        strPo = dictDisplayPOPC.Item(o3BBO.OrderBookStateCode)
                    End If
                End If
                ' The label becomes the prefix plus "Vol", so the default reads "POVol".
                Call RefreshTextMatrix(7, 7, strPo & "Vol")
            End If

            ' Values are written only after loading and with a symbol set; otherwise cell (8,7)
            ' keeps its previous text.
            If bLoaded Then
                If Not o3BBO Is Nothing AndAlso _
                   m_SymbolList <> "" Then
                    If bDisplayPOVol AndAlso ePOVolAccVolStyle = enumPOVolAccVol.POVol AndAlso BidOfferType = enumBidOfferType.BBOSet Then
                        If Not DisplayVolume Then
                            ' Unless DisplayVolume is set, volume is converted by board lot: POVol
                            ' 12 with BoardLot 100 is shown as "1,200".
                            Call RefreshTextMatrix(8, 7, Format(o3BBO.POVol * o3BBO.BoardLot, "#,##0"))
                        Else
                            Call RefreshTextMatrix(8, 7, Format(o3BBO.POVol, "#,##0"))
                        End If
                    Else
                        'TFEX accVolume is in amount of contract.

                        If BidOfferType = enumBidOfferType.BBOSet AndAlso Not DisplayVolume Then
                            ' Only SET AccVol is scaled by BoardLot; TFEX AccVol is always shown
                            ' unscaled.
                            Call RefreshTextMatrix(8, 7, Format(o3BBO.AccVol * o3BBO.BoardLot, "#,##0"))
                        Else
                            Call RefreshTextMatrix(8, 7, Format(o3BBO.AccVol, "#,##0"))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub

#End Region

#Region "Method: Set Style For Po|Ipo|Ico's BgColor"

    ''' <summary>
    ''' Highlights cell (4,4) for SET quotes during flagged states. For TFEX both (4,4) and (8,1)
    ''' are reset to m_BgColor, and other types leave the colours untouched.
    ''' </summary>
    Private Sub SetPoBgStyle()
        Try

            If BidOfferType = enumBidOfferType.BBOSet Then
                If IsDisplayPoTime() Then
                    Call RefreshBgColor(4, 4, oPOBgColor)
                Else
                    Call RefreshBgColor(4, 4, m_BgColor)
                End If
            ElseIf BidOfferType = enumBidOfferType.BBOTfex Then
                Call RefreshBgColor(4, 4, m_BgColor)
                Call RefreshBgColor(8, 1, m_BgColor)
            End If

        Catch ex As Exception
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub

#End Region

#Region "Method: Create Object oTimeDisplayHilightPOSET"

    ''' <summary>
    ''' Replaces the highlight time list from a string of "start;end" pairs joined by "|". For
    ''' example, "a;b|c;d" yields two items, and an empty input leaves an empty list.
    ''' </summary>
    Public Sub SetTimeDisplayPOBgSET(ByVal strRet As String)
        Try
            oTimeDisplayHilightPOSET = New List(Of clsItemATOATCMP)
            oTimeDisplayHilightPOSET.Clear()
            If strRet <> "" Then
                Dim arrStr() As String = Split(strRet, "|")
                Dim i As Integer
                For i = 0 To arrStr.Length - 1
                    If arrStr(i) <> "" Then
                        Try
                            Dim arr() As String = Split(arrStr(i), ";")
                            Dim oItem As New clsItemATOATCMP
                            oItem.StartTime = arr(0)
                            ' An entry without ";" has no arr(1) and throws; the inner Try skips
                            ' just that entry and keeps the rest.
                            oItem.EndTime = arr(1)
                            oTimeDisplayHilightPOSET.Add(oItem)
                        Catch ex As Exception

                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

#Region "Method: Check And Set FillColor"

    ''' <summary>
    ''' Returns True only for SET quotes whose selected status code is in dictDisplayATOATC with
    ''' DisplayBgColor set. Every other case, including an empty dictionary or a non-SET type,
    ''' returns False.
    ''' </summary>
    Private Function IsDisplayPoTime() As Boolean
        Dim bAction As Boolean
        Try
            Select Case BidOfferType
                Case enumBidOfferType.BBOSet
                    If dictDisplayATOATC.Count > 0 Then
                        ' The status source is chosen the same way as the PO prefix in
                        ' SetPOVolAccVolStyle, so the label and highlight follow the same state.
                        If Not mdlFunction.bSupportOrderBookState OrElse o3BBO Is Nothing OrElse o3BBO.Symbol = "" Then 'Use Main Status From Header
                            If CurMarketStatus <> "" Then
                                If dictDisplayATOATC.ContainsKey(CurMarketStatus) Then
                                    If dictDisplayATOATC.Item(CurMarketStatus).DisplayBgColor = True Then
                                        bAction = True
                                    End If
                                End If
                            End If
                        ElseIf Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.OrderBookStateCode <> "" Then 'Use Status from Each Stock
                            If dictDisplayATOATC.ContainsKey(o3BBO.OrderBookStateCode) Then
                                If dictDisplayATOATC.Item(o3BBO.OrderBookStateCode).DisplayBgColor = True Then
                                    bAction = True
                                End If
                            End If
                        End If
                    End If
            End Select

        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

        ' Runs outside the Try, so the timer is still synchronised with the result after a logged
        ' exception.
        Call InitialTimerClearPoBgColor(bAction)

        Return bAction
    End Function

#End Region

#Region "Method: Initial timer for Clear POBg"

    ''' <summary>
    ''' Created lazily by InitialTimerClearPoBgColor and stopped by the catch blocks of the style
    ''' methods.
    ''' </summary>
    Private WithEvents tmClearPoBgColor As System.Windows.Forms.Timer

    ''' <summary>
    ''' Keeps the timer running only while highlighting applies. It stops when bAction is False or
    ''' no highlight states are configured.
    ''' </summary>
    Private Sub InitialTimerClearPoBgColor(ByVal bAction As Boolean)
        Try
            If dictDisplayATOATC.Count > 0 Then
                If bAction Then
                    If tmClearPoBgColor Is Nothing Then
                        tmClearPoBgColor = New System.Windows.Forms.Timer
                        tmClearPoBgColor.Interval = 5000
                    End If
                    ' The timer is started only when idle, so repeated calls while highlighting do
                    ' not restart its 5000 ms countdown.
                    If tmClearPoBgColor.Enabled = False Then
                        tmClearPoBgColor.Enabled = True
                        tmClearPoBgColor.Start()
                    End If
                Else
                    If Not tmClearPoBgColor Is Nothing Then
                        If tmClearPoBgColor.Enabled = True Then
                            tmClearPoBgColor.Enabled = False
                            tmClearPoBgColor.Stop()
                        End If
                    End If
                End If
            Else
                If Not tmClearPoBgColor Is Nothing Then
                    If tmClearPoBgColor.Enabled = True Then
                        tmClearPoBgColor.Enabled = False
                        tmClearPoBgColor.Stop()
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are reported through SendErrorMsg rather than the module log.
            RaiseEvent SendErrorMsg("Sub InitialTimerClearPoBgColor ", ex.Message)
        End Try
    End Sub

#End Region

#Region "Developer Area"

    Private Sub wc3BestBidOffer_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' InitializeComponent must run before the grid lists are created; the shared
    ''' mdlFunction.frmMainAppRef is pointed at the most recently constructed control.
    ''' </summary>
    Public Sub New()
        Try


            ' This call is required by the designer.
            InitializeComponent()

            'mdlFunction
            mdlFunction.frmMainAppRef = Me
            oGridList = New TorneRel.Libraries.StockGridView.StockGridList
            oGraphList = New TorneRel.Libraries.StockGridView.StockGridList
            oGridListOpenPrice = New TorneRel.Libraries.StockGridView.StockGridList
            strCurMarketStatus = ""

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New ", ex.Message)
        End Try
    End Sub

#End Region

#Region "Event: PictureBox Mouse"

    ''' <summary>
    ''' oGridList.OnMouseDown hit-tests the point and sets RowSel and ColSel, so nothing happens
    ''' unless a cell is hit, FlagGetWs is set and a symbol is loaded.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim bDoubleClick As Boolean = False
        If oGridList.OnMouseDown(e.X, e.Y) AndAlso FlagGetWs AndAlso m_SymbolList <> "" Then
            Dim iRow As Byte = CByte(oGridList.RowSel)
            Dim iCol As Byte = CByte(oGridList.ColSel)

            ' Cells (2,2) and (2,3) always qualify. (4,3) needs a SET quote with a flag and text
            ' other than "-", and (10,8) needs numeric text.
            If iRow = 2 AndAlso iCol = 2 Then
                bDoubleClick = True
            ElseIf iRow = 2 AndAlso iCol = 3 Then
                bDoubleClick = True
            ElseIf Not o3BBO Is Nothing AndAlso iRow = 4 AndAlso iCol = 3 AndAlso o3BBO.Flag <> "" AndAlso m_BidOfferType = enumBidOfferType.BBOSet AndAlso oGridList.TextMatrix(iRow, iCol) <> "-" Then
                bDoubleClick = True
            ElseIf iRow = 10 AndAlso iCol = 8 AndAlso IsNumeric(oGridList.TextMatrix(iRow, iCol)) Then
                bDoubleClick = True
            End If

            If bDoubleClick Then
                RaiseEvent DoubleClickColumn(m_SymbolList, iRow, iCol, o3BBO.Flag, CStr(o3BBO.CommID))
            End If

            ' A left double-click on price or volume columns 5 to 8 in rows 2 to 6 opens the
            ' bid/offer volume view for the symbol.
            If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso e.Button = MouseButtons.Left Then
                Select Case iRow
                    Case 2, 3, 4, 5, 6
                        Select Case iCol
                            Case 5, 8
                                RaiseEvent OpenBidOffPVol(m_SymbolList)
                            Case 6, 7
                                RaiseEvent OpenBidOffPVol(m_SymbolList)
                        End Select
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Activated is raised for every press, before the hit test, so clicks outside cells still
    ''' activate the control.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim iCol As Byte
        Dim iRow As Byte

        RaiseEvent Activated()

        If oGridList.OnMouseDown(e.X, e.Y) Then
            iRow = CByte(oGridList.RowSel)
            iCol = CByte(oGridList.ColSel)

            If e.Button = MouseButtons.Right Then
                ' A right click on any cell passes the symbol text in (2,1) to OpenWith.
                RaiseEvent OpenWith(oGridList.TextMatrix(2, 1))
            End If

            If e.Button = MouseButtons.Left Then
                Select Case iRow
                    Case 3
                        Select Case iCol
                            Case 2
                                ' Toggles (3,2) between premium and order book state under the
                                ' same conditions that make SetPremiumOrderBookStateStyle draw the
                                ' header underlined.
                                If mdlFunction.bSupportOrderBookState AndAlso BidOfferType = enumBidOfferType.BBOSet AndAlso mdlFunction.bDisplayOrderBookState Then
                                    If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                                        PremiumOrderBookState = enumPremiumOrderBookState.OrderBookState
                                    Else
                                        PremiumOrderBookState = enumPremiumOrderBookState.Premium
                                    End If
                                End If
                            Case 6, 7
                                ' e.Clicks = 1 keeps the second press of a double click from
                                ' sending the price again. Column 6 sends the clicked bid as BID
                                ' and column 7 sends the offer as OFF.
                                If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso e.Clicks = 1 Then
                                    If iCol = 6 Then
                                        RaiseEvent SendBidOff(m_SymbolList, oGridList.TextMatrix(iRow, 6), TradeType.BID.ToString().ToUpper())
                                    Else
                                        RaiseEvent SendBidOff(m_SymbolList, oGridList.TextMatrix(iRow, 7), TradeType.OFF.ToString().ToUpper())
                                    End If
                                End If
                        End Select
                    Case 2, 4, 5, 6
                        Select Case iCol
                            Case 6, 7
                                If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso e.Clicks = 1 Then
                                    If iCol = 6 Then
                                        RaiseEvent SendBidOff(m_SymbolList, oGridList.TextMatrix(iRow, 6), TradeType.BID.ToString().ToUpper())
                                    Else
                                        RaiseEvent SendBidOff(m_SymbolList, oGridList.TextMatrix(iRow, 7), TradeType.OFF.ToString().ToUpper())
                                    End If
                                End If
                        End Select
                    Case 12
                        ' The underlying's cell that shows a hand over a linked security opens its link.
                        If iCol = 1 AndAlso Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso oGridList.TextMatrix(12, 1).Trim.ToUpper <> "N/A" AndAlso o3BBO.UrlOfSecurity <> "" Then
                            RaiseEvent ClickOpenLinkUrl(o3BBO.UrlOfSecurity)
                        End If
                    Case 7
                        ' Toggles the PO/AccVol display under the same conditions that underline
                        ' cell (7,7) in SetPOVolAccVolStyle.
                        If iCol = 7 AndAlso bDisplayPOVol AndAlso BidOfferType = enumBidOfferType.BBOSet Then
                            If POVolAccVolStyle = enumPOVolAccVol.AccVol Then
                                POVolAccVolStyle = enumPOVolAccVol.POVol
                            Else
                                POVolAccVolStyle = enumPOVolAccVol.AccVol
                            End If
                        End If
                End Select
            End If

            If FlagGetWs Then
                If iRow = 2 AndAlso iCol = 1 Then
                    ' A drag starts from the symbol cell only when it holds a real symbol, not
                    ' empty and not the "Enter" text, and passes the cell's colour along.
                    If e.Button = MouseButtons.Left AndAlso Not oGridList Is Nothing AndAlso oGridList.TextMatrix(2, 1) <> "" AndAlso oGridList.TextMatrix(2, 1) <> "Enter" Then
                        RaiseEvent Drag(oGridList.TextMatrix(2, 1), oGridList.ForeColorMatrix(2, 1))
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
