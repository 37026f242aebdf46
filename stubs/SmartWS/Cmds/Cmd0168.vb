' Stands in for: the server's warrant terms and prices that 077 prjWarrantMultiPage.wcWarrant loads
' for a page before the real-time LE and IS messages update them. No request code for it is in the
' tree; 0168 is this stand-in's. Param: warrant symbols, ";"-separated. Reply: "|"-separated rows in
' that order: symbol;underlying;share type;exercise;ratio (shares a warrant);expiry (yyyy-MM-dd);
' prev;last;volume (shares);board lot;underlying prev;underlying last;daily deviation of the
' underlying's log returns over its closes.txt (sample standard deviation). The warrants come from
' warrants.txt (expiry = today plus its days), the underlying's day from the market (Market). A
' blank or unknown symbol gets an empty row.
<Cmd("0168")>
Public Class Cmd0168
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dictWarrants As Dictionary(Of String, String()) = Quotes.ByFirstField("warrants.txt")
        Dim dictUnderlying As Dictionary(Of String, Market.Quote) = Market.Quotes().ToDictionary(Function(q) q.Symbol)
        Dim lstRows As New List(Of String)
        For Each strSymbol As String In Split(oRequest.Param, ";")
            ' Symbol;Underlying;ShareType;Exercise;Ratio;ExpirationDays;Prev;Last;Volume;Value;BoardLot;AvgVal5
            Dim arr As String() = Nothing
            If Not dictWarrants.TryGetValue(Quotes.Key(strSymbol), arr) Then lstRows.Add("") : Continue For
            Dim oUnderlying As Market.Quote = dictUnderlying(arr(1))
            lstRows.Add(String.Join(";", {arr(0), arr(1), arr(2), arr(3), arr(4), Date.Today.AddDays(CInt(arr(5))).ToString("yyyy-MM-dd"),
                arr(6), arr(7), arr(8), arr(10), Fmt(oUnderlying.Prev), Fmt(oUnderlying.Last), Fmt(DailyDeviation(arr(1)), "0.000000")}))
        Next
        Return String.Join("|", lstRows)
    End Function

    Private Shared Function DailyDeviation(ByVal strSymbol As String) As Double
        Dim arrCloses As Double() = DailyHistory.Closes(strSymbol)
        If arrCloses Is Nothing OrElse arrCloses.Length < 3 Then Return 0
        Dim arrReturns As Double() = Enumerable.Range(1, arrCloses.Length - 1).Select(Function(i) Math.Log(arrCloses(i) / arrCloses(i - 1))).ToArray()
        Dim dblMean As Double = arrReturns.Average()
        Return Math.Sqrt(arrReturns.Sum(Function(r) (r - dblMean) ^ 2) / (arrReturns.Length - 1))
    End Function

End Class
