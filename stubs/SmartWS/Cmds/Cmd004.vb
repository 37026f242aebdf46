Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 004, the price-board rows of SET and mai symbols that 049
' wcPriceMultiPage reads (a page: Param "A;B;C", rows in that order; one row: Param "A").
' Reply: "|"-separated rows of ";" fields: encoded symbol; prev; last; chg; %chg; PO; avg; bid
' volume; bid; offer; offer volume; volume; value; time; ceiling; floor; secnum; board lot;
' MaxPOTime; POTime; PO volume; base price. Volumes are in board lots and the value in K฿, as in
' the LE lines (049 shows both, loaded and live, under AccVol and AccVal(K฿)). The DRs, ETFs and
' warrants (Quotes.OtherSetDay) have no book: their bid and offer are 0. A blank or unknown symbol
' gets an empty row (one alone, an empty reply), which the board leaves blank.
<Cmd("004")>
Public Class Cmd004
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.SetDay()
        For Each q As DayQuote In Quotes.OtherSetDay().Values
            dictDay(q.Symbol) = q
        Next
        Dim oEncrypt As New EncryptCharacter
        Dim lstRows As New List(Of String)
        For Each strSymbol As String In Split(oRequest.Param, ";")
            Dim q As DayQuote = Nothing
            If Not dictDay.TryGetValue(Quotes.Key(strSymbol), q) Then
                lstRows.Add("")
                Continue For
            End If
            ' Symbol;Secnum;Market;InstrumentType;BoardLot;...  and the best bid and offer of the book (OrderBook.Levels)
            Dim dblLot As Double = Market.Num(q.Fields(4))
            Dim oBid As OrderBook.Level = OrderBook.Levels(q.Symbol, "B", 1)(0), oOffer As OrderBook.Level = OrderBook.Levels(q.Symbol, "S", 1)(0)
            lstRows.Add(String.Join(";", {
                oEncrypt.Encode(q.Symbol), Fmt(q.Prev), Fmt(q.Last), Fmt(q.Chg), Fmt(q.PChg),
                "0", Fmt(If(q.Volume = 0, 0, q.Value / q.Volume)),
                Fmt(oBid.Volume / dblLot, "0"), Fmt(oBid.Price), Fmt(oOffer.Price), Fmt(oOffer.Volume / dblLot, "0"),
                Fmt(q.Volume / dblLot, "0"), Fmt(q.Value / 1000), If(q.Time = "", "00:00:00", q.Time),
                Fmt(RealtimeFeed.ToTick(q.Prev * 1.3, False)), Fmt(RealtimeFeed.ToTick(q.Prev * 0.7, True)),
                q.Fields(1), q.Fields(4), "", "", "0", Fmt(q.Prev)}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
