Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

''' <summary>
''' Today's special trades come on the feed as PD lines at their times, and Cmd 005
''' gives a symbol's big lots of the day so far (field 28, BigLot of 058 and 059).
''' </summary>
Public Class BigLotPdLineTests

    <Fact>
    Public Sub TodaysBigLotsComeAsPdLinesAtTheirTimesAndTheQuoteCountsThemSoFar()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            ' special_trades.txt: PTT's big lots today are 1,500,000 (10:12:30) and 1,000,000 (11:15:20), after the trades.
            Assert.Equal("0", oDay.NewService().ReturnValue("USER", "005", "PTT").Split(";"c)(28))
            Dim lstLines As List(Of Message) = TradeOnceAndDataAgreementTests.FeedLines(oClient)
            Dim lstPd As List(Of Message) = lstLines.SkipWhile(Function(m) m.MsgType <> "PD").ToList()
            Assert.Equal({"10:12:30", "10:40:05", "11:15:20", "11:30:00", "14:50:12", "16:45:00"}, lstPd.Select(Function(m) m.GetValue(Message.SET_PD.LastUpdated)).ToArray())
            ' PTT's (secnum 1101) as 058 reads them: side B, volume in shares.
            Assert.Equal({"B;1500000", "B;1000000"}, lstPd.Where(Function(m) m.GetValue(Message.SET_PD.Secnum) = "1101").Select(Function(m) m.GetValue(Message.SET_PD.Side) & ";" & m.GetValue(Message.SET_PD.Volume)).ToArray())
            ' 2,500,000 shares in board lots of 100.
            Assert.Equal("25000", oDay.NewService().ReturnValue("USER", "005", "PTT").Split(";"c)(28))
        End Using
    End Sub

End Class
