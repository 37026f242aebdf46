''' <summary>
''' Holds one portfolio page: a list of clsMain rows and a list of clsOffSet rows, the active row of
''' each, and the totals computed from them. CalSumTotal fills the contract, net and P/L sums.
''' CalSumHead then derives NETIM, NETMM, NETCost, NETCash and NETCM from those sums, the caller's
''' per-contract rates and CashBalance. CalAvgCost groups clsMain rows whose StatusOffSet is False
''' by symbol through InitGroup, and writes per-group averages, cost and P/L into the grid of the
''' passed wcPortfolioTFEX. Most sums are rounded to two decimals by formatting and converting back.
''' As a side effect, blank string fields on the rows are overwritten with zero.
''' </summary>
Public Class clsPages
    Public Event ActivePortOffsetChanged()
    Private _ListOfMains As New clsListOfMain
    Private _ListOfOffSets As New clsListOfOffSet
    Private _ActiveMain As clsMain
    Private _ActiveOffSet As clsOffSet

    Private _SumContractMain As Integer '------------ Summary Main
    Private _SumPLMain As Double
    Private _SumNetMain As Double

    Private _NETMM As Double '------------ Summary Head
    Private _NETIM As Double
    Private _NETCM As Double
    Private _NETCost As Double
    Private _NETPL As Double
    Private _NETCash As Double
    Private _SumCommission As Double

    ''' <summary>
    ''' TypePages stores one of these values for callers; no member of this class reads it, so every
    ''' calculation below behaves the same for each page type.
    ''' </summary>
    Public Enum TypePage
        Main = 0
        OffSet = 1
        AvgCost = 2
    End Enum

    Private _TypePages As TypePage

#Region "Property"
    ''' <summary>
    ''' CalNETCash reads this through its backing field _CashBalance, so set it before CalSumHead or
    ''' NETCash reflects the old balance.
    ''' </summary>
    Public Property CashBalance As Double
    Public Property TypePages() As TypePage
        Get
            Return _TypePages
        End Get
        Set(value As TypePage)
            _TypePages = value
        End Set
    End Property

    Public Property SumCommission() As Double
        Get
            Return _SumCommission
        End Get
        Set(value As Double)
            _SumCommission = value
        End Set
    End Property

    Public Property NETCash() As Double
        Get
            Return _NETCash
        End Get
        Set(value As Double)
            _NETCash = value
        End Set
    End Property

    Public Property NETPL() As Double
        Get
            Return _NETPL
        End Get
        Set(value As Double)
            _NETPL = value
        End Set
    End Property

    Public Property NETCost() As Double
        Get
            Return _NETCost
        End Get
        Set(value As Double)
            _NETCost = value
        End Set
    End Property

    Public Property NETCM() As Double
        Get
            Return _NETCM
        End Get
        Set(value As Double)
            _NETCM = value
        End Set
    End Property

    Public Property NETMM() As Double
        Get
            Return _NETMM
        End Get
        Set(value As Double)
            _NETMM = value
        End Set
    End Property

    Public Property NETIM() As Double
        Get
            Return _NETIM
        End Get
        Set(value As Double)
            _NETIM = value
        End Set
    End Property

    ''' <summary>
    ''' CalSumContract, CalSumNet and CalSumPl write these offset totals through their backing
    ''' fields (_SumContractOffSet and so on).
    ''' </summary>
    Public Property SumContractOffSet As Integer
    Public Property SumPLOffSet As Double
    Public Property SumNetOffSet As Double

    Public Property SumNetMain() As Double
        Get
            Return _SumNetMain
        End Get
        Set(value As Double)
            _SumNetMain = value
        End Set
    End Property

    Public Property SumPLMain() As Double
        Get
            Return _SumPLMain
        End Get
        Set(value As Double)
            _SumPLMain = value
        End Set
    End Property

    Public Property SumContractMain() As Integer
        Get
            Return _SumContractMain
        End Get
        Set(value As Integer)
            _SumContractMain = value
        End Set
    End Property

    Public Property ActiveOffSet() As clsOffSet
        Get
            Return _ActiveOffSet
        End Get
        Set(ByVal value As clsOffSet)
            _ActiveOffSet = value
        End Set
    End Property

    Public Property ActiveMain() As clsMain
        Get
            Return _ActiveMain
        End Get
        Set(ByVal value As clsMain)
            _ActiveMain = value
        End Set
    End Property

    Public Property ListOfOffSets() As clsListOfOffSet
        Get
            Return _ListOfOffSets
        End Get
        Set(ByVal value As clsListOfOffSet)
            _ListOfOffSets = value
        End Set
    End Property

    Public Property ListOfMains() As clsListOfMain
        Get
            Return _ListOfMains
        End Get
        Set(ByVal value As clsListOfMain)
            _ListOfMains = value
        End Set
    End Property

#End Region


#Region "CalSumDateBath"

    ''' <summary>
    ''' Sums Contract over clsMain rows whose DateTime equals strDate, with no Symbol filter. Having
    ''' no declared return type, it returns the Integer total as Object, and 0 when nothing matches.
    ''' </summary>
    Public Function ToTalContract(ByVal strDate As String)
        Dim lng As Integer = 0
        Try
            For Each ObjID As clsMain In _ListOfMains.Mains
                If ObjID.DateTime = strDate Then
                    lng += ObjID.Contract
                End If
            Next

        Catch ex As Exception
            ' Failures are rethrown with the method name put before the message; the original
            ' exception is not passed on as InnerException.
            Throw New Exception("clsPages | Function ToTalContract" & ex.Message)
        End Try
        Return lng

    End Function


#End Region


#Region "CalTotal"

    ''' <summary>
    ''' The three sums are independent, so their order here does not matter. CalSumPl must run
    ''' before CalSumHead, because CalNETCash reads the _NETPL it sets. Errors are shown in a
    ''' message box instead of thrown, so callers carry on with whatever sums were already stored.
    ''' </summary>
    Public Sub CalSumTotal()
        Try
            CalSumContract()
            CalSumNet()
            CalSumPl()

        Catch ex As Exception
            MsgBox("clsPages | Sub CalSumContract" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds Net over rows that have a Symbol; clsOffSet rows also need an OffSetPrice, so an offset
    ''' without one is left out. A blank Net is replaced with 0 first, because converting an empty
    ''' string to Double throws.
    ''' </summary>
    Private Sub CalSumNet()
        Try
            Dim SumSecurity As Double = 0
            Dim SumFuture As Double = 0

            For Each objMain As clsMain In _ListOfMains.Mains
                If objMain.Net = "" Then objMain.Net = 0
                If objMain.Symbol <> "" Then
                    SumSecurity += objMain.Net
                End If
            Next

            For Each objOffSet As clsOffSet In _ListOfOffSets.OffSet
                If objOffSet.Net = "" Then objOffSet.Net = 0
                If objOffSet.Symbol <> "" AndAlso objOffSet.OffSetPrice <> "" Then
                    SumFuture += objOffSet.Net
                End If

            Next

            ' Formatting as "#,##0.00" and converting back to Double rounds the stored sum to two
            ' decimals; for example, 1234.567 becomes 1234.57.
            _SumNetMain = SumSecurity.ToString("#,##0.00")
            _SumNetOffSet = SumFuture.ToString("#,##0.00")
        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalSumContract" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same filtering as CalSumNet but over PL. The clsMain total also becomes _NETPL,
    ''' which CalNETCash adds to the cash balance.
    ''' </summary>
    Private Sub CalSumPl()
        Try
            Dim SumPLSecurity As Double = 0
            Dim SumPLFuture As Double = 0

            For Each objMain As clsMain In _ListOfMains.Mains
                If objMain.PL = "" Then objMain.PL = 0
                If objMain.Symbol <> "" Then
                    SumPLSecurity += objMain.PL
                End If
            Next

            For Each objOffSet As clsOffSet In _ListOfOffSets.OffSet
                If objOffSet.PL = "" Then objOffSet.PL = 0
                If objOffSet.Symbol <> "" AndAlso objOffSet.OffSetPrice <> "" Then
                    SumPLFuture += objOffSet.PL
                End If

            Next

            _SumPLMain = SumPLSecurity.ToString("#,##0.00")
            _NETPL = SumPLSecurity.ToString("#,##0.00")
            _SumPLOffSet = SumPLFuture.ToString("#,##0.00")
        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalSumContract" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Contract counts are summed for every row with a Symbol, with no OffSetPrice condition on
    ''' clsOffSet rows, so SumContractOffSet can include offsets that the net and P/L sums skip.
    ''' </summary>
    Private Sub CalSumContract()
        Try
            Dim SumContMain As Integer = 0
            Dim SumContOffSet As Integer = 0

            For Each objMain As clsMain In _ListOfMains.Mains
                If objMain.Symbol <> "" Then SumContMain += objMain.Contract
            Next

            For Each objOffSet As clsOffSet In _ListOfOffSets.OffSet
                If objOffSet.Symbol <> "" Then
                    SumContOffSet += objOffSet.Contract
                End If
            Next

            _SumContractMain = SumContMain
            _SumContractOffSet = SumContOffSet
        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalSumContract" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Multiplies the caller's per-contract rates by Contract for each clsMain row that has a
    ''' Symbol and a StatusOffSet of False. For example, Init 5000 and Mainte 3500 with rows of 2
    ''' and 3 contracts give NETIM 25,000 and NETMM 17,500.
    ''' </summary>
    Public Sub CalSumNETIM_NETMM(Init As Double, Mainte As Double)
        Try
            Dim sumIM As Double = 0
            Dim sumMM As Double = 0

            For Each obj As clsMain In _ListOfMains.Mains
                If obj.Symbol <> "" AndAlso obj.StatusOffSet = False Then
                    sumIM = sumIM + (Init * obj.Contract)
                    sumMM = sumMM + (Mainte * obj.Contract)
                End If
            Next

            _NETIM = sumIM.ToString("#,##0.00")
            _NETMM = sumMM.ToString("#,##0.00")

        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalNETIM" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads NETCash, NETMM and NETIM, so it must run after the methods that set them. When cash is
    ''' below NETMM, the result is the gap up to NETIM: NETIM 25,000, NETMM 17,500 and NETCash
    ''' 15,000 give NETCM 10,000. Cash of 17,500 or more gives 0.
    ''' </summary>
    Public Sub CalSumNetCM()
        Try
            If _NETCash < _NETMM Then
                _NETCM = _NETIM - _NETCash
            Else
                _NETCM = 0
            End If
        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalSumNetCM" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The order is fixed. NETIM/NETMM come first, because CalNETCost adds NETIM and CalSumNetCM
    ''' compares against NETMM. Cash is computed before CalSumNetCM, which reads it. NETCash also
    ''' depends on the NETPL that CalSumTotal leaves.
    ''' </summary>
    Public Sub CalSumHead(Init As Double, Mainte As Double)
        Try
            CalSumNETIM_NETMM(Init, Mainte)
            CalNETCost()
            CalNETCash()
            CalSumNetCM()
        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalSumSecurity" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes the commission total first, then adds NETIM; commission 150 and NETIM 25,000 give
    ''' NETCost 25,150.
    ''' </summary>
    Public Sub CalNETCost()
        Dim sum As Double = 0
        Try
            TotalCommission()
            sum = _SumCommission + _NETIM
            _NETCost = sum.ToString("#,##0.00")
        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalNETCost" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A CashBalance of 100,000 with NETPL of -2,500 gives NETCash 97,500.
    ''' </summary>
    Public Sub CalNETCash()
        Dim sum As Double = 0
        Try
            sum = _CashBalance + _NETPL
            _NETCash = sum.ToString("#,##0.00")
        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalNETCash" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A clsMain row counts only with a Symbol and a nonzero Price; a blank Price is set to "0.00"
    ''' first so the numeric comparison can convert it. A clsOffSet row counts when it has a Symbol,
    ''' after a blank Net and PL are defaulted. The combined total is stored in _SumCommission,
    ''' rounded to two decimals.
    ''' </summary>
    Private Sub TotalCommission()
        Dim SumCMSecurity As Double = 0
        Dim SumCMFuture As Double = 0
        Dim SumCMTotal As Double = 0
        Try
            For Each objMain As clsMain In _ListOfMains.Mains
                If objMain.Price = "" Then objMain.Price = "0.00"
                If objMain.Symbol <> "" AndAlso objMain.Price <> 0 Then
                    SumCMSecurity += objMain.TotalCommission
                End If
            Next

            For Each objOffSet As clsOffSet In _ListOfOffSets.OffSet
                If objOffSet.Net = "" Then objOffSet.Net = "0.00"
                If objOffSet.PL = "" Then objOffSet.PL = "0.00"
                If objOffSet.Symbol <> "" AndAlso objOffSet.Net <> "" AndAlso objOffSet.PL <> "" Then
                    SumCMFuture += objOffSet.TotalCommission
                End If
            Next

            SumCMTotal = SumCMSecurity + SumCMFuture
            _SumCommission = SumCMTotal.ToString("#,##0.00")

        Catch ex As Exception
            Throw New Exception("clsPages | Sub TotalCommission" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the average-cost grid of wcPort. Row 3 + i shows group i from InitGroup. Columns 1 to
    ''' 8 hold symbol, buy lots, average buy, sell lots, average sell, cost, P/L and P/L percent.
    ''' The row at index Rows holds the cost and P/L totals in columns 6 and 7. Each group's cost
    ''' uses wcPort.NETIM as the per-contract amount.
    ''' </summary>
    Public Sub CalAvgCost(ByVal wcPort As wcPortfolioTFEX)
        Dim BuyPrice As Double = 0.0
        Dim BuyLot As Integer = 0
        Dim AvgBuy As Double = 0.0
        Dim SellPrice As Double = 0.0
        Dim AvgSell As Double = 0.0
        Dim SellLot As Integer = 0

        Dim str As String = "" '------------- Name Group
        Dim supServices As Double = 0.0
        Dim supCommis As Double = 0.0 '------ Commis  Total Group
        Dim supCost As Double = 0.0 '-------- Cost  Total Group
        Dim supPL As Double = 0.0 '---------- PL  Total Group
        Dim supPLPer As Double = 0.0 '------- PL % Total Group
        Dim Last As Double = 0.0
        Dim Chg As Double = 0.0


        Dim sumPL As Double = 0.0

        Dim TotalCost As Double = 0.0

        Try
            wcPort.GetDC()
            ' With no groups, every data row from 3 onward is blanked along with the total cells,
            ' and the method returns early.
            If InitGroup.Count = 0 Then '___________Null_______________
                For i As Integer = 3 To wcPort.oGridAvgCost.Rows - 1

                    wcPort.oGridAvgCost.TextMatrix(i, 1) = ""
                    wcPort.oGridAvgCost.TextMatrix(i, 2) = ""
                    wcPort.oGridAvgCost.TextMatrix(i, 3) = ""
                    wcPort.oGridAvgCost.TextMatrix(i, 4) = ""
                    wcPort.oGridAvgCost.TextMatrix(i, 5) = ""
                    wcPort.oGridAvgCost.TextMatrix(i, 6) = ""
                    wcPort.oGridAvgCost.TextMatrix(i, 7) = ""
                    wcPort.oGridAvgCost.TextMatrix(i, 8) = ""
                Next
                wcPort.oGridAvgCost.TextMatrix(wcPort.oGridAvgCost.Rows, 6) = ""
                wcPort.oGridAvgCost.TextMatrix(wcPort.oGridAvgCost.Rows, 7) = ""
                Exit Sub
            Else
                ' Each reference to InitGroup rebuilds it, so a group keeps its index only while
                ' Mains stays unchanged during this method.
                For i As Integer = 0 To InitGroup.Count - 1

                    str = InitGroup.Item(i)
                    ' Every per-group accumulator is reset here. Chg and Last are not reset, but
                    ' each matching row overwrites them, so after the inner loop they hold this
                    ' group's last matching row.
                    BuyPrice = 0.0
                    BuyLot = 0
                    AvgBuy = 0.0
                    SellPrice = 0.0
                    SellLot = 0
                    AvgSell = 0.0

                    supServices = 0
                    supCommis = 0
                    supCost = 0
                    supPL = 0
                    supPLPer = 0

                    For Each objMain As clsMain In _ListOfMains.Mains

                        If objMain.Symbol <> "" AndAlso objMain.Symbol = str AndAlso objMain.StatusOffSet = False Then

                            ' Blank fields are replaced with 0 on the row itself before CDbl,
                            ' which would throw on an empty string.
                            If objMain.Last = "" Then objMain.Last = 0
                            If objMain.Chg = "" Then objMain.Chg = 0
                            If objMain.PL = "" Then objMain.PL = 0
                            If objMain.Price = "" Then objMain.Price = 0

                            Chg = CDbl(objMain.Chg)
                            Last = CDbl(objMain.Last)

                            ' LS decides the side: "L" adds to the buy totals and "S" to the sell
                            ' totals. Any other value adds to neither, though its commission, P/L
                            ' and cost still count.
                            If Trim(objMain.LS) = "L" Then
                                BuyLot += objMain.Contract
                                BuyPrice += (CDbl(objMain.Price) * (objMain.Contract))
                            ElseIf Trim(objMain.LS) = "S" Then
                                SellLot += objMain.Contract
                                SellPrice += (CDbl(objMain.Price) * (objMain.Contract))
                            End If

                            supCommis += objMain.TotalCommission
                            supPL += objMain.PL

                            ''==============================Avg Main======================================
                            If BuyLot <> 0 Then AvgBuy = (BuyPrice / BuyLot).ToString("#,##0.00")
                            ' Averages are weighted by lots and recomputed on each row, so the
                            ' final pass gives the group result. For example, L 2 @ 100 and L 3 @
                            ' 110 give BuyPrice 530, BuyLot 5 and AvgBuy 106.00. A zero lot count
                            ' leaves the average at 0.
                            If SellLot <> 0 Then AvgSell = (SellPrice / SellLot).ToString("#,##0.00")

                            ' Group cost is contracts times wcPort.NETIM plus commission: 5
                            ' contracts at NETIM 5,000 with 150 commission give supCost 25,150.
                            supServices += objMain.Contract * wcPort.NETIM
                            supCost = (supServices + supCommis).ToString("#,##0.00")
                            supPL = supPL.ToString("#,##0.00")


                            ' The string "0.00" is converted to a number for this comparison, so a
                            ' zero cost gives a percentage of 0 instead of dividing by zero.
                            ' Otherwise, 500 P/L on 25,000 cost gives 2.00.
                            If supCost <> "0.00" Then
                                supPLPer = (supPL / supCost * 100).ToString("#,##0.00")
                            Else
                                supPLPer = "0.00"
                            End If
                        End If
                    Next

                    'set color compare last pricde
                    With wcPort.oGridAvgCost
                        ' Column 6 always uses DownColor. Both P/L columns share the colour from
                        ' comparing 0 with supPL, and the symbol colour comes from Chg.
                        .ForeColorMatrix(i + 3, 1) = wcPort.GetCompareColor(0, Chg)
                        .ForeColorMatrix(i + 3, 2) = wcPort.NormalColor
                        .ForeColorMatrix(i + 3, 3) = wcPort.GetCompareColor(Last, AvgBuy)
                        .ForeColorMatrix(i + 3, 4) = wcPort.NormalColor
                        .ForeColorMatrix(i + 3, 5) = wcPort.GetCompareColor(Last, AvgSell)
                        .ForeColorMatrix(i + 3, 6) = wcPort.DownColor
                        .ForeColorMatrix(i + 3, 7) = wcPort.GetCompareColor(0, supPL)
                        .ForeColorMatrix(i + 3, 8) = wcPort.GetCompareColor(0, supPL)
                    End With

                    'set Symbol
                    wcPort.oGridAvgCost.TextMatrix(i + 3, 1) = str

                    'set BuyLot
                    If BuyLot <> 0 Then
                        ' In each column below, a zero value is shown as an empty cell, not as 0.
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 2) = BuyLot.ToString("#,##0")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 2) = ""
                    End If

                    'set Avg Buy
                    If AvgBuy <> 0 Then
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 3) = AvgBuy.ToString("#,##0.00")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 3) = ""
                    End If

                    'set Sell Lot
                    If SellLot <> 0 Then
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 4) = SellLot.ToString("#,##0")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 4) = ""
                    End If

                    'set Avg Sell
                    If AvgSell <> 0 Then
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 5) = AvgSell.ToString("#,##0.00")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 5) = ""
                    End If

                    'set Avg Cost
                    If supCost <> 0 Then
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 6) = supCost.ToString("#,##0.00")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 6) = ""
                    End If

                    'set P/L
                    If supPL <> 0 Then
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 7) = supPL.ToString("#,##0.00")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 7) = ""
                    End If

                    'set P/L %
                    If supPLPer <> 0 Then
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 8) = supPLPer.ToString("#,##0.00")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(i + 3, 8) = ""
                    End If

                    ' These are running totals over the groups. The total row is rewritten on
                    ' every pass, so after the last group it shows the sum of all groups.
                    TotalCost += supCost
                    sumPL += supPL

                    ''==========================Summary Total ================================================
                    wcPort.oGridAvgCost.ForeColorMatrix(wcPort.oGridAvgCost.Rows, 6) = wcPort.DownColor
                    wcPort.oGridAvgCost.ForeColorMatrix(wcPort.oGridAvgCost.Rows, 7) = wcPort.GetCompareColor(0, sumPL)

                    If TotalCost <> 0 Then
                        wcPort.oGridAvgCost.TextMatrix(wcPort.oGridAvgCost.Rows, 6) = TotalCost.ToString("#,##0.00")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(wcPort.oGridAvgCost.Rows, 6) = ""
                    End If

                    If sumPL <> 0 Then
                        wcPort.oGridAvgCost.TextMatrix(wcPort.oGridAvgCost.Rows, 7) = sumPL.ToString("#,##0.00")
                    Else
                        wcPort.oGridAvgCost.TextMatrix(wcPort.oGridAvgCost.Rows, 7) = ""
                    End If

                Next

                ' Walks backwards from the last grid row to the first row past the groups,
                ' blanking any row that still shows a symbol, so groups that vanished since the
                ' previous call leave nothing behind.
                For i As Integer = wcPort.oGridAvgCost.Rows - 1 To InitGroup.Count + 3 Step -1
                    If wcPort.oGridAvgCost.TextMatrix(i, 1) <> "" Then
                        wcPort.oGridAvgCost.TextMatrix(i, 1) = ""
                        wcPort.oGridAvgCost.TextMatrix(i, 2) = ""
                        wcPort.oGridAvgCost.TextMatrix(i, 3) = ""
                        wcPort.oGridAvgCost.TextMatrix(i, 4) = ""
                        wcPort.oGridAvgCost.TextMatrix(i, 5) = ""
                        wcPort.oGridAvgCost.TextMatrix(i, 6) = ""
                        wcPort.oGridAvgCost.TextMatrix(i, 7) = ""
                        wcPort.oGridAvgCost.TextMatrix(i, 8) = ""
                    End If
                Next

            End If
        Catch ex As Exception
            Throw New Exception("clsPages | Sub CalAvgCost" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns each distinct Symbol from clsMain rows with StatusOffSet False and a nonzero
    ''' Contract, in order of first appearance in Mains. A symbol whose first row fails these tests
    ''' can still be added by a later row that passes. CalAvgCost uses the list index as the grid
    ''' row offset.
    ''' </summary>
    Public Function InitGroup() As ArrayList

        Dim aryGroup As New ArrayList
        Try
            For Each obj As clsMain In _ListOfMains.Mains
                ' The duplicate check uses the stored symbol, and the row matching in CalAvgCost
                ' compares Symbol exactly.
                If aryGroup.Contains(obj.Symbol) = False AndAlso Trim(obj.Symbol) <> "" _
                    AndAlso obj.StatusOffSet = False AndAlso obj.Contract <> 0 Then
                    aryGroup.Add(obj.Symbol)
                End If
            Next

        Catch ex As Exception
            Throw New Exception("clsPages | Function InitGroup" & ex.Message)
        End Try

        Return aryGroup

    End Function

#End Region


End Class
