' Stands in for: the server's ranking by NVDR share of traded value, which 091
' prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking asks for.
' Request: the market or index (SET, mai, SET50, SET100 ...: HistoryCmd.Members).
' Reply: "day#rows" for the last day of data/nvdr.txt, rows "|"-separated: symbol;close;change
' from the day before;% change;traded value (history.txt);NVDR buy value;NVDR sell value;NVDR net
' value;% NVDR ((buy + sell) * 100 / (2 * traded value)). Largest % NVDR first.
<Cmd("0180")>
Public Class Cmd0180
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstMembers As List(Of String) = Members(If(oRequest.Param, ""))
        If lstMembers.Count = 0 Then Throw New ArgumentException("unknown market " & oRequest.Param)
        Dim dtDay As Date = DataStore.Rows("nvdr.txt").Select(Function(r) ParseDate(r(0))).Max()
        Dim dictDaily As Dictionary(Of String, List(Of String())) = Daily()
        Dim lstRows As New List(Of KeyValuePair(Of Double, String))
        For Each arr As String() In DataStore.Rows("nvdr.txt")
            If ParseDate(arr(0)) <> dtDay OrElse Not lstMembers.Contains(arr(1)) Then Continue For
            Dim arrDay As String() = DayRow(dictDaily(arr(1)), dtDay)
            Dim dblClose As Double = Num(arrDay(5)), dblPrev As Double = CloseOn(dictDaily(arr(1)), dtDay.AddDays(-1))
            Dim dblValue As Double = Num(arrDay(7)), dblBuy As Double = Num(arr(3)), dblSell As Double = Num(arr(5))
            Dim dblPercent As Double = If(dblValue = 0, 0, (dblBuy + dblSell) * 100 / (2 * dblValue))
            lstRows.Add(New KeyValuePair(Of Double, String)(dblPercent, String.Join(";", arr(1), Fmt(dblClose), Fmt(dblClose - dblPrev),
                        Fmt(If(dblPrev = 0, 0, (dblClose - dblPrev) * 100 / dblPrev)), Fmt(dblValue, "0"), Fmt(dblBuy, "0"), Fmt(dblSell, "0"),
                        Fmt(dblBuy - dblSell, "0"), Fmt(dblPercent))))
        Next
        Return DayText(dtDay) & "#" & String.Join("|", lstRows.OrderByDescending(Function(r) r.Key).Select(Function(r) r.Value))
    End Function

End Class
