Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

' Stands in for: POST /GetFundScreener of the fund API (040 FundScreener). Body (040 WebServiceParam)
' {"broker_id","fund_type_id","conditions":[{"id","value01","value02","active","operator":{"sign"}}],
' "special_conditions":[...]}. A condition id names a figure of funds.txt: NAV, PREV_NAV, DIVIDEND,
' RISK_LEVEL, RETURN_<period> (1D ... MAXY), FEE_<fee> or ACTUAL_FEE_<fee> (Fees); operator sign
' is 040 enumOperators (>, >=, <, <=, =, <>, Between, Not Between). Funds of the broker (company id) and fund type (AIMC category id) that meet every
' active condition come back as {"msg","status":true,"data":{"symbols":{sym:{040 Symbol}}}}.
<Route("GetFundScreener")>
Public Class GetFundScreener
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        Dim oBody As JObject = JObject.Parse(oRequest.Body)
        Dim strBroker As String = If(CStr(oBody("broker_id")), "")
        Dim strFundType As String = If(CStr(oBody("fund_type_id")), "")
        Dim lstConditions As New List(Of JToken)
        For Each strList As String In {"conditions", "special_conditions"}
            If oBody(strList) IsNot Nothing AndAlso oBody(strList).Type = JTokenType.Array Then lstConditions.AddRange(oBody(strList).Where(Function(c) c("active") Is Nothing OrElse CBool(c("active"))))
        Next
        Dim dictSymbols As New Dictionary(Of String, Object)
        For Each f As String() In Funds.All()
            If strBroker <> "" AndAlso f(3) <> strBroker Then Continue For
            If strFundType <> "" AndAlso f(5) <> strFundType Then Continue For
            If Not lstConditions.All(Function(c) Meets(f, c)) Then Continue For
            dictSymbols(f(0)) = New With {.symbol = f(0), .proj_id = f(2), .fund_type = f(6), .fund_type_id = f(5), .fund_type_desc = f(6), .fullname = f(1),
                .nav = f(8), .prev = f(9), .chg = (Funds.Dec(f(8)) - Funds.Dec(f(9))).ToString("0.0000", Globalization.CultureInfo.InvariantCulture),
                .return_percent = Funds.PeriodReturn(f, "1Y"), .values = lstConditions.Select(Function(c) Figure(f, CStr(c("id")))).ToList()}
        Next
        Return JsonConvert.SerializeObject(New With {.msg = "", .status = True, .data = New With {.symbols = dictSymbols}})
    End Function

    ''' <summary>The fees of funds.txt, in its order (the fact sheet's, then the charged).</summary>
    Public Shared ReadOnly Fees As String() = {"FRONT_END", "BACK_END", "SWITCH_IN", "SWITCH_OUT", "MANAGEMENT", "TOTAL"}
    Public Shared ReadOnly FeeNames As String() = {"Front-end", "Back-end", "Switching in", "Switching out", "Management", "Total"}

    ''' <summary>The fund's figure that a condition id names, "" for an unknown id.</summary>
    Private Function Figure(ByVal f As String(), ByVal strId As String) As String
        strId = If(strId, "").Trim().ToUpper()
        If strId = "NAV" Then Return f(8)
        If strId = "PREV_NAV" Then Return f(9)
        If strId = "DIVIDEND" Then Return f(10)
        If strId = "RISK_LEVEL" Then Return f(12)
        If strId.StartsWith("FEE_") AndAlso Array.IndexOf(Fees, strId.Substring(4)) >= 0 Then Return f(26 + Array.IndexOf(Fees, strId.Substring(4)))
        If strId.StartsWith("ACTUAL_FEE_") AndAlso Array.IndexOf(Fees, strId.Substring(11)) >= 0 Then Return f(32 + Array.IndexOf(Fees, strId.Substring(11)))
        If strId.StartsWith("RETURN_") Then Return Funds.PeriodReturn(f, strId.Substring(7))
        Return ""
    End Function

    ''' <summary>A condition's value; the client leaves the one it does not use empty (value02 but for Between).</summary>
    Private Function Value(ByVal oCondition As JToken, ByVal strKey As String) As Decimal
        Dim str As String = CStr(oCondition(strKey))
        Return If(String.IsNullOrEmpty(str), 0D, Funds.Dec(str))
    End Function

    Private Function Meets(ByVal f As String(), ByVal oCondition As JToken) As Boolean
        Dim strValue As String = Figure(f, CStr(oCondition("id")))
        If strValue = "" OrElse strValue = "-" Then Return False
        Dim decValue As Decimal = Funds.Dec(strValue)
        Dim dec1 As Decimal = Value(oCondition, "value01")
        Dim dec2 As Decimal = Value(oCondition, "value02")
        Dim intSign As Integer = If(oCondition("operator") Is Nothing OrElse oCondition("operator").Type = JTokenType.Null, 0, CInt(oCondition("operator")("sign")))
        Select Case intSign
            Case 0 : Return decValue > dec1
            Case 1 : Return decValue >= dec1
            Case 2 : Return decValue < dec1
            Case 3 : Return decValue <= dec1
            Case 4 : Return decValue = dec1
            Case 5 : Return decValue <> dec1
            Case 6 : Return decValue >= Math.Min(dec1, dec2) AndAlso decValue <= Math.Max(dec1, dec2)
            Case 7 : Return decValue < Math.Min(dec1, dec2) OrElse decValue > Math.Max(dec1, dec2)
        End Select
        Return True
    End Function
End Class
