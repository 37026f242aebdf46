Imports System.Text.RegularExpressions

' Stands in for: the server's Cmd 089, the option chain of a TFEX series that 068
' wcTFEXOptionQuote shows. Param: the six-character series ("S50Z26"); its options are the series
' of data/tfex_series.txt named series, C or P, strike.
' Reply: "|"-separated: [0] the strikes from low to high, each a call row and a put row joined by
' "#", a row being "Symbol;Strike;Last;Chg;Bid;BidVol;Ask;AskVol;Time;Volume;Prev;Ceiling;Floor"
' (book from data/orderbook.txt, day from data/tfex_trades.txt, prev the settlement);
' [1] expiry (the last weekday of the contract month, yyyy-MM-dd); [2] the ATM strike, the one
' nearest the series' own last price (or its settlement before any trade); [3] days to expiry;
' [4] market id; [5] class id.
<Cmd("089")>
Public Class Cmd089
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strSeries As String = oRequest.Param.Trim().ToUpper()
        Dim oPattern As New Regex("^" & Regex.Escape(strSeries) & "([CP])(\d+(\.\d+)?)$")
        Dim lstOptions As List(Of String()) = DataStore.Rows("tfex_series.txt").Where(Function(r) oPattern.IsMatch(r(0))).ToList()
        If strSeries.Length <> 6 OrElse lstOptions.Count = 0 Then Throw New ArgumentException("no options of series " & oRequest.Param)

        Dim lstStrikes As List(Of Double) = lstOptions.Select(Function(r) RealtimeFeed.Num(oPattern.Match(r(0)).Groups(2).Value)).Distinct().OrderBy(Function(x) x).ToList()
        Dim lstRows As New List(Of String)
        For Each dblStrike As Double In lstStrikes
            For Each strRight As String In {"C", "P"}
                lstRows.Add(OptionRow(strSeries & strRight & RealtimeFeed.Fmt(dblStrike, "0.##"), dblStrike))
            Next
        Next

        Dim arrFuture As String() = OrderBook.Row("tfex_series.txt", strSeries)
        Dim dblUnderlying As Double = OrderBook.Day("tfex_trades.txt", strSeries).Last
        If dblUnderlying = 0 AndAlso arrFuture IsNot Nothing Then dblUnderlying = RealtimeFeed.Num(arrFuture(5))
        Dim dblATM As Double = lstStrikes.OrderBy(Function(x) Math.Abs(x - dblUnderlying)).First()

        Dim dtmExpiry As Date = OrderBook.Expiry(strSeries)

        Return String.Join("#", lstRows) & "|" & dtmExpiry.ToString("yyyy-MM-dd") & "|" & RealtimeFeed.Fmt(dblATM, "0.##") & "|" &
            (dtmExpiry - Date.Today).Days & "|" & lstOptions(0)(2) & "|" & lstOptions(0)(1)
    End Function

    ''' <summary>One side of a strike; a series that is not listed gives a row of zeros.</summary>
    Private Function OptionRow(ByVal strSymbol As String, ByVal dblStrike As Double) As String
        Dim arrSeries As String() = OrderBook.Row("tfex_series.txt", strSymbol)
        Dim dblPrev As Double = If(arrSeries Is Nothing, 0, RealtimeFeed.Num(arrSeries(5)))
        Dim d As OrderBook.DayStats = OrderBook.Day("tfex_trades.txt", strSymbol)
        Dim oBid As OrderBook.Level = OrderBook.Levels(strSymbol, "B", 1)(0)
        Dim oAsk As OrderBook.Level = OrderBook.Levels(strSymbol, "S", 1)(0)
        Return String.Join(";", strSymbol, RealtimeFeed.Fmt(dblStrike, "0.##"), RealtimeFeed.Fmt(d.Last), RealtimeFeed.Fmt(If(d.Last = 0, 0, d.Last - dblPrev)),
                           RealtimeFeed.Fmt(oBid.Price), RealtimeFeed.Fmt(oBid.Volume, "0"), RealtimeFeed.Fmt(oAsk.Price), RealtimeFeed.Fmt(oAsk.Volume, "0"),
                           d.Time, RealtimeFeed.Fmt(d.Volume, "0"), RealtimeFeed.Fmt(dblPrev), "0", "0")
    End Function

End Class
