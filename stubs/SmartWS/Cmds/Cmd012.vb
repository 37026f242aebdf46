Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's top-ranking Cmds that 019 wcRanking reads, of today (the day of
' trades.txt that the real-time port replays, as Market.Quotes sums it) or of a past day of
' data/history.txt:
'   012  "board|code|0|day|ExcludeDW[|True|ExcludeW]": board M = SET, S = mai, F = the foreign
'        board (symbols.txt's market SET, mai, foreign); code 1/2 gainers, 3/4 losers, 5/6 volume,
'        7/8 value (the even codes for F), 9/10 gainers/losers with a 5-day average value of at
'        least 10 million baht, 11/12 swing (high - low; 12 with that filter); day "" = today
'        (the symbols traded so far), or yyyy-MM-dd.
'   0111 derivative warrants (warrants.txt, type DW), 0154 DRs, 0155 ETFs (listed_others.txt, type
'        DR or L) today: "n|filter[|Exclude2L|Exclude1R|Exclude2R|ExcludeETF]", n = 1 volume,
'        2 value, 3 gainers, 4 losers; filter "true" keeps a 5-day average value of at least 10
'        million baht; 0155 leaves out the ETFs of each type excluded ("True": leveraged, inverse,
'        leveraged inverse, plain).
'   015  "1" impact gainers, "2" impact losers today: the points each SET or mai stock moves its
'        market's index by (Market.Impact, as Cmd 014 and the LE lines give it).
' Reply: rows "|"-separated, then "#" and the ";"-list of the foreign board's symbol suffixes.
' 012/0111/0154/0155 row: Symbol (encoded with 071 EncryptCharacter);Last;Chg;%Chg;%Mkt;Open;High;
' Low;Prev;Volume (board lots);Value (thousand baht);Ceiling;Floor;BoardLot. A swing row has the
' swing and the swing over Prev (as 019 computes them for a live row) in place of Chg and %Chg.
' 015 row: Symbol;Impact;Last;Chg;Prev;Open;High;Low;%Mkt;Volume;Value;Ceiling;Floor;BoardLot.
' %Mkt is the share of the day's value traded in the symbol's market (instrument type A or S of
' symbols.txt). The DRs, ETFs and warrants have no open, high or low in the data: left empty.
<Cmd("012"), Cmd("0111"), Cmd("0154"), Cmd("0155"), Cmd("015")>
Public Class Cmd012
    Inherits HistoryCmd
    Implements ICmd

    Private Class Quote
        Public Symbol, Market, InstrumentType As String
        Public Last, Prev, Open, High, Low, Volume, Value, AvgValue5, BoardLot, MarketValue As Double
    End Class

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strKind As String
        Dim bFiltered As Boolean = False
        Dim lstQuotes As List(Of Quote)
        Select Case oRequest.Cmd
            Case "012"
                Dim strMarket As String
                Select Case arrParam(0)
                    Case "M" : strMarket = "SET"
                    Case "S" : strMarket = "mai"
                    Case "F" : strMarket = "foreign"
                    Case Else : Throw New ArgumentException("unknown board " & arrParam(0))
                End Select
                Select Case CInt(arrParam(1))
                    Case 1, 2, 9 : strKind = "gainer"
                    Case 3, 4, 10 : strKind = "loser"
                    Case 5, 6 : strKind = "volume"
                    Case 7, 8 : strKind = "value"
                    Case 11, 12 : strKind = "swing"
                    Case Else : Throw New ArgumentException("unknown code " & arrParam(1))
                End Select
                bFiltered = {"9", "10", "12"}.Contains(arrParam(1))
                lstQuotes = If(arrParam(3) = "", Today(strMarket), OnDay(strMarket, ParseDate(arrParam(3))))
            Case "015"
                strKind = If(arrParam(0) = "1", "impact gainer", If(arrParam(0) = "2", "impact loser", Nothing))
                If strKind Is Nothing Then Throw New ArgumentException("unknown impact " & arrParam(0))
                lstQuotes = Today("SET", "mai")
            Case Else
                Dim arrKinds As String() = {"volume", "value", "gainer", "loser"}
                Dim intKind As Integer = CInt(arrParam(0))
                If intKind < 1 OrElse intKind > 4 Then Throw New ArgumentException("unknown ranking " & arrParam(0))
                strKind = arrKinds(intKind - 1)
                bFiltered = arrParam.Length > 1 AndAlso arrParam(1).ToLowerInvariant() = "true"
                lstQuotes = Others(oRequest.Cmd, arrParam)
        End Select
        If bFiltered Then lstQuotes = lstQuotes.Where(Function(q) q.AvgValue5 >= 10000000).ToList()

        Dim lstRanked As IEnumerable(Of Quote)
        Select Case strKind
            Case "gainer" : lstRanked = lstQuotes.Where(Function(q) q.Last > q.Prev).OrderByDescending(Function(q) (q.Last - q.Prev) / q.Prev)
            Case "loser" : lstRanked = lstQuotes.Where(Function(q) q.Last < q.Prev).OrderBy(Function(q) (q.Last - q.Prev) / q.Prev)
            Case "impact gainer" : lstRanked = lstQuotes.Where(Function(q) q.Last > q.Prev).OrderByDescending(Function(q) Market.Impact(q.Symbol, q.Last - q.Prev))
            Case "impact loser" : lstRanked = lstQuotes.Where(Function(q) q.Last < q.Prev).OrderBy(Function(q) Market.Impact(q.Symbol, q.Last - q.Prev))
            Case "volume" : lstRanked = lstQuotes.OrderByDescending(Function(q) q.Volume)
            Case "value" : lstRanked = lstQuotes.OrderByDescending(Function(q) q.Value)
            Case Else : lstRanked = lstQuotes.Where(Function(q) q.High > q.Low).OrderByDescending(Function(q) q.High - q.Low)
        End Select

        Dim oEncrypt As New EncryptCharacter()
        Dim lstRows As New List(Of String)
        For Each q As Quote In lstRanked
            Dim strCommon As String = If(q.High = 0, ";;", String.Join(";", Market.Fmt(q.Open), Market.Fmt(q.High), Market.Fmt(q.Low)))
            Dim strTail As String = String.Join(";", Market.Fmt(q.Volume / q.BoardLot, "0"), Market.Fmt(q.Value / 1000, "0.00"), Market.Fmt(RealtimeFeed.ToTick(q.Prev * 1.3, False)), Market.Fmt(RealtimeFeed.ToTick(q.Prev * 0.7, True)), Market.Fmt(q.BoardLot, "0"))
            Dim strPMkt As String = Market.Fmt(If(q.MarketValue = 0, 0, q.Value * 100 / q.MarketValue))
            If strKind.StartsWith("impact") Then
                lstRows.Add(String.Join(";", oEncrypt.Encode(q.Symbol), Market.Fmt(Market.Impact(q.Symbol, q.Last - q.Prev), "0.0000"), Market.Fmt(q.Last), Market.Fmt(q.Last - q.Prev), Market.Fmt(q.Prev), strCommon, strPMkt, strTail))
            ElseIf strKind = "swing" Then
                lstRows.Add(String.Join(";", oEncrypt.Encode(q.Symbol), Market.Fmt(q.Last), Market.Fmt(q.High - q.Low), Market.Fmt((q.High - q.Low) / q.Prev, "0.0000"), strPMkt, strCommon, Market.Fmt(q.Prev), strTail))
            Else
                lstRows.Add(String.Join(";", oEncrypt.Encode(q.Symbol), Market.Fmt(q.Last), Market.Fmt(q.Last - q.Prev), Market.Fmt((q.Last - q.Prev) * 100 / q.Prev), strPMkt, strCommon, Market.Fmt(q.Prev), strTail))
            End If
        Next
        Dim lstSuffixes As IEnumerable(Of String) = DataStore.Rows("symbols.txt").Where(Function(s) s(2) = "foreign").Select(Function(s) s(0).Substring(s(0).LastIndexOf("-"c))).Distinct()
        Return String.Join("|", lstRows) & "#" & String.Join(";", lstSuffixes)
    End Function

    ''' <summary>Today's quotes of every symbol of symbols.txt (Market.Quotes).</summary>
    Private Shared Function AllToday() As List(Of Quote)
        Return InMarkets(Market.Quotes().Select(Function(q) New Quote With {
            .Symbol = q.Symbol, .Market = q.Market, .InstrumentType = q.InstrumentType, .Last = q.Last, .Prev = q.Prev, .Open = q.Open, .High = q.High,
            .Low = q.Low, .Volume = q.Volume, .Value = q.Value, .AvgValue5 = q.AvgVal5, .BoardLot = q.BoardLot}).ToList())
    End Function

    ''' <summary>The symbols of the markets (symbols.txt) traded today so far.</summary>
    Private Shared Function Today(ByVal ParamArray arrMarkets As String()) As List(Of Quote)
        Return AllToday().Where(Function(q) arrMarkets.Contains(q.Market) AndAlso q.Volume > 0).ToList()
    End Function

    ''' <summary>The symbols of a market on a past day of history.txt; the 5-day average value is of the five days up to it.</summary>
    Private Shared Function OnDay(ByVal strMarket As String, ByVal dtDay As Date) As List(Of Quote)
        Dim lstQuotes As New List(Of Quote)
        Dim dictDaily As Dictionary(Of String, List(Of String())) = Daily()
        For Each arrSymbol As String() In Symbols().Values
            Dim lstRows As List(Of String()) = Nothing
            If Not dictDaily.TryGetValue(arrSymbol(0), lstRows) Then Continue For
            Dim intDay As Integer = lstRows.FindIndex(Function(r) ParseDate(r(0)) = dtDay)
            If intDay < 1 Then Continue For
            ' Date;Symbol;Open;High;Low;Close;Volume;Value
            Dim arrRow As String() = lstRows(intDay)
            lstQuotes.Add(New Quote With {.Symbol = arrSymbol(0), .Market = arrSymbol(2), .InstrumentType = arrSymbol(3), .BoardLot = Num(arrSymbol(4)),
                .Prev = Num(lstRows(intDay - 1)(5)), .Open = Num(arrRow(2)), .High = Num(arrRow(3)), .Low = Num(arrRow(4)), .Last = Num(arrRow(5)),
                .Volume = Num(arrRow(6)), .Value = Num(arrRow(7)), .AvgValue5 = lstRows.Take(intDay + 1).Skip(Math.Max(0, intDay - 4)).Average(Function(r) Num(r(7)))})
        Next
        Return InMarkets(lstQuotes).Where(Function(q) q.Market = strMarket).ToList()
    End Function

    ''' <summary>The quotes, each with the value its market (its instrument type's symbols) traded that day.</summary>
    Private Shared Function InMarkets(ByVal lstQuotes As List(Of Quote)) As List(Of Quote)
        For Each q As Quote In lstQuotes
            q.MarketValue = lstQuotes.Where(Function(x) x.InstrumentType = q.InstrumentType).Sum(Function(x) x.Value)
        Next
        Return lstQuotes
    End Function

    ''' <summary>Today's derivative warrants (0111), DRs (0154) or ETFs (0155, less the types excluded).</summary>
    Private Shared Function Others(ByVal strCmd As String, ByVal arrParam As String()) As List(Of Quote)
        Dim lstAll As List(Of Quote) = AllToday()
        Dim lstRows As New List(Of String())
        Dim lstQuotes As New List(Of Quote)
        If strCmd = "0111" Then
            ' Symbol;Underlying;ShareType;Exercise;Ratio;ExpirationDays;Prev;Last;Volume;Value;BoardLot;AvgVal5;Secnum
            For Each w As String() In DataStore.Rows("warrants.txt").Where(Function(r) r(2) = "DW")
                lstRows.Add({w(0), w(6), w(7), w(8), w(9), w(10), w(11), lstAll.First(Function(q) q.Symbol = w(1)).InstrumentType})
            Next
        Else
            ' ETF types left out: Exclude2L, Exclude1R, Exclude2R, ExcludeETF (blank type).
            Dim lstExcluded As New List(Of String)
            For i As Integer = 2 To Math.Min(5, arrParam.Length - 1)
                If arrParam(i).ToLowerInvariant() = "true" Then lstExcluded.Add({"2L", "1R", "2R", ""}(i - 2))
            Next
            ' Symbol;Secnum;Market;InstrumentType;BoardLot;Prev;Last;Volume;Value;ShareType;Name;ETF type;AvgVal5
            For Each o As String() In DataStore.Rows("listed_others.txt").Where(Function(r) r(9) = If(strCmd = "0154", "DR", "L") AndAlso Not lstExcluded.Contains(r(11)))
                lstRows.Add({o(0), o(5), o(6), o(7), o(8), o(4), o(12), o(3)})
            Next
        End If
        ' Symbol;Prev;Last;Volume;Value;BoardLot;AvgVal5;InstrumentType
        For Each arr As String() In lstRows.Where(Function(r) Num(r(3)) > 0)
            lstQuotes.Add(New Quote With {.Symbol = arr(0), .Prev = Num(arr(1)), .Last = Num(arr(2)), .Volume = Num(arr(3)), .Value = Num(arr(4)), .BoardLot = Num(arr(5)),
                .AvgValue5 = Num(arr(6)), .MarketValue = lstAll.First(Function(q) q.InstrumentType = arr(7)).MarketValue})
        Next
        Return lstQuotes
    End Function

End Class
