' Stands in for: the server's NVDR average cost per stock, which 090
' NVDRCostAvgAnalysis.ucNVDRCostAvgAnalysis asks for.
' Request: "mode|symbols|yyyy-MM-dd|yyyy-MM-dd|days": mode 1 the days of data/nvdr.txt between the
' two dates, mode 2 its last "days" trading days; symbols comma-separated, blank = every NVDR stock.
' Reply: "firstDay#lastDay#rows", rows "|"-separated: symbol;buy volume;buy value;sell volume;
' sell value;average buy;average sell;net volume;net value;net cost (net value / net volume);
' last (its last price so far today where it has traded, Quotes.SetDay, else its last close).
' Symbols in symbol order; a symbol with no NVDR trades in the period is left out.
<Cmd("0179")>
Public Class Cmd0179
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        If arrParam.Length < 5 Then Throw New ArgumentException("mode|symbols|start|end|days")
        Dim lstDays As List(Of Date) = DataStore.Rows("nvdr.txt").Select(Function(r) ParseDate(r(0))).Distinct().OrderBy(Function(d) d).ToList()
        Dim lstWindow As List(Of Date)
        If arrParam(0) = "1" Then
            Dim dtStart As Date = ParseDate(arrParam(2)), dtEnd As Date = ParseDate(arrParam(3))
            If dtStart > dtEnd Then Throw New ArgumentException("start date after end date")
            lstWindow = lstDays.Where(Function(d) d >= dtStart AndAlso d <= dtEnd).ToList()
            If lstWindow.Count = 0 Then Return DayText(dtStart) & "#" & DayText(dtEnd) & "#"
        ElseIf arrParam(0) = "2" Then
            lstWindow = lstDays.Skip(Math.Max(0, lstDays.Count - CInt(arrParam(4)))).ToList()
        Else
            Throw New ArgumentException("mode must be 1 or 2")
        End If
        Dim lstSymbols As List(Of String) = arrParam(1).ToUpperInvariant().Split(","c).Where(Function(s) s <> "").ToList()

        Dim dictSum As New SortedDictionary(Of String, Double())(StringComparer.Ordinal) ' buy volume, buy value, sell volume, sell value
        For Each arr As String() In DataStore.Rows("nvdr.txt")
            If Not lstWindow.Contains(ParseDate(arr(0))) OrElse (lstSymbols.Count > 0 AndAlso Not lstSymbols.Contains(arr(1))) Then Continue For
            If Not dictSum.ContainsKey(arr(1)) Then dictSum(arr(1)) = New Double() {0, 0, 0, 0}
            For i As Integer = 0 To 3
                dictSum(arr(1))(i) += Num(arr(i + 2))
            Next
        Next

        Dim dictDaily As Dictionary(Of String, List(Of String())) = Daily()
        Dim dtToday As Date = TradingDays().First()
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.SetDay()
        Dim lstRows As New List(Of String)
        For Each kv As KeyValuePair(Of String, Double()) In dictSum
            Dim s As Double() = kv.Value
            Dim dblNetVolume As Double = s(0) - s(2), dblNetValue As Double = s(1) - s(3)
            lstRows.Add(String.Join(";", kv.Key, Fmt(s(0), "0"), Fmt(s(1), "0"), Fmt(s(2), "0"), Fmt(s(3), "0"),
                                    Fmt(If(s(0) = 0, 0, s(1) / s(0))), Fmt(If(s(2) = 0, 0, s(3) / s(2))), Fmt(dblNetVolume, "0"), Fmt(dblNetValue, "0"),
                                    Fmt(If(dblNetVolume = 0, 0, dblNetValue / dblNetVolume)), Fmt(If(dictDay(kv.Key).Last <> 0, dictDay(kv.Key).Last, CloseOn(dictDaily(kv.Key), dtToday)))))
        Next
        Return DayText(lstWindow.First()) & "#" & DayText(lstWindow.Last()) & "#" & String.Join("|", lstRows)
    End Function

End Class
