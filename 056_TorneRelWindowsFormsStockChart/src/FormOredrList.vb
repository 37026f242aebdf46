''' <summary>
''' Lets the user set up or edit a buy or sell trade-line order for the chart's active symbol,
''' entering account, price, volume, budget and PIN. The constructor snaps the incoming price to the
''' price step of its band. Load fills the account list and starting values, and Shown picks the Buy
''' or Sell tab and paints the price header and balance. Price, volume and budget recompute one
''' another through TextChanged handlers, which guard against re-entry with the bTextChangedFrom…
''' flags and bPriceTextChangeFromSetting, while the percent buttons derive volume from the balance
''' or holdings. Checks for PIN, duplicate price, order limit and balance go out as events, and
''' their answers are read back from the StockChart passed in. Every control write goes through a
''' Set…/…Process pair that marshals onto the UI thread with Invoke.
''' </summary>
Public Class FormOredrList
#Region "Declare Variable"
    ''' <summary>
    ''' Set True at the end of the Shown handler, after the side tab, side information and price
    ''' header have been painted.
    ''' </summary>
    Public bIsDisplay As Boolean = False
    ''' <summary>
    ''' Colours for the price header. Ceiling and floor colours mark a last price equal to the
    ''' limit, while the up, down and no-change colours follow the direction of the move;
    ''' GetCompareLastColor and GetCompareChgColor choose among them.
    ''' </summary>
    Private oCeilingColor As Color = Color.FromArgb(0, 192, 192)
    Private oFloorColor As Color = Color.FromArgb(192, 0, 192)
    Private oNoChgColor As Color = Color.Goldenrod
    Private oUpColor As Color = Color.Green
    Private oDownColor As Color = Color.FromArgb(192, 0, 0)
    ''' <summary>
    ''' Header figures. SetDisplayPriceInfo reloads all four from mainChart before painting, and
    ''' GetCompareLastColor compares dblLast with dblPrev.
    ''' </summary>
    Public dblLast As Double = 0
    Public dblPrev As Double = 0
    Public dblChg As Double = 0
    Public dblPChg As Double = 0

    ''' <summary>
    ''' True when an existing order is being edited. Load then restores VolEdit and doEnabled and
    ''' records OldPrice and OldVol, side refreshes keep the typed volume and budget, and Shown
    ''' removes the other side's tab.
    ''' </summary>
    Public doEdit As Boolean = False
    ''' <summary>
    ''' Copied into CheckBoxEnabled by Load, and only in edit mode.
    ''' </summary>
    Public doEnabled As Boolean = False
    ''' <summary>
    ''' Besides styling, these back colours mark the selected percent button. CalculateSpread and
    ''' TextBoxPrice_TextChanged find the active button by comparing its BackColor with
    ''' oBackColorBuy or oBackColorSell, so the button colours must stay distinct from
    ''' SystemColors.Control.
    ''' </summary>
    Public oBackColorBuy As System.Drawing.Color = Color.Green
    Public oBackColorSell As System.Drawing.Color = Color.Red
    Public oForeColorBuy As System.Drawing.Color = Color.WhiteSmoke
    Public oForeColorSell As System.Drawing.Color = Color.WhiteSmoke
    ''' <summary>
    ''' "B" for buy or "S" for sell, set by the constructor and by tab changes. btnOK_Click and
    ''' btnPercent_Click treat any value other than "B" as sell, SetButtonPercentToDefault treats
    ''' any value other than "S" as buy, and SetTradeLineOrderTypeInfoProcess paints nothing
    ''' side-specific for other values.
    ''' </summary>
    Public strSide As String = ""
    ''' <summary>
    ''' Passed unchanged with every CheckTradeLineOrderDuplicatePrice event.
    ''' </summary>
    Public strLineStudyId As String = ""
    ''' <summary>
    ''' In edit mode, Load selects trade condition 0 when this is True and condition 1 otherwise.
    ''' </summary>
    Public _doMoreBuySell As Boolean = False
    ''' <summary>
    ''' Volume text of the order being edited. Load converts it with CDec into OldVol, so it must be
    ''' numeric whenever doEdit is True.
    ''' </summary>
    Public VolEdit As String = ""

    ''' <summary>
    ''' Copied into TextBoxPin by Load, so the user need not retype a known PIN.
    ''' </summary>
    Public pin As String = ""
    ''' <summary>
    ''' Price and volume of the order under edit, sent with every duplicate-price check. Both stay 0
    ''' for a new order.
    ''' </summary>
    Public OldPrice As Double = 0
    Public OldVol As Decimal = 0
    Public CeilingPrice As Double = 0
    Public FloorPrice As Double = 0
    ''' <summary>
    ''' Set only when the user agrees to go and delete a duplicate trade-line order. It tells that
    ''' Cancel apart from other closes, and Load resets it.
    ''' </summary>
    Public bIsGoToLineOrder As Boolean = False
    ''' <summary>
    ''' Shown in lblSymbol by SetDisplayPriceInfoProcess.
    ''' </summary>
    Public strSymbol As String = ""
    ''' <summary>
    ''' Re-entry guard while TextBoxBudget_TextChanged writes the volume and its own text.
    ''' TextBoxVolume_TextChanged also checks it.
    ''' </summary>
    Private bTextChangedFromBudget As Boolean = False

    ''' <summary>
    ''' Pipe-separated list of account ids that Load splits into ComboBoxAccountID.
    ''' </summary>
    Private AccountID As String = ""
    ''' <summary>
    ''' Price text after the constructor's tick snapping. Load converts it with CDbl for the price
    ''' box and for the trade-condition choice.
    ''' </summary>
    Private PriceCur As String = ""
    ''' <summary>
    ''' Supplies prices, ceiling and floor, board lot and the active symbol, and holds the answers
    ''' that event handlers leave after the PIN, duplicate, limit and balance events.
    ''' </summary>
    Private mainChart As StockChart = Nothing
    Private Vonhand As String = ""
    ''' <summary>
    ''' Close price as text. Load compares the snapped price with it to choose the trade condition
    ''' of a new order.
    ''' </summary>
    Private _closePrice As String = ""
    ''' <summary>
    ''' Held True while code writes TextBoxPrice, so that TextBoxPrice_TextChanged neither reformats
    ''' the text nor recomputes volume and budget for that write.
    ''' </summary>
    Private bPriceTextChangeFromSetting As Boolean = False
    ''' <summary>
    ''' Balances kept as text and converted with CDec where used. They are reset to "0" while a new
    ''' balance is requested and refilled from mainChart in SetTradeLineOrderTypeInfoProcess.
    ''' </summary>
    Public strCreditBalance As String = "0"
    Public strOnHand As String = "0"
    Private strCreditBalanceInfo As String = ""
    ''' <summary>
    ''' False during Load, so the SelectedIndexChanged raised when Load picks the first account does
    ''' not request a second balance. The Finally block in Load sets it to True even after an error.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Smallest accepted volume. It starts at 100 and Load replaces it with the active chart's
    ''' BoardLot.
    ''' </summary>
    Private intBoardLot As Integer = 100

#End Region
    ''' <summary>
    ''' btnOK_Click raises this and then reads mainChart.booPIN and mainChart.PINErrorDesc straight
    ''' away, so any answer must be stored there before RaiseEvent returns.
    ''' </summary>
    Public Event verifyPin(ByVal pin As String)
    ''' <summary>
    ''' Raised by Load and by an account change. The balance is read back from mainChart only when
    ''' the owner calls SetAccountInfoAfterGetCreditBalance.
    ''' </summary>
    Public Event GetCreditBalance(ByVal account_id As String, ByVal symbol As String, ByVal isNvdr As Boolean)
    ''' <summary>
    ''' Every handler here catches its own exceptions and reports them through this event, passing
    ''' "declaring type, method signature" and the message, instead of rethrowing.
    ''' </summary>
    Public Event SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String)
    ''' <summary>
    ''' The outcome is read from mainChart.bCheckTradeLineOrderDuplicatePrice right after the event
    ''' is raised, so it must be set before RaiseEvent returns.
    ''' </summary>
    Public Event CheckTradeLineOrderDuplicatePrice(strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal strLineStudyId As String, ByVal OldPrice As Double, ByVal OldVol As Decimal)
    ''' <summary>
    ''' The outcome is read from mainChart.TradeLineOrderLimit and TradeLineOrderLimitDesc right
    ''' after the event is raised.
    ''' </summary>
    Public Event CheckTradeLineOrderLimit()
    Public Event UserGoToTradeLineForDelete(ByVal Symbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal Side As String)

    Private Delegate Sub SetDisplayPriceInfoHandler()
    ''' <summary>
    ''' The four figures are copied from mainChart on the calling thread. Painting is then
    ''' marshalled with Invoke, which blocks until the UI thread has run SetDisplayPriceInfoProcess.
    ''' </summary>
    Private Sub SetDisplayPriceInfo(ByVal bAction As Boolean)
        Try
            dblLast = mainChart.LastPrice
            dblChg = mainChart.Chg
            dblPChg = mainChart.PChg
            dblPrev = mainChart.PrevPrice

            If Me.InvokeRequired Then
                Dim d As New SetDisplayPriceInfoHandler(AddressOf SetDisplayPriceInfoProcess)
                Me.Invoke(d)
            Else
                SetDisplayPriceInfoProcess()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns "+" only for positive values. A negative value already carries "-" from ToString, so
    ''' 1.5 shows as "+1.50", -1.5 as "-1.50" and 0 as "0.00".
    ''' </summary>
    Private Function GetValueSign(ByVal dblRet As Double) As String
        Dim strRet As String = ""

        If dblRet = 0 Then
            strRet = ""
        ElseIf dblRet > 0 Then
            strRet = "+"
        ElseIf dblRet < 0 Then
            strRet = ""
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Runs on the UI thread. Ceiling and floor are read fresh from mainChart, while last, change
    ''' and percent change come from the fields that SetDisplayPriceInfo has just filled.
    ''' </summary>
    Private Sub SetDisplayPriceInfoProcess()
        Dim ceilprice As Double
        Dim floorprice As Double

        Try
            ceilprice = mainChart.CeilingPrice
            floorprice = mainChart.FloorPrice

            Call SetControlText(lblSymbol, strSymbol)
            Call SetControlText(lblLast, dblLast.ToString("#,##0.00"))
            ' Example: a change of 0.25 and a percent change of 1.2 produce "+0.25 (+1.20%)".
            Call SetControlText(lblChgPChg, GetValueSign(dblChg) + dblChg.ToString("#,##0.00") + " (" + GetValueSign(dblPChg) + dblPChg.ToString("#,##0.00") + "%)")
            Call SetControlText(lblCeiling, "Ceiling: " + ceilprice.ToString("#,##0.00"))
            Call SetControlText(lblFloor, "Floor: " + floorprice.ToString("#,##0.00"))
            Call SetControlForeColor(lblLast, GetCompareLastColor())
            Call SetControlForeColor(lblChgPChg, GetCompareChgColor())
            Call SetControlForeColor(lblCeiling, oCeilingColor)
            Call SetControlForeColor(lblFloor, oFloorColor)

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The same pattern repeats below: a delegate type, a wrapper that uses Invoke when called off
    ''' the UI thread, and a …Process method that does the work on the UI thread.
    ''' </summary>
    Private Delegate Sub SetControlTextboxReadOnlyHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Sub SetControlTextboxReadOnly(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlTextboxReadOnlyHandler(AddressOf SetControlTextboxReadOnlyProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetControlTextboxReadOnlyProcess(oitem, bRet)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Colours by the sign of the change alone, with zero keeping the no-change colour.
    ''' </summary>
    Private Function GetCompareChgColor() As Color
        Dim strRet As Color = oNoChgColor
        If dblChg > 0 Then
            strRet = oUpColor
        ElseIf dblChg < 0 Then
            strRet = oDownColor
        End If

        Return strRet
    End Function
    ''' <summary>
    ''' The tests run in a fixed order. A last price of zero shows no change. A price equal to the
    ''' ceiling or floor wins over the up or down colour. Only after that is last compared with the
    ''' previous price, and equal prices keep the no-change colour.
    ''' </summary>
    Private Function GetCompareLastColor() As Color
        Dim strRet As Color = oNoChgColor
        Dim ceilPrice As Double
        Dim floorPrice As Double

        ceilPrice = mainChart.CeilingPrice
        floorPrice = mainChart.FloorPrice
        If dblLast = 0 Then
            strRet = oNoChgColor
        ElseIf dblLast.ToString("#,##0.00") = ceilPrice.ToString("#,##0.00") Then
            strRet = oCeilingColor
        ElseIf dblLast.ToString("#,##0.00") = floorPrice.ToString("#,##0.00") Then
            strRet = oFloorColor
        ElseIf dblLast < dblPrev Then
            strRet = oDownColor
        ElseIf dblLast > dblPrev Then
            strRet = oUpColor
        End If

        Return strRet
    End Function
    ''' <summary>
    ''' Acts only on TextBox. Making a box read-only also forces a white background and blue text,
    ''' and clearing read-only leaves the colours as they are.
    ''' </summary>
    Private Sub SetControlTextboxReadOnlyProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).ReadOnly = bRet
                If bRet Then
                    CType(oitem, TextBox).BackColor = Color.White
                    CType(oitem, TextBox).ForeColor = Color.Blue
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the given percent of a value, for example 25 percent of 1,000 shares gives 250. The
    ''' division by 100 happens in Double and is then converted to Decimal.
    ''' </summary>
    Private Function GetPercentValue(ByVal decValue As Decimal, ByVal dblPercent As Double) As Decimal
        Dim decRet As Decimal = 0
        Dim decPercent As Decimal = 0

        Try
            decPercent = dblPercent / 100
            decRet = decPercent * decValue
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

        Return decRet
    End Function
    Private Delegate Sub SwapPanelToTabControlHandler()
    ''' <summary>
    ''' Marshals the move of the shared input panel to the tab page that matches strSide.
    ''' </summary>
    Private Sub SwapPanelToTabControl()
        Try
            If Me.InvokeRequired Then
                Dim d As New SwapPanelToTabControlHandler(AddressOf SwapPanelToTabControlProcess)
                Me.Invoke(d)
            Else
                SwapPanelToTabControlProcess()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Delegate Sub SetControlFontHandler(ByVal oitem As Object, ByVal oFont As Font)
    ''' <summary>
    ''' Marshals a font change. Only the control types listed in SetControlFontProcess are affected.
    ''' </summary>
    Private Sub SetControlFont(ByVal oitem As Object, ByVal oFont As Font)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlFontHandler(AddressOf SetControlFontProcess)
                Me.Invoke(d, New Object() {oitem, oFont})
            Else
                SetControlFontProcess(oitem, oFont)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Delegate Sub SetControlForeColorHandler(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
    ''' <summary>
    ''' Marshals a fore colour change, handled by SetControlForeColorProcess.
    ''' </summary>
    Private Sub SetControlForeColor(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlForeColorHandler(AddressOf SetControlForeColorProcess)
                Me.Invoke(d, New Object() {oitem, oColor})
            Else
                SetControlForeColorProcess(oitem, oColor)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Delegate Sub SetControlEnabledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Marshals an Enabled change, and only TextBox and Button take effect.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlEnabledHandler(AddressOf SetControlEnabledProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetControlEnabledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Marshals a visibility change for the types listed in SetControlVisibledProcess.
    ''' </summary>
    Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlVisibledHandler(AddressOf SetControlVisibledProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetControlVisibledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Any other type, Nothing included, matches no branch and is left unchanged.
    ''' </summary>
    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Enabled = bRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Enabled = bRet
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Handles Label, ToolStripLabel, TextBox, Button, Form and TabPage, returns early for Nothing
    ''' and ignores any other type. The font, colour and text methods below follow the same type
    ''' list.
    ''' </summary>
    Private Sub SetControlVisibledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If oitem Is Nothing Then Return
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Visible = bRet
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Visible = bRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Visible = bRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Visible = bRet
            ElseIf TypeOf oitem Is Form Then
                CType(oitem, Form).Visible = bRet
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Visible = bRet
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Private Sub SetControlFontProcess(ByVal oitem As Object, ByVal oFont As Font)
        Try
            If oitem Is Nothing Then Return
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Font = oFont
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Font = oFont
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Font = oFont
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Font = oFont
            ElseIf TypeOf oitem Is Form Then
                CType(oitem, Form).Font = oFont
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Font = oFont
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Sub SetControlForeColorProcess(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try
            If oitem Is Nothing Then Return
            If TypeOf oitem Is Label Then
                CType(oitem, Label).ForeColor = oColor
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).ForeColor = oColor
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).ForeColor = oColor
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).ForeColor = oColor
            ElseIf TypeOf oitem Is Form Then
                CType(oitem, Form).ForeColor = oColor
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).ForeColor = oColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Delegate Sub SetControlBackColorHandler(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
    ''' <summary>
    ''' Marshals a background colour change. The percent buttons rely on this, because their
    ''' BackColor records which one is selected.
    ''' </summary>
    Private Sub SetControlBackColor(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlBackColorHandler(AddressOf SetControlBackColorProcess)
                Me.Invoke(d, New Object() {oitem, oColor})
            Else
                SetControlBackColorProcess(oitem, oColor)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Sub SetControlBackColorProcess(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try
            If oitem Is Nothing Then Return
            If TypeOf oitem Is Label Then
                CType(oitem, Label).BackColor = oColor
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).BackColor = oColor
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).BackColor = oColor
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).BackColor = oColor
            ElseIf TypeOf oitem Is Form Then
                CType(oitem, Form).BackColor = oColor
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).BackColor = oColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Every text write in this class goes through here. Writes to the price, volume and budget
    ''' boxes still raise their TextChanged handlers, so callers must set the matching guard flag
    ''' first when a recomputation is unwanted.
    ''' </summary>
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlTextHandler(AddressOf SetControlTextProcess)
                Me.Invoke(d, New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Delegate Sub SetTradeLineOrderTypeInfoHandler()
    ''' <summary>
    ''' Marshals the side-specific refresh: balance caption, OK button look and a reset of the
    ''' inputs.
    ''' </summary>
    Private Sub SetTradeLineOrderTypeInfo()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetTradeLineOrderTypeInfoHandler(AddressOf SetTradeLineOrderTypeInfoProcess)
                Me.Invoke(d)
            Else
                SetTradeLineOrderTypeInfoProcess()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets Text for the supported control types. For a TextBox this raises its TextChanged event.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If oitem Is Nothing Then Return
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Text = strRet
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Text = strRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Text = strRet
            ElseIf TypeOf oitem Is Form Then
                CType(oitem, Form).Text = strRet
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Text = strRet
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

#Region "Form Event"
    ''' <summary>
    ''' Validates in a fixed order. PIN present; volume numeric and above zero; odd-lot hint; volume
    ''' at least the board lot; for buys a positive balance with the budget within it; price
    ''' numeric. The duplicate check follows, then either the delete path or the floor/ceiling range
    ''' check, PIN verification and limit check. DialogResult OK is set only when all pass and the
    ''' volume is not an odd lot. Every failure leaves the form open with a message and a
    ''' highlighted box.
    ''' </summary>
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' The volume text may carry thousands separators written back by the volume handler, such
        ' as "1,500". IsNumeric and CDec accept that form, and the odd-lot check below counts the
        ' comma as a character.
        Dim strVolTradeLineOrder As String = TextBoxVolume.Text.Trim()
        Dim strTradeLineOrderValidate = ""
        ' Despite the name, this holds the budget box text. For buys it is compared with the
        ' credit balance.
        Dim strTempOddLot As String = TextBoxBudget.Text.Trim()
        Dim strTempPrice As String = TextBoxPrice.Text.Trim()
        Dim bIsOddLot As Boolean = False
        Try
            ' Clears the message, the odd-lot hint and the warning colours left by a previous
            ' attempt before checking again.
            SetControlText(lblErrorMsg, "")
            SetControlVisibled(lblNotSupportOddLot, False)

            SetControlBackColor(TextBoxVolume, txtVolBgColorNormal.BackColor)
            SetControlBackColor(TextBoxPin, txtVolBgColorNormal.BackColor)
            SetControlBackColor(TextBoxPrice, txtPriceBgColorNormal.BackColor)
            ' The PIN is checked before anything else, so an empty PIN is reported even when other
            ' fields are also wrong.
            If TextBoxPin.Text.Trim() = "" Then
                TextBoxPin.Focus()
                SetControlBackColor(TextBoxPin, txtVolBgColorWarning.BackColor)
                SetControlText(lblErrorMsg, "Please input your pincode !")
                Return
            End If

            If strSide = "B" Then
                ' OrElse short-circuits, so CDec runs only on text that is already known to be
                ' numeric. Empty, non-numeric or non-positive text goes to the Else branch.
                If Not ((strVolTradeLineOrder = "") OrElse (Not IsNumeric(strVolTradeLineOrder)) OrElse (CDec(strVolTradeLineOrder) <= 0)) Then
                    ' Odd-lot check: with three or more characters, the last two must be "00". For
                    ' "1,250" the tail "50" raises the hint and sets bIsOddLot. Validation still
                    ' continues, so the events below are raised, and the flag stops submission
                    ' only at the end.
                    If strVolTradeLineOrder.Length >= 3 Then
                        strTradeLineOrderValidate = strVolTradeLineOrder.Substring(strVolTradeLineOrder.Length - 2, 2)
                        If CDbl(strTradeLineOrderValidate) <> 0 Then
                            TextBoxVolume.Focus()
                            SetControlVisibled(lblNotSupportOddLot, True)
                            bIsOddLot = True
                            SetControlBackColor(TextBoxVolume, txtVolBgColorWarning.BackColor)
                        End If
                    End If
                    ' The board-lot minimum comes from the chart, for example a volume of 50
                    ' against a board lot of 100 fails.
                    If CDec(strVolTradeLineOrder) < intBoardLot Then
                        TextBoxVolume.Focus()
                        SetControlText(lblErrorMsg, "Buy volume must more than 100 !")
                        SetControlBackColor(TextBoxVolume, txtVolBgColorWarning.BackColor)
                        Exit Sub
                    End If

                    ' A buy needs a positive balance, which is "0" until the balance answer has
                    ' arrived through SetAccountInfoAfterGetCreditBalance.
                    If CDec(strCreditBalance) <= 0 Then
                        TextBoxBudget.Focus()
                        SetControlText(lblErrorMsg, "Please check your available balance !")
                        Exit Sub
                    End If
                    ' The budget text, for example "12,500.00", must not exceed the balance text
                    ' after both are converted with CDec.
                    If CDec(strTempOddLot) > CDec(strCreditBalance) Then
                        TextBoxBudget.Focus()
                        SetControlText(lblErrorMsg, "Please check your budget !")
                        Exit Sub
                    End If
                Else
                    SetControlText(lblErrorMsg, "Buy volume is not correct !")
                    SetControlBackColor(TextBoxVolume, txtVolBgColorWarning.BackColor)
                    TextBoxVolume.Focus()
                    Exit Sub
                End If
            Else
                ' Sells get the same volume checks but no balance check. Holdings are not compared
                ' with the volume here.
                If Not ((strVolTradeLineOrder = "") OrElse (Not IsNumeric(strVolTradeLineOrder)) OrElse (CDec(strVolTradeLineOrder) <= 0)) Then
                    If strVolTradeLineOrder.Length >= 3 Then
                        strTradeLineOrderValidate = strVolTradeLineOrder.Substring(strVolTradeLineOrder.Length - 2, 2)
                        If CDbl(strTradeLineOrderValidate) <> 0 Then
                            TextBoxVolume.Focus()
                            SetControlVisibled(lblNotSupportOddLot, True)
                            bIsOddLot = True
                            SetControlBackColor(TextBoxVolume, txtVolBgColorWarning.BackColor)
                        End If
                    End If
                    If CDec(strVolTradeLineOrder) < intBoardLot Then
                        TextBoxVolume.Focus()
                        SetControlText(lblErrorMsg, "Sell volume must more than 100 !")
                        SetControlBackColor(TextBoxVolume, txtVolBgColorWarning.BackColor)
                        Exit Sub
                    End If
                Else
                    TextBoxVolume.Focus()
                    SetControlText(lblErrorMsg, "Sell volume is not correct !")
                    SetControlBackColor(TextBoxVolume, txtVolBgColorWarning.BackColor)
                    Exit Sub
                End If
            End If

            Dim strSideText = ""
            If strSide = "B" Then
                strSideText = "Buy"
            Else
                strSideText = "Sell"
            End If

            ' The price is checked only for being numeric here. The floor and ceiling check comes
            ' later, on the non-delete path.
            If strTempPrice = "" OrElse (Not IsNumeric(strTempPrice)) Then
                TextBoxPrice.Focus()
                SetControlText(lblErrorMsg, strSideText + " price is not correct !")
                SetControlBackColor(TextBoxPrice, txtVolBgColorWarning.BackColor)
                Exit Sub
            End If

            Dim bDeleteOrder As Boolean = False

            ' Uses the chart's active symbol rather than strSymbol, and reads the price and volume
            ' boxes again for the conversion.
            RaiseEvent CheckTradeLineOrderDuplicatePrice(mainChart.ActiveChart.ActiveSymbol, CDbl(TextBoxPrice.Text.Trim), CDec(TextBoxVolume.Text.Trim), strSide, strLineStudyId, OldPrice, OldVol)

            If mainChart.bCheckTradeLineOrderDuplicatePrice Then
                ' The prompt offers OK or Cancel. Cancel leaves the form open with nothing
                ' changed, and OK takes the delete path below.
                If MsgBox("มีการตั้งราคา " + strSideText + " : " + CDbl(strTempPrice).ToString("#,##0.00") + " ของ Trade Line Order ซ้ำกับราคาที่ได้ตั้งไว้แล้ว" + vbCrLf + "ทางระบบไม่สามารถดำเนินการตั้งค่าให้ได้" + vbCrLf + vbCrLf + "คุณต้องการที่จะไปลบ Trade Line Order ที่เคยตั้งไว้ออกหรือไม่?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Warning !") = MsgBoxResult.Ok Then
                    bDeleteOrder = True
                Else
                    Exit Sub
                End If
            End If
            ' The delete path skips the range, PIN and limit checks. It sets bIsGoToLineOrder and
            ' closes with DialogResult Cancel.
            If bDeleteOrder Then
                bIsGoToLineOrder = True
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Else
                ' Inclusive range. With floor 10.00 and ceiling 15.00, a price of 15.00 passes and
                ' 15.10 is rejected with both limits quoted.
                If (CDec(strTempPrice) <= mainChart.CeilingPrice) AndAlso (CDec(strTempPrice) >= mainChart.FloorPrice) Then
                    'Do nothing
                Else
                    TextBoxPrice.Focus()
                    SetControlText(lblErrorMsg, "Checking with floor and ceiling (Must between " + mainChart.FloorPrice.ToString("#,##0.00") + " to " + mainChart.CeilingPrice.ToString("#,##0.00") + ") !")
                    SetControlBackColor(TextBoxPrice, txtVolBgColorWarning.BackColor)
                    Exit Sub
                End If

                ' mainChart.booPIN starts False in the constructor and is read straight after this
                ' event, so only a handler that sets it to True lets the order through.
                RaiseEvent verifyPin(TextBoxPin.Text.Trim)

                If Not mainChart.booPIN Then
                    TextBoxPin.Focus()
                    SetControlText(lblErrorMsg, mainChart.PINErrorDesc)
                    SetControlBackColor(TextBoxPin, txtVolBgColorWarning.BackColor)
                    Exit Sub
                End If

                RaiseEvent CheckTradeLineOrderLimit()
                If mainChart.TradeLineOrderLimit Then
                    MsgBox("Your Trade Line Order has limit " + mainChart.TradeLineOrderLimitDesc + " order(s) !", MsgBoxStyle.Exclamation, "Warning !")
                    Exit Sub
                End If

                ' An odd-lot volume stops here without a further message. The hint shown earlier
                ' is the only feedback.
                If bIsOddLot Then
                    Exit Sub
                Else
                    ' Setting DialogResult closes a form that was shown modally and returns OK to
                    ' the caller.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every close, whether from OK, from the delete path or from the window's close box.
    ''' </summary>
    Private Sub FormOredrList_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        frmMainApp.ClearLineObject()
    End Sub

    Private Sub FormOredrList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Stays False until the Finally block below, so the account combobox handler ignores the
        ' selection that Load makes.
        bLoaded = False
        Dim arrAccountID() As String = Nothing
        Try
            Me.bIsGoToLineOrder = False

            '----------Set data into Combobox---------'
            arrAccountID = AccountID.Split("|"c)
            ' Each trimmed account becomes one item. An empty AccountID still splits into one
            ' empty item, so SelectedIndex = 0 below has an item to select.
            For i = 0 To arrAccountID.Length - 1
                Me.ComboBoxAccountID.Items.Add(arrAccountID(i).Trim())
            Next

            ' A new order starts on the chart's current account when there is one. An edit, or a
            ' chart with no current account, starts on the first item.
            If mainChart.CurrentAccountBarTrade <> "" AndAlso Not doEdit Then
                ComboBoxAccountID.Text = mainChart.CurrentAccountBarTrade
            Else
                Me.ComboBoxAccountID.SelectedIndex = 0
            End If

            Dim strTradeOrderCond As String = ""

            ' Two versions of the same condition text are built: a compact one for the help icon's
            ' tooltip and one with blank lines between paragraphs for the message box opened by
            ' the help click.
            Dim sbTradeOrderCond As New System.Text.StringBuilder

            With sbTradeOrderCond
                .Append("คำสั่งซื้อขาย ส่งคำสั่งเป็น Condition : ML").Append(vbCrLf)
                .Append("ML : A market-to-limit order is submitted as a market order to execute at the current best market price only. Unmatched quantity (if any) will be converted to a limit order at price equal to the last executed price. Market-to-limit orders are allowed only during open trading sessions.").Append(vbCrLf)
                .Append("ML : เป็นคำสั่งซื้อขาย ณ ราคาตลาดที่ใช้เมื่อผู้ลงทุนต้องการซื้อหรือขายทันที ณ ราคาที่ดีที่สุดในขณะนั้น โดยหากจำนวนหลักทรัพย์ที่เสนอซื้อขาย ณ ราคา Market to limit order ไม่สามารถจับคู่การซื้อขาย ได้หมดทั้งจำนวน ระบบการซื้อขายจะจัดจำนวนหลักทรัพย์ที่เหลือเป็นการเสนอซื้อ ณ ราคาซื้อขายครั้งสุดท้าย").Append(vbCrLf)
            End With


            strTradeOrderCond = sbTradeOrderCond.ToString.Trim

            Dim sbTradeOrderCondForControl As New System.Text.StringBuilder

            With sbTradeOrderCondForControl
                .Append("คำสั่งซื้อขาย ส่งคำสั่งเป็น Condition : ML").Append(vbCrLf)
                .Append("").Append(vbCrLf)
                .Append("ML : A market-to-limit order is submitted as a market order to execute at the current best market price only. Unmatched quantity (if any) will be converted to a limit order at price equal to the last executed price. Market-to-limit orders are allowed only during open trading sessions.").Append(vbCrLf)
                .Append("").Append(vbCrLf)
                .Append("ML : เป็นคำสั่งซื้อขาย ณ ราคาตลาดที่ใช้เมื่อผู้ลงทุนต้องการซื้อหรือขายทันที ณ ราคาที่ดีที่สุดในขณะนั้น โดยหากจำนวนหลักทรัพย์ที่เสนอซื้อขาย ณ ราคา Market to limit order ไม่สามารถจับคู่การซื้อขาย ได้หมดทั้งจำนวน ระบบการซื้อขายจะจัดจำนวนหลักทรัพย์ที่เหลือเป็นการเสนอซื้อ ณ ราคาซื้อขายครั้งสุดท้าย").Append(vbCrLf)
            End With


            ' Me. is required because the local strTradeOrderCond declared above hides the field
            ' of the same name.
            Me.strTradeOrderCond = sbTradeOrderCondForControl.ToString.Trim

            ToolTipHelp.SetToolTip(Me.pbHelpOnline, strTradeOrderCond)

            ' The guard stops TextBoxPrice_TextChanged from recomputing volume and budget while
            ' the snapped price is written.
            bPriceTextChangeFromSetting = True
            SetControlText(Me.TextBoxPrice, CDbl(PriceCur).ToString("#,##0.00"))
            bPriceTextChangeFromSetting = False
            SetControlVisibled(Me.lblNotSupportOddLot, False)

            SetControlText(Me.TextBoxBudget, "0.00")
            SetControlText(Me.lblBudget, "0.00")

            Me.TextBoxPin.Text = pin

            ' A new order takes condition 0 when the snapped price is at or above the close and
            ' condition 1 below it. For example, 33.25 against a close of 33.00 selects 0.
            If Not doEdit Then
                If CDbl(PriceCur) >= CDbl(_closePrice) Then
                    cmbTradeConditionId.SelectedIndex = 0
                Else
                    cmbTradeConditionId.SelectedIndex = 1
                End If

            Else
                ' When editing, the condition follows _doMoreBuySell instead of the price.
                If _doMoreBuySell Then
                    cmbTradeConditionId.SelectedIndex = 0
                Else
                    cmbTradeConditionId.SelectedIndex = 1
                End If
                ' OldPrice is the snapped price and OldVol the edited volume. Both travel with
                ' every later duplicate-price check.
                OldPrice = CDbl(PriceCur)

                OldVol = CDec(VolEdit)
            End If

            ' The percent buttons are set up from whatever balances the fields hold now. They are
            ' set up again when the balance answer arrives through
            ' SetAccountInfoAfterGetCreditBalanceProcess.
            SetButtonPercentToDefault()

            ' The integer 0 stored in these String fields becomes "0". Clearing them before the
            ' request keeps an earlier account's figures from being used.
            strOnHand = 0
            strCreditBalance = 0
            strCreditBalanceInfo = ""
            Dim strAccountID As String = Me.ComboBoxAccountID.Text.Trim
            ' Asks for the balance of the account selected above on the chart's active symbol.
            ' This form always passes False for isNvdr.
            RaiseEvent GetCreditBalance(strAccountID, mainChart.ActiveChart.ActiveSymbol, False)

            ' Must come from the chart before the user can submit, because btnOK_Click compares
            ' volumes with intBoardLot.
            intBoardLot = Convert.ToInt32(mainChart.ActiveChart.BoardLot)

            If doEdit Then
                ' Setting Text raises TextBoxVolume_TextChanged, which recomputes the budget from
                ' the price already in the box and reformats the volume.
                Me.TextBoxVolume.Text = VolEdit
                Me.CheckBoxEnabled.Checked = doEnabled
            Else
                SetControlText(Me.TextBoxBudget, "0.00")
                SetControlText(Me.lblBudget, "0.00")
                SetControlText(Me.TextBoxVolume, "0")

            End If

            ' Warns early when the enabled box is ticked but no PIN is filled in. Exit Sub still
            ' runs the Finally block, so bLoaded becomes True.
            If Me.CheckBoxEnabled.Checked AndAlso Me.TextBoxPin.Text.Trim = "" Then
                Me.TextBoxPin.Select()
                SetControlText(Me.lblErrorMsg, "Please input your pincode!!!")
                Exit Sub
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        Finally
            bLoaded = True
        End Try
    End Sub
    ''' <summary>
    ''' Copies the balances from mainChart into the fields, clears warnings, and for a new order
    ''' resets budget and volume. It then paints the side-specific caption and the OK button. Both
    ''' sides make the budget box read-only.
    ''' </summary>
    Private Sub SetTradeLineOrderTypeInfoProcess()
        Dim oColor_Back As System.Drawing.Color = System.Drawing.Color.Red
        Dim oColor_Fore As System.Drawing.Color = System.Drawing.Color.White
        Try
            ' The strings from the chart are converted with CDec further down. A non-numeric value
            ' is reported through SendErrorMsg, and the remaining lines of this method are
            ' skipped.
            strCreditBalance = mainChart.strCreditBalance
            strOnHand = mainChart.strVolOnhand
            strCreditBalanceInfo = mainChart.strCreditBalanceInfo

            SetControlVisibled(Me.lblNotSupportOddLot, False)
            SetControlText(Me.lblErrorMsg, "")

            SetControlBackColor(TextBoxVolume, txtVolBgColorNormal.BackColor)
            SetControlBackColor(TextBoxPin, txtVolBgColorNormal.BackColor)
            SetControlBackColor(Me.TextBoxPrice, txtPriceBgColorNormal.BackColor)

            ' For an edit the existing volume and budget stay, so reopening the side does not wipe
            ' the order being changed.
            If Not doEdit Then
                SetControlText(Me.TextBoxBudget, "0.00")
                SetControlText(Me.lblBudget, "0.00")
                SetControlText(TextBoxVolume, "0")
            End If

            Select Case strSide
                Case "B"
                    oColor_Back = oBackColorBuy
                    oColor_Fore = oForeColorBuy
                    ' A buy shows the cash balance to two decimals, while a sell shows holdings as
                    ' a whole volume.
                    SetControlText(Me.lblAvailableInformationNumber, CDec(strCreditBalance).ToString("#,##0.00") + " THB")
                    SetControlText(Me.lblAvailableInformation, "Available Balance THB:")
                    SetControlText(Me.btnOK, "BUY")
                    SetControlBackColor(Me.btnOK, oBackColorBuy)
                    SetControlForeColor(Me.btnOK, oForeColorBuy)

                    SetControlTextboxReadOnly(Me.TextBoxBudget, True)
                Case "S"
                    oColor_Back = oBackColorSell
                    oColor_Fore = oForeColorSell
                    SetControlText(Me.lblAvailableInformationNumber, CDec(strOnHand).ToString("#,##0") + " VOLUME")
                    SetControlText(Me.lblAvailableInformation, "Available In Port:")
                    SetControlText(Me.btnOK, "SELL")
                    SetControlBackColor(Me.btnOK, oBackColorSell)
                    SetControlForeColor(Me.btnOK, oForeColorSell)
                    SetControlTextboxReadOnly(Me.TextBoxBudget, True)
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Allows digits, Backspace and Enter only, and Enter submits through btnOK_Click. Any other
    ''' key is swallowed by e.Handled, so a decimal point cannot be typed as a volume.
    ''' </summary>
    Private Sub txtTextBoxIntegerOnly_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxVolume.KeyPress
        Try
            ' Keys.Back and Keys.Enter convert to the backspace and carriage-return characters
            ' that KeyChar reports.
            Dim cValidArray() As Char = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, Convert.ToChar(Keys.Back), Convert.ToChar(Keys.Enter)}

            If Array.IndexOf(cValidArray, e.KeyChar) <> -1 Then
                'Data in cValidArray
                If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                    btnOK_Click(btnOK, Nothing)
                End If
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the volume filter, plus a decimal point. Enter submits here too.
    ''' </summary>
    Private Sub txtTextBoxIntegerAndPoint_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxPrice.KeyPress
        Try
            Dim cValidArray() As Char = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, Convert.ToChar(Keys.Back), Convert.ToChar(Keys.Enter)}

            If Array.IndexOf(cValidArray, e.KeyChar) <> -1 Then
                'Data in cValidArray
                If e.KeyChar = "."c Then
                    ' Rejects a second point anywhere in the text. Because the whole text is
                    ' checked, this also blocks typing a point over a selected point.
                    If TextBoxPrice.Text.IndexOf("."c) <> -1 Then
                        e.Handled = True
                    End If
                Else
                    e.Handled = False
                End If

                If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                    btnOK_Click(btnOK, Nothing)
                End If
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Only the first two statements of the body are needed in order: InitializeComponent must run
    ''' before any control is touched. The price is then snapped to the price step of its band, the
    ''' same bands that CalculateSpread steps by. The string _PriceCur is compared with numbers
    ''' through late conversion, so it must hold numeric text.
    ''' </summary>
    Public Sub New(ByVal _AccountID As String, ByVal _PriceCur As String, ByVal _mainChart As StockChart, ByVal volOnhand As String, ByVal closePrice As Double, ByVal strTempSide As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AccountID = _AccountID
        mainChart = _mainChart
        Vonhand = volOnhand
        ' Each new form starts with the PIN unverified on the shared chart, so btnOK_Click passes
        ' only after a fresh verifyPin answer.
        mainChart.booPIN = False
        strSide = strTempSide
        Try
            ' Below 2 the step is 0.01, so plain rounding to two decimals is enough, for example
            ' 1.234 becomes 1.23.
            If _PriceCur < 2 Then
                _PriceCur = Math.Round(CDbl(_PriceCur), 2)
            ElseIf _PriceCur >= 2 AndAlso _PriceCur < 5 Then
                ' Ticks of 0.02. After rounding, an odd second decimal raises the price by 0.01,
                ' e.g. 3.47 becomes 3.48 and 3.99 becomes 4.00. This needs two digits after
                ' the point in the rounded text.
                Dim arrPriceParts() = Split(CStr(Math.Round(CDbl(_PriceCur), 2)), ".", -1, CompareMethod.Text)
                If CInt(arrPriceParts(1).Substring(1, 1)) = 1 OrElse CInt(arrPriceParts(1).Substring(1, 1)) = 3 OrElse CInt(arrPriceParts(1).Substring(1, 1)) = 5 OrElse CInt(arrPriceParts(1).Substring(1, 1)) = 7 OrElse CInt(arrPriceParts(1).Substring(1, 1)) = 9 Then
                    _PriceCur = Math.Round(CDbl(arrPriceParts(0) & "." & arrPriceParts(1)) + 0.01, 2)
                End If
                _PriceCur = Math.Round(CDbl(_PriceCur), 2)
            ElseIf _PriceCur >= 5 AndAlso _PriceCur < 10 Then
                ' Step 0.05. A second decimal of 0 to 3 rounds down to x0, 4 to 6 becomes x5, and
                ' 7 to 9 moves up to the next tenth. For example 7.42 becomes 7.40, 7.43 becomes
                ' 7.45 and 7.48 becomes 7.50.
                Dim arrPriceParts() = Split(CDbl(_PriceCur).ToString("0.00"), ".", -1, CompareMethod.Text)
                If arrPriceParts(1).Substring(1, 1) > 3 AndAlso arrPriceParts(1).Substring(1, 1) < 7 Then
                    _PriceCur = arrPriceParts(0) & "." & arrPriceParts(1).Substring(0, 1) & "5"
                ElseIf arrPriceParts(1).Substring(1, 1) <= 3 Then
                    _PriceCur = arrPriceParts(0) & "." & arrPriceParts(1).Substring(0, 1) & "0"
                ElseIf arrPriceParts(1).Substring(1, 1) >= 7 Then
                    _PriceCur = Math.Round(CDbl(arrPriceParts(0) & "." & arrPriceParts(1).Substring(0, 1)) + 0.1, 2)
                Else
                    _PriceCur = arrPriceParts(0) & "." & arrPriceParts(1).Substring(0, 1) & "0"
                End If
            ElseIf _PriceCur >= 10 AndAlso _PriceCur < 25 Then
                ' Step 0.10. A second decimal below 5 is dropped, and 5 or more raises the tenth
                ' by one. For example 12.34 becomes 12.30 and 12.36 becomes 12.40. Like the band
                ' above, this reads a second digit from the CStr text.
                Dim arrPriceParts() = Split(CStr(Math.Round(CDbl(_PriceCur), 2)), ".", -1, CompareMethod.Text)
                If CDbl(arrPriceParts(1).Substring(1, 1)) < 5 Then
                    _PriceCur = arrPriceParts(0) & "." & arrPriceParts(1).Substring(0, 1) & "0"
                ElseIf CDbl(arrPriceParts(1).Substring(1, 1)) >= 5 Then
                    ' A tenth of 9 carries into the whole number, for example 12.96 becomes 13.00.
                    If CDbl(arrPriceParts(1).Substring(0, 1)) = 9 Then
                        _PriceCur = CDbl(arrPriceParts(0)) + 1 & "." & "00"
                    Else
                        _PriceCur = arrPriceParts(0) & "." & CDbl((arrPriceParts(1).Substring(0, 1)) + 1) & "0"
                    End If

                End If
            ElseIf _PriceCur >= 25 AndAlso _PriceCur < 100 Then
                ' Step 0.25, with the two decimals compared as a number. Up to 13 gives .00, up to
                ' 33 gives .25, up to 63 gives .50, up to 83 gives .75, and above that the next
                ' whole number. For example 33.30 becomes 33.25 and 33.90 becomes 34.00.
                Dim arrPriceParts() = Split(CDbl(_PriceCur).ToString("0.00"), ".", -1, CompareMethod.Text)
                If arrPriceParts(1) <= 13 Then
                    _PriceCur = arrPriceParts(0) & "." & "00"
                ElseIf arrPriceParts(1) > 13 AndAlso arrPriceParts(1) <= 33 Then
                    _PriceCur = arrPriceParts(0) & "." & "25"
                ElseIf arrPriceParts(1) > 33 AndAlso arrPriceParts(1) <= 63 Then
                    _PriceCur = arrPriceParts(0) & "." & "50"
                ElseIf arrPriceParts(1) > 63 AndAlso arrPriceParts(1) <= 83 Then
                    _PriceCur = arrPriceParts(0) & "." & "75"
                Else
                    _PriceCur = CInt(arrPriceParts(0)) + 1 & "." & "00"
                End If
            ElseIf _PriceCur >= 100 AndAlso _PriceCur < 200 Then
                ' Step 0.50. Up to 24 hundredths gives .00, up to 74 gives .50, and above that the
                ' next whole number. For example 150.30 becomes 150.50 and 150.80 becomes 151.00.
                Dim arrPriceParts() = Split(CDbl(_PriceCur).ToString("0.00"), ".", -1, CompareMethod.Text)
                If arrPriceParts(1) <= 24 Then
                    _PriceCur = arrPriceParts(0) & "." & "00"
                ElseIf arrPriceParts(1) > 24 AndAlso arrPriceParts(1) <= 74 Then
                    _PriceCur = arrPriceParts(0) & "." & "50"
                ElseIf arrPriceParts(1) > 74 Then
                    _PriceCur = CInt(arrPriceParts(0)) + 1 & "." & "00"
                End If
            ElseIf _PriceCur >= 200 AndAlso _PriceCur < 400 Then
                ' Step 1. The decimals are cut off rather than rounded, so 250.90 becomes 250.00.
                Dim arrPriceParts() = Split(CDbl(_PriceCur).ToString("0.00"), ".", -1, CompareMethod.Text)
                _PriceCur = arrPriceParts(0) & "." & "00"
            ElseIf _PriceCur >= 400 Then
                ' Step 2. The decimals are cut off, and then an odd whole number is raised by one.
                ' For example 401.60 gives "401.00", which becomes 402, while 402.90 becomes
                ' 402.00.
                Dim arrPriceParts() = Split(CDbl(_PriceCur).ToString("0.00"), ".", -1, CompareMethod.Text)
                _PriceCur = arrPriceParts(0) & "." & "00"
                If _PriceCur Mod 2 <> 0 Then
                    _PriceCur = Math.Round(CDbl(_PriceCur), 2) + 1
                End If
            End If
        Catch ex As Exception
            ' When a conversion fails, the price keeps whatever value it had when the exception
            ' was thrown.
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

        ' Stored as text. The Double results of the branches above become strings here, and
        ' _closePrice below does the same.
        Me.PriceCur = _PriceCur
        Me._closePrice = closePrice
    End Sub
#Region "Function"
    ''' <summary>
    ''' Moves the price box one tick up (spreadUPDown = 1) or down (0). It then keeps volume and
    ''' budget in step, either by re-running the selected percent button or by recomputing the
    ''' budget as price times volume.
    ''' </summary>
    Private Sub CalculateSpread(ByVal temp_price As String, ByVal spreadUPDown As Integer)
        Dim arrTemp_price() As String = Nothing
        Dim price As String = ""
        Dim decBudget As Decimal = 0
        Dim dblSpread As Double = 0
        Dim dblPrice As Double = 0
        Dim bIsButtonPercent As Boolean = False

        Try
            ' An empty or non-numeric price counts as 0, so Up then gives 0.01, and Down stays at
            ' 0 because of the clamp below.
            If temp_price Is Nothing Then temp_price = ""
            temp_price = temp_price.Trim
            If temp_price <> "" AndAlso IsNumeric(temp_price) Then
                dblPrice = Convert.ToDouble(temp_price)
            End If
            ' Up uses bands that include their lower bound, and Down uses bands that include their
            ' upper bound, so at a boundary the step matches the band being entered. From 5.00, Up
            ' uses 0.05 to reach 5.05, while Down uses 0.02 to reach 4.98.
            If spreadUPDown = 1 Then
                If dblPrice < 2 Then
                    dblSpread = 0.01
                ElseIf (dblPrice >= 2 AndAlso dblPrice < 5) Then
                    dblSpread = 0.02
                ElseIf (dblPrice >= 5 AndAlso dblPrice < 10) Then
                    dblSpread = 0.05
                ElseIf (dblPrice >= 10 AndAlso dblPrice < 25) Then
                    dblSpread = 0.1
                ElseIf (dblPrice >= 25 AndAlso dblPrice < 100) Then
                    dblSpread = 0.25
                ElseIf (dblPrice >= 100 AndAlso dblPrice < 200) Then
                    dblSpread = 0.5
                ElseIf (dblPrice >= 200 AndAlso dblPrice < 400) Then
                    dblSpread = 1
                ElseIf dblPrice >= 400 Then
                    dblSpread = 2
                End If
            Else
                If dblPrice <= 2 Then
                    dblSpread = 0.01
                ElseIf (dblPrice > 2 AndAlso dblPrice <= 5) Then
                    dblSpread = 0.02
                ElseIf (dblPrice > 5 AndAlso dblPrice <= 10) Then
                    dblSpread = 0.05
                ElseIf (dblPrice > 10 AndAlso dblPrice <= 25) Then
                    dblSpread = 0.1
                ElseIf (dblPrice > 25 AndAlso dblPrice <= 100) Then
                    dblSpread = 0.25
                ElseIf (dblPrice > 100 AndAlso dblPrice <= 200) Then
                    dblSpread = 0.5
                ElseIf (dblPrice > 200 AndAlso dblPrice <= 400) Then
                    dblSpread = 1
                ElseIf dblPrice > 400 Then
                    dblSpread = 2
                End If
            End If
            If spreadUPDown = 1 Then
                dblPrice = dblPrice + dblSpread
            ElseIf spreadUPDown = 0 Then
                dblPrice = dblPrice - dblSpread
            End If
            If dblPrice <= 0 Then dblPrice = 0
            ' The guard keeps TextBoxPrice_TextChanged out of this write, because the
            ' recomputation is done here. The Finally block clears it, even after the Exit Sub
            ' below.
            bPriceTextChangeFromSetting = True
            Me.TextBoxPrice.Text = dblPrice.ToString("#,##0.00")
            ' Percent buttons are tested from 100 down, and the first highlighted one is re-run so
            ' that volume and budget follow the new price.
            If btn100Percent.BackColor = oBackColorBuy OrElse btn100Percent.BackColor = oBackColorSell Then
                btnPercent_Click(btn100Percent, Nothing)
                bIsButtonPercent = True
            ElseIf btn75Percent.BackColor = oBackColorBuy OrElse btn75Percent.BackColor = oBackColorSell Then
                btnPercent_Click(btn75Percent, Nothing)
                bIsButtonPercent = True
            ElseIf btn50Percent.BackColor = oBackColorBuy OrElse btn50Percent.BackColor = oBackColorSell Then
                btnPercent_Click(btn50Percent, Nothing)
                bIsButtonPercent = True
            ElseIf btn25Percent.BackColor = oBackColorBuy OrElse btn25Percent.BackColor = oBackColorSell Then
                btnPercent_Click(btn25Percent, Nothing)
                bIsButtonPercent = True
            End If

            If Not bIsButtonPercent Then
                ' Without a selected percent, budget = price × volume, for example 33.50 × 300 =
                ' 10,050.00. This writes the budget box outside the three budget guards, so
                ' TextBoxBudget_TextChanged then recomputes the volume from it.
                decBudget = CDec(dblPrice * CDec(TextBoxVolume.Text))
                SetControlText(TextBoxBudget, decBudget.ToString("#,##0.00"))
                SetControlText(lblBudget, decBudget.ToString("#,##0.00"))
            End If

            Exit Sub

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        Finally
            bPriceTextChangeFromSetting = False
        End Try
    End Sub

    Private Sub btnUpPrice_Click(sender As System.Object, e As System.EventArgs) Handles btnUpPrice.Click
        Try
            CalculateSpread(Me.TextBoxPrice.Text.Trim, 1)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Sub btnDownPrice_Click(sender As System.Object, e As System.EventArgs) Handles btnDownPrice.Click
        Try
            CalculateSpread(Me.TextBoxPrice.Text.Trim, 0)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the highlight that marks the selected percent button, then sets which buttons may be
    ''' used. Callers run it whenever the balance, side or a typed value changes.
    ''' </summary>
    Private Sub SetButtonPercentToDefault()
        ' Uses btn25Percent's font name and size with a Regular style, so a bold highlight left on
        ' any button is undone.
        Dim oFontDefault As New Font(btn25Percent.Font.Name, btn25Percent.Font.Size, FontStyle.Regular)
        Try

            SetControlBackColor(btn25Percent, SystemColors.Control)
            SetControlBackColor(btn50Percent, SystemColors.Control)
            SetControlBackColor(btn75Percent, SystemColors.Control)
            SetControlBackColor(btn100Percent, SystemColors.Control)
            SetControlForeColor(btn25Percent, Color.FromArgb(&H40, &H40, &H40))
            SetControlForeColor(btn50Percent, Color.FromArgb(&H40, &H40, &H40))
            SetControlForeColor(btn75Percent, Color.FromArgb(&H40, &H40, &H40))
            SetControlForeColor(btn100Percent, Color.FromArgb(&H40, &H40, &H40))
            SetControlFont(btn25Percent, oFontDefault)
            SetControlFont(btn50Percent, oFontDefault)
            SetControlFont(btn75Percent, oFontDefault)
            SetControlFont(btn100Percent, oFontDefault)

            ' For a sell, a button is enabled only when that share of holdings is at least 100
            ' shares. Holding 300 enables 50% (150), 75% (225) and 100% (300) but not 25% (75).
            If strSide = "S" Then
                SetControlEnabled(Me.btn25Percent, False)
                SetControlEnabled(Me.btn50Percent, False)
                SetControlEnabled(Me.btn75Percent, False)
                SetControlEnabled(Me.btn100Percent, False)
                Dim decBudget As Decimal = GetPercentValue(CDec(strOnHand), 25)
                If decBudget >= 100 Then
                    SetControlEnabled(Me.btn25Percent, True)
                End If
                decBudget = GetPercentValue(CDec(strOnHand), 50)
                If decBudget >= 100 Then
                    SetControlEnabled(Me.btn50Percent, True)
                End If
                decBudget = GetPercentValue(CDec(strOnHand), 75)
                If decBudget >= 100 Then
                    SetControlEnabled(Me.btn75Percent, True)
                End If
                decBudget = GetPercentValue(CDec(strOnHand), 100)
                If decBudget >= 100 Then
                    SetControlEnabled(Me.btn100Percent, True)
                End If
            Else
                SetControlEnabled(Me.btn25Percent, False)
                SetControlEnabled(Me.btn50Percent, False)
                SetControlEnabled(Me.btn75Percent, False)
                SetControlEnabled(Me.btn100Percent, False)
                ' For a buy, all four buttons depend on one test: a balance above zero.
                If CDec(strCreditBalance) > 0 Then
                    SetControlEnabled(Me.btn25Percent, True)
                    SetControlEnabled(Me.btn50Percent, True)
                    SetControlEnabled(Me.btn75Percent, True)
                    SetControlEnabled(Me.btn100Percent, True)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Enter submits even though the budget box is read-only, because a read-only TextBox still
    ''' raises KeyPress.
    ''' </summary>
    Private Sub TextBoxBudget_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxBudget.KeyPress
        Try
            If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                btnOK_Click(btnOK, Nothing)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Works out the volume from a budget. It also runs when code writes the budget outside the
    ''' three guards, for example in CalculateSpread, TextBoxPrice_TextChanged or an account change,
    ''' and each such run resets the percent buttons.
    ''' </summary>
    Private Sub TextBoxBudget_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxBudget.TextChanged
        If bTextChangedFromBudget Then Exit Sub
        If bTextChangedFromVolume Then Exit Sub
        If bTextChangedFromPercent Then Exit Sub

        Dim mystrTxt As String = ""
        Dim arrmystrTxt() As String = Nothing

        Dim strTempBudget As String = ""
        Dim decBudget As Decimal = 0
        Dim decVolume As Decimal = 0
        Try
            mystrTxt = Me.TextBoxBudget.Text.Trim()
            If mystrTxt <> "" Then
                bTextChangedFromBudget = True
                SetButtonPercentToDefault()
                ' A budget that does not exceed the price gives volume 0, so "0.00" always clears
                ' the volume.
                If CDec(mystrTxt) > CDec(Me.TextBoxPrice.Text) Then

                    ' Example: 10,000 / 33.25 = 300.75, which is floored to 300.
                    strTempBudget = Convert.ToInt32(Math.Floor(CDec(mystrTxt) / CDec(Me.TextBoxPrice.Text.Trim))).ToString("#,##0")
                Else
                    strTempBudget = 0
                End If

                ' Cuts to whole hundreds by replacing the last two digits: 375 becomes 300 and
                ' 1,250 becomes 1,200. Values shorter than three digits, such as 75, are kept.
                If CDec(strTempBudget).ToString.Length >= 3 Then
                    strTempBudget = CDec(strTempBudget).ToString.Substring(0, CDec(strTempBudget).ToString.Length - 2) + "00"
                End If
                ' The volume handler returns at once because bTextChangedFromBudget is set, so it
                ' does not write the budget back.
                Call SetControlText(TextBoxVolume, CInt(strTempBudget).ToString("#,##0"))

                ' Regroups the whole part and keeps the typed decimals, for example "12500.5"
                ' becomes "12,500.5". CDec first removes any existing separators.
                If InStr(mystrTxt, ".", CompareMethod.Text) > 0 Then
                    mystrTxt = CDec(mystrTxt)
                    arrmystrTxt = Split(mystrTxt, ".", -1, CompareMethod.Text)
                    mystrTxt = CDec(arrmystrTxt(0)).ToString("#,##0") + "." + arrmystrTxt(1)
                Else
                    mystrTxt = CDec(mystrTxt).ToString("#,##0")
                End If

                ' Writing its own text raises this handler again, and the guard flag stops that
                ' second pass. The caret is moved to the end.
                CType(sender, TextBox).Text = mystrTxt
                CType(sender, TextBox).SelectionStart = mystrTxt.Length + 1
                CType(sender, TextBox).Focus()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        Finally
            bTextChangedFromBudget = False
        End Try
    End Sub

    ''' <summary>
    ''' Public entry for price updates and safe to call from any thread. The values passed in are
    ''' stored, but SetDisplayPriceInfo then reloads all four figures from mainChart, so the header
    ''' shows the chart's values.
    ''' </summary>
    Public Sub UpDatePrice(ByVal _Last As Double, ByVal _Chg As Double, ByVal _PChg As Double)
        Try
            dblLast = _Last
            dblChg = _Chg
            dblPChg = _PChg

            SetDisplayPriceInfo(False)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The initial tab follows strSide. In edit mode the other side's tab is removed so that the
    ''' side of an existing order cannot change, and only then are the side information and price
    ''' header painted.
    ''' </summary>
    Private Sub FormOredrList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If Me.strSide = "B" Then
                tcMainApp.SelectedIndex = 0
                If doEdit Then
                    tcMainApp.TabPages.RemoveAt(1)
                End If
            Else
                tcMainApp.SelectedIndex = 1
                If doEdit Then
                    tcMainApp.TabPages.RemoveAt(0)
                End If
            End If

            SetControlText(lblErrorMsg, "")
            SetTradeLineOrderTypeInfo()
            SetDisplayPriceInfo(True)
            ' Set only after the panels have been filled, so it stays False if the steps above
            ' throw.
            bIsDisplay = True
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True when the number's text has at least three characters and ends in "00". For example 300
    ''' gives True, 375 gives False, and 75 gives False because it is too short.
    ''' </summary>
    Private Function CheckLatest2DigitNumber(ByVal decTempRet As Decimal) As Boolean
        Dim bRet As Boolean = False

        Dim str2DigitCheck As String = ""
        Dim strTempVolume As String = ""
        Try
            strTempVolume = CStr(decTempRet)
            If strTempVolume.Length >= 3 Then
                str2DigitCheck = strTempVolume.Substring(strTempVolume.Length - 2, 2)
                If CDec(str2DigitCheck) <= 0 Then
                    bRet = True
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Re-entry guard for btnPercent_Click. The volume and budget TextChanged handlers return while
    ''' it is set.
    ''' </summary>
    Private bTextChangedFromPercent As Boolean = False

    ''' <summary>
    ''' Also called from code with e = Nothing. The percent comes from the button caption. A buy
    ''' takes that share of the cash balance, derives the volume and recomputes the budget from it;
    ''' a sell takes that share of holdings as the volume. The clicked button is then highlighted,
    ''' which marks it as the selected percent.
    ''' </summary>
    Private Sub btnPercent_Click(sender As System.Object, e As System.EventArgs) Handles btn25Percent.Click, btn50Percent.Click, btn75Percent.Click, btn100Percent.Click
        Dim mystrPercent As String = ""
        Dim decPercent As Decimal = 0
        Dim decBudget As Decimal = 0
        Dim decTotalAvailableBalance As Decimal = 0
        Dim decVolumeResult As Decimal = 0
        Dim decTempVolume As Decimal = 0
        Dim oFontDefault As New Font(btn25Percent.Font.Name, btn25Percent.Font.Size, FontStyle.Bold)
        Dim strTempVolume As String = ""

        Try
            bTextChangedFromPercent = True
            ' A caption such as "25%" gives 25. A caption that is empty after trimming leaves
            ' everything unchanged except the PIN focus.
            mystrPercent = Trim(CType(sender, Button).Text.Trim.Replace("%", ""))

            If mystrPercent <> "" Then
                decPercent = CDec(mystrPercent)

                ' At 100% the available amount is used as is, cents included, while the other
                ' percentages are floored to whole units.
                If decPercent = 100 Then
                    If strSide = "B" Then
                        decTotalAvailableBalance = CDec(strCreditBalance)
                    Else
                        decTotalAvailableBalance = CDec(strOnHand)
                    End If
                    decBudget = decTotalAvailableBalance
                Else
                    If strSide = "B" Then
                        decTotalAvailableBalance = CDec(strCreditBalance)
                    Else
                        decTotalAvailableBalance = CDec(strOnHand)
                    End If
                    decPercent = CDec(mystrPercent) / 100
                    ' Example: a balance of 12,500.75 at 25% gives Floor(3,125.1875) = 3,125.
                    decBudget = Math.Floor(decTotalAvailableBalance * decPercent)
                End If

                If strSide = "B" Then
                    strTempVolume = decBudget.ToString("#,##0.00")
                    TextBoxBudget.Text = strTempVolume
                    SetControlText(lblBudget, strTempVolume)
                Else
                    ' Sell example: 1,250 held at 75% gives Floor(937.5) = 937, which is cut to
                    ' 900.
                    strTempVolume = decBudget.ToString("#,##0")
                    If CDec(strTempVolume).ToString.Length >= 3 Then
                        If Not CheckLatest2DigitNumber(CDec(strTempVolume)) Then
                            strTempVolume = CDec(strTempVolume).ToString.Substring(0, CDec(strTempVolume).ToString.Length - 2) + "00"
                        End If
                    End If
                    TextBoxVolume.Text = CDec(strTempVolume).ToString("#,##0")
                End If
                ' Nothing assigned to a Decimal is 0.
                decTempVolume = Nothing
                If strSide = "B" Then
                    ' Buy example: a budget of 12,500 at price 33.25 gives 375.94, which is floored
                    ' to 375 and is cut to 300. A budget not above the price gives volume 0.
                    If decBudget > CDec(Me.TextBoxPrice.Text) Then
                        ' On the buy path, strTempVolume still holds the formatted budget text
                        ' written just above.
                        decTempVolume = Math.Floor(CDec(strTempVolume) / CDec(Me.TextBoxPrice.Text)).ToString("#,##0")

                    Else
                        decTempVolume = 0
                    End If

                    If decTempVolume.ToString.Length >= 3 Then
                        If Not CheckLatest2DigitNumber(decTempVolume) Then
                            decTempVolume = decTempVolume.ToString().Substring(0, decTempVolume.ToString.Length - 2) + "00"

                        End If
                    End If
                    ' Written while bTextChangedFromPercent is set, so TextBoxVolume_TextChanged
                    ' returns without resetting the buttons.
                    Call SetControlText(TextBoxVolume, CInt(decTempVolume).ToString("#,##0"))
                Else
                    ' For a sell the volume is read back from the box written above.
                    decTempVolume = CDec(TextBoxVolume.Text)
                End If

                ' The budget is rebuilt from the rounded volume, for example 900 × 33.25 =
                ' 29,925.00, so it no longer equals the chosen share of the balance.
                decVolumeResult = CInt(decTempVolume) * CDec(TextBoxPrice.Text)

                Call SetControlText(TextBoxBudget, decVolumeResult.ToString("#,##0.00"))
                Call SetControlText(lblBudget, decVolumeResult.ToString("#,##0.00"))

                ' Resetting all the buttons first ensures that only the clicked one carries the
                ' buy or sell back colour afterwards.
                SetButtonPercentToDefault()
                SetControlFont(CType(sender, Button), oFontDefault)
                If strSide = "B" Then
                    SetControlBackColor(CType(sender, Button), Me.oBackColorBuy)
                    SetControlForeColor(CType(sender, Button), Me.oForeColorBuy)
                Else
                    SetControlBackColor(CType(sender, Button), Me.oBackColorSell)
                    SetControlForeColor(CType(sender, Button), Me.oForeColorSell)
                End If
            End If

            TextBoxPin.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        Finally
            bTextChangedFromPercent = False
        End Try
    End Sub

    ''' <summary>
    ''' Ignored during Load. Afterwards it shows "Loading..." with zero figures and asks for the new
    ''' account's balance; the real values arrive through SetAccountInfoAfterGetCreditBalance.
    ''' </summary>
    Private Sub ComboBoxAccountID_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxAccountID.SelectedIndexChanged
        Try
            If bLoaded Then
                SetControlText(Me.lblAvailableInformation, "Loading...")
                SetControlText(Me.lblAvailableInformationNumber, "Loading...")
                SetControlText(Me.TextBoxBudget, "0.00")
                SetControlText(Me.TextBoxVolume, "0")
                SetControlText(Me.lblBudget, "0.00")
                ' Zeroing the fields before the request keeps the old account's balance from
                ' passing the buy checks in btnOK_Click.
                strOnHand = 0
                strCreditBalanceInfo = ""
                strCreditBalance = 0
                RaiseEvent GetCreditBalance(CType(sender, ComboBox).SelectedItem.ToString.Trim, mainChart.ActiveChart.ActiveSymbol, False)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Private Delegate Sub SetAccountInfoAfterGetCreditBalanceHandler()
    ''' <summary>
    ''' Public callback for the owner once the GetCreditBalance answer has been stored on mainChart.
    ''' It is safe to call from any thread.
    ''' </summary>
    Public Sub SetAccountInfoAfterGetCreditBalance()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetAccountInfoAfterGetCreditBalanceHandler(AddressOf SetAccountInfoAfterGetCreditBalanceProcess)
                Me.Invoke(d)
            Else
                SetAccountInfoAfterGetCreditBalanceProcess()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: SetTradeLineOrderTypeInfo copies the fresh balances into the fields, and
    ''' SetButtonPercentToDefault then enables buttons from them.
    ''' </summary>
    Private Sub SetAccountInfoAfterGetCreditBalanceProcess()
        Try
            SetTradeLineOrderTypeInfo()
            SetButtonPercentToDefault()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs when the user types a price. Code writes are skipped through
    ''' bPriceTextChangeFromSetting. A numeric price re-runs the selected percent button, or for a
    ''' buy with no selection sets budget = price × volume, and then regroups the text, for example
    ''' "1234.5" becomes "1,234.5".
    ''' </summary>
    Private Sub TextBoxPrice_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxPrice.TextChanged
        Dim mystrTxt As String = ""
        Dim arrmystrTxt() As String = Nothing
        Dim bIsButtonPercent As Boolean = False
        Dim decBudget As Decimal = 0
        Try
            If bPriceTextChangeFromSetting Then Exit Sub
            mystrTxt = CType(sender, TextBox).Text.Trim
            ' Text is never Nothing for a TextBox, so this line and the second Trim leave the
            ' value as it is.
            If mystrTxt Is Nothing Then mystrTxt = ""
            mystrTxt = mystrTxt.Trim
            If mystrTxt <> "" AndAlso IsNumeric(mystrTxt) Then
                If InStr(mystrTxt, ".", CompareMethod.Text) > 0 Then
                    arrmystrTxt = Split(mystrTxt, ".", -1, CompareMethod.Text)
                    mystrTxt = CDec(arrmystrTxt(0)).ToString("#,##0") + "." + arrmystrTxt(1)
                Else
                    mystrTxt = CDec(mystrTxt).ToString("#,##0")
                End If
                If btn100Percent.BackColor = oBackColorBuy OrElse btn100Percent.BackColor = oBackColorSell Then
                    btnPercent_Click(btn100Percent, Nothing)
                    bIsButtonPercent = True
                ElseIf btn75Percent.BackColor = oBackColorBuy OrElse btn75Percent.BackColor = oBackColorSell Then
                    btnPercent_Click(btn75Percent, Nothing)
                    bIsButtonPercent = True
                ElseIf btn50Percent.BackColor = oBackColorBuy OrElse btn50Percent.BackColor = oBackColorSell Then
                    btnPercent_Click(btn50Percent, Nothing)
                    bIsButtonPercent = True
                ElseIf btn25Percent.BackColor = oBackColorBuy OrElse btn25Percent.BackColor = oBackColorSell Then
                    btnPercent_Click(btn25Percent, Nothing)
                    bIsButtonPercent = True
                End If

                ' Without a selected percent, a sell gets no budget update from a price change.
                If Not bIsButtonPercent AndAlso strSide = "B" Then
                    decBudget = CDec(mystrTxt) * CDec(Me.TextBoxVolume.Text)
                    SetControlText(Me.TextBoxBudget, decBudget.ToString("#,##0.00"))
                    SetControlText(lblBudget, decBudget.ToString("#,##0.00"))
                End If

                ' Writing the regrouped text back raises this handler again, and that pass formats
                ' the text to the same string.
                CType(sender, TextBox).Text = mystrTxt
                CType(sender, TextBox).SelectionStart = mystrTxt.Length + 1
                CType(sender, TextBox).Focus()
            Else
                ' An empty or non-numeric price sets the budget to 0.00. That write also runs
                ' TextBoxBudget_TextChanged.
                SetControlText(Me.TextBoxBudget, decBudget.ToString("#,##0.00"))
                SetControlText(lblBudget, decBudget.ToString("#,##0.00"))

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private bTextChangedFromVolume As Boolean = False
    ''' <summary>
    ''' Text for the help message box, filled by Load through Me. because a local variable there
    ''' hides it.
    ''' </summary>
    Private strTradeOrderCond As String = ""
    ''' <summary>
    ''' Runs when the volume changes outside the budget and percent paths. It resets the percent
    ''' selection, sets budget = price × volume and regroups the volume. For example, price 33.25
    ''' and "1500" give a budget of 49,875.00 and a volume of "1,500".
    ''' </summary>
    Private Sub TextBoxVolume_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxVolume.TextChanged
        Dim mystrTxt As String = ""
        Dim decBudget As Decimal = 0

        If bTextChangedFromVolume Then Exit Sub
        If bTextChangedFromBudget Then Exit Sub
        If bTextChangedFromPercent Then Exit Sub
        Try
            mystrTxt = CType(sender, TextBox).Text
            If mystrTxt Is Nothing Then mystrTxt = ""
            mystrTxt = mystrTxt.Trim
            If mystrTxt <> "" AndAlso IsNumeric(mystrTxt) Then
                bTextChangedFromVolume = True
                SetButtonPercentToDefault()
                decBudget = CDec(Me.TextBoxPrice.Text.Trim) * CDec(mystrTxt)
                ' The budget handler returns at once because bTextChangedFromVolume is set, so the
                ' typed volume is not rounded to hundreds.
                SetControlText(Me.TextBoxBudget, decBudget.ToString("#,##0.00"))
                SetControlText(lblBudget, decBudget.ToString("#,##0.00"))


                mystrTxt = CDec(mystrTxt).ToString("#,##0")

                CType(sender, TextBox).Text = mystrTxt
                CType(sender, TextBox).SelectionStart = mystrTxt.Length + 1
                CType(sender, TextBox).Focus()
            Else
                ' The volume guard is not set on this path. With a positive price, the "0.00"
                ' budget write runs TextBoxBudget_TextChanged, which writes a volume of "0" back
                ' into the box.
                SetButtonPercentToDefault()
                SetControlText(Me.TextBoxBudget, "0.00")
                SetControlText(lblBudget, "0.00")
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        Finally
            bTextChangedFromVolume = False
        End Try
    End Sub

    ''' <summary>
    ''' The first tab means buy and any other tab means sell. The side information, the percent
    ''' buttons and the placement of the shared panel are then refreshed in that order.
    ''' </summary>
    Private Sub tcMainApp_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tcMainApp.SelectedIndexChanged
        Try
            If tcMainApp.SelectedIndex = 0 Then
                strSide = "B"
            Else
                strSide = "S"
            End If
            SetTradeLineOrderTypeInfo()
            SetButtonPercentToDefault()
            SwapPanelToTabControl()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A single pnlMainApp holds the inputs, so both tabs share the same controls and values. It is
    ''' removed from one page and added to the other to match strSide.
    ''' </summary>
    Private Sub SwapPanelToTabControlProcess()
        Try
            If Me.strSide = "B" Then
                tpSell.Controls.Remove(pnlMainApp)
                tpBuy.Controls.Add(pnlMainApp)
            Else
                tpBuy.Controls.Remove(pnlMainApp)
                tpSell.Controls.Add(pnlMainApp)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Private Sub TextBoxPin_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxPin.KeyPress
        Try
            ' Enter in the PIN box submits the order the same way as the OK button.
            If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                btnOK_Click(btnOK, Nothing)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the PIN and returns focus so that it can be typed again.
    ''' </summary>
    Private Sub pbDelete_Click(sender As System.Object, e As System.EventArgs) Handles pbDelete.Click
        Try
            TextBoxPin.Text = ""
            TextBoxPin.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the version with blank lines that Load stored in the strTradeOrderCond field.
    ''' </summary>
    Private Sub PpbHelpOnline_Click(sender As System.Object, e As System.EventArgs) Handles pbHelpOnline.Click
        MsgBox(strTradeOrderCond, MsgBoxStyle.Information, "Information")
    End Sub
#End Region


End Class
