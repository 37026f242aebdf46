Imports System.Globalization
Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

''' <summary>
''' The SET, SET50, SET100 and mai levels move with their members' trades, as the
''' sector levels do (the previous close moved as the members' summed price), with the day's high
''' and low, in Cmd 0161, the feed's IU/MIU lines and Cmd 0056's bar of today.
''' </summary>
<Collection("SmartWS")>
Public Class MarketIndexLevelTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Reply(ByVal strCmd As String, ByVal strParam As String, Optional ByVal oServer As ServerFixture = Nothing) As String
        Return If(oServer, oFixture).NewService().ReturnValue("USER", strCmd, strParam)
    End Function

    <Fact>
    Public Sub MarketInfoGivesTheLevelsTheMembersTradesMade()
        ' SET: 1385.42 * 843.75 / 841.75 (its seven stocks' last against their previous closes),
        ' highest 1389.12 after DELTA's 97.00, lowest 1385.83 after PTT's first trade; SET50, SET100, mai likewise.
        Dim arrRows As String()() = Reply("0161", "SET;SET50;SET100;mai").Split("|"c).Select(Function(r) r.Split(";"c)).ToArray()
        Assert.Equal({"1388.71", "3.29", "1389.12", "1385.83", "10:07:20"}, {arrRows(0)(1), arrRows(0)(2), arrRows(0)(4), arrRows(0)(5), arrRows(0)(12)})
        Assert.Equal({"876.24", "1943.23", "346.23"}, {arrRows(1)(1), arrRows(2)(1), arrRows(3)(1)})
    End Sub

    <Fact>
    Public Sub TheFeedsIndexLinesMoveWithTheTrades()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            Dim lst As List(Of Message) = TradeOnceAndDataAgreementTests.FeedLines(oClient)
            ' PTT's first trade put the SET at 1385.83; the last IU gives the day's level, high and low.
            Dim oFirst As Message = lst.First(Function(m) m.MsgType = "IU"), oLast As Message = lst.Last(Function(m) m.MsgType = "IU")
            Assert.Equal({"1385.83", "872.56", "1939.20"}, {oFirst.GetValue(Message.SET_IU.Index), oFirst.GetValue(Message.SET_IU.IdxSET50), oFirst.GetValue(Message.SET_IU.IdxSET100)})
            Assert.Equal({"1388.71", "1389.12", "1385.83"}, {oLast.GetValue(Message.SET_IU.Index), oLast.GetValue(Message.SET_IU.High), oLast.GetValue(Message.SET_IU.Low)})
            Assert.Equal("346.23", lst.Last(Function(m) m.MsgType = "MIU").GetValue(Message.SET_MIU.Index))
        End Using
    End Sub

    <Fact>
    Public Sub TheSetGraphsBarOfTodayHasTheDaysOpenHighLowAndLevel()
        Dim strBars As String = Reply("0056", "SET|3|1||").Split("#"c)(0)
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & ",1385.83,1389.12,1385.83,1388.71,540,25674750", strBars.Split("|"c).Last())
    End Sub

End Class
