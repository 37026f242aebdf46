' Takes raw broadcast text for the three-best-bid/offer control and turns it into state changes
' and grid updates. DataIn has oMsg parse each message and then branches on its type. SC messages
' go through CheckMarketStatus, which switches the PO and accumulated-volume display styles when
' the market or order-book state changes. 3I messages update the dictClassId and dictMarketId
' lookups, and can reset PO or deals through the rules that InitialDisplayMP loaded into
' dictDisplayMP. After that, DataIn hands the text to DataInSet or DataInTfex. The remaining
' helpers compute the bid/offer volume split, write the ATO/ATC cells in row 18 and flash changed
' volume cells, all on the shared o3BBO and oGridList.
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcThreeBBO
    Inherits UserControl

#Region " Variable "

    ''' <summary>
    ''' Raised with o3BBO's order-book state code each time an SC message writes that code, from
    ''' either CheckMarketStatus or DataIn.
    ''' </summary>
    Public Event OrderBookStateChanged As OrderBookStateChangedEventHandler

#End Region

    ''' <summary>
    ''' Lays the autocomplete combo box over grid cell (2,1), sized to column 1 and prefilled with
    ''' the current symbol list, then focuses it. Nothing happens until FlagGetWs is True. Errors
    ''' are reported through SendErrorMsg rather than the log.
    ''' </summary>
    Public Sub OnSpaceBar()
        If FlagGetWs = False Then
            Exit Sub
        End If
        ' A new Font is built on every call; the one it replaces is disposed below.
        Dim ftsymbol As Font = New Font(m_FontName, m_FontSize)
        Dim oleft, otop As Double

        Try
            ComboBox_AutoComplete.Text = m_SymbolList
            oleft = oGridList.GetCellLeft(2, 1)
            otop = oGridList.GetCellTop(2, 1)
            Dim oldFont As Font = ComboBox_AutoComplete.Font
            ComboBox_AutoComplete.Font = ftsymbol
            ' The old font is disposed only when it is not the very object the parent uses,
            ' because a control that inherits its parent's font shares that object. With no
            ' parent, the old font is left alone.
            If ComboBox_AutoComplete.Parent IsNot Nothing AndAlso oldFont IsNot ComboBox_AutoComplete.Parent.Font Then oldFont.Dispose()
            ' The grid returns Double coordinates; CInt rounds them to whole pixels.
            ComboBox_AutoComplete.Top = CInt(otop)
            ComboBox_AutoComplete.Left = CInt(oleft)
            ComboBox_AutoComplete.Width = oGridList.ColumnWidth(1)
            Call ShowComboBox()
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpaceBar ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Has two paths. Without order-book-state support or a loaded symbol, the change is tracked in
    ''' the control-wide CurMarketStatus. Otherwise it is tracked in o3BBO.OrderBookStateCode, which
    ''' is overwritten only when the symbol accepts SC states or bForceReceiveData is True. Either
    ''' way the PO styling is recomputed only when the stored code actually changed.
    ''' </summary>
    Private Sub CheckMarketStatus(ByVal strTempStatus As String, Optional ByVal bForceReceiveData As Boolean = False)
        Try
            ' When dictDisplayATOATC is empty the whole method is skipped, and even
            ' CurMarketStatus keeps its old value.
            If dictDisplayATOATC.Count > 0 Then
                If Not bSupportOrderBookState OrElse o3BBO Is Nothing OrElse o3BBO.Symbol = "" Then

                    Dim strTempStage As String = ""
                    Dim bShowPo As Boolean = False

                    strTempStage = CurMarketStatus
                    ' The new status is stored before the comparison, so CurMarketStatus always
                    ' ends up holding the latest value, even when the method returns early.
                    CurMarketStatus = strTempStatus

                    If strTempStage = CurMarketStatus Then
                        Exit Sub
                    End If

                    ' bDisplayPoTime keeps the last result of IsDisplayPoTime for code that reads
                    ' it later.
                    bShowPo = IsDisplayPoTime()
                    If bShowPo <> bDisplayPoTime Then
                        bDisplayPoTime = bShowPo
                    End If

                    ' When PO time shows and DisplayPOVol is set, the style is forced to POVol.
                    ' When PO time shows without DisplayPOVol, the style is left as it was. When
                    ' PO time does not show, the style always returns to AccVol.
                    If bShowPo Then
                        If DisplayPOVol Then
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

                    ' These setters run after the style and flag are settled, so they read the
                    ' updated ePOVolAccVolStyle and bDisplayPoTime.
                    Call SetPoBgStyle()
                    Call SetPOVolAccVolStyle()
                    Call SetPOVolAccVolBgStyle()
                    Call SetDisplayPOPC()
                    Call SetDisplayATOATC()

                Else

                    Dim strTempStage As String = ""
                    Dim bShowPo As Boolean = False

                    ' The previous code is captured before any overwrite so the later comparison
                    ' can detect a change.
                    strTempStage = o3BBO.OrderBookStateCode
                    ' If neither condition holds, the code is not touched, the comparison below
                    ' finds no change and nothing is redrawn.
                    If o3BBO.ReceivedOrderBookStateFromSC OrElse bForceReceiveData Then
                        o3BBO.OrderBookStateCode = strTempStatus
                        If dictCheckIsOpenStatus.ContainsKey(o3BBO.OrderBookStateCode) Then 'เคสคู่ 3185 ให้เป็น True รับแค่ IsOpenStatus แต่ในการ Update แยกอยู่แล้ว
                            o3BBO.IsOpenStatus = True
                        End If
                        ' The event and the text refresh happen whenever the code is written, even
                        ' when the new value equals the old one.
                        RaiseEvent OrderBookStateChanged(o3BBO.OrderBookStateCode)
                        o3BBO.RefreshTextMatrix(Me)
                    End If

                    ' Example: a stored code "A" followed by an SC status "B" recomputes the
                    ' styling. A second "B" raises the event again but skips the styling.
                    If strTempStage <> o3BBO.OrderBookStateCode Then
                        bShowPo = IsDisplayPoTime()
                        If bShowPo <> bDisplayPoTime Then
                            bDisplayPoTime = bShowPo
                        End If

                        If bShowPo Then
                            If DisplayPOVol Then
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

                        Call SetPoBgStyle()
                        Call SetPOVolAccVolStyle()
                        Call SetPOVolAccVolBgStyle()
                        Call SetDisplayPOPC()
                        Call SetDisplayATOATC()

                    End If
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CheckMarketStatus ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for every broadcast line. Empty text, or text arriving before FlagGetWs is set,
    ''' is dropped. Exceptions are written to the error log instead of being raised.
    ''' </summary>
    Sub DataIn(ByVal Text As String)
        Dim msgs() As String
        Dim Msgs1() As String
        Try
            If Text = "" Then
                Exit Sub
            End If
            If FlagGetWs = False Then
                Exit Sub
            End If

            ' oMsg keeps the parsed message, and MsgType and GetValue below read from it.
            oMsg.DataInMsg(Text)

            Select Case oMsg.MsgType
                Case "SC"
                    ' The SC status always goes through CheckMarketStatus first, without forcing.
                    CheckMarketStatus(oMsg.GetValue(Message.SET_SC.StockMarketStatus))
                    ' On the SET board this writes the state code directly as well, so a SET
                    ' symbol that accepts SC states still gets it when CheckMarketStatus skipped
                    ' its own update, for example because dictDisplayATOATC is empty.
                    If BidOfferType = enumBidOfferType.BBOSet AndAlso o3BBO IsNot Nothing AndAlso
                        o3BBO.Symbol <> "" AndAlso o3BBO.ReceivedOrderBookStateFromSC Then
                        o3BBO.OrderBookStateCode = oMsg.GetValue(Message.SET_SC.StockMarketStatus)
                        RaiseEvent OrderBookStateChanged(o3BBO.OrderBookStateCode)
                        o3BBO.RefreshTextMatrix(Me)
                    End If

                Case "3I"
                    ' The part after the first comma is split on semicolons. Field 0 is the key,
                    ' field 1 the value and field 3 the target dictionary ("C" or "M"); field 2 is
                    ' not read. A line with no comma throws here, and the exception is logged.
                    Msgs1 = Split(Text, ",")
                    msgs = Split(Msgs1(1), ";")

                    Dim strClassID, strCompClassId As String
                    strClassID = ""
                    strCompClassId = ""

                    ' The symbol's mapped value is looked up before the update. The class-ID
                    ' mapping is tried first, and the market-code mapping is the fallback.
                    If BidOfferType = enumBidOfferType.BBOTfex Then
                        If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                            If o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(o3BBO.InstrumentClassId) Then
                                strClassID = dictClassId(o3BBO.InstrumentClassId)
                            End If
                            If strClassID = "" AndAlso o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o3BBO.MarketCodeId) Then
                                strClassID = dictMarketId(o3BBO.MarketCodeId)
                            End If
                        End If
                    End If

                    ' With fewer than four fields neither dictionary changes, so the before and
                    ' after lookups match and nothing is reset.
                    If msgs.Length > 3 Then
                        If msgs(3).Trim = "C" Then
                            If dictClassId.ContainsKey(msgs(0).Trim) Then
                                ' The key is added when it is new and overwritten when it exists,
                                ' so repeated 3I messages never fail on a duplicate key.
                                dictClassId(msgs(0).Trim) = msgs(1).Trim
                            Else
                                dictClassId.Add(msgs(0).Trim, msgs(1).Trim)
                            End If

                        ElseIf msgs(3).Trim = "M" Then
                            If dictMarketId.ContainsKey(msgs(0).Trim) Then
                                dictMarketId(msgs(0).Trim) = msgs(1).Trim
                            Else
                                dictMarketId.Add(msgs(0).Trim, msgs(1).Trim)
                            End If
                        End If
                    End If

                    ' Repeats the same lookup after the update, for comparison with the value
                    ' captured earlier.
                    If BidOfferType = enumBidOfferType.BBOTfex Then
                        If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                            If o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(o3BBO.InstrumentClassId) Then
                                strCompClassId = dictClassId(o3BBO.InstrumentClassId)
                            End If
                            If strCompClassId = "" AndAlso o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o3BBO.MarketCodeId) Then
                                strCompClassId = dictMarketId(o3BBO.MarketCodeId)
                            End If
                        End If

                        ' Example: the symbol's class ID "K1" maps to "S1", and a 3I with fields
                        ' "K1;S2;x;C" arrives. strClassID is "S1" and strCompClassId is "S2". If
                        ' dictDisplayMP("S2") has ResetPO set, PO becomes "N/A".
                        If strClassID <> strCompClassId Then

                            Dim bRefresh As Boolean = False

                            ' dictDisplayMP keys were uppercased when loaded, but 3I values are
                            ' only trimmed, so a mapped value in lowercase finds no rule.
                            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso dictDisplayMP.ContainsKey(strCompClassId) Then
                                If dictDisplayMP(strCompClassId).ResetPO = True Then
                                    o3BBO.PO = "N/A"
                                    bRefresh = True
                                End If
                                If dictDisplayMP(strCompClassId).ClearDeals = True Then
                                    o3BBO.Deals = 0
                                    bRefresh = True
                                End If

                                ' Both resets share a single refresh of the displayed matrix.
                                If bRefresh = True Then
                                    o3BBO.RefreshTextMatrix(Me)
                                End If
                            End If

                            ' Runs whenever the mapped value changed, even when no dictDisplayMP
                            ' rule matched.
                            Call SetDisplayPOPC()

                        End If
                    End If

            End Select

            ' Without a symbol list, only the SC/3I bookkeeping above takes place; no
            ' board-specific processing follows.
            If SymbolList = "" Then
                Exit Sub
            End If
            ' Every message type reaches this dispatch, including the SC and 3I messages handled
            ' above. Board types other than SET and TFEX are ignored.
            Select Case m_BidOfferType
                Case enumBidOfferType.BBOSet
                    Call DataInSet(Text)

                Case enumBidOfferType.BBOTfex
                    Call DataInTfex(Text)

                Case Else
                    Exit Sub

            End Select

        Catch ex As Exception
            Call mdlFunction.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds up the bid and offer volumes over the first Parameter levels, up to 10, into
    ''' o3BBO.TotalVol, and splits it into the percentages PBidVol and POffVol. Levels above 10 are
    ''' never counted. A Parameter below 1 leaves the total at 0.
    ''' </summary>
    Private Sub CalculatePBidOffVolGraph()
        Dim dblBidVolSum As Double
        Dim dblOffVolSum As Double

        Try
            If Not o3BBO Is Nothing Then
                With o3BBO
                    ' Starts from a zero total and an even 50/50 split, so a book with no counted
                    ' levels shows balanced bars.
                    .TotalVol = 0
                    .PBidVol = 50
                    .POffVol = 50

                    dblBidVolSum = 0
                    dblOffVolSum = 0

                    If Parameter >= 1 Then
                        .TotalVol = .TotalVol + (.BidVol1 + .OffVol1)
                        dblBidVolSum = dblBidVolSum + .BidVol1
                        dblOffVolSum = dblOffVolSum + .OffVol1
                    End If

                    If Parameter >= 2 Then
                        .TotalVol = .TotalVol + (.BidVol2 + .OffVol2)
                        dblBidVolSum = dblBidVolSum + .BidVol2
                        dblOffVolSum = dblOffVolSum + .OffVol2
                    End If

                    If Parameter >= 3 Then
                        .TotalVol = .TotalVol + (.BidVol3 + .OffVol3)
                        dblBidVolSum = dblBidVolSum + .BidVol3
                        dblOffVolSum = dblOffVolSum + .OffVol3
                    End If

                    If Parameter >= 4 Then
                        .TotalVol = .TotalVol + (.BidVol4 + .OffVol4)
                        dblBidVolSum = dblBidVolSum + .BidVol4
                        dblOffVolSum = dblOffVolSum + .OffVol4
                    End If

                    If Parameter >= 5 Then
                        .TotalVol = .TotalVol + (.BidVol5 + .OffVol5)
                        dblBidVolSum = dblBidVolSum + .BidVol5
                        dblOffVolSum = dblOffVolSum + .OffVol5
                    End If

                    If Parameter >= 6 Then
                        .TotalVol = .TotalVol + (.BidVol6 + .OffVol6)
                        dblBidVolSum = dblBidVolSum + .BidVol6
                        dblOffVolSum = dblOffVolSum + .OffVol6
                    End If

                    If Parameter >= 7 Then
                        .TotalVol = .TotalVol + (.BidVol7 + .OffVol7)
                        dblBidVolSum = dblBidVolSum + .BidVol7
                        dblOffVolSum = dblOffVolSum + .OffVol7
                    End If

                    If Parameter >= 8 Then
                        .TotalVol = .TotalVol + (.BidVol8 + .OffVol8)
                        dblBidVolSum = dblBidVolSum + .BidVol8
                        dblOffVolSum = dblOffVolSum + .OffVol8
                    End If

                    If Parameter >= 9 Then
                        .TotalVol = .TotalVol + (.BidVol9 + .OffVol9)
                        dblBidVolSum = dblBidVolSum + .BidVol9
                        dblOffVolSum = dblOffVolSum + .OffVol9
                    End If

                    If Parameter >= 10 Then
                        .TotalVol = .TotalVol + (.BidVol10 + .OffVol10)
                        dblBidVolSum = dblBidVolSum + .BidVol10
                        dblOffVolSum = dblOffVolSum + .OffVol10
                    End If

                    ' Dividing only by a nonzero total avoids division by zero. Example: with
                    ' Parameter 2, bids 100 and 300 and offers 200 and 400, the total is 1000,
                    ' giving PBidVol 40 and POffVol 60. The two always add up to 100.
                    If (.TotalVol <> 0) Then
                        .PBidVol = (dblBidVolSum * 100) / .TotalVol
                        .POffVol = (dblOffVolSum * 100) / .TotalVol
                    Else
                        .PBidVol = 50
                        .POffVol = 50
                    End If
                End With
            End If
        Catch ex As Exception
            Call mdlFunction.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills row 18: column 2 from the best bid and column 3 from the best offer. Each cell holds
    ''' the CompareATOATC result for that price and volume, and its colour comes from the price.
    ''' Nothing is written while no symbol is loaded.
    ''' </summary>
    Private Sub SetDisplayATOATC()
        Try

            If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                Dim vTemp1 As String
                vTemp1 = CompareATOATC(ChkVal(o3BBO.Bid1), o3BBO.BidVol1)
                ' CompareATOATC can return non-numeric text. Only numeric results go through CDbl
                ' and the symbol's number format; other text is written as it is.
                If IsNumeric(vTemp1) Then
                    RefreshTextMatrix(18, 2, Format(CDbl(vTemp1), o3BBO.oFormatString))
                Else
                    RefreshTextMatrix(18, 2, vTemp1)
                End If

                Dim vTemp2 As String
                vTemp2 = CompareATOATC(ChkVal(o3BBO.Off1), o3BBO.OffVol1)
                If IsNumeric(vTemp2) Then
                    RefreshTextMatrix(18, 3, Format(CDbl(vTemp2), o3BBO.oFormatString))
                Else
                    RefreshTextMatrix(18, 3, vTemp2)
                End If

                RefreshFontColor(18, 2, GetCheckColorComplete(o3BBO.Bid1))
                RefreshFontColor(18, 3, GetCheckColorComplete(o3BBO.Off1))
            End If

        Catch ex As Exception
            Call mdlFunction.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flashes a changed SET volume cell. Row is 17 plus the level (levels 1 to 10 give rows 18 to
    ''' 27); bids use column 1 and offers column 4. A level above Parameter, a side other than "B"
    ''' or "S", or a level outside 1 to 10 does nothing.
    ''' </summary>
    Private Sub DisplayFlashActiveVolumeSET(ByVal intLevel As Integer, ByVal strSide As String, ByVal dblNewBidOffVol As Double, ByVal dblOldBidOffVol As Double)
        Try
            If FlashBidOffVol Then
                ' The colour is computed and stored in colorBidOffVol before the checks below, so
                ' the field changes even when no cell flashes.
                colorBidOffVol = GetCompareBidOffVolColor(CStr(dblOldBidOffVol), CStr(dblNewBidOffVol))

                Select Case strSide
                    Case "B"
                        If intLevel = 1 AndAlso Parameter >= intLevel Then
                            ' Comparing the rounded display text means changes that don't show
                            ' don't flash. For example, 1,234.4 and 1,234.2 both read "1,234".
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(18, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 2 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(19, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 3 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(20, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 4 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(21, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 5 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(22, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 6 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(23, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 7 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(24, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 8 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(25, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 9 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(26, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 10 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(27, 1, timeFlashActive, colorBidOffVol)
                            End If
                        End If

                    Case "S"
                        If intLevel = 1 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(18, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 2 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(19, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 3 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(20, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 4 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(21, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 5 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(22, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 6 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(23, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 7 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(24, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 8 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(25, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 9 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(26, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 10 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(27, 4, timeFlashActive, colorBidOffVol)
                            End If
                        End If
                End Select
            End If

        Catch ex As Exception
            Call mdlFunction.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same row/column mapping and the same rounded-text comparison as the SET version,
    ''' but handles only levels 1 to 5 (rows 18 to 22). Higher TFEX levels never flash.
    ''' </summary>
    Private Sub DisplayFlashActiveVolumeTFEX(ByVal intLevel As Integer, ByVal strSide As String, ByVal dblNewBidOffVol As Double, ByVal dblOldBidOffVol As Double)
        Try
            If FlashBidOffVol Then
                colorBidOffVol = GetCompareBidOffVolColor(CStr(dblOldBidOffVol), CStr(dblNewBidOffVol))

                Select Case strSide
                    Case "B"
                        If intLevel = 1 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(18, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 2 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(19, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 3 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(20, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 4 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(21, 1, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 5 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(22, 1, timeFlashActive, colorBidOffVol)
                            End If
                        End If

                    Case "S"
                        If intLevel = 1 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(18, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 2 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(19, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 3 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(20, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 4 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(21, 4, timeFlashActive, colorBidOffVol)
                            End If
                        ElseIf intLevel = 5 AndAlso Parameter >= intLevel Then
                            If dblNewBidOffVol.ToString("#,##0") <> dblOldBidOffVol.ToString("#,##0") Then
                                oGridList.FlashActiveBidOffVol(22, 4, timeFlashActive, colorBidOffVol)
                            End If
                        End If
                End Select
            End If

        Catch ex As Exception
            Call mdlFunction.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds dictDisplayMP from a configuration string. Entries are separated by "|" and fields
    ''' within an entry by ";": status, name, reset-PO flag, clear-deals flag. Example:
    ''' "s1;pre;1|S2;Close;0;1" gives S1 with ResetPO True and ClearDeals False, and S2 with ResetPO
    ''' False and ClearDeals True. An empty string leaves the dictionary empty.
    ''' </summary>
    Public Sub InitialDisplayMP(ByVal strRet As String)
        Dim strTemp() As String
        Dim strTemp1() As String
        Dim i As Byte
        Dim objType As clsItemATOATCMP

        Try

            ' Cleared first, so rules from an earlier call never survive a reload.
            dictDisplayMP.Clear()

            If strRet <> "" Then
                strTemp = Split(strRet, "|")
                For i = 0 To strTemp.Length - 1
                    If strTemp(i).Trim <> "" Then
                        strTemp1 = Split(strTemp(i), ";")
                        objType = New clsItemATOATCMP

                        ' An entry with no ";" throws on the name field. The outer handler logs it
                        ' and stops the loop, keeping the entries already added. Status and name
                        ' are uppercased, which is why lookups from 3I must use uppercase values.
                        objType.MarketStatus = strTemp1(0).Trim.ToUpper
                        objType.NameTime = strTemp1(1).Trim.ToUpper
                        objType.ResetPO = False
                        ' A flag is True only when its field trims to exactly "1"; any other text,
                        ' or a missing field, leaves it False.
                        If strTemp1.Length >= 3 AndAlso strTemp1(2) <> "" AndAlso strTemp1(2).ToUpper.Trim = "1" Then
                            objType.ResetPO = True
                        End If

                        ' Any error while reading the clear-deals field is swallowed, so the entry
                        ' is still added with ClearDeals False.
                        Try
                            objType.ClearDeals = False
                            If strTemp1.Length >= 4 AndAlso strTemp1(3).Trim <> "" AndAlso strTemp1(3).ToUpper.Trim = "1" Then
                                objType.ClearDeals = True
                            End If
                        Catch ex As Exception

                        End Try

                        ' For a duplicate status the first entry wins, and later ones are dropped
                        ' without error.
                        If Not dictDisplayMP.ContainsKey(objType.MarketStatus) Then
                            dictDisplayMP.Add(objType.MarketStatus, objType)
                        End If

                    End If
                Next
            End If

        Catch ex As Exception
            Call mdlFunction.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
