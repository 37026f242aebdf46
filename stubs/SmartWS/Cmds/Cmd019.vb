Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 019, the day's range of SET and mai symbols, indices, exchange
' rates and commodities that 067 wcPriceHL draws as high/low bars (a page: Param "A;B;C", rows in
' that order; one row: Param "A"). Reply: "|"-separated rows of ";" fields: encoded symbol; prev;
' open; high; low; last; chg; %chg; time (00:00:00 before the first trade); ceiling; floor. Symbols come from symbols.txt and
' trades.txt, the others from indices.txt (no ceiling or floor: 0; the SET, SET50, SET100 and MAI
' levels moved by their members' trades, Quotes.Indices). A blank or unknown symbol gets
' an empty row (one alone, an empty reply).
<Cmd("019")>
Public Class Cmd019
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.SetDay()
        Dim dictIndices As Dictionary(Of String, String()) = Quotes.Indices()
        Dim oEncrypt As New EncryptCharacter
        Dim lstRows As New List(Of String)
        For Each strSymbol As String In Split(oRequest.Param, ";")
            Dim q As DayQuote = Nothing
            Dim arrIndex As String() = Nothing
            Dim strCeiling As String = "0", strFloor As String = "0"
            If dictDay.TryGetValue(Quotes.Key(strSymbol), q) Then
                strCeiling = Market.Fmt(RealtimeFeed.ToTick(q.Prev * 1.3, False))
                strFloor = Market.Fmt(RealtimeFeed.ToTick(q.Prev * 0.7, True))
            ElseIf dictIndices.TryGetValue(Quotes.Key(strSymbol), arrIndex) Then
                ' Symbol;Prev;Open;High;Low;Last;Time
                q = New DayQuote With {.Symbol = arrIndex(0), .Prev = Market.Num(arrIndex(1)), .Open = Market.Num(arrIndex(2)),
                    .High = Market.Num(arrIndex(3)), .Low = Market.Num(arrIndex(4)), .Last = Market.Num(arrIndex(5)), .Time = arrIndex(6)}
            Else
                lstRows.Add("")
                Continue For
            End If
            lstRows.Add(String.Join(";", {
                oEncrypt.Encode(q.Symbol), Market.Fmt(q.Prev), Market.Fmt(q.Open), Market.Fmt(q.High), Market.Fmt(q.Low), Market.Fmt(q.Last),
                Market.Fmt(q.Chg), Market.Fmt(q.PChg), If(q.Time = "", "00:00:00", q.Time), strCeiling, strFloor}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
