Imports System.Globalization

' Stands in for: the server's Form 246-2 filings of one symbol (reports of acquiring or disposing of
' each 5% step of its voting shares), which 085 prjForm246.wcForm246 asks for (Param: the symbol).
' Computed from form246.txt.
' Reply: one record a filing, newest first, joined by "|": "yyyy-MM-dd;filer;type (A acquisition,
' D disposal);shares;% before;% after;method". A symbol with no filings gets an empty reply.
<Cmd("0173")>
Public Class Cmd0173
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strSymbol As String = Quotes.Key(If(oRequest.Param, ""))
        ' Symbol;DaysAgo;Filer;Type;Shares;% before;% after;Method
        Return String.Join("|", DataStore.Rows("form246.txt").Where(Function(a) a(0) = strSymbol).OrderBy(Function(a) CInt(a(1))).
            Select(Function(a) String.Join(";", {Date.Today.AddDays(-CInt(a(1))).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), a(2), a(3), a(4), a(5), a(6), a(7)})))
    End Function

End Class
