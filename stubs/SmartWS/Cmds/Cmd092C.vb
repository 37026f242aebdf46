' Stands in for: the server's Cmd #092_C, the advanced price board's quotes (048 PriceSETAdvance).
' Param: "'A','B'|'0','2',...|True" compressed with the project's own CompressString keyed by the
' user (Key); the columns are named by their number in 048's ParamPriceSETAdvance. Reply, compressed
' the same way: one row a symbol entry in order, "|"-separated (an empty row for an empty or
' unknown entry), each "column;value" pairs joined by "#", the symbol (column 0, encoded) first.
' Symbol, Secnum, Prev, board lot, ceiling and floor (and a TFEX series' multiplier) come with every
' row, as the board's row writer and its 3S reader read them whatever columns it shows; so do High,
' Low and the average price, that it computes Swing and %Fluct with (048 clsSymbol.CalPriceAdvance), and EPS,
' listed shares and book value per share, that it works P/E, P/BV and market cap out of on each trade
' (048 wcPriceSETAdvance.DataInProcess.vb:815). The entries are the SET and mai symbols (the day of
' Market.Quotes), the warrants, DRs and ETFs (Quotes.OtherSetDay) and the TFEX series
' (Quotes.TfexDay); columns the data hold nothing for are left out, but last, chg and %chg, 0
' before a trade (the board computes with them).
<Cmd("#092_C")>
Public Class Cmd092C
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oCompress As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.Compressed = oRequest.Param
        Dim arrParts As String() = oCompress.UnCompressed.Split("|"c)
        Dim lstColumns As List(Of Integer) = arrParts(1).Split(","c).Select(Function(c) c.Trim("'"c)).Where(Function(c) c <> "").Select(Function(c) CInt(c)).ToList()
        Dim dictRows As New Dictionary(Of String, Dictionary(Of Integer, String))(StringComparer.OrdinalIgnoreCase)
        For Each q As Market.Quote In Market.Quotes()
            dictRows(q.Symbol) = Columns(q)
        Next
        For Each d As DayQuote In Quotes.OtherSetDay().Values
            dictRows(d.Symbol) = OtherColumns(d)
        Next
        For Each d As DayQuote In Quotes.TfexDay().Values
            dictRows(d.Symbol) = TfexColumns(d)
        Next
        Dim lstRows As New List(Of String)
        For Each strEntry As String In arrParts(0).Split(","c)
            Dim dictQuote As Dictionary(Of Integer, String) = Nothing
            If Not dictRows.TryGetValue(strEntry.Trim("'"c), dictQuote) Then
                lstRows.Add("")
                Continue For
            End If
            ' Last (2) before listed shares (54): 048's SetValueToList works the market cap out of the Last it holds when 54 comes.
            lstRows.Add(String.Join("#", {0, 1, 5, 7, 8, 30, 33, 34, 35, 93, 51, 2, 54, 60}.Concat(lstColumns).Distinct().Where(Function(c) dictQuote.ContainsKey(c)).Select(Function(c) c & ";" & dictQuote(c))))
        Next
        oCompress.UnCompressed = String.Join("|", lstRows)
        Return oCompress.Compressed
    End Function

    ''' <summary>The symbol's values by 048 column number: Symbol 0, Secnum 1, Last 2, Chg 3, %Chg 4,
    ''' Prev 5, Open 6, High 7, Low 8, volume 9 (board lots), value 10 (K฿, as the LE lines' AccValue
    ''' that 048 shows live in the same AccVal(K฿) column), time of the last trade 11, buy and sell volume 14, 15 and
    ''' their % 16, 17, best bid 18 and its volume 21, best offer 24 and its volume 27 (board lots,
    ''' AddBook), average price 30, board lot 33, ceiling 34, floor 35, industry 44, sector 45; on the
    ''' price (the last, else Prev) and financials.txt: P/E 49, P/BV 50, EPS 51, dividend yield 52 (%, and
    ''' 42, the board's Yield(%)), book value per share 60; listed shares 54 of set_book.txt and the
    ''' market cap 43 (M฿).</summary>
    Private Function Columns(ByVal q As Market.Quote) As Dictionary(Of Integer, String)
        Dim strSecnum As String = DataStore.Rows("symbols.txt").First(Function(s) s(0) = q.Symbol)(1)
        Dim d As New Dictionary(Of Integer, String) From {
            {0, Market.Encode(q.Symbol)}, {1, strSecnum}, {5, Market.Fmt(q.Prev)}, {33, Market.Fmt(q.BoardLot, "0")},
            {34, Market.Fmt(q.Ceiling)}, {35, Market.Fmt(q.Floor)}, {44, q.Industry}, {45, q.Sector}}
        AddBook(d, q.Symbol, q.BoardLot)
        ' financials.txt: Symbol;EPS;Book value per share;Dividend per share;XD days. set_book.txt: Symbol;Listed shares;...
        If OrderBook.Row("financials.txt", q.Symbol) IsNot Nothing Then
            If q.EPS <> 0 Then d(49) = Market.Fmt(q.Price / q.EPS)
            d(50) = Market.Fmt(q.Price / q.BookValue)
            d(51) = Market.Fmt(q.EPS)
            d(52) = Market.Fmt(q.Dividend * 100 / q.Price)
            d(42) = d(52)
            d(60) = Market.Fmt(q.BookValue)
        End If
        Dim arrBook As String() = OrderBook.Row("set_book.txt", q.Symbol)
        If arrBook IsNot Nothing Then
            d(54) = arrBook(1)
            d(43) = Market.Fmt(Market.Num(arrBook(1)) * q.Price / 1000000)
        End If
        d(2) = Market.Fmt(q.Last)
        d(3) = Market.Fmt(q.Chg)
        d(4) = Market.Fmt(q.PChg)
        If q.Volume = 0 Then Return d
        d(6) = Market.Fmt(q.Open)
        d(7) = Market.Fmt(q.High)
        d(8) = Market.Fmt(q.Low)
        d(9) = Market.Fmt(q.Volume / q.BoardLot, "0")
        d(10) = Market.Fmt(q.Value / 1000)
        d(11) = q.Time
        d(14) = Market.Fmt(q.BuyVolume / q.BoardLot, "0")
        d(15) = Market.Fmt(q.SellVolume / q.BoardLot, "0")
        d(16) = Market.Fmt(q.BuyVolume * 100 / q.Volume)
        d(17) = Market.Fmt(q.SellVolume * 100 / q.Volume)
        d(30) = Market.Fmt(q.Value / q.Volume, "0.0000")
        Return d
    End Function

    ''' <summary>A warrant's, DR's or ETF's values: the columns of Columns that its day holds (no book, open, high or low).</summary>
    Private Function OtherColumns(ByVal q As DayQuote) As Dictionary(Of Integer, String)
        ' Symbol;Secnum;Market;InstrumentType;BoardLot;Prev
        Dim dblLot As Double = Market.Num(q.Fields(4))
        Dim d As New Dictionary(Of Integer, String) From {{0, Market.Encode(q.Symbol)}, {1, q.Fields(1)}, {5, Market.Fmt(q.Prev)}, {33, q.Fields(4)}}
        If q.Prev > 0 Then
            d(34) = Market.Fmt(RealtimeFeed.ToTick(q.Prev * 1.3, False))
            d(35) = Market.Fmt(RealtimeFeed.ToTick(q.Prev * 0.7, True))
        End If
        d(2) = Market.Fmt(q.Last)
        d(3) = Market.Fmt(q.Chg)
        d(4) = Market.Fmt(q.PChg)
        If q.Volume = 0 Then Return d
        d(9) = Market.Fmt(q.Volume / dblLot, "0")
        d(10) = Market.Fmt(q.Value / 1000)
        d(30) = Market.Fmt(q.Value / q.Volume, "0.0000")
        Return d
    End Function

    ''' <summary>A TFEX series' values, as Cmd 038 gives them (volumes in contracts, value = price x
    ''' contracts x multiplier, here in K฿ as the board's 3S reader keeps it, ceiling and floor 30%
    ''' off the prior settlement, the settlement 0 until the day's is fixed, the book (AddBook) and open
    ''' interest of tfex_book.txt), by 048 column: also time 11, prior settlement 89, settlement 91,
    ''' open interest 92, multiplier 93, class 96, market 97.</summary>
    Private Function TfexColumns(ByVal q As DayQuote) As Dictionary(Of Integer, String)
        ' Series;ClassId;MarketId;Underlying;Multiplier;Prev settlement
        Dim dblMultiplier As Double = Market.Num(q.Fields(4))
        Dim d As New Dictionary(Of Integer, String) From {
            {0, Market.Encode(q.Symbol)}, {5, Market.Fmt(q.Prev)}, {33, "1"}, {34, Market.Fmt(Math.Round(q.Prev * 1.3, 2))}, {35, Market.Fmt(Math.Round(q.Prev * 0.7, 2))},
            {89, Market.Fmt(q.Prev)}, {91, "0"}, {93, q.Fields(4)}, {96, q.Fields(1)}, {97, q.Fields(2)}}
        ' Series;Best bid volume;Best bid;Best ask;Best ask volume;Open interest
        AddBook(d, q.Symbol, 1)
        Dim arrBook As String() = OrderBook.Row("tfex_book.txt", q.Symbol)
        If arrBook IsNot Nothing Then
            d(92) = arrBook(5)
        End If
        d(2) = Market.Fmt(q.Last)
        d(3) = Market.Fmt(q.Chg)
        d(4) = Market.Fmt(q.PChg)
        If q.Volume = 0 Then Return d
        d(6) = Market.Fmt(q.Open)
        d(7) = Market.Fmt(q.High)
        d(8) = Market.Fmt(q.Low)
        d(9) = Market.Fmt(q.Volume, "0")
        d(10) = Market.Fmt(q.Value * dblMultiplier / 1000)
        d(11) = q.Time
        d(30) = Market.Fmt(q.Value / q.Volume, "0.0000")
        Return d
    End Function

    ''' <summary>The best bid (18) and offer (24) and their volumes (21, 27, in units of dblLot) of the book as the feed has left it (OrderBook.Levels); none for a symbol without a book.</summary>
    Private Shared Sub AddBook(ByVal d As Dictionary(Of Integer, String), ByVal strSymbol As String, ByVal dblLot As Double)
        Dim oBid As OrderBook.Level = OrderBook.Levels(strSymbol, "B", 1)(0), oOffer As OrderBook.Level = OrderBook.Levels(strSymbol, "S", 1)(0)
        If oBid.Price = 0 AndAlso oOffer.Price = 0 Then Return
        d(18) = Market.Fmt(oBid.Price)
        d(21) = Market.Fmt(oBid.Volume / dblLot, "0")
        d(24) = Market.Fmt(oOffer.Price)
        d(27) = Market.Fmt(oOffer.Volume / dblLot, "0")
    End Sub

End Class
