' Stands in for: the server's quote card of one SET or mai symbol with its fundamentals, which
' 073 prjStockInfo.wcStockInfo asks for (Param: the symbol). Computed from symbols.txt, the day's
' trades (trades.txt) and financials.txt through Market.Quotes.
' Reply, ";" fields: symbol; market; industry; sector; prev; open; high; low; last; chg; %chg;
' volume (shares); value (K฿, as the LE lines' AccValue that 073 shows live in the same row);
' average price; ceiling; floor; board lot; IPO price; EPS; book value per share; dividend per
' share; P/E and P/BV on the previous close; dividend yield (%).
' An index of indices.txt (SET, SET50, MAI ...: Quotes.Indices, the SET, SET50, SET100 and MAI
' levels moved by their members' trades) gets its quote of the day in the same fields, with
' no market, industry or sector and 0 for the figures an index has none of (volume to yield).
' A blank or unknown symbol gets an empty reply.
<Cmd("0160")>
Public Class Cmd0160
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strSymbol As String = Quotes.Key(If(oRequest.Param, ""))
        Dim q As Market.Quote = Market.Quotes().FirstOrDefault(Function(x) x.Symbol = strSymbol)
        If q Is Nothing Then Return IndexCard(strSymbol)
        Return String.Join(";", {q.Symbol, q.Market, q.Industry, q.Sector, Fmt(q.Prev), Fmt(q.Open), Fmt(q.High), Fmt(q.Low),
                                 Fmt(q.Last), Fmt(q.Chg), Fmt(q.PChg), Fmt(q.Volume, "0"), Fmt(q.Value / 1000),
                                 Fmt(If(q.Volume = 0, 0, q.Value / q.Volume)), Fmt(q.Ceiling), Fmt(q.Floor), Fmt(q.BoardLot, "0"),
                                 Fmt(q.IPO), Fmt(q.EPS), Fmt(q.BookValue), Fmt(q.Dividend),
                                 Fmt(If(q.EPS <= 0, 0, q.Prev / q.EPS)), Fmt(If(q.BookValue = 0, 0, q.Prev / q.BookValue)),
                                 Fmt(If(q.Price = 0, 0, q.Dividend * 100 / q.Price))})
    End Function

    Private Shared Function IndexCard(ByVal strSymbol As String) As String
        Dim arr As String() = Nothing
        If Not Quotes.Indices().TryGetValue(strSymbol, arr) Then Return ""
        ' Symbol;Prev;Open;High;Low;Last;Time
        Dim q As New DayQuote With {.Symbol = arr(0), .Prev = Market.Num(arr(1)), .Open = Market.Num(arr(2)),
            .High = Market.Num(arr(3)), .Low = Market.Num(arr(4)), .Last = Market.Num(arr(5))}
        Return String.Join(";", {q.Symbol, "", "", "", Fmt(q.Prev), Fmt(q.Open), Fmt(q.High), Fmt(q.Low), Fmt(q.Last), Fmt(q.Chg), Fmt(q.PChg)}) &
            String.Concat(Enumerable.Repeat(";0", 13))
    End Function

End Class
