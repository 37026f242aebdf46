' Stands in for: GET /FundSymbols of the fund API, the fund list the program loads at start
' (069 mdiPortal.GetWebServiceFundInforData, read into FundDataModelItem). data: the first fund as
' default_symbol, the management companies (fund_broker), the AIMC categories with their asset
' class (fund_category), no tax allowances (funds.txt holds none) and each fund (fund_symbols),
' from funds.txt; symbols plain, as the program reads them.
<Route("FundSymbols")>
Public Class FundSymbols
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        Dim lstFunds As List(Of String()) = Funds.All()
        Return Funds.Envelope(New With {
            .default_symbol = If(lstFunds.Count = 0, "", lstFunds(0)(0)),
            .fund_tax_allowance = New Object() {},
            .fund_broker = lstFunds.GroupBy(Function(f) f(3)).Select(Function(g) New With {.sPCID = g.Key, .sPCNameEn = g.First()(4)}),
            .fund_category = lstFunds.GroupBy(Function(f) f(5)).Select(Function(g) New With {.sAIMCID = g.Key, .sAIMC = g.First()(6), .sAIMCBroad = g.First()(7), .sAIMCBroadID = g.First()(7)}),
            .fund_symbols = lstFunds.Select(Function(f) New With {.symbol = f(0), .sNameEn = f(1), .sID = f(2), .sPCID = f(3), .sAIMCID = f(5), .sAIMC = f(6), .sTaxType = ""})})
    End Function

End Class
