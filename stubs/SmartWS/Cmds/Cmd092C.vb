' Stands in for: the server's Cmd #092_C, the advanced price board's quotes (048 PriceSETAdvance).
' Param: "'A','B'|'0','2',...|True" compressed with the project's own CompressString keyed by the
' user (Key); the columns are named by their number in 048's ParamPriceSETAdvance. Reply, compressed
' the same way: one row a symbol entry in order, "|"-separated (an empty row for an empty or
' unknown entry), each "column;value" pairs joined by "#", the symbol (column 0, encoded) first.
' Symbol, Secnum, Prev, board lot, ceiling and floor come with every row, as the board's row writer
' reads them whatever columns it shows. Quotes are the day of Market.Quotes; columns the data hold
' nothing for are left out.
<Cmd("#092_C")>
Public Class Cmd092C
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oCompress As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.Compressed = oRequest.Param
        Dim arrParts As String() = oCompress.UnCompressed.Split("|"c)
        Dim lstColumns As List(Of Integer) = arrParts(1).Split(","c).Select(Function(c) c.Trim("'"c)).Where(Function(c) c <> "").Select(Function(c) CInt(c)).ToList()
        Dim lstQuotes As List(Of Market.Quote) = Market.Quotes()
        Dim lstRows As New List(Of String)
        For Each strEntry As String In arrParts(0).Split(","c)
            Dim q As Market.Quote = lstQuotes.FirstOrDefault(Function(s) s.Symbol.Equals(strEntry.Trim("'"c), StringComparison.OrdinalIgnoreCase))
            If q Is Nothing Then
                lstRows.Add("")
                Continue For
            End If
            Dim dictQuote As Dictionary(Of Integer, String) = Columns(q)
            lstRows.Add(String.Join("#", {0, 1, 5, 33, 34, 35}.Concat(lstColumns).Distinct().Where(Function(c) dictQuote.ContainsKey(c)).Select(Function(c) c & ";" & dictQuote(c))))
        Next
        oCompress.UnCompressed = String.Join("|", lstRows)
        Return oCompress.Compressed
    End Function

    ''' <summary>The symbol's values by 048 column number: Symbol 0, Secnum 1, Last 2, Chg 3, %Chg 4,
    ''' Prev 5, Open 6, High 7, Low 8, volume 9 (board lots), value 10, buy and sell volume 14, 15 and
    ''' their % 16, 17, average price 30, board lot 33, ceiling 34, floor 35, industry 44, sector 45.</summary>
    Private Function Columns(ByVal q As Market.Quote) As Dictionary(Of Integer, String)
        Dim strSecnum As String = DataStore.Rows("symbols.txt").First(Function(s) s(0) = q.Symbol)(1)
        Dim d As New Dictionary(Of Integer, String) From {
            {0, Market.Encode(q.Symbol)}, {1, strSecnum}, {5, Market.Fmt(q.Prev)}, {33, Market.Fmt(q.BoardLot, "0")},
            {34, Market.Fmt(q.Ceiling)}, {35, Market.Fmt(q.Floor)}, {44, q.Industry}, {45, q.Sector}}
        If q.Volume = 0 Then Return d
        d(2) = Market.Fmt(q.Last)
        d(3) = Market.Fmt(q.Chg)
        d(4) = Market.Fmt(q.PChg)
        d(6) = Market.Fmt(q.Open)
        d(7) = Market.Fmt(q.High)
        d(8) = Market.Fmt(q.Low)
        d(9) = Market.Fmt(q.Volume / q.BoardLot, "0")
        d(10) = Market.Fmt(q.Value)
        d(14) = Market.Fmt(q.BuyVolume / q.BoardLot, "0")
        d(15) = Market.Fmt(q.SellVolume / q.BoardLot, "0")
        d(16) = Market.Fmt(q.BuyVolume * 100 / q.Volume)
        d(17) = Market.Fmt(q.SellVolume * 100 / q.Volume)
        d(30) = Market.Fmt(q.Value / q.Volume, "0.0000")
        Return d
    End Function

End Class
