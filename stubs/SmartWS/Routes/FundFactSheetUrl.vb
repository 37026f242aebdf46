' Stands in for: GET /FundFactSheetUrl of the fund API, where each fund's fact sheet is
' downloaded from (069 mdiPortal.GetWebServiceFundFactSheetUrl, read into FundFactSheetUrl).
' data: {"symbols":[{proj_id, symbol, url}]} of the funds of funds.txt that have a fact sheet
' (a "-" has none and is left out); symbols plain; url at the address the request
' came to, where SmartServer serves the fact sheet.
<Route("FundFactSheetUrl")>
Public Class FundFactSheetUrl
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        Return Funds.Envelope(New With {.symbols = Funds.All().Where(Function(f) f(14) <> "-").Select(Function(f) New With {.proj_id = f(2), .symbol = f(0), .url = Funds.FactSheetUrl(f, oRequest)})})
    End Function

End Class
