' Stands in for: the server's fundamentals of one SET or mai symbol, which 083
' prjFundamental.wcFundamental asks for (Param: the symbol). Computed from symbols.txt, the day's
' trades (trades.txt), financials.txt and quarters.txt through Market.Quotes.
' Reply, records joined by "|": first the per-share record "symbol;price;EPS;book value per share;
' dividend per share;P/E;P/BV;dividend yield (%)" (P/E and P/BV on the price, the last trade or
' the previous close), then one record a quarter, newest first: "year;quarter;as of date;revenue;
' net profit (million baht);net margin (%)". A blank or unknown symbol gets an empty reply.
<Cmd("0171")>
Public Class Cmd0171
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strSymbol As String = Quotes.Key(If(oRequest.Param, ""))
        Dim q As Market.Quote = Market.Quotes().FirstOrDefault(Function(x) x.Symbol = strSymbol)
        If q Is Nothing Then Return ""
        Dim lstRecords As New List(Of String) From {
            String.Join(";", {q.Symbol, Fmt(q.Price), Fmt(q.EPS), Fmt(q.BookValue), Fmt(q.Dividend),
                              Fmt(If(q.EPS <= 0, 0, q.Price / q.EPS)), Fmt(If(q.BookValue = 0, 0, q.Price / q.BookValue)),
                              Fmt(If(q.Price = 0, 0, q.Dividend * 100 / q.Price))})}
        ' Symbol;Year;Quarter;As of date;Net profit;Revenue
        For Each arr As String() In DataStore.Rows("quarters.txt").Where(Function(a) a(0) = strSymbol).OrderByDescending(Function(a) CInt(a(1)) * 10 + CInt(a(2)))
            Dim dblProfit As Double = Num(arr(4)), dblRevenue As Double = Num(arr(5))
            lstRecords.Add(String.Join(";", {arr(1), arr(2), arr(3), Fmt(dblRevenue, "0.0"), Fmt(dblProfit, "0.0"),
                                             Fmt(If(dblRevenue = 0, 0, dblProfit * 100 / dblRevenue))}))
        Next
        Return String.Join("|", lstRecords)
    End Function

End Class
