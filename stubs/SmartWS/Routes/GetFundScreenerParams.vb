Imports Newtonsoft.Json

' Stands in for: GET /GetFundScreenerParams of the fund API (040 FundScreener): the parameter
' definitions (040 Params) of the figures that GetFundScreener screens on: NAV and PREV_NAV
' (valuation), RISK_LEVEL and DIVIDEND (fundamental), RETURN_<period> (performance, one per return
' column of funds.txt), FEE_<fee> and ACTUAL_FEE_<fee> (charge fees, the fact sheet's and the
' charged).
<Route("GetFundScreenerParams")>
Public Class GetFundScreenerParams
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        ' 040 enumParamTypes: valuation 1, fundamental 2, performance 3, charge fees 4; enumCompareTypes: value 1.
        Dim fnParam = Function(strId As String, strName As String, strGroup As String, intType As Integer) New With {
            .id = strId, .name = strName, .parent = strGroup, .param_type = intType, .compare_type = 1, .column_name = strId.ToLower(), .format = "0.0000"}
        Dim dictNav As New Dictionary(Of String, Object) From {{"NAV", fnParam("NAV", "NAV", "NAV", 1)}, {"PREV_NAV", fnParam("PREV_NAV", "Previous NAV", "NAV", 1)}}
        Dim dictReturns As New Dictionary(Of String, Object)
        For Each strPeriod As String In Funds.Periods
            dictReturns("RETURN_" & strPeriod) = fnParam("RETURN_" & strPeriod, "Return (%) " & strPeriod, "Return", 3)
        Next
        Dim dictFund As New Dictionary(Of String, Object) From {{"RISK_LEVEL", fnParam("RISK_LEVEL", "Risk Level", "Fund", 2)}, {"DIVIDEND", fnParam("DIVIDEND", "Dividend", "Fund", 2)}}
        Dim dictFees As New Dictionary(Of String, Object), dictCharged As New Dictionary(Of String, Object)
        For i As Integer = 0 To GetFundScreener.Fees.Length - 1
            dictFees("FEE_" & GetFundScreener.Fees(i)) = fnParam("FEE_" & GetFundScreener.Fees(i), "Fee (%) " & GetFundScreener.FeeNames(i), "Fact sheet", 4)
            dictCharged("ACTUAL_FEE_" & GetFundScreener.Fees(i)) = fnParam("ACTUAL_FEE_" & GetFundScreener.Fees(i), "Charged (%) " & GetFundScreener.FeeNames(i), "Actually charged", 4)
        Next
        Return JsonConvert.SerializeObject(New With {
            .valuations = New Dictionary(Of String, Object) From {{"NAV", New With {.name = "NAV", .params = dictNav}}},
            .fundamentals = New Dictionary(Of String, Object) From {{"Fund", New With {.name = "Fund", .params = dictFund}}},
            .performances = New Dictionary(Of String, Object) From {{"Return", New With {.name = "Return", .params = dictReturns}}},
            .charge_fees = New Dictionary(Of String, Object) From {{"Fact sheet", New With {.name = "Fact sheet", .params = dictFees}}, {"Actually charged", New With {.name = "Actually charged", .params = dictCharged}}}})
    End Function
End Class
