Imports System.Globalization

' Stands in for: the server's chart history, which 056 StockChart (RefreshData) asks for; the
' callers name no code, so 0056 is this stand-in's own. Param: "SYMBOL|period|interval|start|end"
' (period as 056 Chart.Period: 1 intraday, 2 minute, 3 day ...; dates yyyy-MM-dd). Reply:
' "records#title#broadcast index#symbol type#board lot#multiplier#conversion ratio#####trading
' date" (today, the day whose trades replay) with records
' "date,open,high,low,close,volume,value" joined by "|", oldest first (the volume in board lots, as
' the feed's LE gives it: the chart multiplies it by the reply's board lot). Daily and longer periods
' take the days of data/history.txt in the range and today's bar from the day's trades so far, grouped into one bar a week (4), month (5),
' quarter (6) or year (7) (HistoryCmd.GroupByPeriod); intraday and minute periods build bars of
' "interval" minutes (at least 1) from the day's trades in data/trades.txt, dated today. A TFEX
' series (type 2, its multiplier, board lot 1, values x multiplier; bars from data/tfex_trades.txt), a DR, ETF or
' warrant (type 1) and a foreign index (3), exchange rate (4) or commodity (5) of data/foreign.txt
' take their days before today from data/history_others.txt and today's bar from their day (OtherDay). An index
' of data/indexes.txt gives its daily values and today's (IndexReply). A TFEX class's or market's continuous
' contract (its id and "_CON", as 069 MarketInfoTfex opens it, e.g. "TXIF_CON") gives its nearest series' chart,
' the first series of that class or market in data/tfex_series.txt, titled with the symbol asked for, of symbol type
' 14 (SymbolTFEXContinue) with that series in field 7 (the chart's ReferredSymbol, whose live trades it takes). An unknown
' symbol gives "######" (no history).
<Cmd("0056")>
Public Class Cmd0056
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strSymbol As String = arrParam(0).Trim()
        ' A continuous contract "ID_CON": the first series of tfex_series.txt (Series;ClassId;MarketId;...) whose class or market is ID.
        Dim arrNearest As String() = DataStore.Rows("tfex_series.txt").Find(Function(a) a(1) & "_CON" = Quotes.Key(strSymbol) OrElse a(2) & "_CON" = Quotes.Key(strSymbol))
        If arrNearest IsNot Nothing Then strSymbol = arrNearest(0)
        Dim arrSymbol As String() = Nothing
        Dim intPeriod As Integer = CInt(arrParam(1))
        ' The symbol's day so far and days before, its symbol type (Chart.SymbolTypes), multiplier and trades: a SET or mai symbol's, else another's (OtherDay).
        Dim q As DayQuote = Nothing, lstRows As List(Of String()) = Nothing
        Dim strType As String = "1", strMultiplier As String = "1", strTrades As String = "trades.txt"
        If Symbols().TryGetValue(strSymbol, arrSymbol) Then
            q = Quotes.SetDay()(arrSymbol(0))
            Daily().TryGetValue(strSymbol, lstRows)
        Else
            q = OtherDay(Quotes.Key(strSymbol), strType)
            If q Is Nothing Then Return IndexReply(strSymbol, intPeriod, arrParam)
            lstRows = OtherDays(q.Symbol)
            ' A DR's, ETF's or warrant's row is laid out as symbols.txt's; a series or foreign symbol has no secnum and a board lot of 1.
            arrSymbol = If(strType = "1", q.Fields, {q.Symbol, "0", "", "", "1"})
            If strType = "2" Then strMultiplier = q.Fields(4) : strTrades = "tfex_trades.txt"
        End If
        Dim dblMultiplier As Double = Num(strMultiplier)
        Dim lstRecords As New List(Of String)
        Dim dblLot As Double = Math.Max(1, Num(arrSymbol(4)))
        If intPeriod <= 2 Then
            Dim intInterval As Integer = Math.Max(1, CInt(Val(arrParam(2))))
            Dim dictBars As New SortedDictionary(Of Integer, Double())
            For Each arr As String() In DataStore.Rows(strTrades)
                ' Time;Symbol;Price;Volume;Side
                If Not String.Equals(arr(1), strSymbol, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim intSlot As Integer = CInt(Math.Floor(DataStore.Minutes(arr(0)) / intInterval)) * intInterval
                Dim dblPrice As Double = Num(arr(2))
                Dim dblVolume As Double = Num(arr(3))
                Dim bar As Double() = Nothing
                If Not dictBars.TryGetValue(intSlot, bar) Then
                    dictBars(intSlot) = {dblPrice, dblPrice, dblPrice, dblPrice, dblVolume, dblPrice * dblVolume}
                Else
                    bar(1) = Math.Max(bar(1), dblPrice)
                    bar(2) = Math.Min(bar(2), dblPrice)
                    bar(3) = dblPrice
                    bar(4) += dblVolume
                    bar(5) += dblPrice * dblVolume
                End If
            Next
            For Each kv As KeyValuePair(Of Integer, Double()) In dictBars
                Dim strTime As String = Date.Today.AddMinutes(kv.Key).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                lstRecords.Add(strTime & "," & String.Join(",", kv.Value.Take(4).Select(Function(d) Fmt(d))) & "," & Fmt(kv.Value(4) / dblLot, "0") & "," & Fmt(kv.Value(5) * dblMultiplier, "0"))
            Next
        Else
            Dim lstDays As New List(Of String())
            If lstRows IsNot Nothing Then
                ' Date;Symbol;Open;High;Low;Close;Volume;Value
                lstDays = lstRows.Where(Function(arr) InRange(ParseDate(arr(0)), arrParam)).
                                  Select(Function(arr) {arr(0), arr(2), arr(3), arr(4), arr(5), Fmt(Num(arr(6)) / dblLot, "0"), arr(7)}).ToList()
            End If
            ' Today's bar, from the day's trades so far (Quotes.SetDay) or the other symbol's day; prices in up to four decimals (an exchange rate's).
            If q.Last <> 0 AndAlso InRange(Date.Today, arrParam) Then lstDays.Add({DayText(Date.Today), Fmt(q.Open, "0.00##"), Fmt(q.High, "0.00##"), Fmt(q.Low, "0.00##"), Fmt(q.Last, "0.00##"), Fmt(q.Volume / dblLot, "0"), Fmt(q.Value * dblMultiplier, "0")})
            lstRecords.AddRange(GroupByPeriod(lstDays, intPeriod).Select(Function(arr) String.Join(",", arr)))
        End If
        ' A continuous contract: titled as asked for, symbol type 14 (SymbolTFEXContinue), its series in field 7.
        Dim strTitle As String = arrSymbol(0), strReferred As String = ""
        If arrNearest IsNot Nothing Then strTitle = arrParam(0).Trim() : strType = "14" : strReferred = arrNearest(0)
        ' symbols.txt: Symbol;Secnum;Market;InstrumentType;BoardLot;...
        Return String.Join("|", lstRecords) & "#" & strTitle & "#" & arrSymbol(1) & "#" & strType & "#" & arrSymbol(4) & "#" & strMultiplier & "#1#" & strReferred & "####" & DayText(Date.Today)
    End Function

    ''' <summary>
    ''' The day so far of a symbol beside symbols.txt's and its symbol type (Chart.SymbolTypes): a TFEX series (2), its
    ''' trades of tfex_trades.txt summed as Cmd 037 sums them (Quotes.TfexDay); a DR, ETF or warrant (1) as the boards
    ''' give its day (Quotes.OtherSetDay: one price, the last); a foreign index (3), exchange rate (4) or commodity (5) of
    ''' foreign.txt with indices.txt's open, high, low and last and no volume (the SET, moved by its members' trades,
    ''' is an index of IndexReply). Nothing for another symbol.
    ''' </summary>
    Private Shared Function OtherDay(ByVal strSymbol As String, ByRef strType As String) As DayQuote
        Dim q As DayQuote = Nothing
        If Quotes.TfexDay().TryGetValue(strSymbol, q) Then strType = "2" : Return q
        If Quotes.OtherSetDay().TryGetValue(strSymbol, q) Then
            q.Open = q.Last : q.High = q.Last : q.Low = q.Last
            Return q
        End If
        ' foreign.txt: Group;Symbol;Name; indices.txt: Symbol;Prev;Open;High;Low;Last;Time
        Dim arrForeign As String() = DataStore.Rows("foreign.txt").Find(Function(a) a(1) = strSymbol)
        Dim arrDay As String() = Nothing
        If arrForeign Is Nothing OrElse Quotes.IndexMembers(strSymbol).Count > 0 OrElse Not Quotes.ByFirstField("indices.txt").TryGetValue(strSymbol, arrDay) Then Return Nothing
        strType = CStr(Array.IndexOf({"INDEX", "EXCHANGE", "COMMOD"}, arrForeign(0)) + 3)
        Return New DayQuote With {.Symbol = strSymbol, .Prev = Num(arrDay(1)), .Open = Num(arrDay(2)), .High = Num(arrDay(3)), .Low = Num(arrDay(4)), .Last = Num(arrDay(5))}
    End Function

    ''' <summary>The symbol's rows of data/history_others.txt laid out as history.txt's, each dated by its days back (DailyHistory.TradingDates), oldest first.</summary>
    Private Shared Function OtherDays(ByVal strSymbol As String) As List(Of String())
        Return DataStore.Rows("history_others.txt").Where(Function(a) a(1) = strSymbol).
                         Select(Function(a) {DayText(DailyHistory.TradingDates(CInt(a(0)))(0))}.Concat(a.Skip(1)).ToArray()).OrderBy(Function(a) a(0)).ToList()
    End Function

    ''' <summary>The day is within the request's start and end (either may be empty).</summary>
    Private Shared Function InRange(ByVal dt As Date, ByVal arrParam As String()) As Boolean
        Return (arrParam.Length <= 3 OrElse arrParam(3) = "" OrElse dt >= ParseDate(arrParam(3))) AndAlso (arrParam.Length <= 4 OrElse arrParam(4) = "" OrElse dt <= ParseDate(arrParam(4)))
    End Function

    ''' <summary>
    ''' An index of data/indexes.txt (the first row of its name, Quotes.Key): its daily values on the weekdays
    ''' before today (DailyHistory.IndexValues), a bar of one value and no volume a day, and today's
    ''' open, high, low and level once a member has traded, with the members' volume in thousands (as
    ''' the chart reads the IU and IS lines' volume) and value, of a daily or longer period. Its symbol type is the chart's (Chart.SymbolTypes: 9 the SET index, 10 SET50,
    ''' 11 SET100, 19 SETHD, 24 SETCLMV, 25 SETTHSI, 28 SETWB, 29 sSET, 12 mai, 7 an industry, 6 a sector) and its broadcast index the row's No.
    ''' </summary>
    Private Shared Function IndexReply(ByVal strSymbol As String, ByVal intPeriod As Integer, ByVal arrParam As String()) As String
        Dim arrIndex As String() = DataStore.Rows("indexes.txt").Find(Function(a) String.Equals(a(0), Quotes.Key(strSymbol), StringComparison.OrdinalIgnoreCase))
        If arrIndex Is Nothing Then Return "######"
        Dim lstDays As New List(Of String())
        If intPeriod > 2 Then
            Dim arrValues As Double() = DailyHistory.IndexValues(arrIndex)
            Dim lstDates As List(Of Date) = DailyHistory.TradingDates(arrValues.Length)
            For i As Integer = 0 To arrValues.Length - 1
                If InRange(lstDates(i), arrParam) Then lstDays.Add({DayText(lstDates(i)), Fmt(arrValues(i)), Fmt(arrValues(i)), Fmt(arrValues(i)), Fmt(arrValues(i)), "0", "0"})
            Next
            ' Today's open, high, low, level, volume and value once a member has traded, as the index replies and lines give them (Quotes.IndexDay).
            Dim d As DayQuote = Quotes.IndexDay(DailyHistory.Members(arrIndex), Num(arrIndex(5)))
            If d.Volume > 0 AndAlso InRange(Date.Today, arrParam) Then lstDays.Add({DayText(Date.Today), Fmt(d.Open), Fmt(d.High), Fmt(d.Low), Fmt(d.Last), Fmt(d.Volume / 1000, "0"), Fmt(d.Value, "0")})
        End If
        Dim intType As Integer
        Select Case arrIndex(1) & arrIndex(0).ToUpper()
            Case "MSET" : intType = 9
            Case "XSET50" : intType = 10
            Case "XSET100" : intType = 11
            Case "XSETHD" : intType = 19
            Case "XSETCLMV" : intType = 24
            Case "XSETTHSI" : intType = 25
            Case "XSETWB" : intType = 28
            Case "XSSET" : intType = 29
            Case "MMAI" : intType = 12
            Case Else : intType = If(arrIndex(1) = "I", 7, 6)
        End Select
        Return String.Join("|", GroupByPeriod(lstDays, intPeriod).Select(Function(arr) String.Join(",", arr))) & "#" & arrIndex(0) & "#" & arrIndex(3) & "#" & intType & "#1#1#1#####" & DayText(Date.Today)
    End Function

End Class
