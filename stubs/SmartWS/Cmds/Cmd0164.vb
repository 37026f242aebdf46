Imports System.Globalization

' Stands in for: the server's sector index board, which 079 prjSectorIndex.wcSectorIndex loads
' before the real-time SI and SIV messages update it. No request code for it is in the tree; 0164
' is this stand-in's. Param: sector names separated by ";". Reply: "|"-separated: first the end of
' day date (dd/MM/yyyy, the weekday before today) that the P/E and P/BV are of, then one row per
' name in that order: name;prev;index;volume;value;pe;pbv;time (Cmd0163.Day), P/E and P/BV being
' the members' summed previous closes over their summed EPS and book values of financials.txt (0
' where that sum is not above 0). A name that no sector (kind S) of indexes.txt has gets an empty row.
<Cmd("0164")>
Public Class Cmd0164
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstQuotes As List(Of Market.Quote) = Market.Quotes()
        Dim lstRows As New List(Of String) From {Market.TradingDay(1).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)}
        For Each strName As String In If(oRequest.Param, "").Split(";"c)
            Dim arrIndex As String() = DailyHistory.IndexRow("S", "", strName.Trim())
            If strName.Trim() = "" OrElse arrIndex Is Nothing Then lstRows.Add("") : Continue For
            Dim setMembers As New HashSet(Of String)(DailyHistory.Members(arrIndex))
            Dim lstMembers As List(Of Market.Quote) = lstQuotes.Where(Function(q) setMembers.Contains(q.Symbol)).ToList()
            Dim dblPrev As Double = lstMembers.Sum(Function(q) q.Prev), dblEPS As Double = lstMembers.Sum(Function(q) q.EPS), dblBook As Double = lstMembers.Sum(Function(q) q.BookValue)
            Dim arrDay As String() = Cmd0163.Day(arrIndex).Split(";"c)
            lstRows.Add(String.Join(";", {arrIndex(0), arrDay(0), arrDay(1), arrDay(2), arrDay(3), Fmt(If(dblEPS > 0, dblPrev / dblEPS, 0)), Fmt(If(dblBook > 0, dblPrev / dblBook, 0)), arrDay(4)}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
