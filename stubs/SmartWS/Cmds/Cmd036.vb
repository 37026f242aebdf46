' Stands in for: the server's Cmd 036, the TFEX rankings that 019 wcRanking shows. Param: 1-5 the
' futures (index, metal and currency classes), 6-10 the options (class TXIO), 11-15 the single
' stock futures (class TXSF); in each five: gainers, losers, volume, value, open interest (single
' stock futures: gainers, losers, value, volume, open interest, as 019 asks).
' Reply: "|"-separated rows, the top first: Series;Last;Chg;%Chg;Open;High;Low;Prev;Volume;Value;
' OpenInt;Ceiling;Floor. A series without a trade today has "-" as its change (019 skips it). The
' day comes from tfex_trades.txt (value = price x contracts x multiplier, in K฿ as 019 shows the
' 3S lines' value), the open interest from tfex_book.txt; ceiling and floor are 30% off the prior
' settlement, as Cmd 038 gives them.
<Cmd("036")>
Public Class Cmd036
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim intParam As Integer
        If Not Integer.TryParse(oRequest.Param, intParam) OrElse intParam < 1 OrElse intParam > 15 Then
            Throw New ArgumentException("unknown ranking " & oRequest.Param)
        End If
        Dim intGroup As Integer = (intParam - 1) \ 5
        Dim intKind As Integer = (intParam - 1) Mod 5
        ' The single stock futures ask for value (13) before volume (14).
        If intGroup = 2 AndAlso (intKind = 2 OrElse intKind = 3) Then intKind = 5 - intKind
        Dim dictBook As Dictionary(Of String, String()) = Quotes.ByFirstField("tfex_book.txt")
        Dim lstQuotes As List(Of DayQuote) = Quotes.TfexDay().Values.Where(
            Function(q) If(intGroup = 1, q.Fields(1) = "TXIO", If(intGroup = 2, q.Fields(1) = "TXSF", q.Fields(1) <> "TXIO" AndAlso q.Fields(1) <> "TXSF"))).ToList()
        Dim OpenInt As Func(Of DayQuote, Double) = Function(q) If(dictBook.ContainsKey(q.Symbol), Num(dictBook(q.Symbol)(5)), 0)
        Dim Value As Func(Of DayQuote, Double) = Function(q) q.Value * Num(q.Fields(4))
        Select Case intKind
            Case 0 : lstQuotes = lstQuotes.Where(Function(q) q.PChg > 0).OrderByDescending(Function(q) q.PChg).ToList()
            Case 1 : lstQuotes = lstQuotes.Where(Function(q) q.PChg < 0).OrderBy(Function(q) q.PChg).ToList()
            Case 2 : lstQuotes = lstQuotes.Where(Function(q) q.Volume > 0).OrderByDescending(Function(q) q.Volume).ToList()
            Case 3 : lstQuotes = lstQuotes.Where(Function(q) q.Volume > 0).OrderByDescending(Value).ToList()
            Case Else : lstQuotes = lstQuotes.OrderByDescending(OpenInt).ToList()
        End Select
        Return String.Join("|", lstQuotes.Select(Function(q) String.Join(";", {
            q.Symbol, Fmt(q.Last), If(q.Volume = 0, "-", Fmt(q.Chg)), If(q.Volume = 0, "-", Fmt(q.PChg)), Fmt(q.Open), Fmt(q.High), Fmt(q.Low),
            Fmt(q.Prev), Fmt(q.Volume, "0"), Fmt(Value(q) / 1000), Fmt(OpenInt(q), "0"), Fmt(Math.Round(q.Prev * 1.3, 2)), Fmt(Math.Round(q.Prev * 0.7, 2))})))
    End Function

End Class
