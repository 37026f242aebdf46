Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

''' <summary>
''' A trade reaches a window once (in the loaded day or from the feed), and the stand-in's
''' replies agree with its own data files, each called as its window calls it.
''' </summary>
<Collection("SmartWS")>
Public Class TradeOnceAndDataAgreementTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Reply(ByVal strCmd As String, ByVal strParam As String, Optional ByVal oServer As ServerFixture = Nothing) As String
        Return If(oServer, oFixture).NewService().ReturnValue("USER", strCmd, strParam)
    End Function

    ''' <summary>The lines of a day's feed until it has been quiet for 3 s (at most 60 s) or closed.</summary>
    Friend Shared Function FeedLines(ByVal oClient As TcpClient) As List(Of Message)
        Dim lst As New List(Of Message)
        oClient.ReceiveTimeout = 3000
        Dim oReader As New StreamReader(oClient.GetStream())
        Dim dtmUntil As Date = Date.Now.AddSeconds(60)
        Try
            Dim strLine As String = oReader.ReadLine()
            While strLine IsNot Nothing AndAlso Date.Now < dtmUntil
                Dim oMsg As New Message
                oMsg.DataInMsg(strLine)
                lst.Add(oMsg)
                strLine = oReader.ReadLine()
            End While
        Catch ex As IOException
        End Try
        Return lst
    End Function

    <Fact>
    Public Sub ATradeIsInTheLoadedDayOrOnTheFeedOnce()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            ' PTT's first trade (10:00:05) comes after the morning's TFEX trades: none loaded yet.
            Assert.Equal(0.0, CDbl(Reply("014", "PTT", oDay).Split(";"c)(9)))
            ' Its three trades of trades.txt (380,000 shares) come on the feed once, then the day is loaded.
            Dim lstPtt As List(Of Message) = FeedLines(oClient).Where(Function(m) m.MsgType = "LE" AndAlso m.GetValue(Message.SET_LE.Share) = "PTT").ToList()
            Assert.Equal({"10:00:05", "10:01:40", "10:05:30"}, lstPtt.Select(Function(m) m.GetValue(Message.SET_LE.StockLastSaleTime)).ToArray())
            Assert.Equal(380000.0, CDbl(Reply("014", "PTT", oDay).Split(";"c)(9)))
        End Using
    End Sub

    <Fact>
    Public Sub TheFeedSendsNoIpoPriceForAStockWithAPreviousClose()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            oClient.ReceiveTimeout = 30000
            Dim oReader As New StreamReader(oClient.GetStream())
            Dim oMsg As New Message
            While oMsg.MsgType <> "LE"
                oMsg = New Message
                oMsg.DataInMsg(oReader.ReadLine())
            End While
            ' 049 reads the IPO price at count-7 and colours against it in place of the previous close.
            Assert.Equal(0.0, CDbl(oMsg.GetValue(oMsg.GetFieldCount() - 7)))
        End Using
    End Sub

    <Fact>
    Public Sub BetaSeriesEndWithTodaysValueThatTheLiveLinesMove()
        ' 009 asks from a start date to today; PTT last 34.75 (trades.txt) on 34.25, and RESOURC,
        ' PTT's industry of PTT alone, 210.35 moved with it.
        Dim strToday As String = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim arrParts As String() = Reply("1003", "PTT|" & Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "|" & strToday).Split("|"c)
        Assert.EndsWith("#" & strToday & ";34.75", arrParts(0))
        Assert.EndsWith("#" & strToday & ";" & Math.Round(210.35 * 34.75 / 34.25, 2).ToString("0.00", CultureInfo.InvariantCulture), arrParts(2))
    End Sub

    <Fact>
    Public Sub TfexQuoteCarriesTheOpenInterest()
        ' 058 reads the open interest at field 18; tfex_book.txt: S50Z26 412,350.
        Assert.Equal("412350", Reply("037", "S50Z26").Split(";"c)(18))
    End Sub

    <Fact>
    Public Sub EachSetStockHasItsBook()
        ' orderbook.txt: CPALL 310,000 at 58.50, 275,000 at 58.75, less the day's sell of 22,000 and
        ' buy of 18,000 (trades.txt), in board lots of 100.
        Dim arr As String() = Reply("030", "CPALL").Split(";"c)
        Assert.Equal({58.5, 2880, 58.75, 2570}, {CDbl(arr(1)), CDbl(arr(2)), CDbl(arr(7)), CDbl(arr(8))})
    End Sub

    <Fact>
    Public Sub BuySellTrendScanOfAnIndexTakesItsMembers()
        ' Buyer-led today: PTT, KBANK, ADVANC (SET50) and DELTA (SET100, not SET50).
        Dim fnScan = Function(strType As String) Reply("084", strType & "|0|B|||").Split("#"c).Select(Function(r) New TorneRel.Libraries.EncryptCharacter.EncryptCharacter().Decode(r.Split(";"c)(0))).ToArray()
        Assert.DoesNotContain("DELTA", fnScan("2"))
        Assert.Contains("DELTA", fnScan("3"))
    End Sub

    <Fact>
    Public Sub TheAutoRunFlagIsSaved()
        ' 069 SetGeneralConfigProcess: "userId|flag".
        Assert.Equal("USER|True", Reply("1012", "USER|True"))
    End Sub

    <Fact>
    Public Sub TheAdvancedBoardGivesASetStocksLastTradeTime()
        ' #092_C as 048 asks, column Time (11); trades.txt: PTT's last trade 10:05:30.
        Dim oPack As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = "USER"}
        oPack.UnCompressed = "'PTT'|'2','11'|True"
        oPack.Compressed = Reply("#092_C", oPack.Compressed)
        Assert.Contains("#11;10:05:30", oPack.UnCompressed)
    End Sub

End Class
