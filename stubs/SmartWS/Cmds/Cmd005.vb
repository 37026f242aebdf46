Imports System.Globalization
Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 005, the quote of a SET symbol that 058 and 059 wcThreeBBO show.
' Param: the symbol (data/symbols.txt). Reply: one ";" record of 94 fields, as 058 reads them:
' [0] symbol encoded with 071 EncryptCharacter; [1] last; [2] volume; [3] high; [4] low; [5] time
' of the last trade; [6] value (K฿, as the LE lines' AccValue under 058's AccVal(K฿)); [7] open;
' [8] prev close; [9] change; [10] % change; [13]/[14] buy and sell volume; [15] average price;
' [16]-[27] price and volume of bid 1-3, then offer 1-3; [28] the big lots (board B) of today's
' special trades so far (RealtimeFeed.SpecialTrades), as the feed's PD lines add them;
' [29] ceiling; [30] floor; [31] %premium of the foreign board (SYMBOL-F) over the share, as 058
' computes it from their lasts (blank until both have traded); [32] the symbol's signs of today, comma-separated (Signs); [33] secnum;
' [34] board lot; [35] projected open (0: none); [36] company id (the secnum, as the Stock Focus
' pages take it, CompanyPages.SymbolOf); [37] the foreign board's last (blank before its first
' trade); [38]/[39] 52-week high and low, of the days of
' data/history.txt in the year to today and today's trades (StockFocus.YearRange; blank with neither);
' [40]-[47] bid 4, offer 4, bid 5, offer 5; [58]/[59] False/True (a share, no warrant);
' [60] base price (prev close); [61]-[70] price and volume of bid 6-10, [71]-[80] of offer 6-10 (the ten-level 059);
' [82]/[83] False (no order-book state from SC, not in an opening session); [85] Open1, the day's
' open (0 before the first trade); the rest blank. Volumes in board
' lots; book from data/orderbook.txt, day from data/trades.txt.
<Cmd("005")>
Public Class Cmd005
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrSymbol As String() = OrderBook.Row("symbols.txt", oRequest.Param.Trim().ToUpper())
        If arrSymbol Is Nothing Then Throw New ArgumentException("no symbol " & oRequest.Param)
        Dim dblLot As Double = RealtimeFeed.Num(arrSymbol(4)), dblPrev As Double = RealtimeFeed.Num(arrSymbol(5))
        Dim d As OrderBook.DayStats = OrderBook.Day("trades.txt", arrSymbol(0))
        Dim lstBids As List(Of OrderBook.Level) = OrderBook.Levels(arrSymbol(0), "B", 10)
        Dim lstOffers As List(Of OrderBook.Level) = OrderBook.Levels(arrSymbol(0), "S", 10)
        Dim f(93) As String
        For i As Integer = 0 To 93
            f(i) = ""
        Next
        f(0) = New EncryptCharacter().Encode(arrSymbol(0))
        f(1) = RealtimeFeed.Fmt(d.Last)
        f(2) = RealtimeFeed.Fmt(d.Volume / dblLot, "0")
        f(3) = RealtimeFeed.Fmt(d.High)
        f(4) = RealtimeFeed.Fmt(d.Low)
        f(5) = If(d.Time = "", "00:00:00", d.Time)
        f(6) = RealtimeFeed.Fmt(d.Value / 1000)
        f(7) = RealtimeFeed.Fmt(d.Open)
        f(8) = RealtimeFeed.Fmt(dblPrev)
        f(9) = RealtimeFeed.Fmt(If(d.Last = 0, 0, d.Last - dblPrev))
        f(10) = RealtimeFeed.Fmt(If(d.Last = 0, 0, (d.Last - dblPrev) * 100 / dblPrev))
        f(13) = RealtimeFeed.Fmt(d.BuyVolume / dblLot, "0")
        f(14) = RealtimeFeed.Fmt(d.SellVolume / dblLot, "0")
        f(15) = RealtimeFeed.Fmt(If(d.Volume = 0, 0, d.Value / d.Volume))
        For i As Integer = 0 To 2
            f(16 + 2 * i) = RealtimeFeed.Fmt(lstBids(i).Price) : f(17 + 2 * i) = RealtimeFeed.Fmt(lstBids(i).Volume / dblLot, "0")
            f(22 + 2 * i) = RealtimeFeed.Fmt(lstOffers(i).Price) : f(23 + 2 * i) = RealtimeFeed.Fmt(lstOffers(i).Volume / dblLot, "0")
        Next
        f(28) = RealtimeFeed.Fmt(RealtimeFeed.SpecialTrades().Where(Function(r) r(1) = arrSymbol(0) AndAlso r(4) = "B").Sum(Function(r) RealtimeFeed.Num(r(3))) / dblLot, "0")
        f(29) = RealtimeFeed.Fmt(RealtimeFeed.ToTick(dblPrev * 1.3, False))
        f(30) = RealtimeFeed.Fmt(RealtimeFeed.ToTick(dblPrev * 0.7, True))
        Dim dblForeign As Double = OrderBook.Day("trades.txt", arrSymbol(0) & "-F").Last
        If dblForeign <> 0 Then f(37) = RealtimeFeed.Fmt(dblForeign)
        If dblForeign <> 0 AndAlso d.Last <> 0 Then f(31) = RealtimeFeed.Fmt((dblForeign - d.Last) * 100 / d.Last, "0.000")
        f(32) = Signs(arrSymbol(0))
        f(33) = arrSymbol(1)
        f(34) = arrSymbol(4)
        f(35) = "0"
        f(36) = arrSymbol(1)
        Dim arrRange As String() = StockFocus.YearRange(arrSymbol(0))
        If arrRange IsNot Nothing Then f(38) = arrRange(0) : f(39) = arrRange(2)
        For i As Integer = 3 To 4
            f(40 + 4 * (i - 3)) = RealtimeFeed.Fmt(lstBids(i).Price) : f(41 + 4 * (i - 3)) = RealtimeFeed.Fmt(lstBids(i).Volume / dblLot, "0")
            f(42 + 4 * (i - 3)) = RealtimeFeed.Fmt(lstOffers(i).Price) : f(43 + 4 * (i - 3)) = RealtimeFeed.Fmt(lstOffers(i).Volume / dblLot, "0")
        Next
        For i As Integer = 5 To 9
            f(51 + 2 * i) = RealtimeFeed.Fmt(lstBids(i).Price) : f(52 + 2 * i) = RealtimeFeed.Fmt(lstBids(i).Volume / dblLot, "0")
            f(61 + 2 * i) = RealtimeFeed.Fmt(lstOffers(i).Price) : f(62 + 2 * i) = RealtimeFeed.Fmt(lstOffers(i).Volume / dblLot, "0")
        Next
        f(60) = RealtimeFeed.Fmt(dblPrev)
        f(58) = "False"
        f(59) = "True"
        f(82) = "False"
        f(83) = "False"
        f(85) = RealtimeFeed.Fmt(d.Open)
        Return String.Join(";", f)
    End Function

    ''' <summary>The signs of a symbol today (those of its sign history dated today), comma-separated.</summary>
    Public Shared Function Signs(ByVal strSymbol As String) As String
        Dim strToday As String = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        Return String.Join(",", StockFocus.Signs(strSymbol).Where(Function(r) r(0) = strToday).Select(Function(r) r(1)))
    End Function

End Class
