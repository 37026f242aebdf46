' Stands in for: the server's SET market summary, which 074 prjMarketInfo.wcMarketInfo (and 069's SET
' index bar, "SET;MAI") loads before the real-time IU, MIU and IS messages update it. The first
' commit held no request code for it; 0161 is this stand-in's. Param: index names separated by ";". Reply: "|"-separated rows, one per name in
' that order: name;index;chg;%chg;high;low;volume;value;trades;advances;declines;unchanged;time.
' The level, high, low and time are worked out from the members' trades on indices.txt's previous
' close (Quotes.Indices; 0 where it holds none); the day's figures are summed over the
' index's members from trades.txt: the market's symbols in symbols.txt for SET and MAI, the listed
' ones of index_members.txt for the others (Quotes.IndexMembers). A name with neither gets an empty row.
<Cmd("0161")>
Public Class Cmd0161
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstQuotes As List(Of Market.Quote) = Market.Quotes()
        Dim dictIndices As Dictionary(Of String, String()) = Quotes.Indices()
        Dim lstTrades As List(Of String()) = DataStore.Rows("trades.txt")
        Dim lstRows As New List(Of String)
        For Each strName As String In Split(oRequest.Param, ";")
            Dim strKey As String = Quotes.Key(strName)
            Dim setList As New HashSet(Of String)(Quotes.IndexMembers(strKey))
            Dim lstMembers As List(Of Market.Quote) = lstQuotes.Where(Function(q) setList.Contains(q.Symbol)).ToList()
            ' Symbol;Prev;Open;High;Low;Last;Time
            Dim arrLevel As String() = Nothing
            If Not dictIndices.TryGetValue(strKey, arrLevel) Then
                If lstMembers.Count = 0 Then lstRows.Add("") : Continue For
                arrLevel = {strKey, "0", "0", "0", "0", "0", ""}
            End If
            Dim dblPrev As Double = Num(arrLevel(1)), dblLast As Double = Num(arrLevel(5))
            Dim lstTraded As List(Of Market.Quote) = lstMembers.Where(Function(q) q.Last <> 0).ToList()
            lstRows.Add(String.Join(";", {strName, Fmt(dblLast), Fmt(If(dblPrev = 0, 0, dblLast - dblPrev)), Fmt(If(dblPrev = 0, 0, (dblLast - dblPrev) * 100 / dblPrev)),
                Fmt(Num(arrLevel(3))), Fmt(Num(arrLevel(4))), Fmt(lstMembers.Sum(Function(q) q.Volume), "0"), Fmt(lstMembers.Sum(Function(q) q.Value), "0"),
                CStr(lstTrades.Where(Function(t) setList.Contains(t(1))).Count()), CStr(lstTraded.Where(Function(q) q.Last > q.Prev).Count()),
                CStr(lstTraded.Where(Function(q) q.Last < q.Prev).Count()), CStr(lstTraded.Where(Function(q) q.Last = q.Prev).Count()), arrLevel(6)}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
