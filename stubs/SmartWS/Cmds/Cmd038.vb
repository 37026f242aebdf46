' Stands in for: the server's Cmd 038, the price-board rows of TFEX series that 050
' wcPriceTfexMultiPages reads (a page: Param "A;B;C", rows in that order; one row: Param "A").
' Reply: "|"-separated rows of ";" fields: series; last; chg; %chg; bid volume; bid; ask; ask
' volume; volume; value; open interest; prior settlement; settlement; time; ceiling; floor; PO;
' MaxPOTime; POTime; market id; instrument class id. The series come from tfex_series.txt, the
' day from tfex_trades.txt (value = price x contracts x multiplier, in K฿ as the board shows the
' 3S lines' value), the best bid and ask of the book as the feed has left it (OrderBook.Levels), the
' open interest from tfex_book.txt (0 for a series it has no row for); ceiling and floor are 30% off the prior settlement, and the settlement is 0 until the
' day's is fixed. A blank or unknown series gets an empty row; an unknown one alone is an error,
' which the board answers by leaving the typed series without data.
<Cmd("038")>
Public Class Cmd038
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.TfexDay()
        Dim dictBook As Dictionary(Of String, String()) = Quotes.ByFirstField("tfex_book.txt")
        Dim arrSymbols As String() = Split(oRequest.Param, ";")
        If arrSymbols.Length = 1 AndAlso Not dictDay.ContainsKey(Quotes.Key(arrSymbols(0))) Then
            Throw New ArgumentException("unknown series " & arrSymbols(0))
        End If
        Dim lstRows As New List(Of String)
        For Each strSymbol As String In arrSymbols
            Dim q As DayQuote = Nothing
            If Not dictDay.TryGetValue(Quotes.Key(strSymbol), q) Then
                lstRows.Add("")
                Continue For
            End If
            ' Series;ClassId;MarketId;Underlying;Multiplier;Prev  and  Series;BidVol;Bid;Ask;AskVol;OI; the best bid and ask of the book (OrderBook.Levels)
            Dim arrBook As String() = If(dictBook.ContainsKey(q.Symbol), dictBook(q.Symbol), {q.Symbol, "0", "0", "0", "0", "0"})
            Dim oBid As OrderBook.Level = OrderBook.Levels(q.Symbol, "B", 1)(0), oAsk As OrderBook.Level = OrderBook.Levels(q.Symbol, "S", 1)(0)
            lstRows.Add(String.Join(";", {
                q.Symbol, Fmt(q.Last), Fmt(q.Chg), Fmt(q.PChg), Fmt(oBid.Volume, "0"), Fmt(oBid.Price), Fmt(oAsk.Price), Fmt(oAsk.Volume, "0"),
                Fmt(q.Volume, "0"), Fmt(q.Value * Market.Num(q.Fields(4)) / 1000), arrBook(5), q.Fields(5), "0",
                If(q.Time = "", "00:00:00", q.Time), Fmt(Math.Round(q.Prev * 1.3, 2)), Fmt(Math.Round(q.Prev * 0.7, 2)),
                "0", "", "", q.Fields(2), q.Fields(1)}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
