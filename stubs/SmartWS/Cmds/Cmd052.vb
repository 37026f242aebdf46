Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 052, the projected opening prices of the SET that 019 wcRanking
' ranks (projected-open gainers "1|ExcludeDW", losers "2|ExcludeDW"). The projected open of a stock
' is the price of its first trade of the day in data/trades.txt, against its Prev close in
' symbols.txt; there are no derivative warrants to exclude.
' Reply: "|"-separated rows, the largest move first: Symbol (encoded with 071 EncryptCharacter);
' projected price;Chg;%Chg;High;Low (the projected price);Time (yyyy-MM-dd HH:mm:ss of the first
' trade, on the last day of history.txt);Prev;Secnum;volume (board lots);BoardLot.
<Cmd("052")>
Public Class Cmd052
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strSide As String = oRequest.Param.Split("|"c)(0)
        If strSide <> "1" AndAlso strSide <> "2" Then Throw New ArgumentException("unknown ranking " & strSide)
        Dim dictSymbols As Dictionary(Of String, String()) = Symbols()
        Dim strDay As String = DayText(TradingDays().First())
        Dim dictFirst As New Dictionary(Of String, String())
        For Each arrTrade As String() In DataStore.Rows("trades.txt").OrderBy(Function(t) DataStore.Minutes(t(0)))
            If Not dictFirst.ContainsKey(arrTrade(1)) AndAlso dictSymbols(arrTrade(1))(3) = "A" Then dictFirst(arrTrade(1)) = arrTrade
        Next

        Dim oEncrypt As New EncryptCharacter()
        Dim lstRows As New List(Of KeyValuePair(Of Double, String))
        For Each arrTrade As String() In dictFirst.Values
            Dim arrSymbol As String() = dictSymbols(arrTrade(1))
            Dim dblPrice As Double = Num(arrTrade(2)), dblPrev As Double = Num(arrSymbol(5))
            Dim dblPChg As Double = (dblPrice - dblPrev) * 100 / dblPrev
            If (strSide = "1" AndAlso dblPChg <= 0) OrElse (strSide = "2" AndAlso dblPChg >= 0) Then Continue For
            lstRows.Add(New KeyValuePair(Of Double, String)(dblPChg, String.Join(";", oEncrypt.Encode(arrSymbol(0)), Fmt(dblPrice), Fmt(dblPrice - dblPrev), Fmt(dblPChg),
                        Fmt(dblPrice), Fmt(dblPrice), strDay & " " & arrTrade(0), Fmt(dblPrev), arrSymbol(1), Fmt(Num(arrTrade(3)) / Num(arrSymbol(4)), "0"), arrSymbol(4))))
        Next
        Dim lstSorted = If(strSide = "1", lstRows.OrderByDescending(Function(r) r.Key), lstRows.OrderBy(Function(r) r.Key))
        Return String.Join("|", lstSorted.Select(Function(r) r.Value))
    End Function

End Class
