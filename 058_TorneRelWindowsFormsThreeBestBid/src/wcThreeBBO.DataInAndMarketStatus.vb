' Handles incoming feed messages and market status for the bid/offer control, and redraws the
' affected cells of oGridList. DataIn is the entry point: it parses the text through oMsg. On "SC"
' messages it updates the market or order-book status, and on "3I" messages it maintains the class
' and market id tables. It then passes the same raw text on to DataInSet or DataInTfex according
' to m_BidOfferType. CheckMarketStatus switches the pre-open versus accumulated volume styles only
' when the stored status actually changes. InitialDisplayMP fills dictDisplayMP, which the "3I"
' branch reads; until it runs, the reset rules there find no entry and do nothing. Failures are
' reported through the SendErrorMsg event rather than thrown to the caller.
Option Strict On

Imports System.Web
Imports System.Web.Services
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Places the symbol autocomplete combo box over grid cell (2,1), gives it the configured font,
    ''' then shows and focuses it; does nothing until FlagGetWs is True.
    ''' </summary>
    Public Sub OnSpaceBar()
        If FlagGetWs = False Then Return

        Dim LeftCell As Double
        Dim TopCell As Double
        Dim myFont As Font
        ' A new Font is built on every call, so the previous one is disposed below to avoid piling
        ' up GDI handles.
        myFont = New Font(m_FontName, CSng(m_FontSize))
        Try
            ' Preloads the box with the current symbol list so the user edits the existing value.
            ComboBox_AutoComplete.Text = m_SymbolList
            LeftCell = Me.oGridList.GetCellLeft(2, 1)
            TopCell = Me.oGridList.GetCellTop(2, 1)
            Dim oldFont As Font = ComboBox_AutoComplete.Font
            ComboBox_AutoComplete.Font = myFont
            ' The old font is disposed only when it is not the parent's font, because a control
            ' without its own font shares the parent's, and disposing that instance would break
            ' the parent's drawing.
            If ComboBox_AutoComplete.Parent IsNot Nothing AndAlso oldFont IsNot ComboBox_AutoComplete.Parent.Font Then oldFont.Dispose()
            ComboBox_AutoComplete.Top = CInt(TopCell)
            ComboBox_AutoComplete.Left = CInt(LeftCell)
            ' Sizing the box to column 1 makes it cover exactly the symbol cell it replaces.
            ComboBox_AutoComplete.Width = oGridList.ColumnWidth(1)
            Call ShowComboBox()
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpaceBar ", ex.Message) ''''''' raise event
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while dictDisplayATOATC is empty. It uses the market-wide CurMarketStatus when
    ''' order-book state is unsupported or no symbol is loaded, and otherwise the per-symbol
    ''' OrderBookStateCode on o3BBO. In both cases a real change recomputes the pre-open time flag,
    ''' picks the volume style and reapplies all display styles.
    ''' </summary>
    Private Sub CheckMarketStatus(ByVal strTempStatus As String, Optional ByVal bForceReceiveData As Boolean = False)
        Try
            If dictDisplayATOATC.Count > 0 Then
                If bSupportOrderBookState = False OrElse o3BBO Is Nothing OrElse o3BBO.Symbol = "" Then
                    Dim strTempMarketStatus As String = ""
                    Dim strMarketStatus As String = ""

                    strTempMarketStatus = CurMarketStatus

                    CurMarketStatus = strTempStatus
                    ' CurMarketStatus is stored before this test, so it always holds the latest
                    ' value; a repeated identical status exits early and skips the restyling.
                    If strTempMarketStatus = CurMarketStatus Then Exit Sub

                    Dim bTempDisplayPoTime As Boolean = False
                    bTempDisplayPoTime = IsDisplayPoTime()
                    If bTempDisplayPoTime <> bDisplayPoTime Then
                        bDisplayPoTime = bTempDisplayPoTime
                    End If

                    ' In pre-open time the style moves to POVol only when DisplayPOVol is on,
                    ' otherwise it is left as it was; outside pre-open time it is forced to
                    ' AccVol.
                    If bTempDisplayPoTime = True Then
                        If DisplayPOVol = True Then
                            If ePOVolAccVolStyle <> enumPOVolAccVol.POVol Then
                                ePOVolAccVolStyle = enumPOVolAccVol.POVol
                            End If
                        End If
                        SetActivePOTime(True)
                    Else
                        If ePOVolAccVolStyle <> enumPOVolAccVol.AccVol Then
                            ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                        End If
                    End If

                    ' The background and volume styles are applied first, then the PO/PC and
                    ' ATO/ATC cells are rewritten, so the text is drawn with the styles just
                    ' chosen.
                    SetPoBgStyle()
                    SetPOVolAccVolStyle()
                    SetPOVolAccVolBgStyle()

                    SetDisplayPOPC()
                    SetDisplayATOATC()
                Else
                    '''''''''''''Fix 81Q140 3: Pre-Open Price Display Instead of 0
                    Dim strTempOrderBookState As String = ""
                    Dim strOrderBookState As String = ""
                    strTempOrderBookState = o3BBO.OrderBookStateCode
                    ' The status is overwritten only once o3BBO has received state from an SC
                    ' message, or when the caller forces it; DataIn never forces it, so before
                    ' that point the comparison below sees no change.
                    If o3BBO.ReceivedOrderBookStateFromSC OrElse bForceReceiveData Then
                        o3BBO.OrderBookStateCode = strTempStatus

                        ' IsOpenStatus is only ever set to True here; a later non-open state does
                        ' not clear it.
                        If dictCheckIsOpenStatus.ContainsKey(o3BBO.OrderBookStateCode) Then
                            o3BBO.IsOpenStatus = True
                        End If

                        RaiseEvent OrderBookStateChanged(o3BBO.OrderBookStateCode) '''''' raise event

                        o3BBO.RefreshTextMatrix(Me)
                    End If
                    ' Compares against the code captured before the overwrite, so the restyling
                    ' runs only when this message actually changed the order-book state.
                    If strTempOrderBookState <> o3BBO.OrderBookStateCode Then
                        Dim bTempDisplayPoTime As Boolean = False
                        bTempDisplayPoTime = IsDisplayPoTime()
                        If bTempDisplayPoTime <> bDisplayPoTime Then
                            bDisplayPoTime = bTempDisplayPoTime
                        End If

                        If bTempDisplayPoTime = True Then
                            If DisplayPOVol = True Then
                                If ePOVolAccVolStyle <> enumPOVolAccVol.POVol Then
                                    ePOVolAccVolStyle = enumPOVolAccVol.POVol
                                End If
                            End If
                            SetActivePOTime(True)
                        Else
                            If ePOVolAccVolStyle <> enumPOVolAccVol.AccVol Then
                                ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                            End If
                        End If

                        SetPoBgStyle()
                        SetPOVolAccVolStyle()
                        SetPOVolAccVolBgStyle()

                        SetDisplayPOPC()
                        SetDisplayATOATC()
                    End If
                    '''''''''''''Fix 81Q140 3: Pre-Open Price Display Instead of 0
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CheckMarketStatus ", ex.Message) ''''''' raise event
        End Try
    End Sub
    ''' <summary>
    ''' Lets other code report errors through the same SendErrorMsg event that this control's own
    ''' handlers use.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        ''''' raise event
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg) ''''''' raise event
    End Sub

    ''' <summary>
    ''' Resets the session statistics of the loaded symbol. This happens only for SET bid/offer mode
    ''' and only when the symbol is listed in oListOfSymbolDRx. Calls from a worker thread are
    ''' re-run synchronously on the UI thread through Invoke.
    ''' </summary>
    Private Sub ClearDRxSessionStat()
        Try
            If Me.InvokeRequired Then
                Dim d As New ClearDRxSessionStatHandler(AddressOf ClearDRxSessionStat)
                Me.Invoke(d, New Object() {})
            Else
                If BidOfferType = enumBidOfferType.BBOSet AndAlso SymbolList <> "" AndAlso oListOfSymbolDRx.Contains(SymbolList) AndAlso Not o3BBO Is Nothing Then
                    With o3BBO
                        ' Prev takes the last price so changes restart from it; for example a Last
                        ' of "12.50" gives Prev 12.5 and Chg "0". A non-numeric Last makes CDbl
                        ' throw, which leaves the remaining fields untouched and goes to the
                        ' Catch.
                        .Prev = CDbl(.Last)
                        .Chg = "0"
                        .PChg = "0"
                        .AccVal = 0
                        .AccVol = 0
                        .High = 0
                        .Low = 0
                        .Open = 0
                        .BuyVol = 0
                        .PBuyVol = 0
                        .SellVol = 0
                        .PSellVol = 0
                        .AtoCVol = 0
                        .PAtoCVol = 0
                        .Avg = 0
                        ' Only the traded statistics are zeroed; the depth volumes stay, so the
                        ' bid/offer percentages are recomputed from the current levels.
                        Call CalculatePBidOffVolGraph()
                    End With
                End If
            End If

        Catch ex As Exception
            ' Reported through DetectErrorMsg with the declaring type and method signature, not
            ' through the SendErrorMsg event.
            mdlFunction.DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Ignores empty text and any input while FlagGetWs is False. Messages of type "SC" and "3I"
    ''' get extra handling first, and then every message, those included, is routed by bid/offer
    ''' type.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            If Text = "" Then Exit Sub
            If FlagGetWs = False Then Exit Sub
            oMsg.DataInMsg(Text)
            Select Case oMsg.MsgType
                Case "SC"
                    ' CheckMarketStatus runs first. For SET, once SC state has been received, the
                    ' order-book code is set again and the event raised even if CheckMarketStatus
                    ' already applied the same value.
                    Call CheckMarketStatus(oMsg.GetValue(Message.SET_SC.State))
                    If BidOfferType = enumBidOfferType.BBOSet AndAlso (Not o3BBO Is Nothing) Then
                        If o3BBO.Symbol <> "" AndAlso o3BBO.ReceivedOrderBookStateFromSC Then
                            o3BBO.OrderBookStateCode = oMsg.GetValue(Message.SET_SC.State)
                            RaiseEvent OrderBookStateChanged(o3BBO.OrderBookStateCode)
                            o3BBO.RefreshTextMatrix(Me)
                        End If
                    End If
                ' The second comma field is split on semicolons. Field 0 is the id, field 1 the
                ' mapped value and field 3 the kind, "C" for class or "M" for market. A message
                ' without a comma makes Arr(1) throw, and that is reported by the outer Catch.
                Case "3I"
                    Dim arrDetail() As String
                    Dim Arr() As String = Split(Text, ",")
                    arrDetail = Split(Arr(1), ";")
                    Dim strClassId As String = ""
                    Dim strMarketId As String = ""
                    ' strClassId holds the current symbol's mapped value before this message
                    ' updates the tables, and strMarketId holds it after; comparing them shows
                    ' whether this message changed the mapping for the loaded TFEX symbol.
                    If BidOfferType = enumBidOfferType.BBOTfex Then
                        If o3BBO IsNot Nothing Then
                            If o3BBO.Symbol <> "" Then
                                ' The class id mapping is preferred, and the market id mapping is
                                ' used only when the class lookup yields nothing.
                                If (o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(o3BBO.InstrumentClassId)) Then
                                    strClassId = dictClassId(o3BBO.InstrumentClassId)
                                End If
                                If strClassId = "" AndAlso (o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o3BBO.MarketCodeId)) Then
                                    strClassId = dictMarketId(o3BBO.MarketCodeId)
                                End If
                            End If
                        End If
                    End If
                    ' Records with fewer than four fields, or with a kind other than "C" or "M",
                    ' leave both tables unchanged. An existing key is overwritten; for example
                    ' "A1; X ;;C" sets dictClassId("A1") to "X".
                    If arrDetail.Length > 3 Then
                        If arrDetail(3).Trim = "C" Then
                            If dictClassId.ContainsKey(arrDetail(0).Trim) Then
                                dictClassId(arrDetail(0).Trim) = arrDetail(1).Trim
                            Else
                                dictClassId.Add(arrDetail(0).Trim, arrDetail(1).Trim)
                            End If
                        ElseIf arrDetail(3).Trim = "M" Then
                            If dictMarketId.ContainsKey(arrDetail(0).Trim) Then
                                dictMarketId(arrDetail(0).Trim) = arrDetail(1).Trim
                            Else
                                dictMarketId.Add(arrDetail(0).Trim, arrDetail(1).Trim)
                            End If
                        End If
                    End If
                    If BidOfferType = enumBidOfferType.BBOTfex Then
                        If o3BBO IsNot Nothing Then
                            If o3BBO.Symbol <> "" Then
                                If (o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(o3BBO.InstrumentClassId)) Then
                                    strMarketId = dictClassId(o3BBO.InstrumentClassId)
                                End If
                                If strMarketId = "" AndAlso (o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o3BBO.MarketCodeId)) Then
                                    strMarketId = dictMarketId(o3BBO.MarketCodeId)
                                End If
                            End If
                        End If
                        ' When the mapping changed, the new value is looked up in dictDisplayMP.
                        ' ResetPO shows PO as "N/A" and ClearDeals zeroes Deals, and the row is
                        ' redrawn only if one of them applied. SetDisplayPOPC runs whether or not
                        ' a symbol is loaded.
                        If strClassId <> strMarketId Then
                            Dim bChanged As Boolean = False
                            If o3BBO IsNot Nothing Then
                                If o3BBO.Symbol <> "" AndAlso dictDisplayMP.ContainsKey(strMarketId) Then
                                    If dictDisplayMP(strMarketId).ResetPO = True Then
                                        o3BBO.PO = "N/A"
                                        bChanged = True
                                    End If
                                    If dictDisplayMP(strMarketId).ClearDeals = True Then
                                        o3BBO.Deals = 0
                                        bChanged = True
                                    End If
                                    If bChanged = True Then
                                        o3BBO.RefreshTextMatrix(Me)
                                    End If
                                End If
                            End If
                            SetDisplayPOPC()
                        End If
                    End If
            End Select
            ' Without a symbol list, status and table updates still happen above, but the
            ' per-market data handlers are skipped.
            If SymbolList = "" Then Exit Sub
            Select Case Me.m_BidOfferType
                Case enumBidOfferType.BBOSet
                    Call DataInSet(Text)
                Case enumBidOfferType.BBOTfex
                    Call DataInTfex(Text)
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message) ''''''' raise event
        End Try
    End Sub

    ''' <summary>
    ''' Sums bid and offer volumes over the first Parameter depth levels, capped at five, and stores
    ''' each side's share of the total as a percentage. For example, Parameter 2 with bid volumes
    ''' 100 and 100 and offer volumes 300 and 0 gives TotalVol 500, PBidVol 40 and POffVol 60.
    ''' </summary>
    Private Sub CalculatePBidOffVolGraph()
        Try
            If Not o3BBO Is Nothing Then
                Dim TotalBidVol As Double, TotalOffVol As Double
                With o3BBO
                    .TotalVol = 0
                    .PBidVol = 50
                    .POffVol = 50
                    If Me.Parameter >= 1 Then
                        .TotalVol += .BidVol1 + .OffVol1
                        TotalBidVol += .BidVol1
                        TotalOffVol += .OffVol1
                    End If
                    If Me.Parameter >= 2 Then
                        .TotalVol += .BidVol2 + .OffVol2
                        TotalBidVol += .BidVol2
                        TotalOffVol += .OffVol2
                    End If
                    If Me.Parameter >= 3 Then
                        .TotalVol += .BidVol3 + .OffVol3
                        TotalBidVol += .BidVol3
                        TotalOffVol += .OffVol3
                    End If
                    If Me.Parameter >= 4 Then
                        .TotalVol += .BidVol4 + .OffVol4
                        TotalBidVol += .BidVol4
                        TotalOffVol += .OffVol4
                    End If
                    If Me.Parameter >= 5 Then
                        .TotalVol += .BidVol5 + .OffVol5
                        TotalBidVol += .BidVol5
                        TotalOffVol += .OffVol5
                    End If

                    ' With no volume, or with Parameter below 1, the division is skipped and both
                    ' sides show an even 50/50 split instead of NaN.
                    If .TotalVol <> 0 Then
                        .PBidVol = TotalBidVol * 100 / .TotalVol
                        .POffVol = TotalOffVol * 100 / .TotalVol
                    Else
                        .PBidVol = 50
                        .POffVol = 50
                    End If
                End With
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CalculateTotalVol ", ex.Message) ''''''' raise event
        End Try
    End Sub

    ''' <summary>
    ''' Writes the ATO/ATC comparison for the best bid into cell (2,6) and for the best offer into
    ''' (2,7). Numeric results are formatted with the symbol's format string, and any other text is
    ''' shown as returned. The font colours come from the best prices themselves.
    ''' </summary>
    Private Sub SetDisplayATOATC()
        Try

            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                Dim strData As String = ""
                strData = CompareATOATC(ChkVal(o3BBO.Bid1), o3BBO.BidVol1)
                If IsNumeric(strData) Then
                    RefreshTextMatrix(2, 6, Format(CDbl(strData), o3BBO.oFormatString))
                Else
                    RefreshTextMatrix(2, 6, strData)
                End If
                strData = ""
                strData = CompareATOATC(ChkVal(o3BBO.Off1), o3BBO.OffVol1)
                If IsNumeric(strData) Then
                    RefreshTextMatrix(2, 7, Format(CDbl(strData), o3BBO.oFormatString))
                Else
                    RefreshTextMatrix(2, 7, strData)
                End If

                RefreshFontColor(2, 6, GetCheckColorComplete(o3BBO.Bid1))
                RefreshFontColor(2, 7, GetCheckColorComplete(o3BBO.Off1))
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayATOATC ", ex.Message) ''''''' raise event
        End Try

    End Sub

    ''' <summary>
    ''' Flashes a depth volume cell when that level's volume changes at whole-unit display
    ''' precision. Level n maps to grid row n+1, side "B" to column 5 and side "S" to column 8.
    ''' Levels above Parameter, levels outside 1 to 5 and other sides are ignored. Because formatted
    ''' strings are compared, 1000.4 against 1000.2 both read "1,000" and do not flash.
    ''' </summary>
    Private Sub DisplayFlashActiveVolumeSET(ByVal intLevel As Integer, ByVal strSide As String, ByVal dblNewBidOffVol As Double, ByVal dblOldBidOffVol As Double)
        Try
            If FlashBidOffVol = True Then
                colorBidOffVol = GetCompareBidOffVolColor(CStr(dblOldBidOffVol), CStr(dblNewBidOffVol))
                Select Case strSide
                    Case "B"
                        If intLevel = 1 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(2, 5, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 2 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(3, 5, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 3 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(4, 5, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 4 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(5, 5, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 5 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(6, 5, timeFlashActive, colorBidOffVol)
                        End If
                    Case "S"
                        If intLevel = 1 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(2, 8, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 2 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(3, 8, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 3 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(4, 8, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 4 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(5, 8, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 5 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(6, 8, timeFlashActive, colorBidOffVol)
                        End If
                End Select
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DisplayFlashActiveVolumeSET ", ex.Message) ''''''' raise event
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same level-to-row and side-to-column mapping and the same change test as the SET
    ''' variant, for TFEX depth updates.
    ''' </summary>
    Private Sub DisplayFlashActiveVolumeTFEX(ByVal intLevel As Integer, ByVal strSide As String, ByVal dblNewBidOffVol As Double, ByVal dblOldBidOffVol As Double)
        Try
            If FlashBidOffVol = True Then
                colorBidOffVol = GetCompareBidOffVolColor(CStr(dblOldBidOffVol), CStr(dblNewBidOffVol))
                Select Case strSide
                    Case "B"
                        If intLevel = 1 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(2, 5, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 2 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(3, 5, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 3 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(4, 5, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 4 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(5, 5, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 5 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(6, 5, timeFlashActive, colorBidOffVol)
                        End If
                    Case "S"
                        If intLevel = 1 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(2, 8, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 2 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(3, 8, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 3 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(4, 8, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 4 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(5, 8, timeFlashActive, colorBidOffVol)
                        ElseIf intLevel = 5 AndAlso Me.Parameter >= intLevel AndAlso dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                            oGridList.FlashActiveBidOffVol(6, 8, timeFlashActive, colorBidOffVol)
                        End If
                End Select
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DisplayFlashActiveVolumeTFEX ", ex.Message) ''''''' raise event
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds dictDisplayMP from "|"-separated records. Each record is split on ";" into market
    ''' status, name time, a reset-PO flag and a clear-deals flag, where only "1" means True. For
    ''' example "open;t1;1|close;t2;0;1" gives key "OPEN" with ResetPO True and key "CLOSE" with
    ''' ClearDeals True. A record with fewer than two fields, or more than 256 records overflowing
    ''' the Byte counter, throws and stops the parse, keeping the entries added so far.
    ''' </summary>
    Public Sub InitialDisplayMP(ByVal strRet As String)
        Try
            Dim strResults() As String
            Dim strResultsDetail() As String
            Dim i As Byte
            ' Clearing first makes each call replace the previous configuration rather than merge
            ' with it.
            dictDisplayMP.Clear()
            If strRet <> "" Then
                strResults = Split(strRet, "|")
                For i = 0 To CByte(strResults.Length - 1)
                    If strResults(i).Trim <> "" Then
                        strResultsDetail = Split(strResults(i), ";")
                        Dim aData As New clsItemATOATCMP
                        aData.MarketStatus = strResultsDetail(0).Trim.ToUpper
                        aData.NameTime = strResultsDetail(1).Trim.ToUpper
                        aData.ResetPO = False
                        ' The reset flag is optional, so a record with only two fields keeps
                        ' ResetPO False.
                        If strResultsDetail.Length >= 3 AndAlso strResultsDetail(2) <> "" AndAlso strResultsDetail(2).ToUpper.Trim = "1" Then
                            aData.ResetPO = True
                        End If
                        ' Any failure while reading the fourth field is swallowed, leaving
                        ' ClearDeals False so that the record is still added.
                        Try
                            aData.ClearDeals = False
                            If strResultsDetail.Length >= 4 AndAlso strResultsDetail(3).Trim <> "" AndAlso strResultsDetail(3).ToUpper.Trim = "1" Then
                                aData.ClearDeals = True
                            End If
                        Catch ex As Exception

                        End Try

                        ' Keys are upper-cased statuses, and for a duplicate status the first
                        ' record wins.
                        If Not dictDisplayMP.ContainsKey(aData.MarketStatus) Then
                            dictDisplayMP.Add(aData.MarketStatus, aData)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialDisplayMP ", ex.Message) ''''''' raise event
        End Try
    End Sub

    ''' <summary>
    ''' Normalises a comma-separated list by trimming each item, dropping empty ones and rejoining
    ''' them with single commas. Nothing becomes "", and for example " A, ,B ," becomes "A,B".
    ''' </summary>
    Public Function CheckDisplayFlag(ByVal strRet As String) As String
        If strRet Is Nothing Then strRet = ""
        strRet = strRet.Trim
        If strRet <> "" Then
            Dim strResults() As String
            strResults = Nothing
            ' A limit of -1 means no limit on the number of pieces; the text comparison mode has
            ' no effect on a comma delimiter.
            strResults = Split(strRet, ",", -1, CompareMethod.Text)
            strRet = ""
            For iCount As Integer = 0 To UBound(strResults)
                If strResults(iCount).Trim <> "" Then
                    If strRet <> "" Then strRet &= ","
                    strRet &= strResults(iCount).Trim
                End If
            Next
        End If
        strRet = strRet.Trim
        Return strRet
    End Function
End Class
