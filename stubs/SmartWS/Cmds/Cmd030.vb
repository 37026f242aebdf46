Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 030, the ten-level bid/offer ladder of a SET symbol that 024
' wcBidOfferVol shows. Param: the symbol (data/symbols.txt).
' Reply: one ";" record: [0] the symbol encoded with 071 EncryptCharacter; [1]-[6] Bid, BidVol of
' levels 1-3; [7]-[12] Off, OffVol of levels 1-3; [13] blank; [14] prev close; [15] ceiling;
' [16] floor; [17] company name (data/names.txt); [18] board lot; [19] last; [20]-[47] levels 4-10
' as Bid, BidVol, Off, OffVol; [48] order-book state (blank: none received); [49] False (the state
' does not follow SC). Levels from data/orderbook.txt, volumes in board lots (the control multiplies
' them back), last from data/trades.txt.
<Cmd("030")>
Public Class Cmd030
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrSymbol As String() = OrderBook.Row("symbols.txt", oRequest.Param.Trim().ToUpper())
        If arrSymbol Is Nothing Then Throw New ArgumentException("no symbol " & oRequest.Param)
        Dim lstBids As List(Of OrderBook.Level) = OrderBook.Levels(arrSymbol(0), "B", 10)
        Dim lstOffers As List(Of OrderBook.Level) = OrderBook.Levels(arrSymbol(0), "S", 10)
        Dim dblPrev As Double = RealtimeFeed.Num(arrSymbol(5))
        Dim arrName As String() = OrderBook.Row("names.txt", arrSymbol(0))
        Dim dblLot As Double = RealtimeFeed.Num(arrSymbol(4))

        Dim lstFields As New List(Of String) From {New EncryptCharacter().Encode(arrSymbol(0))}
        For Each lst As List(Of OrderBook.Level) In {lstBids, lstOffers}
            For i As Integer = 0 To 2
                lstFields.Add(RealtimeFeed.Fmt(lst(i).Price))
                lstFields.Add(RealtimeFeed.Fmt(lst(i).Volume / dblLot, "0"))
            Next
        Next
        lstFields.Add("")
        lstFields.Add(RealtimeFeed.Fmt(dblPrev))
        lstFields.Add(RealtimeFeed.Fmt(RealtimeFeed.ToTick(dblPrev * 1.3, False)))
        lstFields.Add(RealtimeFeed.Fmt(RealtimeFeed.ToTick(dblPrev * 0.7, True)))
        lstFields.Add(If(arrName Is Nothing, arrSymbol(0), arrName(1)))
        lstFields.Add(arrSymbol(4))
        lstFields.Add(RealtimeFeed.Fmt(OrderBook.Day("trades.txt", arrSymbol(0)).Last))
        For i As Integer = 3 To 9
            lstFields.AddRange({RealtimeFeed.Fmt(lstBids(i).Price), RealtimeFeed.Fmt(lstBids(i).Volume / dblLot, "0"), RealtimeFeed.Fmt(lstOffers(i).Price), RealtimeFeed.Fmt(lstOffers(i).Volume / dblLot, "0")})
        Next
        lstFields.Add("")
        lstFields.Add("False")
        Return String.Join(";", lstFields)
    End Function

End Class
