Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 019, the day's range of SET and mai symbols, indices, exchange
' rates and commodities that 067 wcPriceHL draws as high/low bars (a page: Param "A;B;C", rows in
' that order; one row: Param "A"). Reply: "|"-separated rows of ";" fields: encoded symbol; prev;
' open; high; low; last; chg; %chg; time; ceiling; floor. Symbols come from symbols.txt and
' trades.txt, the others from indices.txt (no ceiling or floor: 0). A blank or unknown symbol gets
' an empty row (one alone, an empty reply).
<Cmd("019")>
Public Class Cmd019
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.SetDay()
        Dim dictIndices As Dictionary(Of String, String()) = Quotes.ByFirstField("indices.txt")
        Dim oEncrypt As New EncryptCharacter
        Dim lstRows As New List(Of String)
        For Each strSymbol As String In Split(oRequest.Param, ";")
            Dim q As DayQuote = Nothing
            Dim arrIndex As String() = Nothing
            Dim strCeiling As String = "0", strFloor As String = "0"
            If dictDay.TryGetValue(Quotes.Key(strSymbol), q) Then
                strCeiling = Fmt(RealtimeFeed.ToTick(q.Prev * 1.3, False))
                strFloor = Fmt(RealtimeFeed.ToTick(q.Prev * 0.7, True))
            ElseIf dictIndices.TryGetValue(Quotes.Key(strSymbol), arrIndex) Then
                ' Symbol;Prev;Open;High;Low;Last;Time
                q = New DayQuote With {.Symbol = arrIndex(0), .Prev = Market.Num(arrIndex(1)), .Open = Market.Num(arrIndex(2)),
                    .High = Market.Num(arrIndex(3)), .Low = Market.Num(arrIndex(4)), .Last = Market.Num(arrIndex(5)), .Time = arrIndex(6)}
            Else
                lstRows.Add("")
                Continue For
            End If
            lstRows.Add(String.Join(";", {
                oEncrypt.Encode(q.Symbol), Fmt(q.Prev), Fmt(q.Open), Fmt(q.High), Fmt(q.Low), Fmt(q.Last),
                Fmt(q.Chg), Fmt(q.PChg), q.Time, strCeiling, strFloor}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
