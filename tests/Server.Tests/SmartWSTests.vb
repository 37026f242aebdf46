' Each test asks the shared "SmartWS" server, whose day is already over, through a new proxy as
' user "USER", and checks the reply the way a client window reads it. Cmd 200's date is parsed
' with CDate, Cmd 0046 is called asynchronously and split into class and market rows, and an
' unlisted code must give WS_ERROR. The feed test instead starts its own server and connects to
' its realtime port, which opens that server's day, so it reads the LE lines while the trades are
' still being sent.
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef
Imports Xunit

<Collection("SmartWS")>
Public Class SmartWSTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub Cmd200AnswersTheServerDateThatNewsReadsWithCDate()
        Dim strDate As String = oFixture.NewService().ReturnValue("USER", "200", "")
        ' Only the date part is compared, so a time of day in the reply does not fail the test.
        Assert.Equal(Date.Today, CDate(strDate).Date)
    End Sub

    <Fact>
    Public Sub Cmd0046GivesEachTfexClassAndMarketItsSessionStatus()
        ' Called and parsed as 050 wcPriceTfexMultiPages does: async, "|" rows, "C"/"M";id;status.
        Dim oService As Service = oFixture.NewService()
        Dim strReply As String = Nothing
        ' The completion handler runs on another thread; Wait gives False after 10 seconds without
        ' Set, and the assert then fails before strReply is read.
        Dim oDone As New ManualResetEventSlim()
        AddHandler oService.ReturnValueCompleted, Sub(sender, e)
                                                      strReply = e.Result
                                                      oDone.Set()
                                                  End Sub
        oService.ReturnValueAsync("USER", "0046", "")
        Assert.True(oDone.Wait(10000))

        Dim dictClassId As New Dictionary(Of String, String)
        Dim dictMarketId As New Dictionary(Of String, String)
        ' Rows that start with neither "C" nor "M" are skipped, while Add throws on a repeated id,
        ' so a class or market sent twice fails the test.
        For Each strRow As String In Split(strReply, "|")
            Dim arr As String() = Split(strRow.Trim, ";")
            If arr(0) = "C" Then dictClassId.Add(arr(1), arr(2))
            If arr(0) = "M" Then dictMarketId.Add(arr(1), arr(2))
        Next
        Assert.Equal({"TXIF", "TXIO", "TXSF", "TXMF", "TXCF"}, dictClassId.Keys.ToArray())
        Assert.Equal({"TXI", "TXS", "TXM", "TXC"}, dictMarketId.Keys.ToArray())
        Assert.DoesNotContain("", dictClassId.Values)
        ' Classes and markets on the same schedule are in the same session.
        Assert.Equal(dictMarketId("TXI"), dictClassId("TXIF"))
        Assert.Equal(dictMarketId("TXS"), dictClassId("TXSF"))
    End Sub

    <Fact>
    Public Sub UnknownCmdAnswersWsErrorAndCodesAreExact()
        ' "046" is not "0046".
        Assert.StartsWith("WS_ERROR", oFixture.NewService().ReturnValue("USER", "046", ""))
    End Sub

    <Fact>
    Public Sub RealtimePortSendsLeLinesWithTheTrailingFields()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            ' With this timeout, ReadLine throws after 10 seconds without a line instead of
            ' blocking the test.
            oClient.ReceiveTimeout = 10000
            ' The first LE line (TFEX trades and bid/offer changes come between them).
            Dim oReader As New StreamReader(oClient.GetStream())
            Dim strLine As String = oReader.ReadLine()
            While Not strLine.StartsWith("LE,")
                strLine = oReader.ReadLine()
            End While
            Dim oMsg As New Message
            oMsg.DataInMsg(strLine)
            Assert.Equal("LE", oMsg.MsgType)
            Dim n As Integer = oMsg.GetFieldCount()
            Dim dblPrice As Double = CDbl(oMsg.GetValue(Message.SET_LE.ExcPrice))
            ' Assert.InRange takes the low bound first, so field n-2 must be at most the trade
            ' price and field n-3 at least it.
            Assert.InRange(dblPrice, CDbl(oMsg.GetValue(n - 2)), CDbl(oMsg.GetValue(n - 3)))
            Assert.Contains(oMsg.GetValue(n - 4), {"A", "S"})
            Assert.Equal("100", oMsg.GetValue(n - 5))
        End Using
    End Sub

End Class
