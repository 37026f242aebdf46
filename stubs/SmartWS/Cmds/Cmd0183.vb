' Stands in for: the server's P/E or P/BV history of one symbol, which 029 ucPePbvZone_Analysis
' (zones) and 093 ucPePbvAvgAnalysis (average bands) ask for.
' Request: "Symbol;Type;Days": Type PE or PBV; Days the calendar days back from today.
' Computed from closes.txt (daily closes) and financials.txt (EPS, book value per share of the last
' four quarters, taken for every day). Reply: "per-share figure;last close|yyyy-MM-dd;close;ratio#..."
' oldest first. An unknown symbol, or a figure at or below zero (a loss: no P/E), gets an empty reply.
<Cmd("0183")>
Public Class Cmd0183
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split(";"c)
        Dim strSymbol As String = Quotes.Key(arrParam(0))
        Dim q As Market.Quote = Market.Quotes().FirstOrDefault(Function(x) x.Symbol = strSymbol)
        Dim arrCloses As Double() = DailyHistory.Closes(strSymbol)
        If q Is Nothing OrElse arrCloses Is Nothing Then Return ""
        Dim dblPerShare As Double = If(arrParam(1).Trim().ToUpper() = "PBV", q.BookValue, q.EPS)
        If dblPerShare <= 0 Then Return ""
        Dim dtmFrom As Date = Date.Today.AddDays(-CInt(arrParam(2)))
        Dim lstDates As List(Of Date) = DailyHistory.TradingDates(arrCloses.Length)
        Dim lst As New List(Of String)
        For i As Integer = 0 To arrCloses.Length - 1
            If lstDates(i) < dtmFrom Then Continue For
            lst.Add(lstDates(i).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture) & ";" & Market.Fmt(arrCloses(i)) & ";" & Market.Fmt(arrCloses(i) / dblPerShare))
        Next
        Return Market.Fmt(dblPerShare) & ";" & Market.Fmt(arrCloses(arrCloses.Length - 1)) & "|" & String.Join("#", lst)
    End Function

End Class
