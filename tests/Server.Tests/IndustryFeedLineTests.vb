Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

''' <summary>
''' After each trade the feed sends IV and IVV (mai: IM and IVM), each industry's
''' level at field No + 4 and its "name#volume#value" at entry No, as Cmd 0163 works out its day.
''' </summary>
<Collection("SmartWS")>
Public Class IndustryFeedLineTests

    <Fact>
    Public Sub TheFeedSendsEachIndustrysDayAsCmd0163GivesIt()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            Dim lst As List(Of Message) = TradeOnceAndDataAgreementTests.FeedLines(oClient)
            ' Industry 1 of each market: RESOURC (SET; 213.42, 380,000 shares), TECH (mai).
            For Each arrMarket As String() In {({"SET", "IV", "IVV"}), ({"mai", "IM", "IVM"})}
                ' name;no;prev;index;volume;value;time
                Dim a As String() = oDay.NewService().ReturnValue("USER", "0163", arrMarket(0)).Split("|"c)(0).Split(";"c)
                Assert.Equal(a(3), lst.Last(Function(m) m.MsgType = arrMarket(1)).GetValue(Message.SET_IV.IDX_G1))
                Assert.Equal({a(0), a(4), a(5)}, lst.Last(Function(m) m.MsgType = arrMarket(2)).GetValue(Message.SET_IVV.IndustryValues).Split(":"c)(0).Split("#"c).Take(3).ToArray())
            Next
        End Using
    End Sub

End Class
