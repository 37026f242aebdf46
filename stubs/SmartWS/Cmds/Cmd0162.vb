' Stands in for: the server's TFEX market information, which 044 wcMarketInfoTfex (and 069's TFEX
' index bar) loads before the real-time 38 (class totals) and 3I (market status) messages update
' it. The first commit held no request code for it; 0162 is this stand-in's.
' Reply: "|"-separated rows, one per instrument class of data/tfex_classes.txt in its order:
' marketId;classId;status;deals;volume;openInterest;time. The market is that of the class's series
' in tfex_series.txt; deals, volume (contracts) and the last trade time are summed from the day's
' trades in tfex_trades.txt, the open interest from tfex_book.txt; the status is the session of the
' class's schedule at the server's time of day (Cmd 0046).
<Cmd("0162")>
Public Class Cmd0162
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dblNow As Double = Date.Now.TimeOfDay.TotalMinutes
        Dim lstSeries As List(Of String()) = DataStore.Rows("tfex_series.txt")
        Dim dictBook As Dictionary(Of String, String()) = Quotes.ByFirstField("tfex_book.txt")
        Dim lstTrades As List(Of String()) = DataStore.Rows("tfex_trades.txt")
        Dim lstRows As New List(Of String)
        For Each arrClass As String() In DataStore.Rows("tfex_classes.txt").Where(Function(c) c(0) = "C")
            ' Series;ClassId;MarketId;...
            Dim lstOfClass As List(Of String()) = lstSeries.Where(Function(s) s(1) = arrClass(1)).ToList()
            Dim setSeries As New HashSet(Of String)(lstOfClass.Select(Function(s) s(0)))
            ' Time;Series;Price;Contracts;Side
            Dim lstClassTrades As List(Of String()) = lstTrades.Where(Function(t) setSeries.Contains(t(1))).ToList()
            Dim dblOpenInt As Double = lstOfClass.Where(Function(s) dictBook.ContainsKey(s(0))).Sum(Function(s) Num(dictBook(s(0))(5)))
            Dim strTime As String = lstClassTrades.Select(Function(t) t(0)).OrderBy(Function(t) DataStore.Minutes(t)).LastOrDefault()
            lstRows.Add(String.Join(";", {lstOfClass(0)(2), arrClass(1), Cmd0046.SessionStatus(arrClass(2), dblNow),
                CStr(lstClassTrades.Count), Fmt(lstClassTrades.Sum(Function(t) Num(t(3))), "0"), Fmt(dblOpenInt, "0"), If(strTime, "")}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
