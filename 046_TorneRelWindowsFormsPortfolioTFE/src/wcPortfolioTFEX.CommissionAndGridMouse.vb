' Recalculates tiered commission, net and profit/loss for the active page's main and offset
' positions when the settings form sends a new commission table and margin, cash and VAT figures,
' and writes the results into the grids. The work runs in a fixed order. Contracts are numbered
' per DateTime first, then each main is charged across the commission tiers, and then each offset
' is charged and copied onto the main at the same list position. The closing events fire whether
' or not the recalculation succeeds. Button handlers route to page, tab and grid helpers, and grid
' mouse handlers raise hover events and switch PictureBox2's cursor over the main grid's column 6.
Imports TorneRel.Libraries.Serialization

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

#Region "Event"
    ''' <summary>
    ''' Signatures for the control's events; the handlers in this file raise MouseLeaveColumn,
    ''' MouseOverColumn and the Update events, passing text or a flag.
    ''' </summary>
    Public Delegate Sub ActiveEventHandler()
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As String, ByVal Column As String)
    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Delegate Sub ItemChangedEventHandler(ByVal Page As Integer, ByVal Row As Integer, ByVal Name As String, ByVal Value As String)
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub UpdateCashBalanceEventHandler(ByVal valueCash As String)
    Public Delegate Sub UpdateCommissionCollectionEventHandler()
    Public Delegate Sub UpdateNETCMEventHandler(ByVal ValueNETCM As String)
    Public Delegate Sub UpdateNETIMEventHandler(ByVal ValueNETIM As String)
    Public Delegate Sub UpdateNETMMEventHandler(ByVal ValueNETMM As String)
    Public Delegate Sub UpdateVateEventHandler(ByVal ValueVate As String)
#End Region

    ''' <summary>
    ''' The incoming values are stored in fields and on the active page before any recalculation, so
    ''' the Finally block reports the new values even when there is nothing to recalculate.
    ''' </summary>
    Private Sub ofrmSetting_SentCommission(ByVal newsetting As clsCommissionCollection, ByVal init As Double, ByVal mar As Double, ByVal cash As Double, ByVal vat As Double) Handles ofrmSetting.SentCommission
        Try
            oSetting = newsetting
            m_NETIM = init
            m_NETMM = mar
            Me.m_CashBalance = cash
            m_Vate = vat

            Me.oPages.ActivePage.NETIM = Me.m_NETIM
            Me.oPages.ActivePage.NETMM = Me.m_NETMM
            Me.oPages.ActivePage.CashBalance = Me.m_CashBalance

            Dim strVate As String
            Dim n As Integer
            ' Contract numbering starts at 1 for each DateTime not seen before.
            n = 1
            strVate = ""

            ' Maps each DateTime to the last contract number handed out for it. Mains and offsets
            ' share this table, so offsets continue the count after the mains with the same
            ' DateTime.
            Dim beforeDateMain As Hashtable
            beforeDateMain = New Hashtable

            If oPages.ListOfPages.Count <> 0 Then

                ' Example: a 3-contract main at time D gets numbers 1 to 3. A later 2-contract
                ' main at D gets 4 to 5, and a 2-contract offset at D then gets 6 to 7.
                For Each m As clsMain In Me.oPages.ActivePage.ListOfMains.Mains
                    If m.DateTime <> "" Then
                        If beforeDateMain.Contains(m.DateTime) = False AndAlso m.Symbol <> "" Then
                            m.StartNo = n
                            m.EndNo = m.StartNo + m.Contract - 1

                            beforeDateMain.Add(m.DateTime, m.EndNo)
                        Else
                            ' Continues the run from the stored last number and moves the stored
                            ' value forward to this row's EndNo.
                            m.StartNo = beforeDateMain(m.DateTime) + 1
                            m.EndNo = m.StartNo + m.Contract - 1
                            beforeDateMain(m.DateTime) = m.EndNo
                        End If


                    End If
                Next

                ' Numbers offsets the same way, picking up where the mains left off for a matching
                ' DateTime.
                For Each offset As clsOffSet In Me.oPages.ActivePage.ListOfOffSets.OffSet
                    If offset.DateTime <> "" Then
                        If beforeDateMain.Contains(offset.DateTime) = False AndAlso offset.Symbol <> "" Then


                            offset.StartNo = n
                            offset.EndNo = offset.StartNo + offset.Contract - 1

                            beforeDateMain.Add(offset.DateTime, offset.EndNo)
                        Else
                            offset.StartNo = beforeDateMain(offset.DateTime) + 1
                            offset.EndNo = offset.StartNo + offset.Contract - 1
                            beforeDateMain(offset.DateTime) = offset.EndNo
                        End If
                    End If
                Next


                ' Charges each priced main tier by tier. intIndex is the running contract number
                ' and intContractRemain counts contracts not yet charged.
                For Each m As clsMain In Me.oPages.ActivePage.ListOfMains.Mains
                    If (m.Contract <> 0) AndAlso (m.Price <> "") Then

                        Dim intContractTemp As Integer
                        Dim intContractRemain As Integer
                        Dim intIndex As Integer

                        intContractTemp = m.Contract
                        intContractRemain = m.Contract
                        intIndex = m.StartNo

                        ' Tiers are visited once, in list order, so a tier listed after a higher
                        ' one is never revisited. Example: with tiers 1–10 and 11–50 and a main
                        ' with StartNo 9 and 5 contracts, the first tier takes 10-9+1=2 contracts
                        ' and moves intIndex to 11. The second tier takes the remaining 3, and the
                        ' loop exits.
                        For Each ocommise As clsCommission In oSetting.Setting

                            If intIndex >= ocommise.MinContract And intIndex <= ocommise.MaxContract Then
                                If intContractRemain > ocommise.MaxContract - intIndex + 1 Then
                                    intContractTemp = ocommise.MaxContract - intIndex + 1
                                Else
                                    intContractTemp = intContractRemain
                                End If

                                ' The tier's commission is passed through CalCommVate before it
                                ' reaches Calculate.
                                strVate = CalCommVate(CDbl(ocommise.Commission))

                                m.Calculate(intContractTemp, CDbl(strVate), m.Multiplier)

                                intIndex = ocommise.MaxContract + 1
                            Else
                                ' A tier that does not contain the current contract number
                                ' consumes nothing, so intContractRemain is unchanged.
                                intContractTemp = 0
                            End If

                            intContractRemain = intContractRemain - intContractTemp
                            If intContractRemain <= 0 Then Exit For
                        Next
                        ' Net is worked out with the initial margin only after every tier has been
                        ' applied to the row.
                        m.CalNet(m_NETIM)

                        ' Column 7 of the main grid holds Net and column 8 holds PL, at the row
                        ' stored on the position.
                        oGridMain.TextMatrix(m.Row, 7) = m.Net
                        oGridMain.TextMatrix(m.Row, 8) = m.PL

                    End If
                Next

                ' Offsets need a contract count, an offset price and a DateTime; rows missing any
                ' of these keep their previous figures.
                For Each offset As clsOffSet In Me.oPages.ActivePage.ListOfOffSets.OffSet
                    If offset.Contract <> 0 AndAlso offset.OffSetPrice <> "" AndAlso offset.DateTime <> "" Then

                        Dim intContractTemp As Integer
                        Dim intOrderContract As Integer
                        Dim intStartNo As Integer

                        intContractTemp = offset.Contract
                        intOrderContract = offset.Contract
                        intStartNo = offset.StartNo

                        ' Uses the same tier walk as the mains, starting from the offset's own
                        ' StartNo.
                        For Each ocommise As clsCommission In Me.oSetting.Setting
                            If intStartNo >= (ocommise.MinContract) And intStartNo <= (ocommise.MaxContract) Then
                                If intOrderContract > (ocommise.MaxContract - intStartNo + 1) Then
                                    intContractTemp = ocommise.MaxContract - intStartNo + 1
                                Else
                                    intContractTemp = intOrderContract
                                End If

                                strVate = CalCommVate(CDbl(ocommise.Commission))

                                Dim strCommission As String
                                ' The offset's index in the offset list is used to find its main
                                ' in the main list. The two lists are paired by position, and
                                ' every lookup below relies on that.
                                Dim intRow = oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)
                                strCommission = oPages.ActivePage.ListOfMains.Mains(intRow).TotalCommission

                                ' The paired main's TotalCommission is handed to the offset's
                                ' calculation along with this tier's rate.
                                offset.Calculate(intContractTemp, CDbl(strVate), Convert.ToDouble(offset.Multiplier), strCommission)

                                intStartNo = ocommise.MaxContract + 1
                            Else
                                intContractTemp = 0
                            End If

                            intOrderContract = intOrderContract - intContractTemp

                            If intOrderContract <= 0 Then Exit For
                        Next
                        Dim sumTotalCommission As Double
                        sumTotalCommission = 0
                        ' The paired main's TotalCommission is subtracted from the offset's PL.
                        ' The result is then formatted with thousands separators and two decimals,
                        ' for example 1234.5 becomes "1,234.50".
                        sumTotalCommission = offset.PL - oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)).TotalCommission

                        offset.PL = sumTotalCommission.ToString("#,##0.00")


                        offset.CalNet(m_NETIM)
                        oGridOffSet.TextMatrix(offset.Row, 7) = offset.Net
                        oGridOffSet.TextMatrix(offset.Row, 8) = offset.PL

                        ' The closed result is copied onto the paired main, which is then flagged
                        ' as offset, so both grids show the same Net and PL.
                        oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)).Net = offset.Net
                        oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)).PL = offset.PL
                        oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)).StatusOffSet = True

                        ' Refreshes columns 7 and 8 of the main grid at the paired main's own row,
                        ' which may differ from the offset's row.
                        oGridMain.TextMatrix(oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)).Row, 7) = oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)).Net
                        oGridMain.TextMatrix(oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)).Row, 8) = oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(offset)).PL
                    End If
                Next

                ' Redraws the text and picture boxes only when at least one page exists.
                RefreshText()
                Me.PictureBox1.Refresh()
                Me.PictureBox2.Refresh()
                Me.PictureBox3.Refresh()
                Me.PictureBox4.Refresh()
            End If
        Catch ex As Exception
            ' The error report carries the declaring type and method signature, separated by a
            ' comma.
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' Runs after success, failure or an empty page list, so listeners always receive the
            ' current VAT, margins and cash balance.
            RaiseEvent UpdateVate(m_Vate)
            RaiseEvent UpdateNETIM(m_NETIM)
            RaiseEvent UpdateNETMM(m_NETMM)
            RaiseEvent UpdateCashBalance(m_CashBalance)
            RaiseEvent UpdateCommissionCollection()
        End Try
    End Sub

    ''' <summary>
    ''' Clears every grid and list without touching the tab selection.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ClearAllGridList()
    End Sub

    ''' <summary>
    ''' Page2_Click, Button2_Click and Button4_Click are identical: select the main tab, clear the
    ''' grids, then load a fixed sample position into page 1 through LoadPortTFEX.
    ''' </summary>
    Private Sub Page2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SelectTabMain()
        ClearAllGridList()
        LoadPortTFEX(";;;;S50Z08", ";;;;S", ";;;;10/06/2008", ";;;;500", ";;;;1", ";;;;", ";;;;", 1)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SelectTabMain()
        ClearAllGridList()
        LoadPortTFEX(";;;;S50Z08", ";;;;S", ";;;;10/06/2008", ";;;;500", ";;;;1", ";;;;", ";;;;", 1)
    End Sub

    ''' <summary>
    ''' Only switches to the main tab; the grid contents are left as they are.
    ''' </summary>
    Private Sub Main_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SelectTabMain()
    End Sub


    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SelectTabMain()
        ClearAllGridList()
        LoadPortTFEX(";;;;S50Z08", ";;;;S", ";;;;10/06/2008", ";;;;500", ";;;;1", ";;;;", ";;;;", 1)
    End Sub

    ''' <summary>
    ''' Adds a new page through AddPage.
    ''' </summary>
    Private Sub Page1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        AddPage()
    End Sub

    ''' <summary>
    ''' Forwards the SpaceBar control's click to OnSpaceBar.
    ''' </summary>
    Private Sub SpaceBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpaceBar.Click

        OnSpaceBar()
    End Sub

    ''' <summary>
    ''' The Esc control's click clears the symbol list.
    ''' </summary>
    Private Sub Esc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Esc.Click

        ClearListOfSymbol()
    End Sub

#Region ".: Grid Event :."

#Region "oGridMain Event"
    ''' <summary>
    ''' Always tells listeners the tooltip is inactive. The default cursor is restored under the
    ''' same row, column and non-empty check that sets the hand cursor on mouse-over.
    ''' </summary>
    Private Sub oGridMain_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridMain.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)
            If Row > 1 AndAlso Row < oGridMain.Rows AndAlso Col = 6 AndAlso oGridMain.TextMatrix(Row, 1) <> "" Then
                PictureBox2.Cursor = System.Windows.Forms.Cursors.Default
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' While a symbol is being dragged, the hovered cell is passed on so the drop target can be
    ''' resolved.
    ''' </summary>
    Private Sub oGridMain_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridMain.MouseOver
        Try
            If strDragSymbol <> "" Then
                GetWsFromDragSymbol(Row, Col)
            End If
            ' Only non-empty, non-numeric text is reported, so labels and symbols raise
            ' MouseOverColumn while prices and counts do not.
            If (oGridMain.TextMatrix(Row, Col) <> "") AndAlso (Not IsNumeric(oGridMain.TextMatrix(Row, Col))) Then
                RaiseEvent MouseOverColumn(oGridMain.TextMatrix(Row, Col))
            End If

            ' Rows above 1 in column 6, whose column 1 holds text, get a hand cursor on
            ' PictureBox2.
            If Row > 1 AndAlso Row < oGridMain.Rows AndAlso Col = 6 AndAlso oGridMain.TextMatrix(Row, 1) <> "" Then
                PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

#Region "oGridHead Event"
    ''' <summary>
    ''' Leaving the header grid always reports the tooltip as inactive.
    ''' </summary>
    Private Sub oGridHead_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridHead.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Raises MouseOverColumn for non-empty, non-numeric header text, using the same rule as the
    ''' main grid.
    ''' </summary>
    Private Sub oGridHead_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridHead.MouseOver
        Try
            If (oGridHead.TextMatrix(Row, Col) <> "") AndAlso (Not IsNumeric(oGridHead.TextMatrix(Row, Col))) Then
                RaiseEvent MouseOverColumn(oGridHead.TextMatrix(Row, Col))
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

#Region "oGridOffSet Event"
    ''' <summary>
    ''' Leaving the offset grid always reports the tooltip as inactive.
    ''' </summary>
    Private Sub oGridOffSet_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridOffSet.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same text-only hover rule to the offset grid.
    ''' </summary>
    Private Sub oGridOffSet_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridOffSet.MouseOver
        Try
            If (oGridOffSet.TextMatrix(Row, Col) <> "") AndAlso (Not IsNumeric(oGridOffSet.TextMatrix(Row, Col))) Then
                RaiseEvent MouseOverColumn(oGridOffSet.TextMatrix(Row, Col))
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

#Region "oGridAvgCost Event"
    ''' <summary>
    ''' Leaving the average-cost grid always reports the tooltip as inactive.
    ''' </summary>
    Private Sub oGridAvgCost_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridAvgCost.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' In row 1, columns 3, 5 and 7 are redirected to 2, 4 and 6. Hovering the right cell of each
    ''' pair therefore reports the text held in its left cell.
    ''' </summary>
    Private Sub oGridAvgCost_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridAvgCost.MouseOver
        Try
            If Row = 1 AndAlso Col = 3 Then
                Col = 2
            ElseIf Row = 1 AndAlso Col = 5 Then
                Col = 4
            ElseIf Row = 1 AndAlso Col = 7 Then
                Col = 6
            End If
            If (oGridAvgCost.TextMatrix(Row, Col) <> "") AndAlso (Not IsNumeric(oGridAvgCost.TextMatrix(Row, Col))) Then
                RaiseEvent MouseOverColumn(oGridAvgCost.TextMatrix(Row, Col))
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region


#End Region

End Class
