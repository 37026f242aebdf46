Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 014, the stocks' point impact on their index that 012
' wcImpactStock reads (a page: Param "A;B;C", rows in that order; one row: Param "A").
' Reply: "|"-separated rows of ";" fields: encoded symbol; impact; last; chg; prev; open; high; low;
' %mkt; volume (shares: 012 shows a loaded row's volume as sent, under its default of shares);
' value (K฿, as the LE lines' AccValue that 012 shows in the same AccVal(K฿) column); ceiling;
' floor; board lot. The impact is the change of the symbol's market value in index points
' (Market.Impact): SET symbols on the SET index, mai symbols on the MAI index (data/indices.txt),
' each index weighing its symbols by prev close times listed shares (data/set_book.txt); the
' foreign board moves neither. %mkt is the symbol's share of the value
' traded in its market (instrument type A or S). A blank or unknown symbol gets an empty row (one
' alone, an empty reply).
<Cmd("014")>
Public Class Cmd014
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.SetDay()
        Dim oEncrypt As New EncryptCharacter
        Dim lstRows As New List(Of String)
        For Each strSymbol As String In Split(oRequest.Param, ";")
            Dim q As DayQuote = Nothing
            If Not dictDay.TryGetValue(Quotes.Key(strSymbol), q) Then
                lstRows.Add("")
                Continue For
            End If
            ' InstrumentType (field 3): A = SET, S = mai
            Dim dblMarketValue As Double = dictDay.Values.Where(Function(d) d.Fields(3) = q.Fields(3)).Sum(Function(d) d.Value)
            lstRows.Add(String.Join(";", {
                oEncrypt.Encode(q.Symbol), Fmt(Market.Impact(q.Symbol, q.Chg), "0.0000"), Fmt(q.Last), Fmt(q.Chg), Fmt(q.Prev),
                Fmt(q.Open), Fmt(q.High), Fmt(q.Low), Fmt(If(dblMarketValue = 0, 0, q.Value * 100 / dblMarketValue)),
                Fmt(q.Volume, "0"), Fmt(q.Value / 1000),
                Fmt(RealtimeFeed.ToTick(q.Prev * 1.3, False)), Fmt(RealtimeFeed.ToTick(q.Prev * 0.7, True)), q.Fields(4)}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
