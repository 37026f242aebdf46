' Stands in for: the server's Cmd 0124, the stocks of a group ranked by the growth of a quarterly
' figure, which 025 ucFundamantalRanking shows.
' Request: "rankingValue|period|group": ranking 1 = net profit, 2 = revenue (data/quarters.txt);
' period "3M", "6M", "9M" or "12M" sums the latest 1 to 4 quarters ("Last") and the same quarters
' a year before ("Prev"); group as in Cmd 0125.
' Reply: "|"-separated rows, highest growth first: symbol;prev;last;change;% change;as-of date of
' the latest quarter (dd/MM/yyyy).
<Cmd("0124")>
Public Class Cmd0124
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intColumn As Integer
        Select Case arrParam(0)
            Case "1" : intColumn = 4
            Case "2" : intColumn = 5
            Case Else : Throw New ArgumentException("unknown ranking " & arrParam(0))
        End Select
        Dim intQuarters As Integer
        Select Case arrParam(1).ToUpperInvariant()
            Case "3M" : intQuarters = 1
            Case "6M" : intQuarters = 2
            Case "9M" : intQuarters = 3
            Case "12M" : intQuarters = 4
            Case Else : Throw New ArgumentException("unknown period " & arrParam(1))
        End Select
        Dim lstMembers As List(Of String) = Members(arrParam(2))
        If lstMembers.Count = 0 Then Throw New ArgumentException("unknown group " & arrParam(2))

        Dim lstRows As New List(Of KeyValuePair(Of Double, String))
        For Each strSymbol As String In lstMembers
            Dim lstQuarters As List(Of String()) = Quarters(strSymbol)
            If lstQuarters.Count < intQuarters + 4 Then Continue For
            Dim dblLast As Double = lstQuarters.Skip(lstQuarters.Count - intQuarters).Sum(Function(q) Num(q(intColumn)))
            Dim dblPrev As Double = lstQuarters.Skip(lstQuarters.Count - intQuarters - 4).Take(intQuarters).Sum(Function(q) Num(q(intColumn)))
            Dim dblPChg As Double = If(dblPrev = 0, 0, (dblLast - dblPrev) * 100 / Math.Abs(dblPrev))
            lstRows.Add(New KeyValuePair(Of Double, String)(dblPChg, String.Join(";", strSymbol, Fmt(dblPrev), Fmt(dblLast), Fmt(dblLast - dblPrev), Fmt(dblPChg),
                        ParseDate(lstQuarters.Last()(3)).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture))))
        Next
        Return String.Join("|", lstRows.OrderByDescending(Function(r) r.Key).Select(Function(r) r.Value))
    End Function

End Class
