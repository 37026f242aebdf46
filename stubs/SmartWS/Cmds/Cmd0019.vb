Imports System.Globalization

' Stands in for: the server's Cmd 0019 (a SET symbol) and Cmd 0020 (a TFEX series), the day's trades
' of one symbol that 031 wcTradeLog lists. Param: "symbol|HH:mm:ss start|HH:mm:ss end".
' Reply: "symbol|trades|ceiling|floor|prev|boardLot|yyyy-MM-dd|yyyy-MM-dd", the trades being the
' symbol's rows of data/trades.txt (0019) or data/tfex_trades.txt (0020) inside the window (one
' that ends before it starts, as TFEX's 07:40-03:00, runs past midnight), oldest first, joined by
' "#", each "price;symbol;side;;volume;;HH:mm:ss" (SET: the volume in board lots, as the feed's LE
' gives it; the client multiplies it by the board lot); then the ceiling and floor
' (SET: 30 % from the previous close on the price ticks; TFEX: 30 % of the previous settlement),
' the previous close or settlement, the board lot (TFEX: the previous settlement again, which is
' what the client reads there), and today's date as the data's first and last day.
' An unknown symbol answers "WS_ERROR: ...".
<Cmd("0019"), Cmd("0020")>
Public Class Cmd0019
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oInv As CultureInfo = CultureInfo.InvariantCulture
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strSymbol As String = arrParam(0).Trim().ToUpper()
        Dim dblFrom As Double = DataStore.Minutes(arrParam(1)), dblTo As Double = DataStore.Minutes(arrParam(2))
        Dim bTfex As Boolean = oRequest.Cmd = "0020"
        Dim dblPrev As Double, dblCeiling As Double, dblFloor As Double, strLot As String
        If bTfex Then
            Dim arrSeries As String() = DataStore.Rows("tfex_series.txt").FirstOrDefault(Function(a) a(0) = strSymbol)
            If arrSeries Is Nothing Then Return "WS_ERROR: unknown series " & strSymbol
            dblPrev = Double.Parse(arrSeries(5), oInv)
            dblCeiling = Math.Round(dblPrev * 1.3, 4) : dblFloor = Math.Round(dblPrev * 0.7, 4)
            strLot = arrSeries(5)
        Else
            Dim arrSymbol As String() = DataStore.Rows("symbols.txt").FirstOrDefault(Function(a) a(0) = strSymbol)
            If arrSymbol Is Nothing Then Return "WS_ERROR: unknown symbol " & strSymbol
            dblPrev = Double.Parse(arrSymbol(5), oInv)
            dblCeiling = RealtimeFeed.ToTick(dblPrev * 1.3, False) : dblFloor = RealtimeFeed.ToTick(dblPrev * 0.7, True)
            strLot = arrSymbol(4)
        End If
        Dim lstTrades As New List(Of String)
        For Each arr As String() In DataStore.Rows(If(bTfex, "tfex_trades.txt", "trades.txt")).OrderBy(Function(t) DataStore.Minutes(t(0)))
            ' Time;Symbol;Price;Volume;Side
            Dim dblTime As Double = DataStore.Minutes(arr(0))
            Dim bInside As Boolean = If(dblFrom <= dblTo, dblTime >= dblFrom AndAlso dblTime <= dblTo, dblTime >= dblFrom OrElse dblTime <= dblTo)
            If arr(1) <> strSymbol OrElse Not bInside Then Continue For
            Dim strVolume As String = If(bTfex, arr(3), (Double.Parse(arr(3), oInv) / Double.Parse(strLot, oInv)).ToString(oInv))
            lstTrades.Add(String.Join(";", arr(2), arr(1), arr(4), "", strVolume, "", arr(0)))
        Next
        Dim strToday As String = Date.Today.ToString("yyyy-MM-dd", oInv)
        Return String.Join("|", strSymbol, String.Join("#", lstTrades), dblCeiling.ToString(oInv), dblFloor.ToString(oInv),
                           dblPrev.ToString(oInv), strLot, strToday, strToday)
    End Function

End Class
