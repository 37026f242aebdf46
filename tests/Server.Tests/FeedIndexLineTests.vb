Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

''' <summary>
''' After each member trade the feed sends an IS line for each index the symbol
''' belongs to, with MarketID "A" and the index's group number (95 SET50, 90 SET100) in SectorNo,
''' carrying the figures that Market Info (Cmd 0161) gives the index.
''' </summary>
<Collection("SmartWS")>
Public Class FeedIndexLineTests

    <Fact>
    Public Sub TheFeedSendsIsLinesForTheIndicesOfTheTradedSymbol()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            Dim lst As List(Of Message) = TradeOnceAndDataAgreementTests.FeedLines(oClient)
            ' DELTA is in SET100, sSET and SETTHSI, not in SET50: its trade is followed by their IS lines alone.
            Dim intDelta As Integer = lst.FindIndex(Function(m) m.MsgType = "LE" AndAlso m.GetValue(Message.SET_LE.Share) = "DELTA")
            Dim intNext As Integer = lst.FindIndex(intDelta + 1, Function(m) m.MsgType = "LE")
            Assert.Equal({"90", "89", "86"}, lst.GetRange(intDelta, intNext - intDelta).Where(Function(m) m.MsgType = "IS").Select(Function(m) m.GetValue(Message.SET_IS.SectorNo)))
            ' The last IS of each index: its level, change, %change, high, low, volume, value, trades,
            ' advances, declines and unchanged as Cmd 0161 gives them.
            Dim arrRows As String()() = oDay.NewService().ReturnValue("USER", "0161", "SET50;SET100").Split("|"c).Select(Function(r) r.Split(";"c)).ToArray()
            For Each arrGroup As String() In {New String() {"95", "0"}, New String() {"90", "1"}}
                Dim o As Message = lst.Last(Function(m) m.MsgType = "IS" AndAlso m.GetValue(Message.SET_IS.SectorNo) = arrGroup(0))
                Dim a As String() = arrRows(CInt(arrGroup(1)))
                Assert.Equal({"A", a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11)},
                             {o.GetValue(Message.SET_IS.MarketID), o.GetValue(Message.SET_IS.Index), o.GetValue(Message.SET_IS.Change), o.GetValue(Message.SET_IS.PercentChange),
                              o.GetValue(Message.SET_IS.High), o.GetValue(Message.SET_IS.Low), o.GetValue(Message.SET_IS.TotSharesTraded), o.GetValue(Message.SET_IS.VTotValTraded),
                              o.GetValue(Message.SET_IS.TotTrades), o.GetValue(Message.SET_IS.Advances), o.GetValue(Message.SET_IS.Declines), o.GetValue(Message.SET_IS.NoChg)})
            Next
            Assert.Equal("876.24", arrRows(0)(1))
        End Using
    End Sub

End Class
