Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' Cmd 0058 (Trade Report Summary) answers today's special trades only once the
''' feed has sent them as PD lines, as Cmd 005's field 28 counts them; earlier days' in full.
''' </summary>
Public Class TradeReportSummaryReplyTests

    <Fact>
    Public Sub TodaysSpecialTradesAreAnsweredOnceTheFeedHasSentThem()
        Using oDay As New ServerFixture(False)
            ' special_trades.txt: six trades today (10:12:30 to 16:45:00); before the day opens none is sent.
            Assert.Equal("", oDay.NewService().ReturnValue("USER", "0058", "ALL|1|30").Split("#"c)(1))
            ' Yesterday's two and the day before's one stay in the five days.
            Assert.Equal({"900101", "900201", "900202"}, oDay.NewService().ReturnValue("USER", "0058", "ALL|5|30").Split("#"c)(1).Split("|"c).Select(Function(r) r.Split(";"c)(4)).ToArray())
            Using oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
                TradeOnceAndDataAgreementTests.FeedLines(oClient)
            End Using
            Assert.Equal({"900301", "900302", "900303", "900304", "900305", "900306"}, oDay.NewService().ReturnValue("USER", "0058", "ALL|1|30").Split("#"c)(1).Split("|"c).Select(Function(r) r.Split(";"c)(4)).ToArray())
        End Using
    End Sub

End Class
