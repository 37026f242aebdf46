Imports System.Globalization

' Stands in for: the server's analysts' forecasts of one symbol, which 084 prjForecast.wcForecast
' asks for. Param: symbol|excepted report categories ('a','b'). Computed from forecasts.txt and the
' symbol's price (Market.Quotes: the last trade or the previous close).
' Reply, records joined by "|": first "symbol;price", then one record a report, newest first:
' "yyyy-MM-dd;broker;recommendation;target price;EPS this year;EPS next year;news id"; reports of
' an excepted category are left out. A blank or unknown symbol gets an empty reply.
<Cmd("0172")>
Public Class Cmd0172
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = (If(oRequest.Param, "") & "|").Split("|"c)
        Dim strSymbol As String = Quotes.Key(arrParam(0))
        Dim lstExcept As New List(Of String)(arrParam(1).Replace("'", "").Split(","c))
        Dim q As Market.Quote = Market.Quotes().FirstOrDefault(Function(x) x.Symbol = strSymbol)
        If q Is Nothing Then Return ""
        Dim lstRecords As New List(Of String) From {q.Symbol & ";" & Fmt(q.Price)}
        ' Symbol;DaysAgo;Broker;Recommendation;Target;EPS this year;EPS next year;NewsID;Category
        For Each arr As String() In DataStore.Rows("forecasts.txt").Where(Function(a) a(0) = strSymbol AndAlso Not lstExcept.Contains(a(8))).OrderBy(Function(a) CInt(a(1)))
            Dim strDay As String = Date.Today.AddDays(-CInt(arr(1))).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            lstRecords.Add(String.Join(";", {strDay, arr(2), arr(3), arr(4), arr(5), arr(6), arr(7)}))
        Next
        Return String.Join("|", lstRecords)
    End Function

End Class
