Imports System.Globalization

' Stands in for: the server's Cmd 084, the buy/sell trend scan that 054 wcScanBuySellTrend shows:
' the day's buyer-initiated and seller-initiated volume (trades.txt) as percentages of the
' symbol's volume.
' Param "symbolType|group|B or S|AccVol (board lots)|AccVal (K฿)|AvgVal5 (K฿)": symbol type 0
' all, 1 SET, 4 sector, 5 industry (group = the code of symbols.txt), 6 mai, 7 warrants (none
' here), an index (2 SET50, 3 SET100, 10 SETHD ... as Cmd1009.ScanSymbolType names them) its
' members in index_members.txt, as Cmd 0026 takes them; "B" keeps the stocks whose %Buy beats their %Sell,
' highest %Buy first, "S" the other way; each filled threshold must be exceeded, as the client
' checks live prices.
' Reply: "#"-separated records "encodedSymbol;Last;Chg;Prev;%Buy;%Sell;AccVol (board lots);
' AccVal (K฿);Ceiling;Floor;BoardLot".
<Cmd("084")>
Public Class Cmd084
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intType As Integer = CInt(arrParam(0)), strGroup As String = arrParam(1), bBuy As Boolean = arrParam(2) = "B"
        Dim dblVolume As Double = Threshold(arrParam(3)), dblValue As Double = Threshold(arrParam(4)), dblAvgVal5 As Double = Threshold(arrParam(5))
        Dim arrIndex As String() = OrderBook.Row("index_members.txt", [Enum].GetName(GetType(Cmd1009.ScanSymbolType), intType))
        Dim inGroup As Func(Of Market.Quote, Boolean)
        Select Case intType
            Case 0 : inGroup = Function(q) True
            Case 1 : inGroup = Function(q) q.Market = "SET"
            Case 4 : inGroup = Function(q) q.Sector = strGroup
            Case 5 : inGroup = Function(q) q.Industry = strGroup
            Case 6 : inGroup = Function(q) q.Market = "mai"
            Case Else : inGroup = Function(q) arrIndex IsNot Nothing AndAlso arrIndex(1).Split(","c).Contains(q.Symbol)
        End Select
        Dim percent As Func(Of Market.Quote, Double) = Function(q) If(bBuy, q.BuyVolume, q.SellVolume) * 100 / q.Volume
        Dim lst = Market.Quotes().Where(Function(q) inGroup(q) AndAlso q.Volume > 0 AndAlso
                                            If(bBuy, q.BuyVolume > q.SellVolume, q.SellVolume > q.BuyVolume) AndAlso
                                            q.Volume / q.BoardLot > dblVolume AndAlso q.Value / 1000 > dblValue AndAlso q.AvgVal5 / 1000 > dblAvgVal5).
                                  OrderByDescending(percent).ThenBy(Function(q) q.Symbol)
        Return String.Join("#", lst.Select(Function(q) String.Join(";", {Encode(q.Symbol), Market.Fmt(q.Last), Market.Fmt(q.Chg), Market.Fmt(q.Prev),
            Market.Fmt(q.BuyVolume * 100 / q.Volume), Market.Fmt(q.SellVolume * 100 / q.Volume), Market.Fmt(q.Volume / q.BoardLot, "0"), Market.Fmt(q.Value / 1000, "0"),
            Market.Fmt(q.Ceiling), Market.Fmt(q.Floor), Market.Fmt(q.BoardLot, "0")})))
    End Function

    ''' <summary>A blank threshold is none.</summary>
    Private Function Threshold(ByVal str As String) As Double
        Return If(str.Trim() = "", Double.MinValue, Double.Parse(str, NumberStyles.Number Or NumberStyles.AllowExponent, CultureInfo.InvariantCulture))
    End Function

End Class
