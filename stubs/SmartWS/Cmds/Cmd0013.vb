Imports System.Globalization

' Stands in for: the server's Cmd 0013, the most active top 30 that 032 wcTop30Active shows, from
' the day's trades (Market).
' Param "board|type|AvgVal5": board M = SET main board (with DW), N = main board without DW, S =
' mai, F = foreign board (none in the data); type 1/2 gainers (%Chg highest first), 3/4 losers
' (lowest first), 5/6 volume, 7/8 value, 11 swing (high - low, % of Prev); AvgVal5 the least
' five-day average value in K฿ ("" = none). Only symbols traded today are ranked.
' Reply: "|"-separated rows "encodedSymbol;Last;Chg;%Chg;%Mkt;Open;High;Low;Prev;Volume (board
' lots);Value (K฿);Ceiling;Floor;BoardLot;AvgVal5 (K฿)" and then "#"; for swing Chg and %Chg hold
' the swing. %Mkt is the symbol's share of the board's traded value.
<Cmd("0013")>
Public Class Cmd0013
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strBoard As String = arrParam(0), intType As Integer = CInt(arrParam(1))
        Dim dblMinimum As Double = If(arrParam(2).Trim() = "", 0, Double.Parse(arrParam(2), NumberStyles.Number, CultureInfo.InvariantCulture)) * 1000
        Dim strMarket As String = If(strBoard = "S", "mai", If(strBoard = "F", "foreign", "SET"))
        Dim lstBoard As List(Of Market.Quote) = Market.Quotes().Where(Function(q) q.Market = strMarket AndAlso q.Volume > 0).ToList()
        Dim dblBoardValue As Double = lstBoard.Sum(Function(q) q.Value)
        Dim bSwing As Boolean = intType = 11
        Dim rank As Func(Of Market.Quote, Double)
        Select Case intType
            Case 1, 2 : rank = Function(q) q.PChg
            Case 3, 4 : rank = Function(q) -q.PChg
            Case 5, 6 : rank = Function(q) q.Volume
            Case 7, 8 : rank = Function(q) q.Value
            Case 11 : rank = Function(q) (q.High - q.Low) / q.Prev
            Case Else : Throw New ArgumentException("no type " & intType)
        End Select
        Dim lstRows As New List(Of String)
        For Each q As Market.Quote In lstBoard.Where(Function(x) x.AvgVal5 >= dblMinimum).OrderByDescending(rank).Take(30)
            Dim dblChg As Double = If(bSwing, q.High - q.Low, q.Chg)
            lstRows.Add(String.Join(";", {Encode(q.Symbol), Fmt(q.Last), Fmt(dblChg), Fmt(dblChg * 100 / q.Prev), Fmt(q.Value * 100 / dblBoardValue, "0.0000"),
                                          Fmt(q.Open), Fmt(q.High), Fmt(q.Low), Fmt(q.Prev), Fmt(q.Volume / q.BoardLot, "0"), Fmt(q.Value / 1000, "0"),
                                          Fmt(q.Ceiling), Fmt(q.Floor), Fmt(q.BoardLot, "0"), Fmt(q.AvgVal5 / 1000, "0")}))
        Next
        Return String.Join("|", lstRows) & "#"
    End Function

End Class
