Imports Newtonsoft.Json.Linq

' Stands in for: POST /GetPriceFundNormal of the fund API (005 PriceFundMultiPage). Body
' {"Param":"A;B;C"}; data is one item a ";"-entry, in order (the control fills its rows by
' position), with an empty symbol where the entry is empty or no fund.
<Route("GetPriceFundNormal")>
Public Class GetPriceFundNormal
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        Dim lstItems As New List(Of Object)
        For Each strSymbol As String In CStr(JObject.Parse(oRequest.Body)("Param")).Split(";"c)
            Dim f As String() = Funds.Find(strSymbol)
            If f Is Nothing Then
                lstItems.Add(New With {.symbol = ""})
                Continue For
            End If
            Dim decNav As Decimal = Funds.Dec(f(8)), decPrev As Decimal = Funds.Dec(f(9))
            lstItems.Add(New With {.symbol = Market.Encode(f(0)), .fullname = f(1), .proj_id = f(2), .unique_id = f(3), .fund_type = f(5),
                         .nav = decNav, .prev_nav = decPrev, .chg = decNav - decPrev, .pchg = Math.Round((decNav - decPrev) * 100 / decPrev, 4),
                         .return_1m = Funds.Dec(f(17)), .return_1y = Funds.Dec(f(21)), .dividend = f(10), .risk_level = f(12), .timestamp = f(13),
                         .fund_type_name = f(6), .fund_type_asset = f(7), .is_dividend = (f(11) = "Y"), .fact_sheet = Funds.FactSheetUrl(f, oRequest)})
        Next
        Return Funds.Envelope(lstItems)
    End Function

End Class
