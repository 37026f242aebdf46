' Stands in for: the server's Cmd 037, the quote of a TFEX series that 058 wcThreeBBO shows.
' Param: the series (data/tfex_series.txt). Reply: one ";" record of 55 fields, as 058 reads
' them: [0] series; [1] last; [2] change; [3] % change; [4]-[15] volume and price of bid 1-3,
' then offer 1-3; [16] volume; [17] value; [18] open interest (tfex_book.txt, as Cmd 038);
' [19] prior settlement; [21] time of the last trade;
' [22]-[24] open, high, low; [25] prev (the settlement); [26] average; [27] last trading day
' (dd/MM/yyyy); [28] deals; [29]/[30] buy and sell volume; [31]/[32] ceiling and floor
' (settlement +/- 30%); [34]-[38] the underlying's (tfex_series.txt) last, % change, prev, ceiling
' and floor: an index's as Cmd 0161 gives them (Quotes.Indices; no ceiling or floor), a stock's as
' Cmd 005 gives its day (blank for another underlying); [39]-[46] volume and price of bid 4, offer 4, bid 5, offer 5;
' [47] multiplier; [51] class id; [52] market id; [54] the class's session status at the
' server's time. Book from data/orderbook.txt, day from data/tfex_trades.txt.
<Cmd("037")>
Public Class Cmd037
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrSeries As String() = OrderBook.Row("tfex_series.txt", oRequest.Param.Trim().ToUpper())
        If arrSeries Is Nothing Then Throw New ArgumentException("no series " & oRequest.Param)
        Dim dblPrev As Double = RealtimeFeed.Num(arrSeries(5))
        Dim d As OrderBook.DayStats = OrderBook.Day("tfex_trades.txt", arrSeries(0))
        Dim lstBids As List(Of OrderBook.Level) = OrderBook.Levels(arrSeries(0), "B", 5)
        Dim lstOffers As List(Of OrderBook.Level) = OrderBook.Levels(arrSeries(0), "S", 5)
        Dim f(54) As String
        For i As Integer = 0 To 54
            f(i) = ""
        Next
        f(0) = arrSeries(0)
        f(1) = RealtimeFeed.Fmt(d.Last)
        f(2) = RealtimeFeed.Fmt(If(d.Last = 0, 0, d.Last - dblPrev))
        f(3) = RealtimeFeed.Fmt(If(d.Last = 0, 0, (d.Last - dblPrev) * 100 / dblPrev))
        For i As Integer = 0 To 2
            f(4 + 2 * i) = RealtimeFeed.Fmt(lstBids(i).Volume, "0") : f(5 + 2 * i) = RealtimeFeed.Fmt(lstBids(i).Price)
            f(10 + 2 * i) = RealtimeFeed.Fmt(lstOffers(i).Volume, "0") : f(11 + 2 * i) = RealtimeFeed.Fmt(lstOffers(i).Price)
        Next
        f(16) = RealtimeFeed.Fmt(d.Volume, "0")
        f(17) = RealtimeFeed.Fmt(d.Value * RealtimeFeed.Num(arrSeries(4)))
        f(18) = If(OrderBook.Row("tfex_book.txt", arrSeries(0)), {"", "", "", "", "", "0"})(5)
        f(19) = RealtimeFeed.Fmt(dblPrev)
        f(20) = "0"
        f(21) = If(d.Time = "", "00:00:00", d.Time)
        f(22) = RealtimeFeed.Fmt(d.Open)
        f(23) = RealtimeFeed.Fmt(d.High)
        f(24) = RealtimeFeed.Fmt(d.Low)
        f(25) = RealtimeFeed.Fmt(dblPrev)
        f(26) = RealtimeFeed.Fmt(If(d.Volume = 0, 0, d.Value / d.Volume))
        f(27) = OrderBook.Expiry(arrSeries(0)).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
        f(28) = d.Deals.ToString()
        f(29) = RealtimeFeed.Fmt(d.BuyVolume, "0")
        f(30) = RealtimeFeed.Fmt(d.SellVolume, "0")
        f(31) = RealtimeFeed.Fmt(dblPrev * 1.3)
        f(32) = RealtimeFeed.Fmt(dblPrev * 0.7)
        f(33) = "0"
        Dim arrIndex As String() = Nothing, arrStock As String() = OrderBook.Row("symbols.txt", arrSeries(3))
        If Quotes.Indices().TryGetValue(Quotes.Key(arrSeries(3)), arrIndex) Then
            Dim dblIndexPrev As Double = RealtimeFeed.Num(arrIndex(1)), dblIndexLast As Double = RealtimeFeed.Num(arrIndex(5))
            f(34) = RealtimeFeed.Fmt(dblIndexLast) : f(35) = RealtimeFeed.Fmt(If(dblIndexPrev = 0, 0, (dblIndexLast - dblIndexPrev) * 100 / dblIndexPrev))
            f(36) = RealtimeFeed.Fmt(dblIndexPrev) : f(37) = "0" : f(38) = "0"
        ElseIf arrStock IsNot Nothing Then
            Dim arrQuote As String() = New Cmd005().Reply(New CmdRequest With {.Param = arrStock(0)}).Split(";"c)
            f(34) = arrQuote(1) : f(35) = arrQuote(10) : f(36) = arrQuote(8) : f(37) = arrQuote(29) : f(38) = arrQuote(30)
        End If
        For i As Integer = 3 To 4
            f(39 + 4 * (i - 3)) = RealtimeFeed.Fmt(lstBids(i).Volume, "0") : f(40 + 4 * (i - 3)) = RealtimeFeed.Fmt(lstBids(i).Price)
            f(41 + 4 * (i - 3)) = RealtimeFeed.Fmt(lstOffers(i).Volume, "0") : f(42 + 4 * (i - 3)) = RealtimeFeed.Fmt(lstOffers(i).Price)
        Next
        f(47) = arrSeries(4)
        f(51) = arrSeries(1)
        f(52) = arrSeries(2)
        f(54) = OrderBook.ClassStatus(arrSeries(1))
        Return String.Join(";", f)
    End Function

End Class
