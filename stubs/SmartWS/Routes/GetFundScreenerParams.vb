Imports Newtonsoft.Json

' Stands in for: GET /GetFundScreenerParams of the fund API (040 FundScreener): the parameter
' definitions (040 Params) of the figures that GetFundScreener screens on: NAV and PREV_NAV
' (valuation), RETURN_<period> (performance, one per return column of funds.txt).
<Route("GetFundScreenerParams")>
Public Class GetFundScreenerParams
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        ' 040 enumParamTypes: valuation 1, performance 3; enumCompareTypes: value 1.
        Dim fnParam = Function(strId As String, strName As String, strGroup As String, intType As Integer) New With {
            .id = strId, .name = strName, .parent = strGroup, .param_type = intType, .compare_type = 1, .column_name = strId.ToLower(), .format = "0.0000"}
        Dim dictNav As New Dictionary(Of String, Object) From {{"NAV", fnParam("NAV", "NAV", "NAV", 1)}, {"PREV_NAV", fnParam("PREV_NAV", "Previous NAV", "NAV", 1)}}
        Dim dictReturns As New Dictionary(Of String, Object)
        For Each strPeriod As String In Funds.Periods
            dictReturns("RETURN_" & strPeriod) = fnParam("RETURN_" & strPeriod, "Return (%) " & strPeriod, "Return", 3)
        Next
        Return JsonConvert.SerializeObject(New With {
            .valuations = New Dictionary(Of String, Object) From {{"NAV", New With {.name = "NAV", .params = dictNav}}},
            .performances = New Dictionary(Of String, Object) From {{"Return", New With {.name = "Return", .params = dictReturns}}}})
    End Function
End Class
