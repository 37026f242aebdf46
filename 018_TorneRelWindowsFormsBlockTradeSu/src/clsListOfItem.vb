' Keeps two in-memory lists, one of individual block-trade deals and one of per-symbol totals, and
' mirrors them into two StockGridList grids. A realtime match goes through
' Add_VoumeAndValue_RealTime, which appends a deal row and adds its volume and value to that
' symbol's total. A cancellation goes through Remove_VoumeAndValue_RealTime, which appends a
' "Cancelled" deal row and subtracts from the total, dropping the symbol and redrawing the summary
' grid when both reach zero. SetValueToList loads both lists from delimited broadcast text and
' PaintData then draws them; grid row numbers are 1-based and taken from list counts. The
' constructor's wcBlockTrade decides how many price digits each deal shows.
Imports TorneRel.Libraries.StockGridView

''' <summary>
''' กำหนดให้เก็บข้อมูลที่มีชนิดเดียวกัน (type)
''' </summary>
''' <remarks></remarks>
Public Class clsListOfItem

    ''' <summary>
    ''' Scratch objects filled while building items; oItemDeal is cleared after each use, while
    ''' oItemSummary keeps the last summary created.
    ''' </summary>
    Private oItemDeal As clsItemDeal
    Private oItemSummary As clsItemSummary
    ''' <summary>
    ''' On the realtime paths each symbol gets at most one entry, because a new entry is created
    ''' only when GetIdxClassSummary finds none; RowSummary links an entry to its grid row.
    ''' </summary>
    Public Property ListOfSummary As New List(Of clsItemSummary)
    ''' <summary>
    ''' Every match and cancellation is appended here and none is removed by the shown code, so
    ''' Count + 1 gives the next deal number and grid row.
    ''' </summary>
    Public Property ListOfDeal As New List(Of clsItemDeal)
    ''' <summary>
    ''' Read by AddDataDealToRow to choose 4 or 2 price decimals.
    ''' </summary>
    Dim wcBlockTrade As wcBlockTrade

    ''' <summary>
    ''' ประกาศจับประเภท class (type) ของ Item เพื่อเก็บตำแหน่ง Index ที่บรรจุอยู่ใน Clss นั้นๆ
    ''' </summary>
    ''' <param name="strSymbol"></param>
    ''' <returns>Protected Function GetIdxClassDeal(ByVal strSymbol As String, ByVal strPrice As String, ByVal strVolume As String) As Object</returns>
    ''' <remarks></remarks>
    Private Function GetIdxClassDeal(ByVal strSymbol As String, ByVal strPrice As String, ByVal strVolume As String) As Object

        Try

            For i As Integer = 0 To ListOfDeal.Count - 1
                ' A match needs the same symbol, a price that is numeric in both or in neither,
                ' equal price and volume compared as Double, and an empty ActiveDeal, so cancelled
                ' rows never match; for example a stored "10.50" matches "10.5". CDbl on a
                ' non-numeric value throws, and the Catch below wraps that error.
                If (ListOfDeal.Item(i).SymbolDeal = strSymbol) AndAlso _
                IsNumeric(ListOfDeal.Item(i).PriceDeal) = IsNumeric(strPrice) AndAlso _
                CDbl(ListOfDeal.Item(i).PriceDeal) = CDbl(strPrice) AndAlso _
                CDbl(ListOfDeal.Item(i).VolumeDeal) = CDbl(strVolume) AndAlso _
                ListOfDeal.Item(i).ActiveDeal = "" Then 'ชื่อสัญลักษณ์ และราคา หากซ้ำกัน
                    Return i
                End If
            Next

        Catch ex As Exception
            ' Rethrows with the method name prefixed to the original message.
            Throw New Exception("Function GetIdxClassDeal " & ex.Message)
        End Try

        ' -1 means no match or an empty list; the result is typed Object, so callers convert it
        ' with CInt.
        Return -1

    End Function
    ''' <summary>
    ''' ประกาศจับประเภท class (type) ของ Item เพื่อเก็บตำแหน่ง Index ที่บรรจุอยู่ใน Clss นั้นๆ
    ''' </summary>
    ''' <param name="strSymbol"></param>
    ''' <returns>Protected Function GetIdxClassSummary(ByVal strSymbol As String) As Object</returns>
    ''' <remarks></remarks>
    Private Function GetIdxClassSummary(ByVal strSymbol As String) As Object
        Try

            For i As Integer = 0 To ListOfSummary.Count - 1
                ' Exact, case-sensitive comparison; the first matching entry wins.
                If ListOfSummary.Item(i).SymbolSummary = strSymbol Then 'ชื่อสัญลักษณ์
                    Return i
                End If
            Next

        Catch ex As Exception
            Throw New Exception("Function GetClassSummary " & ex.Message)
        End Try

        ' Callers test for >= 0, so -1 means the symbol has no summary yet.
        Return -1

    End Function

    ''' <summary>
    ''' เช็คค่าของ Value ที่เป็นค่าว่าง ให้เป็น 0 
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ChkVal(Value As String) As String
        ' Blank or non-numeric text such as "" or "N/A" becomes "0", so the numeric assignments in
        ' the callers cannot fail on it.
        If Value = "" OrElse IsNumeric(Value) = False Then
            Value = "0"
        Else
            Value = Value
        End If
        Return Value
    End Function

    ''' <summary>
    ''' เปรียบเทียบเลยกันถ้าผลเบื้องต้นชื่อ Symbol ที่ส่งเข้ามาไม่มีอยู่ใน List<clsItemSummary) ให้เช็ครายการ Deal Realtime ที่ส่งเข้ามาว่าจากราคาและ Volume เดิมหรือไม่ ถ้า ใช่แสดงว่า รายการ Realtime ของมูลค่าและ Volume ที่ส่งเข้ามาหากแต่งของเก่าให้ถอน Summary ออก ถ้าที่เหลือเป็นลบประกาศให้เป็น 0 เก็บข้อมูลเข้า <clsItemSummary)
    ''' </summary>
    ''' <param name="oDealRealtime"></param>
    ''' <param name="oGridDeal"></param>
    ''' <param name="oGridSummary"></param>
    ''' <remarks></remarks>
    Public Sub Add_VoumeAndValue_RealTime(ByVal oDealRealtime As clsItemDeal, ByVal oGridDeal As StockGridList, ByVal oGridSummary As StockGridList)
        ' Inferred as Integer, so the String from ChkVal is converted when assigned.
        Dim intVolume = 0
        Dim intSumVol As Integer = 0
        Dim decSumValue As Decimal = 0
        Dim decValue As Decimal = 0
        Dim idx As Integer
        Dim blnIsName As Boolean = False

        Try

            '----ADD ListOfDeal Realtime----
            oDealRealtime.NoDeal = ListOfDeal.Count + 1
            oDealRealtime.RowDeal = ListOfDeal.Count + 1
            ' The grid is cleared only before the first deal, so that deal lands on row 1,
            ' matching its RowDeal of 1.
            If ListOfDeal.Count = 0 Then
                oGridDeal.RemoveAllItem
            End If
            ' The item is added to the list before it is drawn; its row number was taken from the
            ' count before the add.
            ListOfDeal.Add(oDealRealtime)
            AddDataDealToRow(oDealRealtime, oGridDeal)
            '----

            intVolume = ChkVal(oDealRealtime.VolumeDeal) 'รับค่าทุกครั้งที่ Match เตอร์
            decValue = ChkVal(oDealRealtime.ValueDeal) 'รับค่าทุกครั้งที่ Match เตอร์
            Dim strSymbol = oDealRealtime.SymbolDeal

            ' When the symbol is new, intSumVol and decSumValue stay 0 and the total is just this
            ' deal.
            idx = CInt(GetIdxClassSummary(strSymbol))
            If idx >= 0 Then '----กรณีเจอชื่อที่ตรงกัน
                intSumVol = CInt(ListOfSummary(idx).VolumeSummary) 'ค่าเดิมสำหรับ Sum และนำไปไว้เพิ่มค่าเก่าจนสิ้นอาเซท
                decSumValue = ListOfSummary(idx).ValueSummary
            End If

            ' Example: a stored 5,000 shares and 2,500,000 plus a new deal of 1,000 shares and
            ' 520,000 gives 6,000 and 3,020,000, and column 3 then shows 3.02 (millions, two
            ' decimals).
            Dim intTotalVol As Integer = (intSumVol + intVolume) 'ค่าบวกปัจจุบัน Realtime Match

            Dim decTotalValue As Decimal = decSumValue + decValue

            If idx >= 0 Then
                '--กรณี Symbol ชื่อนี้ add ผล Summary แล้ว ให้บวกค่าเพิ่ม add class list ตัวเก่า ให้สัญลักษณ์ตัวเดิมใน List-- 
                ListOfSummary(idx).VolumeSummary = CStr(intTotalVol)
                ListOfSummary(idx).ValueSummary = CStr(decTotalValue)
                ' Updates the existing grid row in place: column 1 is the symbol, 2 the volume
                ' with no decimals, 3 the value in millions.
                oGridSummary.TextMatrix(ListOfSummary(idx).RowSummary, 1) = ListOfSummary(idx).SymbolSummary
                oGridSummary.TextMatrix(ListOfSummary(idx).RowSummary, 2) = FormatNumber(ListOfSummary(idx).VolumeSummary, 0, TriState.True)
                oGridSummary.TextMatrix(ListOfSummary(idx).RowSummary, 3) = FormatNumber(ListOfSummary(idx).ValueSummary / 1000000, 2, TriState.True)
            Else
                '---กรณี Symbol ชื่อนี้ยังไม่ถูกใส่เข้าไปเพิ่มใน Class List ให้เพิ่มสัญลักษณ์เข้าไปก่อน พร้อมเอา Qty ลง ให้เอาค่าปัจจุบัน Realtime Match + ค่าเพิ่ม (Qty ของสัญลักษณ์ใหม่ที่ยังไม่มีในสารบบ)
                If ListOfSummary.Count = 0 Then
                    ' Cleared only before the first summary, for the same reason as the deal grid.
                    oGridSummary.RemoveAllItem
                End If
                oItemSummary = New clsItemSummary
                ' The row is taken from the count before the add; AddDataSummaryToRow may lower it
                ' to the grid's row count.
                oItemSummary.RowSummary = ListOfSummary.Count + 1
                oItemSummary.SymbolSummary = strSymbol
                oItemSummary.VolumeSummary = CStr(intTotalVol)
                oItemSummary.ValueSummary = CStr(decTotalValue)
                ListOfSummary.Add(oItemSummary)
                AddDataSummaryToRow(oItemSummary, oGridSummary)
            End If

            ' The summary grid is re-sorted by its "Value(M฿)" column after every match.
            SortColumeVolume(oGridSummary)

        Catch ex As Exception
            Throw New Exception("Sub Add_VoumeAndValue_RealTime " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Realtime กรณี Cancelled Order
    ''' </summary>
    ''' <param name="strSymbolRealtime"></param>
    ''' <param name="intVolumeRealtime"></param>
    ''' <param name="decPriceRealtime"></param>
    ''' <param name="strTimeRealtime"></param>
    ''' <param name="oGridDeal"></param>
    ''' <param name="oGridSummary"></param>
    ''' <remarks></remarks>
    Public Sub Remove_VoumeAndValue_RealTime(ByVal strSymbolRealtime As String, ByVal intVolumeRealtime As Integer, ByVal decPriceRealtime As Decimal, ByVal strTimeRealtime As String, ByVal oGridDeal As StockGridList, ByVal oGridSummary As StockGridList, ByVal dblMultiplier As Double)
        Dim intSumVol As Integer = 0
        Dim intRemaining As Integer = 0
        Dim intVolumeRemove As Integer = 0
        Dim decValueTotal As Decimal = 0
        Dim decValueRealtime As Decimal = 0
        Dim decValueRemove As Decimal = 0
        Try
            '----เพิ่ม ListOfDeal ที่ realtime (กรณีลบ)----
            Dim oItemDealRemove = New clsItemDeal
            ' The cancelled deal is logged as its own row, and the original matched row is not
            ' changed.
            With oItemDealRemove
                .NoDeal = ListOfDeal.Count + 1
                .RowDeal = ListOfDeal.Count + 1
                .PriceDeal = decPriceRealtime
                .VolumeDeal = intVolumeRealtime
                .TimeDeal = strTimeRealtime
                .SymbolDeal = strSymbolRealtime
                ' CalValueRealtime returns volume × price × multiplier as text with two decimals
                ' and grouping; for example 1,000 × 10.50 × 1 gives "10,500.00", or "0.00" when
                ' volume or price is not positive.
                .ValueDeal = CalValueRealtime(CInt(.VolumeDeal), CDec(.PriceDeal), dblMultiplier)
                ' This text appears in column 7 and makes GetIdxClassDeal skip the row.
                .ActiveDeal = "Cancelled"
            End With

            ' As in the add path, the grid is cleared before the first deal row.
            If ListOfDeal.Count = 0 Then
                oGridDeal.RemoveAllItem
            End If
            ListOfDeal.Add(oItemDealRemove)
            AddDataDealToRow(oItemDealRemove, oGridDeal)
            oItemDealRemove = Nothing
            '----

            Dim intIdx As Integer = CInt(GetIdxClassSummary(strSymbolRealtime))
            ' If the symbol has no summary, only the deal row is recorded and the totals are left
            ' unchanged.
            If intIdx >= 0 Then '----กรณีเจอชื่อที่ตรงกัน

                ' Recomputed in the same way as the deal row's value, so the amount subtracted
                ' equals what the row shows.
                Dim decValue As Decimal = CalValueRealtime(intVolumeRealtime, decPriceRealtime, dblMultiplier) 'ค่าที่ Cancelled
                intSumVol = CInt(ListOfSummary(intIdx).VolumeSummary)
                decValueTotal = ListOfSummary(intIdx).ValueSummary

                '--รวมค่าเพื่อนำไปจำแหน่งเก็บของเดิม
                intRemaining = CInt(FormatNumber(intSumVol - intVolumeRealtime, 0, TriState.True))

                ' Example: a total of 10,500 minus a cancelled 10,500 leaves 0; together with zero
                ' volume this removes the symbol below.
                decValueRemove = decValueTotal - decValue

                ListOfSummary(intIdx).VolumeSummary = CStr(intRemaining)
                ListOfSummary(intIdx).ValueSummary = CStr(decValueRemove)

                ' When both volume and value reach zero, the symbol is removed from the list
                ' instead of showing a zero row.
                If CInt(ListOfSummary(intIdx).VolumeSummary) = 0 AndAlso Convert.ToBoolean(CDec(ListOfSummary(intIdx).ValueSummary = 0)) Then '----Summary=0
                    ' The whole summary grid is rebuilt because removing an entry leaves later
                    ' rows out of place; each remaining entry is drawn at its stored RowSummary,
                    ' which is clamped to the grid's row count. No sort runs on this path.
                    oGridSummary.RemoveAllItem()
                    ListOfSummary.RemoveAt(intIdx)
                    For Each itemSummary In ListOfSummary
                        AddDataSummaryToRow(itemSummary, oGridSummary)
                    Next

                Else
                    ' Otherwise only the volume and value cells of the existing row are rewritten.
                    oGridSummary.TextMatrix(ListOfSummary(intIdx).RowSummary, 2) = FormatNumber(ListOfSummary(intIdx).VolumeSummary, 0, TriState.True)
                    oGridSummary.TextMatrix(ListOfSummary(intIdx).RowSummary, 3) = FormatNumber(ListOfSummary(intIdx).ValueSummary / 1000000, 2, TriState.True)
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Sub Remove_VoumeAndValue_RealTime " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' ยัดค่ารายการ Deal เข้าแต่ละ Row
    ''' </summary>
    ''' <param name="oDeal"></param>
    ''' <param name="oGridDeal"></param>
    ''' <remarks></remarks>
    Private Sub AddDataDealToRow(ByVal oDeal As clsItemDeal, ByVal oGridDeal As StockGridList)
        Try
            With oDeal
                ' Adds an empty row first, so the row at RowDeal exists before its cells are set.
                oGridDeal.AddItem("")
                For intCols As Integer = 1 To oGridDeal.Columns.Count
                    ' Alignment: column 2 (symbol) left, columns 1 and 7 centered, all others
                    ' right.
                    If intCols = 2 Then
                        oGridDeal.TextAlignMatrix(.RowDeal, intCols) = StockGridList.TextAlign.LeftMiddle
                    ElseIf intCols = 7 OrElse intCols = 1 Then
                        oGridDeal.TextAlignMatrix(.RowDeal, intCols) = StockGridList.TextAlign.CenterMiddle
                    Else
                        oGridDeal.TextAlignMatrix(.RowDeal, intCols) = StockGridList.TextAlign.RightMiddle
                    End If
                Next
                oGridDeal.TextMatrix(.RowDeal, 1) = .NoDeal
                oGridDeal.TextMatrix(.RowDeal, 2) = .SymbolDeal
                '--ราคา SET
                'TFEX ราคา 4 หลัก
                If wcBlockTrade.ListOfTFEXInterest IsNot Nothing AndAlso wcBlockTrade.ListOfTFEXInterest.Contains(.SymbolDeal) Then
                    .DigitNumber = 4
                Else
                    .DigitNumber = 2
                End If
                oGridDeal.TextMatrix(.RowDeal, 3) = FormatNumber(.PriceDeal, .DigitNumber, TriState.True) '--ราคา
                oGridDeal.TextMatrix(.RowDeal, 4) = FormatNumber(.VolumeDeal, 0, TriState.True)           '--ผลรวม
                ' Value is shown in millions with two decimals, as in the summary grid.
                oGridDeal.TextMatrix(.RowDeal, 5) = FormatNumber(CDbl(.ValueDeal) / 1000000, 2, TriState.True)           '--ผลรวม
                ' TimeDeal must parse as a date; a parse failure is rethrown by the Catch with
                ' this method's label.
                oGridDeal.TextMatrix(.RowDeal, 6) = CDate(.TimeDeal).ToString("HH:mm:ss") '--เวลา
                oGridDeal.TextMatrix(.RowDeal, 7) = .ActiveDeal
            End With
        Catch ex As Exception
            Throw New Exception("Sub AddDataToRow " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' ยัดค่า Summary เข้าแต่ละ Row
    ''' </summary>
    ''' <param name="oSummary"></param>
    ''' <param name="oGridSummary"></param>
    ''' <remarks></remarks>
    Private Sub AddDataSummaryToRow(ByVal oSummary As clsItemSummary, ByVal oGridSummary As StockGridList)
        Try
            With oSummary
                oGridSummary.AddItem("")
                ' If the grid has fewer rows than the stored row number, the entry and its number
                ' are moved to the grid's last row, so the cell writes below stay in range.
                If oGridSummary.Rows < .RowSummary Then
                    .RowSummary = oGridSummary.Rows
                    .NoSummary = oGridSummary.Rows
                End If
                oGridSummary.TextAlignMatrix(.RowSummary, 1) = StockGridList.TextAlign.LeftMiddle
                oGridSummary.TextAlignMatrix(.RowSummary, 2) = StockGridList.TextAlign.RightMiddle
                oGridSummary.TextAlignMatrix(.RowSummary, 3) = StockGridList.TextAlign.RightMiddle
                oGridSummary.TextMatrix(.RowSummary, 1) = .SymbolSummary
                oGridSummary.TextMatrix(.RowSummary, 2) = FormatNumber(.VolumeSummary, 0, TriState.True)
                ' Value is shown in millions with two decimals.
                oGridSummary.TextMatrix(.RowSummary, 3) = FormatNumber(CDbl(.ValueSummary) / 1000000, 2, TriState.True)
            End With
        Catch ex As Exception
            Throw New Exception("Sub AddDataSummaryToRow " & ex.Message)
        End Try
    End Sub
    Private Sub SortColumeVolume(ByVal oGridSummary As StockGridList)
        Try
            ' Sorting is skipped unless the grid reports more than one row.
            If oGridSummary.Rows > 1 Then
                ' The column is found by its header text, so renaming that header would change
                ' what gets sorted.
                oGridSummary.CurrentColumnSort = oGridSummary.GetColumnByName("Value(M฿)")
                oGridSummary.TypeSorting = StockGridList.TypeSort.Ascending
                oGridSummary.SortProcess(oGridSummary.GetColumnByName("Value(M฿)"))
            End If
        Catch ex As Exception
            Throw New Exception("Sub SortColumeVolume " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' วาด BlockTrade เอง ให้เอาข้อมูลใน List มา แสดงใน Grid
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PaintData(ByVal oGridDeal As StockGridList, ByVal oGridSummary As StockGridList)
        Try
            ' Rows are appended without clearing either grid first, and each item is drawn at its
            ' stored row number.
            For Each itemDeal In ListOfDeal
                AddDataDealToRow(itemDeal, oGridDeal)
            Next

            For Each itemSummary In ListOfSummary
                AddDataSummaryToRow(itemSummary, oGridSummary)
            Next
            SortColumeVolume(oGridSummary)
        Catch ex As Exception
            Throw New Exception("Sub PaintData " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' เอาค่า จาก Broad Case มา เข้า List เตรียม Paint
    ''' </summary>
    ''' <param name="intCase"></param>
    ''' <param name="strValue"></param>
    ''' <remarks></remarks>
    Public Sub SetValueToList(ByVal intCase As Integer, ByVal strValue As String)
        Try
            ' Rows are separated by '#' and fields by ';'. An empty string yields one row with a
            ' single field, so reading field 1 fails and the error is rethrown.
            Dim arrRows = strValue.Split("#"c) 'row
            Dim arrItem() As String
            ' Case 0 loads deals and case 1 loads summaries; any other value does nothing. Loaded
            ' items are appended to whatever the lists already hold.
            Select Case intCase
                Case 0
                    For j As Integer = 0 To arrRows.Length - 1
                        arrItem = arrRows(j).Split(";"c) 'column
                        oItemDeal = New clsItemDeal
                        With oItemDeal
                            ' Deal field order: number, symbol, price, volume, value, time, active
                            ' text, multiplier; the number serves as both the row and the display
                            ' number.
                            .RowDeal = CInt(arrItem(0))
                            .NoDeal = CInt(arrItem(0)) 'INT
                            .SymbolDeal = arrItem(1) 'STRING
                            .PriceDeal = arrItem(2) 'STRING
                            .VolumeDeal = arrItem(3) 'STRING
                            .ValueDeal = arrItem(4) 'STRING
                            .TimeDeal = arrItem(5) 'STRING
                            .ActiveDeal = arrItem(6) 'STRING
                            .Muliplier = CDbl(arrItem(7))
                        End With
                        ListOfDeal.Add(oItemDeal)
                        oItemDeal = Nothing
                    Next
                Case 1
                    For j As Integer = 0 To arrRows.Length - 1
                        arrItem = arrRows(j).Split(";"c) 'column
                        oItemSummary = New clsItemSummary
                        With oItemSummary
                            ' Summary field order: number, symbol, volume, value, multiplier.
                            .RowSummary = CInt(arrItem(0))
                            .NoSummary = CInt(arrItem(0)) 'INT
                            .SymbolSummary = arrItem(1) 'STRING
                            .VolumeSummary = arrItem(2) 'STRING
                            .ValueSummary = arrItem(3) 'STRING
                            .Muliplier = CDbl(arrItem(4))
                        End With
                        ListOfSummary.Add(oItemSummary)
                        oItemSummary = Nothing
                    Next
            End Select
        Catch ex As Exception
            Throw New Exception("Sub SetValueToList " & ex.Message)
        End Try
    End Sub

    Sub New(ByRef wc As wcBlockTrade)
        ' Keeps the given wcBlockTrade, whose ListOfTFEXInterest is consulted on every deal row
        ' drawn.
        Me.wcBlockTrade = wc
    End Sub

End Class
