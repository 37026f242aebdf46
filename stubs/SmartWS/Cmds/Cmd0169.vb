Imports System.Globalization

' Stands in for: the server's volume at price of one symbol over a range of days, which
' 076 prjVolumeAtPrice.wcVolumeAtPrice asks for (the stand-in's own code; the request is nowhere
' in the tree). Param: "symbol|SET or TFEX|yyyy/MM/dd start|yyyy/MM/dd end".
' Reply: "symbol|market|prev|ceiling|floor|boardLot|start|end|rows", rows joined by "#", highest
' price first, each "price;volume;buy volume;sell volume" in shares (TFEX: contracts).
' Today, when inside the range, counts the symbol's trades of data/trades.txt (TFEX:
' data/tfex_trades.txt) at their prices, B buying and S selling. The vendor's tick data of past
' days can't be had: a past SET day of data/history.txt inside the range counts its whole volume
' at its close (on the price ticks), bought on a day that closed at or above its open, else sold.
' Limits and the previous close are those of Cmd 0019. An unknown symbol answers "WS_ERROR: ...".
<Cmd("0169")>
Public Class Cmd0169
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oInv As CultureInfo = CultureInfo.InvariantCulture
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strSymbol As String = arrParam(0).Trim().ToUpper()
        Dim bTfex As Boolean = arrParam(1).Trim().ToUpper() = "TFEX"
        Dim dtmStart As Date = Date.ParseExact(arrParam(2).Trim(), "yyyy/MM/dd", oInv)
        Dim dtmEnd As Date = Date.ParseExact(arrParam(3).Trim(), "yyyy/MM/dd", oInv)
        Dim dblPrev, dblCeiling, dblFloor As Double, strLot As String
        If bTfex Then
            Dim arrSeries As String() = DataStore.Rows("tfex_series.txt").FirstOrDefault(Function(a) a(0) = strSymbol)
            If arrSeries Is Nothing Then Return "WS_ERROR: unknown series " & strSymbol
            dblPrev = Double.Parse(arrSeries(5), oInv)
            dblCeiling = Math.Round(dblPrev * 1.3, 4) : dblFloor = Math.Round(dblPrev * 0.7, 4)
            strLot = "1"
        Else
            Dim arrSymbol As String() = DataStore.Rows("symbols.txt").FirstOrDefault(Function(a) a(0) = strSymbol)
            If arrSymbol Is Nothing Then Return "WS_ERROR: unknown symbol " & strSymbol
            dblPrev = Double.Parse(arrSymbol(5), oInv)
            dblCeiling = RealtimeFeed.ToTick(dblPrev * 1.3, False) : dblFloor = RealtimeFeed.ToTick(dblPrev * 0.7, True)
            strLot = arrSymbol(4)
        End If
        ' price -> {volume, buy, sell}
        Dim dictLevels As New SortedDictionary(Of Double, Double())
        Dim Add = Sub(dblPrice As Double, dblVolume As Double, bBuy As Boolean)
                      If Not dictLevels.ContainsKey(dblPrice) Then dictLevels(dblPrice) = New Double(2) {}
                      dictLevels(dblPrice)(0) += dblVolume
                      dictLevels(dblPrice)(If(bBuy, 1, 2)) += dblVolume
                  End Sub
        If Date.Today >= dtmStart AndAlso Date.Today <= dtmEnd Then
            For Each arr As String() In DataStore.Rows(If(bTfex, "tfex_trades.txt", "trades.txt"))
                ' Time;Symbol;Price;Volume;Side
                If arr(1) = strSymbol Then Add(Double.Parse(arr(2), oInv), Double.Parse(arr(3), oInv), arr(4).Trim() = "B")
            Next
        End If
        If Not bTfex Then
            For Each arr As String() In DataStore.Rows("history.txt")
                ' Date;Symbol;Open;High;Low;Close;Volume;Value
                Dim dtm As Date = Date.ParseExact(arr(0), "yyyy-MM-dd", oInv)
                If arr(1) <> strSymbol OrElse dtm < dtmStart OrElse dtm > dtmEnd OrElse dtm >= Date.Today Then Continue For
                Dim dblClose As Double = Double.Parse(arr(5), oInv)
                Add(Math.Round(RealtimeFeed.ToTick(dblClose, False), 4), Double.Parse(arr(6), oInv), dblClose >= Double.Parse(arr(2), oInv))
            Next
        End If
        Dim lstRows As New List(Of String)
        For Each kv As KeyValuePair(Of Double, Double()) In dictLevels.Reverse()
            lstRows.Add(String.Join(";", kv.Key.ToString("0.00##", oInv), kv.Value(0).ToString(oInv), kv.Value(1).ToString(oInv), kv.Value(2).ToString(oInv)))
        Next
        Return String.Join("|", strSymbol, If(bTfex, "TFEX", "SET"), dblPrev.ToString(oInv), dblCeiling.ToString(oInv), dblFloor.ToString(oInv),
                           strLot, arrParam(2).Trim(), arrParam(3).Trim(), String.Join("#", lstRows))
    End Function

End Class
