' Computes and shows the portfolio figures of the active page: each row's commission, net and
' profit/loss, and the page totals in the head grid. CalCulatePortTFEX numbers every contract per
' DateTime across the main and offset lists, charges commission tier by tier from oSetting, and
' writes Net and PL into oGridMain and oGridOffSet, copying an offset's results onto the main
' entry at the same list index. RefreshText then writes page sums to summary row m_Row + 2 and to
' row 2 of oGridHead, while RefreshFree refreshes only the head grid. AddPage builds the paired
' lists that this index matching relies on. Every method catches its own exceptions and reports
' them through DetectErrorMsg.
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

#Region "Variable"

#End Region

#Region "Setting"

#End Region

#Region "Function Cal"

    ''' <summary>
    ''' Recomputes the active page's totals and writes them to the head grid, the main summary row
    ''' and the offset summary row; nothing is written when the page has no main entries.
    ''' </summary>
    Public Sub RefreshText()
        Try
            If oPages.ActivePage.ListOfMains.Mains.Count <> 0 AndAlso oPages.ActivePage.ListOfMains.Mains IsNot Nothing Then
                ' A zero balance is replaced by 500000.0 and stored back in m_CashBalance, so
                ' later refreshes keep that value instead of resetting it.
                If m_CashBalance = 0 Then
                    m_CashBalance = 500000.0
                    oPages.ActivePage.CashBalance = m_CashBalance
                Else
                    oPages.ActivePage.CashBalance = m_CashBalance
                End If

                ' The head cell and the UpdateCashBalance listeners get the same "#,##0.00" text,
                ' e.g. 500000 becomes "500,000.00".
                oGridHead.TextMatrix(2, 1) = oPages.ActivePage.CashBalance.ToString("#,##0.00")
                RaiseEvent UpdateCashBalance(oPages.ActivePage.CashBalance.ToString("#,##0.00"))

                ' CalSumTotal and CalSumHead run before any Sum or NET value below is read, and
                ' CalSumHead takes the m_NETIM and m_NETMM values held by this control.
                oPages.ActivePage.CalSumTotal()
                oPages.ActivePage.CalSumHead(m_NETIM, m_NETMM)


                ' Summary cells in the main and offset grids show zero as an empty cell, while the
                ' head-grid cells further down show zero as "-".
                If oPages.ActivePage.SumContractMain = 0 Then
                    oGridMain.TextMatrix(m_Row + 2, 5) = ""
                Else
                    oGridMain.TextMatrix(m_Row + 2, 5) = oPages.ActivePage.SumContractMain.ToString("#,##0")
                End If

                If oPages.ActivePage.SumNetMain = 0 Then
                    oGridMain.TextMatrix(m_Row + 2, 7) = ""
                Else
                    oGridMain.TextMatrix(m_Row + 2, 7) = oPages.ActivePage.SumNetMain.ToString("#,##0.00")
                End If

                If oPages.ActivePage.SumPLMain = 0 Then
                    oGridMain.TextMatrix(m_Row + 2, 8) = ""
                Else
                    oGridMain.TextMatrix(m_Row + 2, 8) = oPages.ActivePage.SumPLMain.ToString("#,##0.00")
                End If


                If oPages.ActivePage.NETCost = 0 Then
                    oGridHead.TextMatrix(2, 2) = "-"
                Else
                    oGridHead.TextMatrix(2, 2) = oPages.ActivePage.NETCost.ToString("#,##0.00")
                End If

                If oPages.ActivePage.NETPL = 0 Then
                    oGridHead.TextMatrix(2, 3) = "-"
                Else
                    oGridHead.TextMatrix(2, 3) = oPages.ActivePage.NETPL.ToString("#,##0.00")
                End If

                If oPages.ActivePage.NETCash = 0 Then
                    oGridHead.TextMatrix(2, 4) = "-"
                Else
                    oGridHead.TextMatrix(2, 4) = oPages.ActivePage.NETCash.ToString("#,##0.00")
                End If

                If oPages.ActivePage.NETIM = 0 Then
                    oGridHead.TextMatrix(2, 6) = "-"
                Else
                    oGridHead.TextMatrix(2, 6) = oPages.ActivePage.NETIM.ToString("#,##0.00")
                End If
                If oPages.ActivePage.NETMM = 0 Then
                    oGridHead.TextMatrix(2, 7) = "-"
                Else
                    oGridHead.TextMatrix(2, 7) = oPages.ActivePage.NETMM.ToString("#,##0.00")
                End If

                If oPages.ActivePage.NETCM = 0 Then
                    oGridHead.TextMatrix(2, 8) = "-"
                Else
                    oGridHead.TextMatrix(2, 8) = oPages.ActivePage.NETCM.ToString("#,##0.00")
                End If

                If oPages.ActivePage.SumNetOffSet = 0 Then
                    oGridOffSet.TextMatrix(m_Row + 2, 7) = ""
                Else
                    oGridOffSet.TextMatrix(m_Row + 2, 7) = oPages.ActivePage.SumNetOffSet.ToString("#,##0.00")
                End If

                If oPages.ActivePage.SumPLOffSet = 0 Then
                    oGridOffSet.TextMatrix(m_Row + 2, 8) = ""
                Else
                    oGridOffSet.TextMatrix(m_Row + 2, 8) = oPages.ActivePage.SumPLOffSet.ToString("#,##0.00")
                End If
                ' CalAvgCost gets this control itself, and SetFormatString runs last, after every
                ' cell has its new text.
                oPages.ActivePage.CalAvgCost(Me)
                SetFormatString()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same cash-balance and head-grid update as RefreshText, but with no check on the main entries
    ''' and no CalSumTotal call, so the summary rows of oGridMain and oGridOffSet are left as they
    ''' were.
    ''' </summary>
    Private Sub RefreshFree()
        Try
            If m_CashBalance = 0 Then
                m_CashBalance = 500000.0
                oPages.ActivePage.CashBalance = m_CashBalance
            Else
                oPages.ActivePage.CashBalance = m_CashBalance
            End If

            oGridHead.TextMatrix(2, 1) = oPages.ActivePage.CashBalance.ToString("#,##0.00")
            RaiseEvent UpdateCashBalance(oPages.ActivePage.CashBalance.ToString("#,##0.00"))

            oPages.ActivePage.CalSumHead(m_NETIM, m_NETMM)


            If oPages.ActivePage.NETCost = 0 Then
                oGridHead.TextMatrix(2, 2) = "-"
            Else
                oGridHead.TextMatrix(2, 2) = oPages.ActivePage.NETCost.ToString("#,##0.00")
            End If

            If oPages.ActivePage.NETPL = 0 Then
                oGridHead.TextMatrix(2, 3) = "-"
            Else
                oGridHead.TextMatrix(2, 3) = oPages.ActivePage.NETPL.ToString("#,##0.00")
            End If

            If oPages.ActivePage.NETCash = 0 Then
                oGridHead.TextMatrix(2, 4) = "-"
            Else
                oGridHead.TextMatrix(2, 4) = oPages.ActivePage.NETCash.ToString("#,##0.00")
            End If

            If oPages.ActivePage.NETIM = 0 Then
                oGridHead.TextMatrix(2, 6) = "-"
            Else
                oGridHead.TextMatrix(2, 6) = oPages.ActivePage.NETIM.ToString("#,##0.00")
            End If
            If oPages.ActivePage.NETMM = 0 Then
                oGridHead.TextMatrix(2, 7) = "-"
            Else
                oGridHead.TextMatrix(2, 7) = oPages.ActivePage.NETMM.ToString("#,##0.00")
            End If

            ' Row 3 of columns 6 and 7 is only set to "-" when the value is zero; a nonzero value
            ' leaves whatever text the cell already holds.
            If oPages.ActivePage.NETIM = 0 Then
                oGridHead.TextMatrix(3, 6) = "-"
            End If

            If oPages.ActivePage.NETMM = 0 Then
                oGridHead.TextMatrix(3, 7) = "-"
            End If

            If oPages.ActivePage.NETCM = 0 Then
                oGridHead.TextMatrix(2, 8) = "-"
            Else
                oGridHead.TextMatrix(2, 8) = oPages.ActivePage.NETCM.ToString("#,##0.00")
            End If

            SetFormatString()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds m_Vate percent to a per-contract commission and returns the sum as formatted text, e.g.
    ''' comm 50 with m_Vate 7 gives vate 3.5 and returns "53.50".
    ''' </summary>
    Private Function CalCommVate(ByVal comm As Double)
        Dim vate As Double = 0
        Dim netvate As String = ""
        Try
            vate = m_Vate * comm / 100
            netvate = (comm + vate).ToString("#,##0.00")
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
        ' If the calculation throws, the empty string set at the start is returned.
        Return (netvate)
    End Function
    ''' <summary>
    ''' Recalculates commission, Net and PL for every filled row of the active page and writes the
    ''' results to both grids.
    ''' </summary>
    Public Sub CalCulatePortTFEX()
        Dim strcommnet As String = ""
        Dim startno As Integer = 1

        ' SumComm starts from zero on each run, so amounts added through CalSumComm or
        ' CalSumCommNoOffSet during this run are not stacked on an earlier run's total.
        SumComm = 0
        Try
            ' Maps each DateTime to the last contract number handed out for it, so rows sharing a
            ' DateTime get consecutive, non-overlapping number ranges.
            Dim hashdath As New Hashtable()
            For Each oMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                If oMain.DateTime <> "" Then
                    ' The first row with a given DateTime and a symbol starts at 1; for example,
                    ' Contract 3 gives StartNo 1 and EndNo 3, and 3 is stored.
                    If hashdath.Contains(oMain.DateTime) = False AndAlso oMain.Symbol <> "" Then
                        oMain.StartNo = startno
                        oMain.EndNo = oMain.StartNo + oMain.Contract - 1
                        hashdath.Add(oMain.DateTime, oMain.EndNo)
                    Else
                        ' A later row with the same DateTime continues after the stored number:
                        ' Contract 2 after EndNo 3 gives 4 to 5, and 5 becomes the stored value.
                        oMain.StartNo = hashdath(oMain.DateTime) + 1
                        oMain.EndNo = oMain.StartNo + oMain.Contract - 1
                        hashdath(oMain.DateTime) = oMain.EndNo
                    End If
                End If

            Next
            ' Offsets use the same table as the mains, so an offset with a DateTime already used
            ' by a main keeps numbering after it: Contract 4 after EndNo 5 gives 6 to 9.
            For Each offset As clsOffSet In oPages.ActivePage.ListOfOffSets.OffSet
                If offset.DateTime <> "" Then
                    If hashdath.Contains(offset.DateTime) = False AndAlso offset.Symbol <> "" Then
                        offset.StartNo = startno
                        offset.EndNo = offset.StartNo + offset.Contract - 1
                        hashdath.Add(offset.DateTime, offset.EndNo)
                    Else
                        offset.StartNo = hashdath(offset.DateTime) + 1
                        offset.EndNo = offset.StartNo + offset.Contract - 1
                        hashdath(offset.DateTime) = offset.EndNo
                    End If
                End If

            Next


            ' คำนวณค่าคอมเข้าพอร์ต 
            For Each oMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                ' Only rows with a DateTime, a nonzero Contract and a price are charged; other
                ' rows keep their grid cells unchanged.
                If oMain.DateTime <> "" AndAlso oMain.Contract <> 0 AndAlso oMain.Price <> "" Then
                    Dim intContract As Integer = oMain.Contract
                    Dim intR As Integer = oMain.Contract
                    Dim startnumber As Integer = oMain.StartNo
                    ' Tiers are visited once each in list order, so they must be in ascending
                    ' order. Example with tiers 1-10 at 50 and 11-999 at 30, StartNo 9 and
                    ' Contract 5: the first tier charges 2 contracts (9 and 10) and moves
                    ' startnumber to 11, the second charges the remaining 3.
                    For Each oSet As clsCommission In oSetting.Setting
                        If startnumber >= oSet.MinContract And startnumber <= oSet.MaxContract Then
                            If intR > (oSet.MaxContract - startnumber + 1) Then
                                intContract = (oSet.MaxContract - startnumber + 1)
                            Else
                                intContract = intR
                            End If
                            strcommnet = CalCommVate(oSet.Commission)
                            oMain.Calculate(intContract, strcommnet, oMain.Multiplier)

                            startnumber = oSet.MaxContract + 1
                        Else
                            ' A tier that does not contain startnumber charges nothing, so intR
                            ' stays the same for the next tier.
                            intContract = 0
                        End If
                        intR = intR - intContract
                        ' Leaves the tier loop once every contract of the row has been charged.
                        If intR <= 0 Then
                            Exit For
                        End If
                    Next

                    ' CalNet runs after all tier charges have been passed to Calculate, and it
                    ' takes m_NETIM.
                    oMain.CalNet(m_NETIM)
                    ' The empty-string test comes first because comparing empty text with 0 would
                    ' need a string-to-number conversion; both empty and zero values leave the
                    ' cell blank.
                    If oMain.Net = "" Then
                        oGridMain.TextMatrix(oMain.Row, 7) = ""
                    Else
                        If oMain.Net = 0 Then
                            oGridMain.TextMatrix(oMain.Row, 7) = ""
                        Else
                            oGridMain.TextMatrix(oMain.Row, 7) = oMain.Net
                        End If
                    End If
                    If oMain.PL = "" Then
                        oGridMain.TextMatrix(oMain.Row, 8) = ""
                    Else
                        If oMain.PL = 0 Then
                            oGridMain.TextMatrix(oMain.Row, 8) = ""
                        Else
                            oGridMain.TextMatrix(oMain.Row, 8) = oMain.PL
                        End If
                    End If

                End If
            Next
            For Each oOffSet As clsOffSet In oPages.ActivePage.ListOfOffSets.OffSet
                ' Same tier walk as for mains, but each offset also gets the TotalCommission of
                ' the main entry at its own list index.
                If oOffSet.DateTime <> "" AndAlso oOffSet.Contract <> 0 And oOffSet.OffSetPrice <> "" Then
                    Dim intContract As Integer = oOffSet.Contract
                    Dim intR As Integer = oOffSet.Contract
                    Dim startnumber As Integer = oOffSet.StartNo
                    For Each oSet As clsCommission In oSetting.Setting
                        If startnumber >= oSet.MinContract And startnumber <= oSet.MaxContract Then
                            If intR > (oSet.MaxContract - startnumber + 1) Then
                                intContract = (oSet.MaxContract - startnumber + 1)
                            Else
                                intContract = intR
                            End If
                            strcommnet = CalCommVate(oSet.Commission)
                            Dim strtotalcomm As String
                            ' An offset is paired with the main at the same position in its list,
                            ' the pairing AddPage sets up by creating both lists row by row.
                            strtotalcomm = oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).TotalCommission
                            oOffSet.Calculate(intContract, strcommnet, oOffSet.Multiplier, strtotalcomm)
                            startnumber = oSet.MaxContract + 1
                        Else
                            intContract = 0
                        End If
                        intR = intR - intContract
                        If intR <= 0 Then
                            Exit For
                        End If
                    Next
                    Dim pl As Double = 0
                    ' The paired main's TotalCommission is taken off the offset's PL, and the
                    ' result is stored back as "#,##0.00" text.
                    pl = oOffSet.PL - (oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).TotalCommission)
                    oOffSet.PL = pl.ToString("#,##0.00")
                    oOffSet.CalNet(m_NETIM)

                    ' Unlike main rows, offset cells get Net and PL as they are, with no blanking
                    ' of empty or zero values.
                    oGridOffSet.TextMatrix(oOffSet.Row, 7) = oOffSet.Net
                    oGridOffSet.TextMatrix(oOffSet.Row, 8) = oOffSet.PL
                    ' The offset's Net and PL replace the paired main's values and its grid row,
                    ' so a main row with an offset shows the offset result and is highlighted.
                    oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).Net = oOffSet.Net
                    oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).PL = oOffSet.PL
                    oGridMain.TextMatrix(oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).Row, 7) = oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).Net
                    oGridMain.TextMatrix(oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).Row, 8) = oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).PL
                    HighlightRowOffSet(oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oOffSet)).Row, m_HighLightColor)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Colours columns 1 to 8 of one oGridMain row; column 0 keeps its colour.
    ''' </summary>
    Private Sub HighlightRowOffSet(ByVal rrow As Integer, ByVal bgcolor As Color)
        Try
            For i = 1 To 8
                oGridMain.BackColorMatrix(rrow, i) = bgcolor
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#End Region

#Region "Event Handler"
    ''' <summary>
    ''' Reads and writes m_NETCost directly, with no recalculation.
    ''' </summary>
    Public Property NETCost() As Double
        Get
            Return (m_NETCost)
        End Get
        Set(ByVal Value As Double)
            m_NETCost = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds contracts times per-contract commission to SumComm, e.g. 3 times 53.5 adds 160.5;
    ''' SumComm is only cleared by CalCulatePortTFEX.
    ''' </summary>
    Public Sub CalSumComm(ByVal strcontract As Integer, ByVal strcomm As Double)
        Dim dblcomm As Double = 0
        Try
            dblcomm = strcontract * strcomm
            SumComm = SumComm + dblcomm
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same running total as CalSumComm; both add into one SumComm.
    ''' </summary>
    Public Sub CalSumCommNoOffSet(ByVal strcontract As Integer, ByVal strcomm As Double)
        Dim dblcomm As Double = 0
        Try
            dblcomm = strcontract * strcomm
            SumComm = SumComm + dblcomm
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new page with one main and one offset entry per oGridMain row from row 2 to the
    ''' last row, both tagged with the same grid row number.
    ''' </summary>
    Public Sub AddPage()
        Try
            Dim mypage As New clsPages()
            Dim mylistofmain As New clsListOfMain()
            Dim mylistofoffset As New clsListOfOffSet()
            ' Both lists grow in the same loop, so index i in Mains and in OffSet refers to the
            ' same grid row, which CalCulatePortTFEX needs for its pairing by IndexOf.
            For i As Integer = 2 To Me.oGridMain.Rows - 1
                Dim mymain As New clsMain()
                mymain.Row = i
                mylistofmain.Mains.Add(mymain)
                Dim myoffset As New clsOffSet()
                myoffset.Row = i
                mylistofoffset.OffSet.Add(myoffset)
            Next
            mypage.ListOfMains = mylistofmain
            mypage.ListOfOffSets = mylistofoffset

            ' The page is only appended to ListOfPages here.
            oPages.ListOfPages.Add(mypage)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#End Region

End Class
