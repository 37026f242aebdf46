' Groups the trades for one symbol key with their totals and paints them into StockGridList grids.
' The group gets one master row with symbol, transaction count, volume, value and average price,
' and the detail grid gets one row per trade. A caller fills ListOfTrade and the totals, calls
' CalculateAvgPrice, then creates the master row with AddDataMaster or AddDataMasterForDataIn.
' Later it can rewrite that row through the Refresh methods, which all address the row held in
' Row. Every grid method rethrows failures as a new Exception whose message starts with the
' method's signature.
Imports TorneRel.Libraries.StockGridView
Public Class clsListOfItem

#Region "variable"
    Dim oItemDeal As clsItem = Nothing
    ''' <summary>
    ''' Starts as an empty list, so a new instance can be averaged or painted at once. The setter
    ''' also accepts Nothing, which CalculateAvgPrice treats like an empty list.
    ''' </summary>
    Dim _ListOfTrade As New List(Of clsItem)
    Dim _SymbolKey As String = ""
    Dim _Transaction As Integer = 0
    Dim _Volume As Decimal = 0
    Dim _Value As Decimal = 0

    ''' <summary>
    ''' Grid index of this group's master row. AddDataMaster and both Refresh methods write to this
    ''' row, so it must be set before them.
    ''' </summary>
    Dim _Row As Integer = 0
    Dim _BordLot As Integer = 0
    ''' <summary>
    ''' Changed only by CalculateAvgPrice, which is why AvgPrice has no setter.
    ''' </summary>
    Dim _AvgPrice As Decimal = 0

#End Region

#Region "Property"
    Public ReadOnly Property AvgPrice() As Decimal
        Get
            Return _AvgPrice
        End Get
    End Property

    Public Property BordLot() As Integer
        Get
            Return _BordLot
        End Get
        Set(ByVal Value As Integer)
            _BordLot = Value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return _Row
        End Get
        Set(ByVal Value As Integer)
            _Row = Value
        End Set
    End Property

    Public Property Value() As Decimal
        Get
            Return _Value
        End Get
        Set(ByVal Value As Decimal)
            _Value = Value
        End Set
    End Property


    Public Property Volume() As Decimal
        Get
            Return _Volume
        End Get
        Set(ByVal Value As Decimal)
            _Volume = Value
        End Set
    End Property

    Public Property Transaction() As Integer
        Get
            Return _Transaction
        End Get
        Set(ByVal Value As Integer)
            _Transaction = Value
        End Set
    End Property
    Public Property SymbolKey() As String
        Get
            Return _SymbolKey
        End Get
        Set(ByVal Value As String)
            _SymbolKey = Value
        End Set
    End Property

    Public Property ListOfTrade() As List(Of clsItem)
        Get
            Return _ListOfTrade
        End Get
        Set(ByVal value As List(Of clsItem))
            _ListOfTrade = value
        End Set
    End Property
#End Region

#Region "Function"

    ''' <summary>
    ''' Takes the plain mean of the items' AvgPrice values, with no weighting by volume. For
    ''' example, items at 10.00 and 12.50 give 22.50 / 2 = 11.25. Call it again after ListOfTrade
    ''' changes, or AvgPrice keeps the old result.
    ''' </summary>
    Public Sub CalculateAvgPrice()
        Dim total_Avg_price As Decimal = 0
        Dim total_avg_price_trade As Decimal = 0
        Dim oItem As clsItem
        ' The Count check prevents a division by zero.
        If ListOfTrade IsNot Nothing AndAlso ListOfTrade.Count > 0 Then
            For Each oItem In ListOfTrade
                total_Avg_price = total_Avg_price + oItem.AvgPrice
            Next
            total_avg_price_trade = total_Avg_price / ListOfTrade.Count
        End If

        ' This assignment sits outside the If, so a Nothing or empty list resets the average to 0
        ' instead of leaving an old value.
        _AvgPrice = total_avg_price_trade
    End Sub
    ''' <summary>
    ''' Rewrites only the five cell values of the existing master row and leaves alignment and
    ''' formats as they were. The row must already exist.
    ''' </summary>
    Public Sub RefreshDataMaster(ByVal oGridlist As StockGridList)
        Try
            With oGridlist
                .TextMatrix(Row, idxClMaster.Symbol) = SymbolKey
                .TextMatrix(Row, idxClMaster.Transaction) = Transaction
                .TextMatrix(Row, idxClMaster.Volume) = Volume
                .TextMatrix(Row, idxClMaster.Value) = Value
                .TextMatrix(Row, idxClMaster.AvgPrice) = AvgPrice

            End With
        Catch ex As Exception
            ' Only the message survives. The caught exception is not attached as InnerException,
            ' so its stack trace is not passed on.
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works like AddDataMaster, but first stores the caller's row index in Row, so later refreshes
    ''' write to the same row.
    ''' </summary>
    Public Sub AddDataMasterForDataIn(ByVal oGridlist As StockGridList, Row As Integer)
        Try

            Me.Row = Row
            With oGridlist
                ' AddItem appends a blank row, while the cells below are addressed by Row. The Row
                ' argument must therefore be the index of the row just appended.
                .AddItem("")
                ' Column 1 is left-aligned and underlined, and every other column is
                ' right-aligned.
                For clx As Integer = 1 To .Columns.Count
                    If clx = 1 Then
                        .TextAlignMatrix(Me.Row, clx) = StockGridList.TextAlign.LeftCenter
                        .TextUnderlineMatrix(Me.Row, clx) = True
                    Else
                        .TextAlignMatrix(Me.Row, clx) = StockGridList.TextAlign.RightCenter
                    End If
                Next
                .FormatStringMatrix(Me.Row, idxClMaster.Volume) = "#,##0"
                .FormatStringMatrix(Me.Row, idxClMaster.Value) = "#,##0.###0"
                ' With "#,##0.00", an average of 11.25 stays 11.25 and 1234.5 shows as 1,234.50.
                .FormatStringMatrix(Me.Row, idxClMaster.AvgPrice) = "#,##0.00"
                .TextMatrix(Me.Row, idxClMaster.Symbol) = SymbolKey
                .TextMatrix(Me.Row, idxClMaster.Transaction) = Transaction
                .TextMatrix(Me.Row, idxClMaster.Volume) = Volume
                .TextMatrix(Me.Row, idxClMaster.Value) = Value
                .TextMatrix(Me.Row, idxClMaster.AvgPrice) = AvgPrice

            End With
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Updates only the average-price cell. Call it after CalculateAvgPrice when the other totals
    ''' have not changed.
    ''' </summary>
    Public Sub RefreshDataMasterAvgPrice(ByVal oGridlist As StockGridList)
        Try
            With oGridlist
                .TextMatrix(Row, idxClMaster.AvgPrice) = AvgPrice
            End With
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses whatever Row already holds. Set Row to the index the appended row will get before
    ''' calling.
    ''' </summary>
    Public Sub AddDataMaster(ByVal oGridlist As StockGridList)
        Try
            With oGridlist
                .AddItem("")
                For clx As Integer = 1 To .Columns.Count
                    If clx = 1 Then
                        .TextAlignMatrix(Row, clx) = StockGridList.TextAlign.LeftCenter
                        .TextUnderlineMatrix(Row, clx) = True
                    Else
                        .TextAlignMatrix(Row, clx) = StockGridList.TextAlign.RightCenter
                    End If
                Next
                .FormatStringMatrix(Row, idxClMaster.Volume) = "#,##0"
                .FormatStringMatrix(Row, idxClMaster.Value) = "#,##0.###0"
                .FormatStringMatrix(Row, idxClMaster.AvgPrice) = "#,##0.00"
                .TextMatrix(Row, idxClMaster.Symbol) = SymbolKey
                .TextMatrix(Row, idxClMaster.Transaction) = Transaction
                .TextMatrix(Row, idxClMaster.Volume) = Volume
                .TextMatrix(Row, idxClMaster.Value) = Value
                .TextMatrix(Row, idxClMaster.AvgPrice) = AvgPrice
            End With
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts ascending by the column whose name equals the text of idx.TimeStamp. It sets
    ''' CurrentColumnSort and TypeSorting before SortProcess, and does nothing unless Rows is above
    ''' 1.
    ''' </summary>
    Public Sub SortColumeTimeStamp(ByVal oGridlist As StockGridList)
        Try
            With oGridlist
                If .Rows > 1 Then
                    .CurrentColumnSort = oGridlist.GetColumnByName(idx.TimeStamp.ToString)
                    .TypeSorting = StockGridList.TypeSort.Ascending
                    .SortProcess(oGridlist.GetColumnByName(idx.TimeStamp.ToString))
                End If
            End With
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Flips the sort direction of the current sort column and re-sorts. With no current column it
    ''' starts from the TimeStamp column with Descending assumed, so the first sort comes out
    ''' ascending. If the column is already ascending, the next call sorts it descending.
    ''' </summary>
    Private Sub SortColume(ByVal oGridlist As StockGridList)

        Dim mColumnSort As String = ""
        Dim mTypeSort As StockGridList.TypeSort
        Try
            With oGridlist
                If .Rows > 1 Then
                    If .CurrentColumnSort Is Nothing Then
                        mColumnSort = idx.TimeStamp.ToString
                        mTypeSort = StockGridList.TypeSort.Descending
                    Else
                        mColumnSort = .CurrentColumnSort.Name
                        mTypeSort = .TypeSorting
                    End If

                    .CurrentColumnSort = oGridlist.GetColumnByName(mColumnSort)

                    ' Reverses the direction read above, so repeated calls alternate between
                    ' ascending and descending.
                    If mTypeSort = StockGridList.TypeSort.Ascending Then
                        .TypeSorting = StockGridList.TypeSort.Descending
                    Else
                        .TypeSorting = StockGridList.TypeSort.Ascending
                    End If

                    .SortProcess(oGridlist.GetColumnByName(mColumnSort))
                End If


            End With
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Appends one detail row per trade and writes trade i to row i + 1. The grid must therefore
    ''' have no data rows yet, or the writes will miss the rows just appended.
    ''' </summary>
    Public Sub PainItemData(ByVal oGridItem As StockGridList)
        Dim oItem As clsItem = Nothing
        Dim RowMaster As Integer = 0
        Try
            For i As Integer = 0 To ListOfTrade.Count - 1
                oItem = ListOfTrade(i)
                RowMaster = i + 1
                oGridItem.AddItem("")
                For clx As Integer = 1 To oGridItem.Columns.Count
                    If clx = 1 Then
                        oGridItem.TextAlignMatrix(RowMaster, clx) = StockGridList.TextAlign.LeftCenter
                    ElseIf clx = 6 Then
                        oGridItem.TextAlignMatrix(RowMaster, clx) = StockGridList.TextAlign.CenterCenter
                    Else
                        oGridItem.TextAlignMatrix(RowMaster, clx) = StockGridList.TextAlign.RightCenter
                    End If
                Next
                oGridItem.FormatStringMatrix(RowMaster, idxClDetail.Volume) = "#,##0"
                oGridItem.FormatStringMatrix(RowMaster, idxClDetail.Value) = "#,##0.###0"
                oGridItem.FormatStringMatrix(RowMaster, idxClDetail.AvgPrice) = "#,##0.00"

                ' A leading space is added to the symbol text.
                oGridItem.TextMatrix(RowMaster, idxClDetail.Symbol) = " " & oItem.Symbol
                ' CInt needs numeric text: "1500" becomes "1,500". Non-numeric text throws, and
                ' the Catch below wraps the error.
                oGridItem.TextMatrix(RowMaster, idxClDetail.Transaction) = CInt(oItem.Transaction).ToString("#,##0")
                oGridItem.TextMatrix(RowMaster, idxClDetail.Volume) = oItem.Volume
                oGridItem.TextMatrix(RowMaster, idxClDetail.Value) = oItem.Value
                oGridItem.TextMatrix(RowMaster, idxClDetail.AvgPrice) = oItem.AvgPrice
                oGridItem.TextMatrix(RowMaster, idxClDetail.TimeStamp) = oItem.TimeStamp
            Next
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub
#End Region

End Class
