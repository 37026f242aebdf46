' Stands in for: the server's prices of the symbols of a SET portfolio, which 026
' prjPortfolioSet.wcPortfolioSet asks for (Param: its symbols joined by ";", blanks for empty
' rows). Computed from symbols.txt and the day's trades (trades.txt) through Market.Quotes.
' Reply: one record per known symbol of the request, in its order, separated by "|"; ";" fields:
' symbol; last (0 before its first trade); change; previous close; ceiling; floor; IPO price.
' Blank and unknown symbols give no record.
<Cmd("034")>
Public Class Cmd034
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dict As Dictionary(Of String, Market.Quote) = Market.Quotes().ToDictionary(Function(q) q.Symbol)
        Dim lst As New List(Of String)
        For Each strSymbol As String In If(oRequest.Param, "").Split(";"c)
            Dim q As Market.Quote = Nothing
            If Not dict.TryGetValue(Quotes.Key(strSymbol), q) Then Continue For
            lst.Add(String.Join(";", {q.Symbol, Fmt(q.Last), Fmt(q.Chg), Fmt(q.Prev), Fmt(q.Ceiling), Fmt(q.Floor), Fmt(q.IPO)}))
        Next
        Return String.Join("|", lst)
    End Function

End Class
