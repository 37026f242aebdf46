' Stands in for: the server's sector impact that 082 prjImpactBySector.wcImpactBySector loads (and
' reloads on its auto-refresh). No request code for it is in the tree; 0167 is this stand-in's.
' Param: the market (SET or mai; blank = SET). Reply: "|"-separated rows, one per sector of that
' market in the order of symbols.txt: sector;industry;impact;value;%mkt;advances;declines;unchanged.
' The impact is the sum of its symbols' point impact on the market's index (Market.Impact, as Cmd
' 014 gives it); %mkt is the sector's share of the market's traded value.
<Cmd("0167")>
Public Class Cmd0167
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.SetDay()
        ' Market (field 2): SET or mai
        Dim strMarket As String = If(Quotes.Key(oRequest.Param) = "MAI", "mai", "SET")
        Dim lstMarket As List(Of DayQuote) = dictDay.Values.Where(Function(d) d.Fields(2) = strMarket).ToList()
        Dim dblMarketValue As Double = lstMarket.Sum(Function(d) d.Value)
        Dim lstRows As New List(Of String)
        ' Industry (field 7), Sector (field 8)
        For Each oSector In lstMarket.GroupBy(Function(d) d.Fields(8))
            Dim lstTraded As List(Of DayQuote) = oSector.Where(Function(d) d.Last <> 0).ToList()
            Dim dblImpact As Double = oSector.Sum(Function(d) Market.Impact(d.Symbol, d.Chg))
            Dim dblValue As Double = oSector.Sum(Function(d) d.Value)
            lstRows.Add(String.Join(";", {oSector.Key, oSector.First().Fields(7), Fmt(dblImpact, "0.0000"), Fmt(dblValue, "0"),
                Fmt(If(dblMarketValue = 0, 0, dblValue * 100 / dblMarketValue)), CStr(lstTraded.Where(Function(d) d.Chg > 0).Count()),
                CStr(lstTraded.Where(Function(d) d.Chg < 0).Count()), CStr(lstTraded.Where(Function(d) d.Chg = 0).Count())}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
