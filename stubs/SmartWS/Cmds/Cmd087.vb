' Stands in for: the server's Cmd 087, the snapshot of a TFEX combination series that 023
' wcCombinationSeries shows. Param: the combination (data/tfex_combinations.txt).
' Reply: "Symbol;Series1;Series2;BidVol1;Bid1;...;BidVol5;Bid5;AskVol1;Ask1;...;AskVol5;Ask5;
' StatusSeries1;StatusSeries2": five levels of its own book (data/orderbook.txt) and the session
' status of each leg's class at the server's time.
<Cmd("087")>
Public Class Cmd087
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrCombination As String() = OrderBook.Row("tfex_combinations.txt", oRequest.Param.Trim().ToUpper())
        If arrCombination Is Nothing Then Throw New ArgumentException("no combination series " & oRequest.Param)
        Dim lstFields As New List(Of String) From {arrCombination(0), arrCombination(1), arrCombination(2)}
        For Each strSide As String In {"B", "S"}
            For Each oLevel As OrderBook.Level In OrderBook.Levels(arrCombination(0), strSide, 5)
                lstFields.Add(RealtimeFeed.Fmt(oLevel.Volume, "0"))
                lstFields.Add(RealtimeFeed.Fmt(oLevel.Price))
            Next
        Next
        For Each strLeg As String In {arrCombination(1), arrCombination(2)}
            lstFields.Add(OrderBook.ClassStatus(OrderBook.Row("tfex_series.txt", strLeg)(1)))
        Next
        Return String.Join(";", lstFields)
    End Function

End Class
