' Stands in for: GET /GetFundNavHistory of the fund API, the NAV history that 056 StockChart
' charts for a fund (m_WsFund; the callers name no route, so this one is the stand-in's own).
' Query: symbol, period (056 Chart.Period: 3 day, 4 week, 5 month, 6 quarter, 7 year), start and
' end (yyyy-MM-dd, either may be empty). data: one bar a day of data/fund_navs.txt in the range,
' oldest first, or one a week, month ... (HistoryCmd.GroupByPeriod): {date, open, high, low, nav}
' with nav the last NAV of the bar. An unknown fund gives an empty list.
<Route("GetFundNavHistory")>
Public Class GetFundNavHistory
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        Dim strSymbol As String = If(oRequest.Query("symbol"), "").Trim()
        Dim strStart As String = If(oRequest.Query("start"), ""), strEnd As String = If(oRequest.Query("end"), "")
        Dim lstDays As New List(Of String())
        ' Date;Symbol;NAV
        For Each arr As String() In DataStore.Rows("fund_navs.txt")
            If Not arr(1).Equals(strSymbol, StringComparison.OrdinalIgnoreCase) Then Continue For
            If (strStart <> "" AndAlso String.CompareOrdinal(arr(0), strStart) < 0) OrElse (strEnd <> "" AndAlso String.CompareOrdinal(arr(0), strEnd) > 0) Then Continue For
            lstDays.Add({arr(0), arr(2), arr(2), arr(2), arr(2), "0", "0"})
        Next
        Dim lstBars As List(Of String()) = HistoryCmd.GroupByPeriod(lstDays.OrderBy(Function(a) a(0)).ToList(), CInt(Val(oRequest.Query("period"))))
        Return Funds.Envelope(lstBars.Select(Function(b) New With {.date = b(0), .open = Funds.Dec(b(1)), .high = Funds.Dec(b(2)), .low = Funds.Dec(b(3)), .nav = Funds.Dec(b(4))}).ToList())
    End Function

End Class
