' Stands in for: the server's Cmd 090, the series of one sector that 037 wcBetaViewBySector
' computes each stock's beta against the market or the sector from. Param:
' "SectorID|SectorName|days". Reply: "," separated: the market index "name|values", the sector
' index "name|values", then one "SYMBOL|values" for each stock of the sector; values are the last
' "days" weekdays as "yyyy-MM-dd;value" items joined by "#" (DailyHistory). A sector that
' indexes.txt lacks gets empty series.
<Cmd("090")>
Public Class Cmd090
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intDays As Integer = CInt(arrParam(2))
        Dim arrSector As String() = DataStore.Rows("indexes.txt").Find(Function(arr) arr(1) = "S" AndAlso arr(3) = arrParam(0).Trim() AndAlso String.Equals(arr(0), arrParam(1).Trim(), StringComparison.OrdinalIgnoreCase))
        If arrSector Is Nothing Then Return "|,|"

        Dim arrMarket As String() = DailyHistory.IndexRow("M", arrSector(2), "")
        Dim lstParts As New List(Of String) From {
            arrMarket(0) & "|" & DailyHistory.SeriesText(DailyHistory.IndexValues(arrMarket), Nothing, Nothing, intDays),
            arrSector(0) & "|" & DailyHistory.SeriesText(DailyHistory.IndexValues(arrSector), Nothing, Nothing, intDays)}
        For Each strSymbol As String In DailyHistory.Members(arrSector)
            lstParts.Add(strSymbol & "|" & DailyHistory.SeriesText(DailyHistory.Closes(strSymbol), Nothing, Nothing, intDays))
        Next
        Return String.Join(",", lstParts)
    End Function

End Class
