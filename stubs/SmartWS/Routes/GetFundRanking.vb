' Filters the rows of Funds.All by company and category, then evaluates every condition on each
' remaining fund: all must pass Meets, and each condition's value is stored under its period, so
' two conditions on one period share one dataModel entry. The first condition with a nonzero order
' sorts the kept rows, an empty value counting as Decimal.MinValue so it ranks last when
' descending.
Imports Newtonsoft.Json.Linq

' Stands in for: POST /GetFundRanking of the fund API (039 FundRanking). Body
' {"FundAssetManagement":companyId,"FundType":"catId, catId","Indicators":n,"Condition":[{
' "IndicatorsType":period,"display","condition":n,"vale":{"value1","value2"},"order":n}]}.
' Each condition's period gets the fund's return (Indicators 0) or measure n (039 enumIndicator)
' over that period; a comparison (039 enumComparisons) keeps the funds that meet it, and the first
' condition with an order (1 descending, 2 ascending) ranks them. data: [{"Symbol" (encoded),
' "Nav","Chg","PreNav","Indicators","dataModel":[{"key":period,"value"}]}].
<Route("GetFundRanking")>
Public Class GetFundRanking
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        Dim oBody As JObject = JObject.Parse(oRequest.Body)
        Dim strCompany As String = If(CStr(oBody("FundAssetManagement")), "")
        Dim lstTypes As List(Of String) = If(CStr(oBody("FundType")), "").Split(","c).Select(Function(t) t.Trim()).Where(Function(t) t <> "").ToList()
        Dim intIndicator As Integer = If(oBody("Indicators") Is Nothing, 0, CInt(oBody("Indicators")))
        Dim lstConditions As List(Of JToken) = If(oBody("Condition") Is Nothing, New List(Of JToken), oBody("Condition").ToList())

        Dim lstRows As New List(Of KeyValuePair(Of String(), Dictionary(Of String, String)))
        For Each f As String() In Funds.All()
            If strCompany <> "" AndAlso f(3) <> strCompany Then Continue For
            If lstTypes.Count > 0 AndAlso Not lstTypes.Contains(f(5)) Then Continue For
            Dim dictValues As New Dictionary(Of String, String)
            Dim bKeep As Boolean = True
            For Each oCondition As JToken In lstConditions
                Dim strPeriod As String = CStr(oCondition("IndicatorsType"))
                Dim strValue As String = If(intIndicator = 0, Funds.PeriodReturn(f, strPeriod), Funds.Measure(f(0), strPeriod, intIndicator))
                dictValues(strPeriod) = strValue
                If Not Meets(strValue, CInt(oCondition("condition")), oCondition("vale")) Then bKeep = False
            Next
            If bKeep Then lstRows.Add(New KeyValuePair(Of String(), Dictionary(Of String, String))(f, dictValues))
        Next

        Dim oOrder As JToken = lstConditions.FirstOrDefault(Function(c) CInt(c("order")) <> 0)
        If oOrder IsNot Nothing Then
            Dim strPeriod As String = CStr(oOrder("IndicatorsType"))
            Dim fnKey As Func(Of KeyValuePair(Of String(), Dictionary(Of String, String)), Decimal) = Function(r) If(r.Value(strPeriod) = "", Decimal.MinValue, Funds.Dec(r.Value(strPeriod)))
            lstRows = If(CInt(oOrder("order")) = 1, lstRows.OrderByDescending(fnKey), lstRows.OrderBy(fnKey)).ToList()
        End If

        Return Funds.Envelope(lstRows.Select(Function(r) New With {
            .Symbol = Market.Encode(r.Key(0)), .Nav = r.Key(8), .Chg = (Funds.Dec(r.Key(8)) - Funds.Dec(r.Key(9))).ToString(Globalization.CultureInfo.InvariantCulture),
            .PreNav = r.Key(9), .Indicators = intIndicator.ToString(),
            .dataModel = r.Value.Select(Function(v) New With {.key = v.Key, .value = v.Value}).ToList()}).ToList())
    End Function

    ''' <summary>039 enumComparisons: None, Equal, Inequal, Less, Greater, GreaterEqual, LessEqual, Between, NotBetween.</summary>
    Private Function Meets(ByVal strValue As String, ByVal intComparison As Integer, ByVal oVale As JToken) As Boolean
        If intComparison = 0 Then Return True
        If strValue = "" Then Return False
        Dim decValue As Decimal = Funds.Dec(strValue)
        Dim dec1 As Decimal = Funds.Dec(CStr(oVale("value1")).Replace(",", ""))
        Dim dec2 As Decimal = If(intComparison >= 7, Funds.Dec(CStr(oVale("value2")).Replace(",", "")), 0D)
        Select Case intComparison
            Case 1 : Return decValue = dec1
            Case 2 : Return decValue <> dec1
            Case 3 : Return decValue < dec1
            Case 4 : Return decValue > dec1
            Case 5 : Return decValue >= dec1
            Case 6 : Return decValue <= dec1
            Case 7 : Return decValue >= Math.Min(dec1, dec2) AndAlso decValue <= Math.Max(dec1, dec2)
            Case 8 : Return decValue < Math.Min(dec1, dec2) OrElse decValue > Math.Max(dec1, dec2)
        End Select
        Return True
    End Function

End Class
