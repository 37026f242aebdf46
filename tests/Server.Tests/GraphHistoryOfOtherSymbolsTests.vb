Imports System.Globalization
Imports Xunit

''' <summary>
''' The Graph's history (Cmd 0056, as 056 StockChart.RefreshData asks for it) of a TFEX series, a DR,
''' ETF or warrant and a foreign index, exchange rate or commodity: the days before today, today's bar from the
''' symbol's day, a series' intraday bars, and the symbol type, board lot and multiplier the chart reads. The day is over.
''' </summary>
<Collection("SmartWS")>
Public Class GraphHistoryOfOtherSymbolsTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Reply(ByVal strCmd As String, ByVal strParam As String) As String
        Return oFixture.NewService().ReturnValue("USER", strCmd, strParam)
    End Function

    <Fact>
    Public Sub TheGraphHasTheHistoryOfSeriesWarrantsAndForeignSymbols()
        Dim strToday As String = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim strDayBefore As String = SmartWS.DailyHistory.TradingDates(1)(0).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' S50Z26: the day before closed at its 862.3 settlement on 15,210 contracts; today 120 + 85 + 140 contracts
        ' at 863.5, 864.2 and 863.8, valued x 200; TFEX (2), board lot 1, multiplier 200.
        Dim arrReply As String() = Reply("0056", "S50Z26|3|1||").Split("#"c)
        Dim arrBars As String() = arrReply(0).Split("|"c)
        Assert.Equal({strDayBefore & ",861.7,862.9,858.5,862.3,15210,2620226700", strToday & ",863.50,864.20,863.50,863.80,345,59601800"}, arrBars.Skip(arrBars.Length - 2).ToArray())
        Assert.Equal({"S50Z26", "2", "1", "200"}, {arrReply(1), arrReply(3), arrReply(4), arrReply(5)})
        ' Its five-minute bars: 120 contracts at 09:45, then 85 at 09:50 and 140 at 10:00.
        Assert.Equal(strToday & " 09:45:00,863.50,863.50,863.50,863.50,120,20724000", Reply("0056", "S50Z26|1|5||").Split("#"c)(0).Split("|"c)(0))
        ' AOT-W2: the warrant board's day, 150,000 shares (1,500 board lots) last at 0.72, on its 0.80 prev close; a SET instrument (1).
        arrReply = Reply("0056", "AOT-W2|3|1||").Split("#"c)
        Assert.EndsWith(strDayBefore & ",0.82,0.82,0.79,0.80,1286,102882|" & strToday & ",0.72,0.72,0.72,0.72,1500,108000", arrReply(0))
        Assert.Equal({"3102", "1", "100"}, {arrReply(2), arrReply(3), arrReply(4)})
        ' DJI: closed at indices.txt's 42,110.50 prev the day before; today its open, high, low and last; a foreign index (3).
        arrReply = Reply("0056", "DJI|3|1||").Split("#"c)
        Assert.EndsWith(",42110.50,0,0|" & strToday & ",42120.00,42305.80,41980.25,42250.75,0,0", arrReply(0))
        Assert.Equal("3", arrReply(3))
    End Sub

End Class
