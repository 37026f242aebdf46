Imports System.Globalization
Imports System.Net

' Stands in for: the Stock Focus pages of the portal's web site (stockfocus/<page>.aspx), asked by
' the "symbol" of the module menu's Open With > Stock Focus or by the "com_id" of a Best Bid Offer's
' sign cell (CompanyPages.SymbolOf). Here the tables of five of them, each the {page} of its
' template data/pages/stockfocus/<page>.aspx: Overview (the company of names.txt and symbols.txt,
' its capital now of paidup.txt and set_book.txt, the investment page's ratios on its price of the
' day and its last quarter of quarters.txt), Director
' (directors.txt), Holder (holders.txt, each holder's % of set_book.txt's listed shares), Right
' Benefit (the dividends of dividends.txt, the XD date that financials.txt announces and the
' symbol's warrants of warrants.txt) and Paid-up Capital/Par Change (paidup.txt). A symbol of no
' company of names.txt gets a page that says so.
Partial Public NotInheritable Class StockFocus

    Private Shared ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>A page's first line: the symbol's company of names.txt, or that there is none.</summary>
    Private Shared Function CompanyLine(ByVal strSymbol As String, ByRef bKnown As Boolean) As String
        Dim arrName As String() = DataStore.Rows("names.txt").Find(Function(r) r(0) = strSymbol)
        bKnown = arrName IsNot Nothing
        Return CompanyPages.Row("td", If(bKnown, {"Company", WebUtility.HtmlEncode(arrName(1))}, {"No company " & WebUtility.HtmlEncode(strSymbol)}))
    End Function

    Public Shared Function Overview(ByVal strSymbol As String) As String
        Dim bKnown As Boolean
        Dim sb As New Text.StringBuilder(CompanyLine(strSymbol, bKnown))
        If Not bKnown Then Return sb.ToString()
        ' symbols.txt: Symbol;Secnum;Market;InstrumentType;BoardLot;Prev close;IPO price;Industry;Sector
        Dim arrSymbol As String() = Quotes.ByFirstField("symbols.txt")(strSymbol)
        Dim arrCapital As String() = DataStore.Rows("paidup.txt").FindLast(Function(r) r(0) = strSymbol)
        Dim dblShares As Double = Market.Num(Quotes.ByFirstField("set_book.txt")(strSymbol)(1))
        ' quarters.txt: Symbol;Year;Quarter;As of;Net profit;Revenue (in year and quarter order)
        Dim arrQuarter As String() = DataStore.Rows("quarters.txt").FindLast(Function(r) r(0) = strSymbol)
        sb.Append(CompanyPages.Row("td", {"Symbol", strSymbol})).Append(CompanyPages.Row("td", {"Company id", arrSymbol(1)}))
        sb.Append(CompanyPages.Row("td", {"Market", arrSymbol(2)})).Append(CompanyPages.Row("td", {"Industry", arrSymbol(7)})).Append(CompanyPages.Row("td", {"Sector", arrSymbol(8)}))
        sb.Append(CompanyPages.Row("td", {"Par value", arrCapital(2)}))
        sb.Append(CompanyPages.Row("td", {"Paid-up capital", Market.Fmt(Market.Num(arrCapital(2)) * Market.Num(arrCapital(3)), "#,##0")}))
        sb.Append(CompanyPages.Row("td", {"Listed shares", Market.Fmt(dblShares, "#,##0")}))
        For Each arr As String() In Ratios(strSymbol)
            sb.Append(CompanyPages.Row("td", arr))
        Next
        If arrQuarter Is Nothing Then Return sb.ToString()
        sb.Append(CompanyPages.Row("th", {arrQuarter(1) & " Q" & arrQuarter(2), "Net profit", "Revenue"}))
        Return sb.Append(CompanyPages.Row("td", {"As of " & arrQuarter(3), arrQuarter(4), arrQuarter(5)})).ToString()
    End Function

    Public Shared Function Director(ByVal strSymbol As String) As String
        Dim bKnown As Boolean
        Dim sb As New Text.StringBuilder(CompanyLine(strSymbol, bKnown))
        If Not bKnown Then Return sb.ToString()
        sb.Append(CompanyPages.Row("th", {"Name".PadRight(28), "Position"}))
        ' directors.txt: Symbol;Name;Position
        For Each arr As String() In DataStore.Rows("directors.txt").Where(Function(r) r(0) = strSymbol)
            sb.Append(CompanyPages.Row("td", {WebUtility.HtmlEncode(arr(1)).PadRight(28), WebUtility.HtmlEncode(arr(2))}))
        Next
        Return sb.ToString()
    End Function

    Public Shared Function Holder(ByVal strSymbol As String) As String
        Dim bKnown As Boolean
        Dim sb As New Text.StringBuilder(CompanyLine(strSymbol, bKnown))
        If Not bKnown Then Return sb.ToString()
        Dim dblShares As Double = Market.Num(Quotes.ByFirstField("set_book.txt")(strSymbol)(1))
        sb.Append(CompanyPages.Row("td", {"Listed shares", Market.Fmt(dblShares, "#,##0")}))
        sb.Append(CompanyPages.Row("th", {"Rank", "Holder".PadRight(28), "Shares", "% of listed shares"}))
        ' holders.txt: Symbol;Holder;Shares
        Dim intRank As Integer = 0
        For Each arr As String() In DataStore.Rows("holders.txt").Where(Function(r) r(0) = strSymbol).OrderByDescending(Function(r) Market.Num(r(2)))
            intRank += 1
            sb.Append(CompanyPages.Row("td", {intRank.ToString(Invariant), WebUtility.HtmlEncode(arr(1)).PadRight(28), Market.Fmt(Market.Num(arr(2)), "#,##0"), Market.Fmt(Market.Num(arr(2)) * 100 / dblShares)}))
        Next
        Return sb.ToString()
    End Function

    Public Shared Function RightBenefit(ByVal strSymbol As String) As String
        Dim bKnown As Boolean
        Dim sb As New Text.StringBuilder(CompanyLine(strSymbol, bKnown))
        If Not bKnown Then Return sb.ToString()
        sb.Append(CompanyPages.Row("th", {"XD date", "Payment date", "Benefit", "Baht per share"}))
        ' financials.txt: Symbol;EPS;Book value;Dividend;XD date (calendar days after today, blank = none announced)
        Dim arrFinancial As String() = DataStore.Rows("financials.txt").Find(Function(r) r(0) = strSymbol)
        If arrFinancial IsNot Nothing AndAlso arrFinancial(4) <> "" Then sb.Append(CompanyPages.Row("td", {Date.Today.AddDays(CInt(arrFinancial(4))).ToString("yyyy-MM-dd", Invariant), "-", "Announced XD", "-"}))
        ' dividends.txt: Symbol;XD date;Payment date;Dividend per share
        For Each arr As String() In DataStore.Rows("dividends.txt").Where(Function(r) r(0) = strSymbol).OrderByDescending(Function(r) r(1))
            sb.Append(CompanyPages.Row("td", {arr(1), arr(2), "Cash dividend", arr(3)}))
        Next
        ' warrants.txt: Symbol;Underlying;ShareType (W = the company's warrant);Exercise price;Ratio;Expiration (days after today);...
        Dim lstWarrants As List(Of String()) = DataStore.Rows("warrants.txt").FindAll(Function(r) r(1) = strSymbol AndAlso r(2) = "W")
        If lstWarrants.Count > 0 Then sb.Append(CompanyPages.Row("th", {"Warrant", "Exercise price", "Shares/warrant", "Expiration"}))
        For Each arr As String() In lstWarrants
            sb.Append(CompanyPages.Row("td", {arr(0), arr(3), arr(4), Date.Today.AddDays(CInt(arr(5))).ToString("yyyy-MM-dd", Invariant)}))
        Next
        Return sb.ToString()
    End Function

    Public Shared Function PaidUpCapital(ByVal strSymbol As String) As String
        Dim bKnown As Boolean
        Dim sb As New Text.StringBuilder(CompanyLine(strSymbol, bKnown))
        If Not bKnown Then Return sb.ToString()
        sb.Append(CompanyPages.Row("th", {"Effective date", "Par value", "Paid-up shares", "Paid-up capital", "Change"}))
        ' paidup.txt: Symbol;Effective date;Par value;Paid-up shares (in date order)
        Dim arrBefore As String() = Nothing
        For Each arr As String() In DataStore.Rows("paidup.txt").Where(Function(r) r(0) = strSymbol)
            Dim strChange As String = If(arrBefore Is Nothing, "Listing", If(arrBefore(2) <> arr(2), "Par " & arrBefore(2) & " to " & arr(2), "Shares " & Market.Fmt(Market.Num(arr(3)) - Market.Num(arrBefore(3)), "+#,##0;-#,##0")))
            sb.Append(CompanyPages.Row("td", {arr(1), arr(2), Market.Fmt(Market.Num(arr(3)), "#,##0"), Market.Fmt(Market.Num(arr(2)) * Market.Num(arr(3)), "#,##0"), strChange}))
            arrBefore = arr
        Next
        Return sb.ToString()
    End Function

End Class
