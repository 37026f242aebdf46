' Stands in for: the server's Cmd 0109, the stocks ranked by accumulated NVDR net buying (mode 1)
' or net selling (mode 2), which 001 ucAccumulateNvdrRanking reads.
' Request: "mode|periodDays|Previous|||" (the last periodDays trading days of data/nvdr.txt) or
' "mode|period|Between|yyyy-MM-dd|yyyy-MM-dd|maxIntervalDays" (the days between the two dates).
' Reply: "firstDay#lastDay#rows", rows "|"-separated: symbol;cost average (net value / net volume);
' close before the period;net value (million baht);last close;close at the period's end;ceiling;floor.
' Net Buy lists the positive net values, largest first; Net Sell the negative ones, lowest first.
<Cmd("0109")>
Public Class Cmd0109
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strMode As String = arrParam(0)
        If strMode <> "1" AndAlso strMode <> "2" Then Throw New ArgumentException("mode must be 1 or 2")
        Dim lstDays As List(Of Date) = DataStore.Rows("nvdr.txt").Select(Function(r) ParseDate(r(0))).Distinct().OrderBy(Function(d) d).ToList()
        Dim lstWindow As List(Of Date)
        If arrParam(2) = "Between" Then
            Dim dtStart As Date = ParseDate(arrParam(3)), dtEnd As Date = ParseDate(arrParam(4))
            If dtStart > dtEnd Then Throw New ArgumentException("start date after end date")
            If arrParam(5) <> "" AndAlso (dtEnd - dtStart).TotalDays > CInt(arrParam(5)) Then Throw New ArgumentException("more than " & arrParam(5) & " days")
            lstWindow = lstDays.Where(Function(d) d >= dtStart AndAlso d <= dtEnd).ToList()
            If lstWindow.Count = 0 Then Return DayText(dtStart) & "#" & DayText(dtEnd) & "#"
        Else
            lstWindow = lstDays.Skip(Math.Max(0, lstDays.Count - CInt(arrParam(1)))).ToList()
        End If

        Dim dictNet As New Dictionary(Of String, Double()) ' volume, value
        For Each arr As String() In DataStore.Rows("nvdr.txt")
            If Not lstWindow.Contains(ParseDate(arr(0))) Then Continue For
            If Not dictNet.ContainsKey(arr(1)) Then dictNet(arr(1)) = New Double() {0, 0}
            dictNet(arr(1))(0) += Num(arr(2)) - Num(arr(4))
            dictNet(arr(1))(1) += Num(arr(3)) - Num(arr(5))
        Next

        Dim dictDaily As Dictionary(Of String, List(Of String())) = Daily()
        Dim dtFirst As Date = lstWindow.First(), dtLast As Date = lstWindow.Last()
        Dim dtToday As Date = TradingDays().First()
        Dim lstRows As New List(Of KeyValuePair(Of Double, String))
        For Each kv As KeyValuePair(Of String, Double()) In dictNet
            Dim dblValue As Double = kv.Value(1)
            If (strMode = "1" AndAlso dblValue <= 0) OrElse (strMode = "2" AndAlso dblValue >= 0) Then Continue For
            Dim lstDaily As List(Of String()) = dictDaily(kv.Key)
            Dim dblLast As Double = CloseOn(lstDaily, dtToday)
            Dim dblCost As Double = If(kv.Value(0) = 0, 0, dblValue / kv.Value(0))
            lstRows.Add(New KeyValuePair(Of Double, String)(dblValue, String.Join(";", kv.Key, Fmt(dblCost), Fmt(CloseOn(lstDaily, dtFirst.AddDays(-1))),
                        Fmt(dblValue / 1000000.0), Fmt(dblLast), Fmt(CloseOn(lstDaily, dtLast)), Fmt(dblLast * 1.3), Fmt(dblLast * 0.7))))
        Next
        Dim lstSorted = If(strMode = "1", lstRows.OrderByDescending(Function(r) r.Key), lstRows.OrderBy(Function(r) r.Key))
        Return DayText(dtFirst) & "#" & DayText(dtLast) & "#" & String.Join("|", lstSorted.Select(Function(r) r.Value))
    End Function

End Class
