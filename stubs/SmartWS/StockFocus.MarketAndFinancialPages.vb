Imports System.Globalization
Imports System.Net

' Stands in for (this part): five of the Stock Focus pages of a symbol (the symbol that
' CompanyPages.SymbolOf reads from the page's query), laid out by data/pages/stockfocus/<page>.aspx:
' history.aspx's {sign_history}, the symbol's signs newest first: the XD of each dividend of
' dividends.txt, the XD date that financials.txt announces and today's signs of signs.txt, named as set_status.txt names the
' sign; security_statistic.aspx's {security_statistic}: symbols.txt's listing, set_book.txt's listed
' shares and the market value on the previous close, today's trades, the 52-week high and low of
' history.txt's days within a year and today's, the average close, volume and value of its last
' 5 and 10 days, and its days; financial.aspx's {financial}: each quarter of quarters.txt with its
' statements.txt figures, newest first; investment.aspx's {investment}: the ratios on the price (the
' last trade, else the previous close) and financials.txt's per-share figures, with the net margin
' of the last four quarters and the last quarter's current ratio; factsheet.aspx's {factsheet}: the
' company, its day, 52-week range, ratios, last year's results and newest sign on one page. The pages'
' titles name the symbol ({symbol}). A symbol that symbols.txt lacks gets a page that says so.
Partial Public NotInheritable Class StockFocus

    Public Shared Function SignHistory(ByVal strSymbol As String) As String
        If FocusSymbolRow(strSymbol) Is Nothing Then Return NoSymbol(strSymbol)
        Dim lst As List(Of String()) = Signs(strSymbol)
        If lst.Count = 0 Then Return CompanyPages.Row("td", {"No sign of " & strSymbol})
        Dim sb As New Text.StringBuilder(CompanyPages.Row("th", {"Date", "Sign", "Dividend (baht)", "Payment", "Meaning"}))
        For Each arr As String() In lst
            sb.Append(CompanyPages.Row("td", arr))
        Next
        Return sb.ToString()
    End Function

    Public Shared Function SecurityStatistic(ByVal strSymbol As String) As String
        Dim arrSymbol As String() = FocusSymbolRow(strSymbol)
        If arrSymbol Is Nothing Then Return NoSymbol(strSymbol)
        ' symbols.txt: Symbol;Secnum;Market;InstrumentType;BoardLot;Prev close;IPO price;Industry;Sector. set_book.txt: Symbol;Listed shares;...
        Dim arrBook As String() = DataStore.Rows("set_book.txt").Find(Function(r) r(0) = strSymbol)
        Dim sb As New Text.StringBuilder(CompanyPages.Row("td", {"Market", arrSymbol(2), "Industry", arrSymbol(7), "Sector", arrSymbol(8)}))
        sb.Append(CompanyPages.Row("td", {"Board lot", arrSymbol(4), "IPO price", arrSymbol(6), "Prev close", arrSymbol(5)}))
        If arrBook IsNot Nothing Then sb.Append(CompanyPages.Row("td", {"Listed shares", Num(arrBook(1)).ToString("#,##0", Invariant), "Market value (M)", (Num(arrBook(1)) * Num(arrSymbol(5)) / 1000000.0).ToString("#,##0.0", Invariant)}))
        Dim oDay As DayQuote = Quotes.SetDay()(strSymbol)
        sb.Append(If(oDay.Volume = 0, CompanyPages.Row("td", {"Today", "No trade yet"}),
                     CompanyPages.Row("td", {"Today", "Open " & Fmt(oDay.Open), "High " & Fmt(oDay.High), "Low " & Fmt(oDay.Low), "Last " & Fmt(oDay.Last), "Volume " & oDay.Volume.ToString("#,##0", Invariant)})))
        Dim arrRange As String() = YearRange(strSymbol)
        If arrRange IsNot Nothing Then sb.Append(CompanyPages.Row("td", {"52-week high", arrRange(0), arrRange(1), "52-week low", arrRange(2), arrRange(3)}))
        ' history.txt: Date;Symbol;Open;High;Low;Close;Volume;Value
        Dim lstDays As List(Of String()) = DataStore.Rows("history.txt").Where(Function(r) r(1) = strSymbol).OrderBy(Function(r) r(0)).ToList()
        For Each intDays As Integer In {5, 10}
            Dim lstLast As List(Of String()) = lstDays.Skip(Math.Max(0, lstDays.Count - intDays)).ToList()
            If lstLast.Count = 0 Then Exit For
            sb.Append(CompanyPages.Row("td", {"Average " & intDays & " days", "Close " & lstLast.Average(Function(r) Num(r(5))).ToString("0.00", Invariant),
                                              "Volume " & lstLast.Average(Function(r) Num(r(6))).ToString("#,##0", Invariant), "Value " & lstLast.Average(Function(r) Num(r(7))).ToString("#,##0", Invariant)}))
        Next
        sb.Append(CompanyPages.Row("th", {"Date", "Open", "High", "Low", "Close", "Volume", "Value"}))
        For Each arr As String() In Enumerable.Reverse(lstDays)
            sb.Append(CompanyPages.Row("td", {arr(0), arr(2), arr(3), arr(4), arr(5), Num(arr(6)).ToString("#,##0", Invariant), Num(arr(7)).ToString("#,##0", Invariant)}))
        Next
        Return sb.ToString()
    End Function

    Public Shared Function Financial(ByVal strSymbol As String) As String
        If FocusSymbolRow(strSymbol) Is Nothing Then Return NoSymbol(strSymbol)
        ' quarters.txt: Symbol;Year;Quarter;As of;Net profit;Revenue
        Dim lstQuarters As List(Of String()) = DataStore.Rows("quarters.txt").Where(Function(r) r(0) = strSymbol).OrderByDescending(Function(r) CInt(r(1)) * 10 + CInt(r(2))).ToList()
        If lstQuarters.Count = 0 Then Return CompanyPages.Row("td", {"No statement of " & strSymbol})
        ' statements.txt: Symbol;Year;Quarter;Total assets;Current assets;Current liabilities;Long-term debt;Shares;Gross profit;Operating cash flow;Capex;...
        Dim lstStatements As List(Of String()) = DataStore.Rows("statements.txt").Where(Function(r) r(0) = strSymbol).ToList()
        ' set_book.txt: Symbol;Listed shares;... (the EPS is on the listed shares, in millions as the profit is)
        Dim dblShares As Double = Num(Quotes.ByFirstField("set_book.txt")(strSymbol)(1)) / 1000000.0
        Dim sbIncome As New Text.StringBuilder(CompanyPages.Row("th", {"Quarter", "As of", "Revenue", "Gross profit", "Net profit", "Net margin (%)", "EPS (baht)"}))
        Dim sbBalance As New Text.StringBuilder(CompanyPages.Row("th", {"Quarter", "Total assets", "Current assets", "Current liab.", "Long-term debt", "Operating CF", "Capex"}))
        For Each arr As String() In lstQuarters
            Dim arrStatement As String() = lstStatements.Find(Function(r) r(1) = arr(1) AndAlso r(2) = arr(2))
            Dim strQuarter As String = arr(1) & " Q" & arr(2)
            Dim dblProfit As Double = Num(arr(4)), dblRevenue As Double = Num(arr(5))
            If arrStatement Is Nothing Then
                sbIncome.Append(CompanyPages.Row("td", {strQuarter, arr(3), Million(dblRevenue), "-", Million(dblProfit), Fmt(If(dblRevenue = 0, 0, dblProfit * 100 / dblRevenue)), "-"}))
                Continue For
            End If
            sbIncome.Append(CompanyPages.Row("td", {strQuarter, arr(3), Million(dblRevenue), Million(Num(arrStatement(8))), Million(dblProfit), Fmt(If(dblRevenue = 0, 0, dblProfit * 100 / dblRevenue)), Fmt(dblProfit / dblShares)}))
            sbBalance.Append(CompanyPages.Row("td", {strQuarter, Million(Num(arrStatement(3))), Million(Num(arrStatement(4))), Million(Num(arrStatement(5))), Million(Num(arrStatement(6))), Million(Num(arrStatement(9))), Million(Num(arrStatement(10)))}))
        Next
        Return sbIncome.Append(sbBalance).ToString()
    End Function

    Public Shared Function Investment(ByVal strSymbol As String) As String
        If FocusSymbolRow(strSymbol) Is Nothing Then Return NoSymbol(strSymbol)
        Return String.Concat(Ratios(strSymbol).Select(Function(arr) CompanyPages.Row("td", arr)))
    End Function

    Public Shared Function FactSheet(ByVal strSymbol As String) As String
        Dim arrSymbol As String() = FocusSymbolRow(strSymbol)
        If arrSymbol Is Nothing Then Return NoSymbol(strSymbol)
        Dim arrName As String() = DataStore.Rows("names.txt").Find(Function(r) r(0) = strSymbol)
        Dim sb As New Text.StringBuilder(CompanyPages.Row("td", {"Company", If(arrName Is Nothing, strSymbol, WebUtility.HtmlEncode(arrName(1)))}))
        sb.Append(CompanyPages.Row("td", {"Market", arrSymbol(2), "Industry", arrSymbol(7), "Sector", arrSymbol(8)}))
        Dim oDay As DayQuote = Quotes.SetDay()(strSymbol)
        sb.Append(CompanyPages.Row("td", {"Prev close", Fmt(oDay.Prev), "Last", If(oDay.Volume = 0, "-", Fmt(oDay.Last)), "Change", If(oDay.Volume = 0, "-", Fmt(oDay.Chg) & " (" & Fmt(oDay.PChg) & "%)")}))
        Dim arrRange As String() = YearRange(strSymbol)
        If arrRange IsNot Nothing Then sb.Append(CompanyPages.Row("td", {"52-week high", arrRange(0), "52-week low", arrRange(2)}))
        For Each arr As String() In Ratios(strSymbol).Where(Function(r) {"P/E", "P/BV", "Dividend yield %", "Market value (M)"}.Contains(r(0)))
            sb.Append(CompanyPages.Row("td", arr))
        Next
        ' The last year whose four quarters quarters.txt holds: Symbol;Year;Quarter;As of;Net profit;Revenue
        Dim oYear = DataStore.Rows("quarters.txt").Where(Function(r) r(0) = strSymbol).GroupBy(Function(r) r(1)).Where(Function(g) g.Count() = 4).OrderBy(Function(g) g.Key).LastOrDefault()
        If oYear IsNot Nothing Then sb.Append(CompanyPages.Row("td", {"Year " & oYear.Key, "Revenue " & Million(oYear.Sum(Function(r) Num(r(5)))), "Net profit " & Million(oYear.Sum(Function(r) Num(r(4))))}))
        Dim lstSigns As List(Of String()) = Signs(strSymbol)
        If lstSigns.Count > 0 Then sb.Append(CompanyPages.Row("td", {"Last sign", lstSigns(0)(1), lstSigns(0)(0), lstSigns(0)(4)}))
        Return sb.ToString()
    End Function

    ''' <summary>The symbol a page is asked for, for its title.</summary>
    Private Shared Function FocusSymbolRow(ByVal strSymbol As String) As String()
        Return DataStore.Rows("symbols.txt").Find(Function(r) r(0) = strSymbol)
    End Function

    Private Shared Function NoSymbol(ByVal strSymbol As String) As String
        Return CompanyPages.Row("td", {"No symbol " & WebUtility.HtmlEncode(strSymbol)})
    End Function

    Private Shared Function Million(ByVal dblValue As Double) As String
        Return dblValue.ToString("#,##0.0", Invariant)
    End Function

    ''' <summary>The symbol's signs, newest first: Date;Sign;Dividend;Payment date;Meaning (those of today also Cmd 005's).</summary>
    Friend Shared Function Signs(ByVal strSymbol As String) As List(Of String())
        ' set_status.txt: Kind;Code;Description (F: a symbol's sign)
        Dim arrXD As String() = DataStore.Rows("set_status.txt").Find(Function(r) r(0) = "F" AndAlso r(1) = "XD")
        Dim lst As New List(Of String())
        ' dividends.txt: Symbol;XD date;Payment date;Dividend per share
        For Each arr As String() In DataStore.Rows("dividends.txt").Where(Function(r) r(0) = strSymbol)
            lst.Add({arr(1), "XD", arr(3), arr(2), arrXD(2)})
        Next
        ' financials.txt: Symbol;EPS;Book value per share;Dividend per share;XD date (calendar days after today)
        Dim arrFinancial As String() = DataStore.Rows("financials.txt").Find(Function(r) r(0) = strSymbol)
        If arrFinancial IsNot Nothing AndAlso arrFinancial(4) <> "" Then
            Dim strDate As String = Date.Today.AddDays(CInt(arrFinancial(4))).ToString("yyyy-MM-dd", Invariant)
            If Not lst.Exists(Function(r) r(0) = strDate) Then lst.Add({strDate, "XD", "-", "announced", arrXD(2)})
        End If
        ' signs.txt: Symbol;Sign (posted today)
        For Each arr As String() In DataStore.Rows("signs.txt").Where(Function(r) r(0) = strSymbol)
            lst.Add({Date.Today.ToString("yyyy-MM-dd", Invariant), arr(1), "-", "-", DataStore.Rows("set_status.txt").Find(Function(r) r(0) = "F" AndAlso r(1) = arr(1))(2)})
        Next
        Return lst.OrderByDescending(Function(r) r(0)).ToList()
    End Function

    ''' <summary>The 52-week high, its date, low and its date, of history.txt's days within a year and today's trades (also Cmd 005's); Nothing without days.</summary>
    Friend Shared Function YearRange(ByVal strSymbol As String) As String()
        Dim strFrom As String = Date.Today.AddYears(-1).ToString("yyyy-MM-dd", Invariant)
        ' history.txt: Date;Symbol;Open;High;Low;Close;Volume;Value
        Dim lst As List(Of String()) = DataStore.Rows("history.txt").Where(Function(r) r(1) = strSymbol AndAlso String.CompareOrdinal(r(0), strFrom) > 0).ToList()
        Dim oDay As DayQuote = Quotes.SetDay()(strSymbol)
        If oDay.Volume > 0 Then lst.Add({Date.Today.ToString("yyyy-MM-dd", Invariant), strSymbol, Fmt(oDay.Open), Fmt(oDay.High), Fmt(oDay.Low), Fmt(oDay.Last)})
        If lst.Count = 0 Then Return Nothing
        Dim arrHigh As String() = lst.OrderByDescending(Function(r) Num(r(3))).First(), arrLow As String() = lst.OrderBy(Function(r) Num(r(4))).First()
        Return {Fmt(Num(arrHigh(3))), arrHigh(0), Fmt(Num(arrLow(4))), arrLow(0)}
    End Function

    ''' <summary>The investment ratios, each Name;Value, on the price (Market.Quote) and financials.txt's per-share figures.</summary>
    Private Shared Function Ratios(ByVal strSymbol As String) As List(Of String())
        Dim q As Market.Quote = Market.Quotes().First(Function(x) x.Symbol = strSymbol)
        Dim fnRatio As Func(Of Double, Double, String) = Function(dblOf, dblOn) If(dblOn <= 0, "-", Fmt(dblOf / dblOn))
        Dim lst As New List(Of String()) From {
            New String() {"Price", Fmt(q.Price)}, New String() {"EPS (baht)", Fmt(q.EPS)}, New String() {"P/E", fnRatio(q.Price, q.EPS)},
            New String() {"Book value (baht)", Fmt(q.BookValue)}, New String() {"P/BV", fnRatio(q.Price, q.BookValue)},
            New String() {"Dividend (baht)", Fmt(q.Dividend)}, New String() {"Dividend yield %", fnRatio(q.Dividend * 100, q.Price)},
            New String() {"Payout (%)", fnRatio(q.Dividend * 100, q.EPS)}, New String() {"ROE (%)", fnRatio(q.EPS * 100, q.BookValue)}}
        ' quarters.txt: Symbol;Year;Quarter;As of;Net profit;Revenue (the last four)
        Dim lstQuarters As List(Of String()) = DataStore.Rows("quarters.txt").Where(Function(r) r(0) = strSymbol).OrderByDescending(Function(r) CInt(r(1)) * 10 + CInt(r(2))).Take(4).ToList()
        If lstQuarters.Count = 4 Then lst.Add({"Net margin (%)", fnRatio(lstQuarters.Sum(Function(r) Num(r(4))) * 100, lstQuarters.Sum(Function(r) Num(r(5))))})
        ' statements.txt: Symbol;Year;Quarter;Total assets;Current assets;Current liabilities;...
        Dim arrLast As String() = DataStore.Rows("statements.txt").Where(Function(r) r(0) = strSymbol).OrderBy(Function(r) CInt(r(1)) * 10 + CInt(r(2))).LastOrDefault()
        If arrLast IsNot Nothing Then lst.Add({"Current ratio", fnRatio(Num(arrLast(4)), Num(arrLast(5)))})
        Dim arrBook As String() = DataStore.Rows("set_book.txt").Find(Function(r) r(0) = strSymbol)
        If arrBook IsNot Nothing Then lst.Add({"Market value (M)", Million(q.Price * Num(arrBook(1)) / 1000000.0)})
        lst.Add({"Next XD", If(q.XDDays < 0, "-", Date.Today.AddDays(q.XDDays).ToString("yyyy-MM-dd", Invariant))})
        Return lst
    End Function

End Class
