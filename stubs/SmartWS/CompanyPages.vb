Imports System.Globalization
Imports System.Net

' Stands in for: the company pages of the portal that the module menu's Open With > Fundamental
' opens for a symbol (the page's "symbol" query): the SAA Consensus page's table ({consensus} of
' data/pages/html5/STP/SAAConsensus/SAAConsensus.asp), the analysts' forecasts of data/forecasts.txt
' for the symbol, newest first, and their consensus (the count of each recommendation and the
' average target and EPS); and the Annual Registration Statement's ({statement} of
' .../AnnualRegistration/AnnualRegistration.asp), the company of data/names.txt and symbols.txt
' and, for each year whose four quarters data/quarters.txt holds, its revenue and net profit
' (their sum) and its total assets at the year's end (data/statements.txt). Cells are padded to one
' width, so that the page's text reads as a table too.
Public Module CompanyPages

    Private ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

    Public Function Consensus(ByVal strSymbol As String) As String
        Dim lst As List(Of String()) = DataStore.Rows("forecasts.txt").Where(Function(r) r(0) = strSymbol).OrderBy(Function(r) CInt(r(1))).ToList()
        If lst.Count = 0 Then Return Row("td", {"No forecast of " & strSymbol})
        ' Symbol;DaysAgo;Broker;Recommendation;Target;EPS this year;EPS next year;...
        Dim sb As New Text.StringBuilder(Row("th", {"Date", "Broker", "Rating", "Target", "EPS this year", "EPS next year"}))
        For Each arr As String() In lst
            sb.Append(Row("td", {Date.Today.AddDays(-CInt(arr(1))).ToString("yyyy-MM-dd", Invariant), arr(2), arr(3), arr(4), arr(5), arr(6)}))
        Next
        Dim strCounts As String = String.Join(" ", lst.GroupBy(Function(r) r(3)).Select(Function(g) g.Count() & " " & g.Key))
        Return sb.Append(Row("td", {"Consensus", lst.Count & " brokers", strCounts, Average(lst, 4), Average(lst, 5), Average(lst, 6)})).ToString()
    End Function

    Public Function AnnualStatement(ByVal strSymbol As String) As String
        Dim arrName As String() = DataStore.Rows("names.txt").Find(Function(r) r(0) = strSymbol)
        Dim arrSymbol As String() = DataStore.Rows("symbols.txt").Find(Function(r) r(0) = strSymbol)
        If arrName Is Nothing OrElse arrSymbol Is Nothing Then Return Row("td", {"No company " & strSymbol})
        ' symbols.txt: Symbol;Secnum;Market;InstrumentType;BoardLot;Prev close;IPO price;Industry;Sector
        Dim sb As New Text.StringBuilder(Row("td", {"Company", WebUtility.HtmlEncode(arrName(1))}))
        sb.Append(Row("td", {"Market", arrSymbol(2)})).Append(Row("td", {"Industry", arrSymbol(7)})).Append(Row("td", {"Sector", arrSymbol(8)}))
        sb.Append(Row("th", {"Year", "Revenue", "Net profit", "Total assets"}))
        ' quarters.txt: Symbol;Year;Quarter;As of;Net profit;Revenue. statements.txt: Symbol;Year;Quarter;Total assets;...
        Dim lstStatements As List(Of String()) = DataStore.Rows("statements.txt")
        For Each oYear In DataStore.Rows("quarters.txt").Where(Function(r) r(0) = strSymbol).GroupBy(Function(r) r(1)).Where(Function(g) g.Count() = 4)
            Dim arrEnd As String() = lstStatements.Find(Function(r) r(0) = strSymbol AndAlso r(1) = oYear.Key AndAlso r(2) = "4")
            sb.Append(Row("td", {oYear.Key, Sum(oYear, 5), Sum(oYear, 4), If(arrEnd Is Nothing, "-", Number(arrEnd(3)).ToString("#,##0.0", Invariant))}))
        Next
        Return sb.ToString()
    End Function

    Private Function Number(ByVal strValue As String) As Double
        Return Double.Parse(strValue, Invariant)
    End Function

    Private Function Average(ByVal lst As IEnumerable(Of String()), ByVal intField As Integer) As String
        Return lst.Average(Function(r) Number(r(intField))).ToString("0.00", Invariant)
    End Function

    Private Function Sum(ByVal lst As IEnumerable(Of String()), ByVal intField As Integer) As String
        Return lst.Sum(Function(r) Number(r(intField))).ToString("#,##0.0", Invariant)
    End Function

    ''' <summary>The symbol that a company page is asked for: its "symbol" query, or the symbol whose
    ''' company id (symbols.txt's Secnum, Cmd 005's field 36) is its "com_id" query.</summary>
    Public Function SymbolOf(ByVal oQuery As Specialized.NameValueCollection) As String
        If oQuery("symbol") IsNot Nothing Then Return oQuery("symbol")
        Dim arrSymbol As String() = DataStore.Rows("symbols.txt").Find(Function(r) r(1) = oQuery("com_id"))
        Return If(arrSymbol Is Nothing, If(oQuery("com_id"), ""), arrSymbol(0))
    End Function

    Public Function Row(ByVal strCell As String, ByVal arrCells As String()) As String
        Return "<tr>" & String.Concat(arrCells.Select(Function(s) "<" & strCell & ">" & s.PadRight(18) & "</" & strCell & ">")) & "</tr>" & vbLf
    End Function

End Module
