' Stands in for: the server's Cmd 070, the five-level bid/offer ladder of a TFEX series that 024
' wcBidOfferVol shows. Param: the series (data/tfex_series.txt).
' Reply: one ";" record: [0] series; [1] last; [2]-[7] Bid, BidVol of levels 1-3; [8]-[13] Off,
' OffVol of levels 1-3; [14] prev settlement; [15] blank; [16] ceiling and [17] floor (settlement
' +/- 30%); [18]-[21] Bid, BidVol of levels 4-5; [22]-[25] Off, OffVol of levels 4-5; [26] class
' id; [27] market id. Levels from data/orderbook.txt, last from data/tfex_trades.txt.
<Cmd("070")>
Public Class Cmd070
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrSeries As String() = OrderBook.Row("tfex_series.txt", oRequest.Param.Trim().ToUpper())
        If arrSeries Is Nothing Then Throw New ArgumentException("no series " & oRequest.Param)
        Dim lstBids As List(Of OrderBook.Level) = OrderBook.Levels(arrSeries(0), "B", 5)
        Dim lstOffers As List(Of OrderBook.Level) = OrderBook.Levels(arrSeries(0), "S", 5)
        Dim dblPrev As Double = RealtimeFeed.Num(arrSeries(5))

        Dim lstFields As New List(Of String) From {arrSeries(0), RealtimeFeed.Fmt(OrderBook.Day("tfex_trades.txt", arrSeries(0)).Last)}
        For Each lst As List(Of OrderBook.Level) In {lstBids, lstOffers}
            For i As Integer = 0 To 2
                lstFields.Add(RealtimeFeed.Fmt(lst(i).Price))
                lstFields.Add(RealtimeFeed.Fmt(lst(i).Volume, "0"))
            Next
        Next
        lstFields.AddRange({RealtimeFeed.Fmt(dblPrev), "", RealtimeFeed.Fmt(dblPrev * 1.3), RealtimeFeed.Fmt(dblPrev * 0.7)})
        For Each lst As List(Of OrderBook.Level) In {lstBids, lstOffers}
            For i As Integer = 3 To 4
                lstFields.Add(RealtimeFeed.Fmt(lst(i).Price))
                lstFields.Add(RealtimeFeed.Fmt(lst(i).Volume, "0"))
            Next
        Next
        lstFields.Add(arrSeries(1))
        lstFields.Add(arrSeries(2))
        Return String.Join(";", lstFields)
    End Function

End Class
