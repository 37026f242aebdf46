' Stands in for: the server's Cmd 0125, the stocks of an index, market, sector or industry with
' their price change over a period and their latest quarterly net profit, which 002
' ucComparativeRelativeStrength ranks against the group.
' Request: "group|periodDays". Prices are the last close (data/history.txt) and the close periodDays
' calendar days before it. The group's own value is the sum of its members' closes.
' Reply: "|"-separated records; the first is the group: name;last;prev;SecID (0: no real-time
' field); then one per member: symbol;name;last;prev;net profit of the latest quarter a year
' before;net profit of the latest quarter;quarter;year;as-of date (dd/MM/yyyy).
<Cmd("0125")>
Public Class Cmd0125
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim lstMembers As List(Of String) = Members(arrParam(0))
        If lstMembers.Count = 0 Then Throw New ArgumentException("unknown group " & arrParam(0))
        Dim dtToday As Date = TradingDays().First()
        Dim dtBefore As Date = dtToday.AddDays(-CInt(arrParam(1)))
        Dim dictDaily As Dictionary(Of String, List(Of String())) = Daily()

        Dim dblGroupLast As Double = 0, dblGroupPrev As Double = 0
        Dim lstRecords As New List(Of String)
        For Each strSymbol As String In lstMembers
            Dim dblLast As Double = CloseOn(dictDaily(strSymbol), dtToday)
            Dim dblPrev As Double = CloseOn(dictDaily(strSymbol), dtBefore)
            dblGroupLast += dblLast
            dblGroupPrev += dblPrev
            Dim lstQuarters As List(Of String()) = Quarters(strSymbol)
            Dim arrNow As String() = lstQuarters.Last()
            Dim arrYearAgo As String() = lstQuarters.FirstOrDefault(Function(q) CInt(q(1)) = CInt(arrNow(1)) - 1 AndAlso q(2) = arrNow(2))
            lstRecords.Add(String.Join(";", strSymbol, CompanyName(strSymbol), Fmt(dblLast), Fmt(dblPrev),
                                       If(arrYearAgo Is Nothing, "0", arrYearAgo(4)), arrNow(4), arrNow(2), arrNow(1),
                                       ParseDate(arrNow(3)).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)))
        Next
        lstRecords.Insert(0, String.Join(";", arrParam(0), Fmt(dblGroupLast), Fmt(dblGroupPrev), "0"))
        Return String.Join("|", lstRecords)
    End Function

End Class
