Imports System.Globalization

' Stands in for: the server's Cmd #092_C, the advanced price board's quotes (048 PriceSETAdvance).
' Param: "'A','B'|'0','2',...|True" compressed with the project's own CompressString keyed by the
' user (Key); the columns are named by their number in 048's ParamPriceSETAdvance. Reply, compressed
' the same way: one row a symbol entry in order, "|"-separated (an empty row for an empty or
' unknown entry), each "column;value" pairs joined by "#", the symbol (column 0, encoded with
' EncryptCharacter) first. Symbol, Secnum, Prev, board lot, ceiling and floor come with every row,
' as the board's row writer reads them whatever columns it shows. Quotes are the day so far: data/symbols.txt and the trades of
' data/trades.txt up to the server's time of day. Columns the data hold nothing for are left out.
<Cmd("#092_C")>
Public Class Cmd092C
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oCompress As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.Compressed = oRequest.Param
        Dim arrParts As String() = oCompress.UnCompressed.Split("|"c)
        Dim lstColumns As List(Of Integer) = arrParts(1).Split(","c).Select(Function(c) c.Trim("'"c)).Where(Function(c) c <> "").Select(Function(c) CInt(c)).ToList()
        Dim lstRows As New List(Of String)
        For Each strEntry As String In arrParts(0).Split(","c)
            Dim strSymbol As String = strEntry.Trim("'"c)
            Dim arrSymbol As String() = DataStore.Rows("symbols.txt").FirstOrDefault(Function(s) s(0).Equals(strSymbol, StringComparison.OrdinalIgnoreCase))
            If arrSymbol Is Nothing Then
                lstRows.Add("")
                Continue For
            End If
            Dim dictQuote As Dictionary(Of Integer, String) = Quote(arrSymbol)
            lstRows.Add(String.Join("#", {0, 1, 5, 33, 34, 35}.Concat(lstColumns).Distinct().Where(Function(c) dictQuote.ContainsKey(c)).Select(Function(c) c & ";" & dictQuote(c))))
        Next
        oCompress.UnCompressed = String.Join("|", lstRows)
        Return oCompress.Compressed
    End Function

    ''' <summary>The symbol's values by 048 column number: Symbol 0, Secnum 1, Last 2, Chg 3, %Chg 4,
    ''' Prev 5, Open 6, High 7, Low 8, volume 9 (board lots), value 10, time 11, buy and sell volume 14,
    ''' 15 and their % 16, 17, average price 30, board lot 33, ceiling 34, floor 35, industry 44, sector 45.</summary>
    Private Function Quote(ByVal arrSymbol As String()) As Dictionary(Of Integer, String)
        Dim dblPrev As Double = Num(arrSymbol(5)), dblLot As Double = Num(arrSymbol(4))
        Dim d As New Dictionary(Of Integer, String) From {
            {0, New TorneRel.Libraries.EncryptCharacter.EncryptCharacter().Encode(arrSymbol(0))}, {1, arrSymbol(1)}, {5, Fmt(dblPrev)},
            {33, arrSymbol(4)}, {34, Fmt(RealtimeFeed.ToTick(dblPrev * 1.3, False))}, {35, Fmt(RealtimeFeed.ToTick(dblPrev * 0.7, True))},
            {44, arrSymbol(7)}, {45, arrSymbol(8)}}
        Dim dblNow As Double = Date.Now.TimeOfDay.TotalMinutes
        Dim lstTrades = DataStore.Rows("trades.txt").Where(Function(t) t(1) = arrSymbol(0) AndAlso DataStore.Minutes(t(0)) <= dblNow).OrderBy(Function(t) DataStore.Minutes(t(0))).ToList()
        If lstTrades.Count = 0 Then Return d
        Dim dblLast As Double = Num(lstTrades.Last()(2))
        Dim dblVolume As Double = lstTrades.Sum(Function(t) Num(t(3)))
        Dim dblValue As Double = lstTrades.Sum(Function(t) Num(t(3)) * Num(t(2)))
        Dim dblBuy As Double = lstTrades.Where(Function(t) t(4) = "B").Sum(Function(t) Num(t(3)))
        d(2) = Fmt(dblLast)
        d(3) = Fmt(dblLast - dblPrev)
        d(4) = Fmt((dblLast - dblPrev) * 100 / dblPrev)
        d(6) = lstTrades.First()(2)
        d(7) = Fmt(lstTrades.Max(Function(t) Num(t(2))))
        d(8) = Fmt(lstTrades.Min(Function(t) Num(t(2))))
        d(9) = Fmt(dblVolume / dblLot, "0")
        d(10) = Fmt(dblValue)
        d(11) = lstTrades.Last()(0)
        d(14) = Fmt(dblBuy / dblLot, "0")
        d(15) = Fmt((dblVolume - dblBuy) / dblLot, "0")
        d(16) = Fmt(dblBuy * 100 / dblVolume)
        d(17) = Fmt((dblVolume - dblBuy) * 100 / dblVolume)
        d(30) = Fmt(dblValue / dblVolume, "0.0000")
        Return d
    End Function

    Private Shared Function Num(ByVal str As String) As Double
        Return Double.Parse(str, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Fmt(ByVal dbl As Double, Optional ByVal strFormat As String = "0.00") As String
        Return dbl.ToString(strFormat, CultureInfo.InvariantCulture)
    End Function

End Class
