Imports System.Globalization

' Stands in for: the server's Cmd 080, the top 30 by P/E that 061 wcTop30PE shows: P/E = the
' current price / EPS (financials.txt) of the profitable stocks in the group whose five-day average
' value is at least the given K฿.
' Param "symbolType|group|sortType|AvgVal5 (K฿)": symbol type 0 all, 1 SET, 2 SET50, 3 SET100
' (the data's SET stocks are all large), 4 sector, 5 industry (group = the sector or industry code
' of symbols.txt), 6 mai; sort 0 lowest P/E first, 1 highest first.
' Reply: "yyyy-MM-dd#" then "|"-separated records "encodedSymbol;AccVal (K฿);Last;Chg;P/E;
' Ceiling;Floor;AvgVal5 (K฿);AccVol (board lots);Prev;BoardLot".
<Cmd("080")>
Public Class Cmd080
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intType As Integer = CInt(arrParam(0)), strGroup As String = arrParam(1), bAsc As Boolean = arrParam(2) = "0"
        Dim dblMinimum As Double = If(arrParam(3).Trim() = "", 0, Double.Parse(arrParam(3), NumberStyles.Number, CultureInfo.InvariantCulture)) * 1000
        Dim inGroup As Func(Of Market.Quote, Boolean)
        Select Case intType
            Case 0 : inGroup = Function(q) True
            Case 1, 2, 3 : inGroup = Function(q) q.Market = "SET"
            Case 4 : inGroup = Function(q) q.Sector = strGroup
            Case 5 : inGroup = Function(q) q.Industry = strGroup
            Case 6 : inGroup = Function(q) q.Market = "mai"
            Case Else : Throw New ArgumentException("no symbol type " & intType)
        End Select
        Dim lst As IEnumerable(Of Market.Quote) = Market.Quotes().Where(Function(q) inGroup(q) AndAlso q.EPS > 0 AndAlso q.AvgVal5 >= dblMinimum)
        lst = If(bAsc, lst.OrderBy(Function(q) q.Price / q.EPS), lst.OrderByDescending(Function(q) q.Price / q.EPS))
        Return Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "#" &
               String.Join("|", lst.Take(30).Select(Function(q) String.Join(";", {Encode(q.Symbol), Fmt(q.Value / 1000, "0"), Fmt(q.Last), Fmt(q.Chg),
                   Fmt(q.Price / q.EPS), Fmt(q.Ceiling), Fmt(q.Floor), Fmt(q.AvgVal5 / 1000), Fmt(q.Volume / q.BoardLot, "0"), Fmt(q.Prev), Fmt(q.BoardLot, "0")})))
    End Function

End Class
