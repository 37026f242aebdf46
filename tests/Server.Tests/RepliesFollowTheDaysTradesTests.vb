Imports System.Globalization
Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

''' <summary>
''' The stand-in's replies and lines follow the day's trades: the book the
''' feed leaves, the open, TFEX last and volume, today's chart bar, a time before the first trade,
''' the SET100 level, readable group colours and the index, sector and TFEX market lines.
''' </summary>
<Collection("SmartWS")>
Public Class RepliesFollowTheDaysTradesTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Reply(ByVal strCmd As String, ByVal strParam As String, Optional ByVal oServer As ServerFixture = Nothing) As String
        Return If(oServer, oFixture).NewService().ReturnValue("USER", strCmd, strParam)
    End Function

    <Fact>
    Public Sub TheRepliesGiveTheBookAsTheDaysTradesLeftIt()
        ' PTT: a sell of 60,000 at 34.25 and a buy of 200,000 at 34.75 took 1,520,000 to 1,460,000
        ' and 2,210,000 to 2,010,000 (Cmd 004, board lots); S50Z26: a buy of 85 at 864.2 took the
        ' 52 at 863.9 and 33 of 80 at 864.0 (Cmd 070).
        Dim arrPtt As String() = Reply("004", "PTT").Split(";"c)
        Assert.Equal({14600.0, 20100.0}, {CDbl(arrPtt(7)), CDbl(arrPtt(10))})
        Dim arrSeries As String() = Reply("070", "S50Z26").Split(";"c)
        Assert.Equal({864.0, 47.0}, {CDbl(arrSeries(8)), CDbl(arrSeries(9))})
    End Sub

    <Fact>
    Public Sub TheQuoteGivesTheDaysOpenAsOpen1()
        ' 058 and 059 read Open1 at field 85; PTT opened at 34.50.
        Assert.Equal(34.5, CDbl(Reply("005", "PTT").Split(";"c)(85)))
    End Sub

    <Fact>
    Public Sub TfexPortfolioAndFuturesAnalysisTakeTheDaysTrades()
        ' S50Z26 last traded 863.8 on 862.3; 120 + 85 + 140 contracts today.
        Assert.Equal({"863.8", "1.5"}, Reply("047", "S50Z26").Split(";"c).Take(2).ToArray())
        Dim arr As String() = Reply("097", "S50Z26").Split(";"c)
        Assert.Equal({"863.8", "345"}, {arr(1), arr(8)})
    End Sub

    <Fact>
    Public Sub TheDailyChartEndsWithTodaysBar()
        ' PTT today: 34.50, 34.75, 34.25, 34.75 and 380,000 shares (3,800 board lots).
        Dim strBars As String = Reply("0056", "PTT|3|1||").Split("#"c)(0)
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & ",34.50,34.75,34.25,34.75,3800,13145000", strBars.Split("|"c).Last())
    End Sub

    <Fact>
    Public Sub HighLowGivesATimeBeforeTheFirstTrade()
        ' No client has connected: the day has not opened. 067 clsSymbol.Time reads it with CDate.
        Using oDay As New ServerFixture(False)
            Assert.Equal("00:00:00", Reply("019", "PTT", oDay).Split(";"c)(8))
        End Using
    End Sub

    <Fact>
    Public Sub MarketInfoHasTheSet100Level()
        Assert.NotEqual(0.0, CDbl(Reply("0161", "SET100").Split(";"c)(1)))
    End Sub

    <Fact>
    Public Sub ProbabilityGroupColoursLetTheFiguresRead()
        ' Up, unchanged and down figures (green, yellow, red) on each group's row colour: contrast 3:1 at least.
        Dim arrFeature As String() = SmartWS.DataStore.Rows("features.txt").Find(Function(r) r(0) = "ProbabilityAnalysis")
        Dim fnLuminance = Function(c As Color) {c.R, c.G, c.B}.Select(Function(b) If(b / 255 <= 0.03928, b / 255 / 12.92, ((b / 255 + 0.055) / 1.055) ^ 2.4)).Zip({0.2126, 0.7152, 0.0722}, Function(v, w) v * w).Sum()
        For Each strOption As String In arrFeature.Where(Function(f) f.Contains("_OPTION="))
            Dim clrRow As Color = ColorTranslator.FromHtml(strOption.Split("="c)(1).Split({"&59"}, StringSplitOptions.None)(1))
            For Each clrFigure As Color In {Color.Lime, Color.Yellow, Color.Red}
                Assert.InRange((fnLuminance(clrFigure) + 0.05) / (fnLuminance(clrRow) + 0.05), 3.0, 21.0)
            Next
        Next
    End Sub

    <Fact>
    Public Sub TheFeedSendsTheIndexSectorAndTfexLinesThatTheTradesMove()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            Dim lst As List(Of Message) = TradeOnceAndDataAgreementTests.FeedLines(oClient)
            ' The last IU and MIU carry the day's value as Market Info (Cmd 0161) gives it.
            Dim arrMarket As String()() = Reply("0161", "SET;MAI", oDay).Split("|"c).Select(Function(r) r.Split(";"c)).ToArray()
            Assert.Equal(arrMarket(0)(7), lst.Last(Function(m) m.MsgType = "IU").GetValue(Message.SET_IU.VTotValTraded))
            Assert.Equal(arrMarket(1)(7), lst.Last(Function(m) m.MsgType = "MIU").GetValue(Message.SET_MIU.VTotValTraded))
            ' ENERG (sector 1), PTT alone, 20,512.30 moved to 34.75 / 34.25, its volume 380,000.
            Assert.Equal(Math.Round(20512.3 * 34.75 / 34.25, 2), CDbl(lst.Last(Function(m) m.MsgType = "SI").GetValue(0)))
            Assert.Equal("380000", lst.Last(Function(m) m.MsgType = "SIV").GetValue(Message.SET_SIV.SectorValues).Split(":"c)(0).Split("#"c)(1))
            ' The whole TFEX market (no class): 9 deals.
            Assert.Equal("9", lst.Last(Function(m) m.MsgType = "38" AndAlso m.GetValue(Message.TFEX_38.InstrumentClassID) = "").GetValue(Message.TFEX_38.TotalDeal))
        End Using
    End Sub

End Class
