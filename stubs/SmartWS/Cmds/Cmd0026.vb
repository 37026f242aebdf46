Imports System.Globalization

' Stands in for: the server's Cmd 0026, the fundamental scan that 055 wcScanTopFundamental shows.
' Param "symbolType|subType|tag;value1;value2;comparison;sort#...": symbol type 0 all, 1 SET,
' 6 mai, an index (2 SET50, 3 SET100, 10 SETHD ... as Cmd1009.ScanSymbolType names them) its
' members in index_members.txt, any other all; comparison 0 none, 1 =, 2 <>, 3 <, 4 >, 5 >=,
' 6 <=, 7 between, 8 not between; sort 0 descending, 1 ascending, 2 none. The tags computed from the current price and
' financials.txt (and daily.txt) are p/e, p/bv, %dividend, dividendcoverage, roe and avgval5 (M฿);
' a symbol without a value for a compared tag does not match, other tags are not in the data and
' are left out.
' Reply: "|"-separated rows "encodedSymbol;Last;Chg;;;Ceiling;Floor;Prev;BoardLot;dd/MM/yyyy;
' tag:value#tag:value".
<Cmd("0026")>
Public Class Cmd0026
    Implements ICmd

    Private Shared ReadOnly Tags As String() = {"p/e", "p/bv", "%dividend", "dividendcoverage", "roe", "avgval5"}

    Private Shared Function Value(ByVal q As Market.Quote, ByVal strTag As String) As Double?
        Select Case strTag.ToLowerInvariant()
            Case "p/e" : If q.EPS > 0 Then Return q.Price / q.EPS
            Case "p/bv" : If q.BookValue > 0 Then Return q.Price / q.BookValue
            Case "%dividend" : If q.Price > 0 Then Return q.Dividend * 100 / q.Price
            Case "dividendcoverage" : If q.Dividend > 0 Then Return q.EPS / q.Dividend
            Case "roe" : If q.BookValue > 0 Then Return q.EPS * 100 / q.BookValue
            Case "avgval5" : Return q.AvgVal5 / 1000000
        End Select
        Return Nothing
    End Function

    Private Shared Function Matches(ByVal dbl As Double, ByVal intComparison As Integer, ByVal dbl1 As Double, ByVal dbl2 As Double) As Boolean
        Select Case intComparison
            Case 1 : Return dbl = dbl1
            Case 2 : Return dbl <> dbl1
            Case 3 : Return dbl < dbl1
            Case 4 : Return dbl > dbl1
            Case 5 : Return dbl >= dbl1
            Case 6 : Return dbl <= dbl1
            Case 7 : Return dbl >= Math.Min(dbl1, dbl2) AndAlso dbl <= Math.Max(dbl1, dbl2)
            Case 8 : Return dbl < Math.Min(dbl1, dbl2) OrElse dbl > Math.Max(dbl1, dbl2)
        End Select
        Return True
    End Function

    Private Shared Function Number(ByVal str As String) As Double
        Return If(str.Trim() = "", 0, Double.Parse(str, NumberStyles.Number, CultureInfo.InvariantCulture))
    End Function

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intType As Integer = CInt(arrParam(0))
        Dim lstConditions As New List(Of String())
        If arrParam.Length > 2 Then lstConditions.AddRange(arrParam(2).Split("#"c).Select(Function(c) c.Split(";"c)))
        Dim arrIndex As String() = OrderBook.Row("index_members.txt", [Enum].GetName(GetType(Cmd1009.ScanSymbolType), intType))
        Dim lst As IEnumerable(Of Market.Quote) = Market.Quotes().Where(Function(q) If(arrIndex IsNot Nothing, arrIndex(1).Split(","c).Contains(q.Symbol),
                                                                                      (intType <> 1 AndAlso intType <> 6) OrElse q.Market = If(intType = 1, "SET", "mai")))
        For Each arrCondition As String() In lstConditions
            Dim strTag As String = arrCondition(0), intComparison As Integer = CInt(arrCondition(3))
            If intComparison = 0 OrElse Not Tags.Contains(strTag.ToLowerInvariant()) Then Continue For
            Dim dbl1 As Double = Number(arrCondition(1)), dbl2 As Double = Number(arrCondition(2))
            lst = lst.Where(Function(q) Value(q, strTag).HasValue AndAlso Matches(Value(q, strTag).Value, intComparison, dbl1, dbl2)).ToList()
        Next
        Dim lstSorted As IOrderedEnumerable(Of Market.Quote) = lst.OrderBy(Function(q) 0)
        For Each arrCondition As String() In lstConditions
            Dim strTag As String = arrCondition(0)
            Select Case arrCondition(4)
                Case "0" : lstSorted = lstSorted.ThenByDescending(Function(q) Value(q, strTag).GetValueOrDefault(Double.MinValue))
                Case "1" : lstSorted = lstSorted.ThenBy(Function(q) Value(q, strTag).GetValueOrDefault(Double.MaxValue))
            End Select
        Next
        Dim strDate As String = Date.Today.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        Return String.Join("|", lstSorted.Select(Function(q) String.Join(";", {Encode(q.Symbol), Market.Fmt(q.Last), Market.Fmt(q.Chg), "", "", Market.Fmt(q.Ceiling), Market.Fmt(q.Floor),
                   Market.Fmt(q.Prev), Market.Fmt(q.BoardLot, "0"), strDate,
                   String.Join("#", lstConditions.Where(Function(c) Value(q, c(0)).HasValue).Select(Function(c) c(0) & ":" & Market.Fmt(Value(q, c(0)).Value)))})))
    End Function

End Class
