' Stands in for: the server's dividend history of one symbol over a range of years, which 086
' prjDividendAnalysis.wcDividendAnalysis asks for. Param: symbol|from year|to year (calendar
' years). Computed from dividends.txt and history.txt.
' Reply: one record a dividend, oldest first, joined by "|": "XD date;payment date;dividend per
' share;close before the XD date;yield (%)"; the close is the last one in history.txt before the XD
' date, 0 (and the yield 0) where the history does not reach back. A symbol with no dividends in
' the range gets an empty reply.
<Cmd("0174")>
Public Class Cmd0174
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = (If(oRequest.Param, "") & "||").Split("|"c)
        Dim strSymbol As String = Quotes.Key(arrParam(0))
        Dim intFrom As Integer = CInt(Val(arrParam(1))), intTo As Integer = CInt(Val(arrParam(2)))
        ' Date;Symbol;Open;High;Low;Close;Volume;Value
        Dim lstHistory As List(Of String()) = DataStore.Rows("history.txt").Where(Function(a) a(1) = strSymbol).OrderBy(Function(a) a(0)).ToList()
        Dim lstRecords As New List(Of String)
        ' Symbol;XD date;Payment date;Dividend per share
        For Each arr As String() In DataStore.Rows("dividends.txt").Where(Function(a) a(0) = strSymbol).OrderBy(Function(a) a(1))
            Dim intYear As Integer = CInt(arr(1).Substring(0, 4))
            If intYear < intFrom OrElse intYear > intTo Then Continue For
            Dim arrClose As String() = lstHistory.LastOrDefault(Function(h) String.CompareOrdinal(h(0), arr(1)) < 0)
            Dim dblClose As Double = If(arrClose Is Nothing, 0, Num(arrClose(5))), dblDividend As Double = Num(arr(3))
            lstRecords.Add(String.Join(";", {arr(1), arr(2), Fmt(dblDividend), Fmt(dblClose), Fmt(If(dblClose = 0, 0, dblDividend * 100 / dblClose))}))
        Next
        Return String.Join("|", lstRecords)
    End Function

End Class
