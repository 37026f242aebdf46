Imports System.IO
Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

''' <summary>
''' A SET stock's traded value in the unit its readers show it in, K฿ (the AccVal(K฿)
''' columns of 019, 049, 012, 048, 054 and 058 show the LE lines' AccValue as sent), alike on the
''' live line and in each reply that loads the same row.
''' </summary>
<Collection("SmartWS")>
Public Class TradedValueUnitTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Reply(ByVal strCmd As String, ByVal strParam As String) As String
        Return oFixture.NewService().ReturnValue("USER", strCmd, strParam)
    End Function

    <Fact>
    Public Sub AStocksTradedValueIsInThousandBahtOnTheLiveLineAndInEachReplyThatLoadsItsRow()
        ' ADVANC trades once today (trades.txt): 3,000 shares at 232.00, 696,000 baht.
        Dim strLive As String = Nothing
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            oClient.ReceiveTimeout = 60000
            Dim oReader As New StreamReader(oClient.GetStream())
            While strLive Is Nothing
                Dim oMsg As New Message
                oMsg.DataInMsg(oReader.ReadLine())
                If oMsg.MsgType = "LE" AndAlso oMsg.GetValue(Message.SET_LE.Share) = "ADVANC" Then strLive = oMsg.GetValue(Message.SET_LE.AccValue)
            End While
        End Using
        Assert.Equal(696.0, CDbl(strLive))
        Dim oPack As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = "USER"}
        oPack.UnCompressed = "'ADVANC'|'10'|True"
        oPack.Compressed = Reply("#092_C", oPack.Compressed)
        ' Most Active (012, 019), the SET board (004, 049), Impact Stock (014, 012), the 3 best bid and
        ' offer (005, 058), the advanced board (#092_C, 048), Price & Fundamental (0160, 073), Return
        ' Analysis (0176, 089).
        Dim arrLoaded As String() = {
            Reply("012", "M|7|0||False").Split("#"c)(0).Split("|"c).Select(Function(r) r.Split(";"c)).First(Function(r) New TorneRel.Libraries.EncryptCharacter.EncryptCharacter().Decode(r(0)) = "ADVANC")(10),
            Reply("004", "ADVANC").Split(";"c)(12), Reply("014", "ADVANC").Split(";"c)(10), Reply("005", "ADVANC").Split(";"c)(6),
            oPack.UnCompressed.Split("#"c).First(Function(f) f.StartsWith("10;")).Substring(3), Reply("0160", "ADVANC").Split(";"c)(12),
            Reply("0176", "|ADVANC|1||").Split("#"c)(1).Split(";"c)(5)}
        Assert.Equal(Enumerable.Repeat(696.0, arrLoaded.Length), arrLoaded.Select(Function(s) CDbl(s)))
    End Sub

End Class
