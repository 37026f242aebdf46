Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

' Stands in for: the vendor's real-time broadcast server. Every client connected to
' 127.0.0.1:REALTIMEPORT gets the same lines "TYPE,f1;f2;..." ending in a line feed, as 016
' Message parses them. The day's trades (data/trades.txt, TFEX data/tfex_trades.txt) are sent once, in
' time order, one market minute in MinuteMilliseconds (5 s), from when the first client connects (the day opens then;
' before, no trade has been made); the replies that answer the day
' answer the trades this feed has sent so far (Current, Sent), so a window counts each trade once,
' from what it loaded or from the feed. Each trade gives an LE line
' (a TFEX series: 3S) and, where data/orderbook.txt has the symbol's book, takes its volume from the
' side it hit (a buy from the offers, a sell from the bids, best price first): a TPS or TPB line
' (TFEX: 3P) gives that side's new best levels. Then come the market lines that the trade moved
' (IU or MIU, IV and IVV or IM and IVM, IS, SI and SIV; TFEX: 38), as the market replies give them (SetMarketLines, TfexMarketLines).
' Today's special trades (data/special_trades.txt) come among them at their times, as PD lines (SendSpecialTrade).
Public Class RealtimeFeed

    Private ReadOnly oListener As TcpListener
    Private ReadOnly lstClients As New List(Of TcpClient)
    Private bRunning As Boolean
    ''' <summary>The trades (their data lines) that this feed has sent.</summary>
    Private ReadOnly setSent As New HashSet(Of String)
    ''' <summary>The feed of the server that the current thread answers a request for; Nothing elsewhere.</summary>
    <ThreadStatic> Public Shared Current As RealtimeFeed
    ''' <summary>True once the day's last trade is sent: the replies answer the whole day.</summary>
    Public DaySent As Boolean
    Private ReadOnly oOpened As New ManualResetEvent(False)
    ''' <summary>The time a market minute takes (ms): long enough for a user to watch the day's trades reach the windows opened after the start.</summary>
    Public MinuteMilliseconds As Integer = 5000

    Public Sub New(ByVal intPort As Integer)
        oListener = New TcpListener(IPAddress.Loopback, intPort)
    End Sub

    Public Sub Start()
        oListener.Start()
        bRunning = True
        Dim oAccept As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        oAccept.Start()
        Dim oReplay As New Thread(AddressOf ReplayLoop) With {.IsBackground = True}
        oReplay.Start()
    End Sub

    Public Sub [Stop]()
        bRunning = False
        oListener.Stop()
        SyncLock lstClients
            For Each oClient As TcpClient In lstClients
                oClient.Close()
            Next
            lstClients.Clear()
        End SyncLock
    End Sub

    Private Sub AcceptLoop()
        While bRunning
            Try
                Dim oClient As TcpClient = oListener.AcceptTcpClient()
                SyncLock lstClients
                    lstClients.Add(oClient)
                End SyncLock
                oOpened.Set()
            Catch ex As Exception
            End Try
        End While
    End Sub

    Private Sub Broadcast(ByVal strLine As String)
        Dim bytLine As Byte() = Text.Encoding.UTF8.GetBytes(strLine & vbLf)
        SyncLock lstClients
            For Each oClient As TcpClient In lstClients.ToArray()
                Try
                    oClient.GetStream().Write(bytLine, 0, bytLine.Length)
                Catch ex As Exception
                    oClient.Close()
                    lstClients.Remove(oClient)
                End Try
            Next
        End SyncLock
    End Sub

    Private Sub ReplayLoop()
        Dim dictSymbols As New Dictionary(Of String, String())
        For Each arr As String() In DataStore.Rows("symbols.txt")
            dictSymbols(arr(0)) = arr
        Next
        Dim dictSeries As Dictionary(Of String, String()) = Quotes.ByFirstField("tfex_series.txt")
        Dim lstTrades As List(Of String()) = DataStore.Rows("trades.txt").Concat(DataStore.Rows("tfex_trades.txt")).Concat(SpecialTrades()).OrderBy(Function(t) DataStore.Minutes(t(0))).ToList()

        While bRunning AndAlso Not oOpened.WaitOne(200)
        End While
        If bRunning Then
            ' The book and the day that this thread reads are those of the trades sent so far.
            Current = Me
            Dim dictDay As New Dictionary(Of String, OrderBook.DayStats)
            ' The value traded so far in each market (instrument type A or S).
            Dim dictMarketValue As New Dictionary(Of String, Double) From {{"A", 0}, {"S", 0}}
            Dim dblLast As Double = -1
            For Each arrTrade As String() In lstTrades
                If Not bRunning Then Exit For
                Dim dblMinutes As Double = DataStore.Minutes(arrTrade(0))
                If dblLast >= 0 Then Thread.Sleep(CInt(Math.Max(100, Math.Min(MinuteMilliseconds, (dblMinutes - dblLast) * MinuteMilliseconds))))
                dblLast = dblMinutes
                If arrTrade.Length > 5 Then SendSpecialTrade(dictSymbols(arrTrade(1)), arrTrade) : Continue For
                If Not dictDay.ContainsKey(arrTrade(1)) Then dictDay(arrTrade(1)) = New OrderBook.DayStats()
                Dim bSet As Boolean = dictSymbols.ContainsKey(arrTrade(1))
                ' The side the trade hits, and whether it reaches that side's book (OrderBook.Take).
                Dim strSide As String = If(arrTrade(4) = "B", "S", "B")
                Dim bTaken As Boolean = OrderBook.Take(OrderBook.Levels(arrTrade(1), strSide, 10).Where(Function(l) l.Price > 0).ToList(), strSide, Num(arrTrade(2)), Num(arrTrade(3)))
                SyncLock setSent
                    setSent.Add(String.Join(";", arrTrade))
                End SyncLock
                Broadcast(If(bSet, LeLine(dictSymbols(arrTrade(1)), dictDay(arrTrade(1)), arrTrade, dictMarketValue), TfexLine(dictSeries(arrTrade(1)), dictDay(arrTrade(1)), arrTrade)))
                If bTaken Then
                    ' The book as the trades sent have left it, which every reply gives (OrderBook.Levels).
                    Dim lstBook As List(Of OrderBook.Level) = OrderBook.Levels(arrTrade(1), strSide, 10).Where(Function(l) l.Price > 0).ToList()
                    Broadcast(If(bSet, SetBookLine(dictSymbols(arrTrade(1)), strSide, lstBook, arrTrade(0)), TfexBookLine(arrTrade(1), strSide, lstBook, arrTrade(0))))
                End If
                For Each strLine As String In If(bSet, SetMarketLines(dictSymbols(arrTrade(1)), arrTrade), TfexMarketLines(dictSeries(arrTrade(1))))
                    Broadcast(strLine)
                Next
            Next
            DaySent = bRunning
        End If
    End Sub

    ''' <summary>Whether this feed has sent a trade (a row of trades.txt or tfex_trades.txt).</summary>
    Public Function Sent(ByVal arrTrade As String()) As Boolean
        SyncLock setSent
            Return setSent.Contains(String.Join(";", arrTrade))
        End SyncLock
    End Function

    ''' <summary>
    ''' Today's special trades (special_trades.txt, 0 days ago) as Time;Symbol;Price;Volume;Board;ConfirmNo;
    ''' in a reply, those this feed has sent (all of them with no feed).
    ''' </summary>
    Friend Shared Function SpecialTrades() As List(Of String())
        Dim lst As List(Of String()) = DataStore.Rows("special_trades.txt").Where(Function(r) r(0) = "0").Select(Function(r) {r(1), r(4), r(5), r(6), r(3), r(2)}).ToList()
        Return If(Current Is Nothing, lst, lst.FindAll(AddressOf Current.Sent))
    End Function

    ''' <summary>
    ''' Sends a special trade as 016 SET_PD: confirm no, secnum, volume (shares, as 058 and 059 divide it
    ''' by the board lot), price, board (B = big lot), time; then prev close (count-3), board lot (-2)
    ''' and symbol (-1), as 004 and 064 read them.
    ''' </summary>
    Private Sub SendSpecialTrade(ByVal arrSymbol As String(), ByVal arrSpecial As String())
        SyncLock setSent
            setSent.Add(String.Join(";", arrSpecial))
        End SyncLock
        Broadcast("PD," & String.Join(";", {arrSpecial(5), arrSymbol(1), arrSpecial(3), arrSpecial(2), arrSpecial(4), arrSpecial(0), arrSymbol(5), arrSymbol(4), arrSymbol(0)}))
    End Sub

    ''' <summary>
    ''' The market lines after a trade of a SET or mai symbol (none for the foreign board): IU (SET)
    ''' or MIU (mai), the market's figures as Cmd 0161 gives them (with the SET50 and SET100 levels,
    ''' and the volumes of its advancing, declining and unchanged stocks, Market.Quotes) at the
    ''' trade's time; IV and IVV (mai: IM and IVM), its market's industries as SI and SIV give the
    ''' sectors; then, for a SET symbol, IS (IndexLines), SI (the level of each SET sector of
    ''' indexes.txt, by its No) and SIV (each sector's "name#volume#value#volume#value", its day and
    ''' what this trade added), as Cmd 0163 works out a sector's day (GroupDays).
    ''' </summary>
    Private Shared Function SetMarketLines(ByVal arrSymbol As String(), ByVal arrTrade As String()) As List(Of String)
        Dim lst As New List(Of String)
        Dim strMarket As String = arrSymbol(2)
        If strMarket <> "SET" AndAlso strMarket <> "mai" Then Return lst
        ' name;index;chg;%chg;high;low;volume;value;trades;advances;declines;unchanged;time
        Dim arrRows As String()() = CmdTable.Run("", "0161", strMarket & ";SET50;SET100").Split("|"c).Select(Function(r) r.Split(";"c)).ToArray()
        Dim a As String() = arrRows(0)
        Dim lstQuotes As List(Of Market.Quote) = Market.Quotes()
        ' SET_IU / SET_MIU: index, change, %change, value, trades, volume, up/down/unchanged volume,
        ' advances, declines, unchanged, SET50, market (instrument type), filler, time, (IU: SET100,) high, low.
        Dim lstFields As New List(Of String) From {a(1), a(2), a(3), a(7), a(8), a(6)}
        lstFields.AddRange(SignVolumes(lstQuotes.Where(Function(q) q.Market = strMarket)))
        lstFields.AddRange({a(9), a(10), a(11), arrRows(1)(1), arrSymbol(3), "", arrTrade(0)})
        If strMarket = "SET" Then lstFields.Add(arrRows(2)(1))
        lstFields.AddRange({a(4), a(5)})
        lst.Add(If(strMarket = "SET", "IU,", "MIU,") & String.Join(";", lstFields))
        Dim strDate As String = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' SET_IV / SET_IM: market (instrument type), two fillers, time, date, industries 1-8.
        Dim arrIndustries(7) As String
        Dim strIndustries As String = GroupDays("I", arrSymbol, arrTrade, arrIndustries)
        lst.Add(If(strMarket = "SET", "IV,", "IM,") & String.Join(";", {arrSymbol(3), "", "", arrTrade(0), strDate}.Concat(arrIndustries)))
        lst.Add(If(strMarket = "SET", "IVV,", "IVM,") & strIndustries & ";" & strDate & ";" & arrTrade(0))
        If strMarket <> "SET" Then Return lst
        lst.AddRange(IndexLines(arrSymbol(0), arrTrade(0), lstQuotes))

        Dim arrLevels(33) As String
        Dim strSectors As String = GroupDays("S", arrSymbol, arrTrade, arrLevels)
        lst.Add("SI," & String.Join(";", arrLevels) & ";" & arrTrade(0) & ";" & strDate)
        lst.Add("SIV," & strSectors & ";" & strDate & ";" & arrTrade(0))
        Return lst
    End Function

    ''' <summary>
    ''' The sectors (strKind "S") or industries ("I") of the traded symbol's market in indexes.txt:
    ''' each one's level in arrLevels by its No ("0" for a No with none), and the return value, their
    ''' "name#volume#value#volume#value" entries joined by ":" (the day, as Cmd 0163 works it out,
    ''' and what this trade added).
    ''' </summary>
    Private Shared Function GroupDays(ByVal strKind As String, ByVal arrSymbol As String(), ByVal arrTrade As String(), ByVal arrLevels As String()) As String
        Dim lstValues As New List(Of String)
        For i As Integer = 0 To arrLevels.Length - 1
            arrLevels(i) = "0"
        Next
        ' Name;Kind;Market;No;Listed members;Prev close
        For Each arrIndex As String() In DataStore.Rows("indexes.txt").Where(Function(r) r(1) = strKind AndAlso r(2) = arrSymbol(2))
            ' prev;index;volume;value;time
            Dim arrDay As String() = Cmd0163.Day(arrIndex).Split(";"c)
            Dim intNo As Integer = CInt(arrIndex(3))
            ' The symbol's industry (7) or sector (8).
            Dim bTraded As Boolean = arrIndex(0) = arrSymbol(If(strKind = "I", 7, 8))
            arrLevels(intNo - 1) = arrDay(1)
            While lstValues.Count < intNo
                lstValues.Add("")
            End While
            lstValues(intNo - 1) = String.Join("#", {arrIndex(0), arrDay(2), arrDay(3), If(bTraded, arrTrade(3), "0"), If(bTraded, Fmt(Num(arrTrade(2)) * Num(arrTrade(3)), "0"), "0")})
        Next
        Return String.Join(":", lstValues)
    End Function

    ''' <summary>
    ''' The IS lines after a trade of a SET symbol: one for each index of index_members.txt that holds
    ''' the symbol and has a level (a row of indices.txt), by its group number, with the figures that Cmd
    ''' 0161 gives it (its members' day, Quotes.IndexDay) as the IU line gives the SET's.
    ''' </summary>
    Private Shared Function IndexLines(ByVal strSymbol As String, ByVal strTime As String, ByVal lstQuotes As List(Of Market.Quote)) As List(Of String)
        Dim lst As New List(Of String)
        Dim dictLevels As Dictionary(Of String, String()) = Quotes.ByFirstField("indices.txt")
        ' Index;Symbols;Group
        Dim lstIndexes As List(Of String()) = DataStore.Rows("index_members.txt").Where(Function(r) dictLevels.ContainsKey(Quotes.Key(r(0))) AndAlso r(1).Split(","c).Contains(strSymbol)).ToList()
        If lstIndexes.Count = 0 Then Return lst
        Dim arrRows As String() = CmdTable.Run("", "0161", String.Join(";", lstIndexes.Select(Function(r) r(0)))).Split("|"c)
        For i As Integer = 0 To lstIndexes.Count - 1
            ' name;index;chg;%chg;high;low;volume;value;trades;advances;declines;unchanged;time
            Dim a As String() = arrRows(i).Split(";"c)
            Dim setMembers As New HashSet(Of String)(lstIndexes(i)(1).Split(","c))
            ' SET_IS: market (A), time, type (A), group, filler, index, change, %change, trades, volume,
            ' value, up/down/unchanged volume, advances, declines, unchanged, high, low.
            lst.Add("IS," & String.Join(";", {"A", strTime, "A", lstIndexes(i)(2), "", a(1), a(2), a(3), a(8), a(6), a(7)}.
                Concat(SignVolumes(lstQuotes.Where(Function(q) setMembers.Contains(q.Symbol)))).Concat({a(9), a(10), a(11), a(4), a(5)})))
        Next
        Return lst
    End Function

    ''' <summary>The volume of the traded ones of these quotes that are up, down and unchanged on their previous close.</summary>
    Private Shared Function SignVolumes(ByVal lstQuotes As IEnumerable(Of Market.Quote)) As String()
        Dim lstTraded As List(Of Market.Quote) = lstQuotes.Where(Function(q) q.Last <> 0).ToList()
        Return {1, -1, 0}.Select(Function(intSign) Fmt(lstTraded.Where(Function(q) Math.Sign(q.Last - q.Prev) = intSign).Sum(Function(q) q.Volume), "0")).ToArray()
    End Function

    ''' <summary>
    ''' The 38 lines after a trade of a TFEX series: its class's deals and volume so far, then the
    ''' whole market's (no class: the classes summed, as the program sums them), from Cmd 0162.
    ''' </summary>
    Private Shared Function TfexMarketLines(ByVal arrSeries As String()) As List(Of String)
        ' marketId;classId;status;deals;volume;openInterest;time
        Dim arrRows As String()() = CmdTable.Run("", "0162", "").Split("|"c).Select(Function(r) r.Split(";"c)).ToArray()
        Dim a As String() = arrRows.First(Function(r) r(1) = arrSeries(1))
        ' TFEX_38: class, time, deals, volume.
        Return New List(Of String) From {"38," & String.Join(";", a(1), a(6), a(3), a(4)),
            "38,;" & String.Join(";", arrRows.Max(Function(r) r(6)), Fmt(arrRows.Sum(Function(r) Num(r(3))), "0"), Fmt(arrRows.Sum(Function(r) Num(r(4))), "0"))}
    End Function

    ''' <summary>Level i of a side as "price;volume" (the volume in units of dblLot), "0;0" past the last level.</summary>
    Private Shared Function Level(ByVal lstLevels As List(Of OrderBook.Level), ByVal i As Integer, ByVal dblLot As Double) As String
        If i >= lstLevels.Count Then Return "0;0"
        Return Fmt(lstLevels(i).Price) & ";" & Fmt(lstLevels(i).Volume / dblLot, "0")
    End Function

    ''' <summary>016 SET_TPS (offers) or SET_TPB (bids): symbol, levels 1-3, secnum, time, levels 4-10; volumes in board lots.</summary>
    Private Shared Function SetBookLine(ByVal arrSymbol As String(), ByVal strSide As String, ByVal lstLevels As List(Of OrderBook.Level), ByVal strTime As String) As String
        Dim dblLot As Double = Num(arrSymbol(4))
        Dim lst As New List(Of String) From {arrSymbol(0), Level(lstLevels, 0, dblLot), Level(lstLevels, 1, dblLot), Level(lstLevels, 2, dblLot), arrSymbol(1), strTime}
        For i As Integer = 3 To 9
            lst.Add(Level(lstLevels, i, dblLot))
        Next
        Return If(strSide = "S", "TPS,", "TPB,") & String.Join(";", lst)
    End Function

    ''' <summary>016 TFEX_3P: series, side (S offers, B bids), levels 1-3, time, levels 4-5; volumes in contracts.</summary>
    Private Shared Function TfexBookLine(ByVal strSeries As String, ByVal strSide As String, ByVal lstLevels As List(Of OrderBook.Level), ByVal strTime As String) As String
        Return "3P," & String.Join(";", {strSeries, strSide, Level(lstLevels, 0, 1), Level(lstLevels, 1, 1), Level(lstLevels, 2, 1), strTime, Level(lstLevels, 3, 1), Level(lstLevels, 4, 1)})
    End Function

    ''' <summary>
    ''' The 17 fields of 016 TFEX_3S (values = price x contracts x multiplier, as Cmd 038), then the
    ''' fields that the clients count back from the end: open interest (count-4, tfex_book.txt, as
    ''' Cmd 038), prior settlement (-3), ceiling (-2) and floor (-1), 30% off the prior settlement.
    ''' </summary>
    Private Shared Function TfexLine(ByVal arrSeries As String(), ByVal d As OrderBook.DayStats, ByVal arrTrade As String()) As String
        Dim dblPrice As Double = Num(arrTrade(2)), dblVolume As Double = Num(arrTrade(3))
        Dim dblMultiplier As Double = Num(arrSeries(4)), dblPrev As Double = Num(arrSeries(5))
        d.Add(dblPrice, dblVolume, dblVolume * dblPrice * dblMultiplier, arrTrade(4), arrTrade(0))
        Return "3S," & String.Join(";", {arrSeries(0), arrTrade(0), Fmt(d.Open), Fmt(d.High), Fmt(d.Low), Fmt(dblPrice), Fmt(dblVolume, "0"),
            Fmt(dblVolume * dblPrice * dblMultiplier), Fmt(d.Volume, "0"), Fmt(d.Value), Fmt(dblPrice - dblPrev), arrTrade(4),
            Fmt(d.BuyVolume, "0"), Fmt(d.SellVolume, "0"), Fmt(d.BuyValue), Fmt(d.SellValue), Fmt(d.Value / d.Volume / dblMultiplier, "0.0000"),
            If(OrderBook.Row("tfex_book.txt", arrSeries(0)), {"", "", "", "", "", "0"})(5), Fmt(dblPrev), Fmt(Math.Round(dblPrev * 1.3, 2)), Fmt(Math.Round(dblPrev * 0.7, 2))})
    End Function

    Private Shared ReadOnly dictAverages As Dictionary(Of String, Market.Quote) = Market.Quotes().ToDictionary(Function(q) q.Symbol)

    ''' <summary>
    ''' The 38 fields of 016 SET_LE (CompVol, AvgVol5 and AvgVal5 from the five-day averages; %Mkt
    ''' the symbol's share of the value its market has traded so far, and the point impact on its
    ''' market's index, as Cmd 014 gives them), then the fields that the clients count back from the
    ''' end: IPO price (count-7), industry (-6), board lot (-5), instrument type A/S (-4), ceiling
    ''' (-3), floor (-2), sector (-1). Volumes are in board lots, as Message.GetValue scales them;
    ''' values (AccValue, AccBuyVal, AccSellVal) in K฿, as 019, 049, 012, 048, 054, 058 and 059 show
    ''' AccValue under their AccVal(K฿) headers.
    ''' </summary>
    Private Shared Function LeLine(ByVal arrSymbol As String(), ByVal d As OrderBook.DayStats, ByVal arrTrade As String(), ByVal dictMarketValue As Dictionary(Of String, Double)) As String
        Dim dblPrice As Double = Num(arrTrade(2)), dblVolume As Double = Num(arrTrade(3))
        Dim dblLot As Double = Num(arrSymbol(4)), dblPrev As Double = Num(arrSymbol(5))
        d.Add(dblPrice, dblVolume, dblVolume * dblPrice, arrTrade(4), arrTrade(0))
        dictMarketValue(arrSymbol(3)) += dblVolume * dblPrice

        Dim f(44) As String
        For i As Integer = 0 To 44
            f(i) = ""
        Next
        f(0) = arrSymbol(0)
        f(1) = Fmt(dblPrice)
        f(2) = Fmt(d.Volume / dblLot, "0")
        f(3) = Fmt(d.High)
        f(4) = Fmt(d.Low)
        f(5) = Fmt(dblVolume / dblLot, "0")
        f(6) = arrTrade(0)
        f(7) = Fmt(d.Value / 1000)
        f(8) = Fmt(d.Open)
        f(9) = Fmt(dblPrev)
        f(10) = Fmt(dblPrice - dblPrev)
        f(11) = Fmt((dblPrice - dblPrev) * 100 / dblPrev)
        f(12) = Fmt(d.Value * 100 / dictMarketValue(arrSymbol(3)))
        f(13) = arrSymbol(1)
        ' The day's volume against the five-day average (%), that average in board lots, and the
        ' five-day average value in K฿ (Market, daily.txt).
        Dim oAverages As Market.Quote = dictAverages(arrSymbol(0))
        f(14) = Fmt(d.Volume * 100 / oAverages.AvgVol5)
        f(15) = Fmt(oAverages.AvgVol5 / dblLot, "0")
        f(16) = Fmt(Market.Impact(arrSymbol(0), dblPrice - dblPrev), "0.0000")
        f(17) = Fmt(oAverages.AvgVal5 / 1000)
        f(18) = arrTrade(4)
        f(19) = Fmt(d.BuyVolume / dblLot, "0")
        f(20) = Fmt(d.SellVolume / dblLot, "0")
        f(21) = Fmt(d.BuyValue / 1000)
        f(22) = Fmt(d.SellValue / 1000)
        f(23) = Fmt(d.Value / d.Volume, "0.0000")
        f(33) = arrSymbol(2)
        ' The IPO price is the reference of a stock's first day, when it has no previous close.
        f(38) = If(dblPrev = 0, arrSymbol(6), "0")
        f(39) = arrSymbol(7)
        f(40) = arrSymbol(4)
        f(41) = arrSymbol(3)
        f(42) = Fmt(ToTick(dblPrev * 1.3, False))
        f(43) = Fmt(ToTick(dblPrev * 0.7, True))
        f(44) = arrSymbol(8)
        Return "LE," & String.Join(";", f)
    End Function

    ''' <summary>A price moved onto the SET tick size of its band, down or up.</summary>
    Friend Shared Function ToTick(ByVal dblPrice As Double, ByVal bUp As Boolean) As Double
        Dim dblTick As Double
        Select Case dblPrice
            Case Is < 2 : dblTick = 0.01
            Case Is < 5 : dblTick = 0.02
            Case Is < 10 : dblTick = 0.05
            Case Is < 25 : dblTick = 0.1
            Case Is < 100 : dblTick = 0.25
            Case Is < 200 : dblTick = 0.5
            Case Is < 400 : dblTick = 1
            Case Else : dblTick = 2
        End Select
        Dim dblSteps As Double = Math.Round(dblPrice / dblTick, 6)
        Return If(bUp, Math.Ceiling(dblSteps), Math.Floor(dblSteps)) * dblTick
    End Function

    Friend Shared Function Num(ByVal str As String) As Double
        Return Double.Parse(str, CultureInfo.InvariantCulture)
    End Function

    Friend Shared Function Fmt(ByVal dbl As Double, Optional ByVal strFormat As String = "0.00") As String
        Return dbl.ToString(strFormat, CultureInfo.InvariantCulture)
    End Function

End Class
