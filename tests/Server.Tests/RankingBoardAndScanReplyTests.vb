Imports System.IO
Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

''' <summary>
''' The stand-in's replies and feed lines that the ranking, board, warrant,
''' trade log and scan windows read, each called as its window calls it and read as it reads it.
''' </summary>
<Collection("SmartWS")>
Public Class RankingBoardAndScanReplyTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Reply(ByVal strCmd As String, ByVal strParam As String) As String
        Return oFixture.NewService().ReturnValue("USER", strCmd, strParam)
    End Function

    ''' <summary>The ";" fields of each "|" row of a ranking reply (the part before "#").</summary>
    Private Function Rows(ByVal strCmd As String, ByVal strParam As String) As String()()
        Return Reply(strCmd, strParam).Split("#"c)(0).Split("|"c).Where(Function(r) r <> "").Select(Function(r) r.Split(";"c)).ToArray()
    End Function

    Private Shared Function Decoded(ByVal arrRows As String()()) As String()
        Return arrRows.Select(Function(r) New TorneRel.Libraries.EncryptCharacter.EncryptCharacter().Decode(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub TheLatestDayOfTheRankingsIsTheDayTheFeedReplays()
        ' 019 steps from index 0 of 0077's days, which it sends as "" and where it takes live lines.
        Assert.Equal("", Reply("0077", "").Split(";"c)(0))
        ' trades.txt against symbols.txt: PTT +1.46 %, KBANK +0.68 %, DELTA +0.52 %, ADVANC +0.43 %.
        Dim arrGainers As String()() = Rows("012", "M|1|0||False|True|False")
        Assert.Equal({"PTT", "KBANK", "DELTA", "ADVANC"}, Decoded(arrGainers))
        Assert.Equal("34.75", arrGainers(0)(1))
        ' The impact ranking ranks by the impact Cmd 014 gives (and the LE lines carry).
        Assert.Equal(Reply("014", "PTT").Split(";"c)(1), Rows("015", "1")(0)(1))
    End Sub

    <Fact>
    Public Sub TheForeignBoardRankingsListTheForeignBoardSymbols()
        Dim strReply As String = Reply("012", "F|6|0||False|True|False")
        Assert.Equal({"KBANK-F", "ADVANC-F"}, Decoded(Rows("012", "F|6|0||False|True|False")))
        ' The suffix 019 tells the foreign board's live lines by.
        Assert.Equal("-F", strReply.Split("#"c)(1))
    End Sub

    <Fact>
    Public Sub TheDwDrAndEtfRankingsRankTheirOwnInstruments()
        ' warrants.txt: the DWs by volume.
        Assert.Equal({"KBANK13C2409A", "DELTA13C2410B", "CPALL13C2408A"}, Decoded(Rows("0111", "1")))
        ' listed_others.txt: the ETFs less the leveraged, inverse and leveraged inverse ones, by volume.
        Assert.Equal({"TDEX", "GLD50"}, Decoded(Rows("0155", "1|false|True|True|True|False")))
    End Sub

    <Fact>
    Public Sub ASwingRowCarriesTheSwingAsTheLiveRowComputesIt()
        ' PTT today: high 34.75, low 34.25, prev 34.25 (wcRanking.SwingSortingAndPictureBox: Chg = high - low, %Chg = Chg / Prev).
        Dim arrRow As String() = Rows("012", "M|11|0||False")(0)
        Assert.Equal({"0.50", (0.5 / 34.25).ToString("0.0000", Globalization.CultureInfo.InvariantCulture)}, {arrRow(2), arrRow(3)})
    End Sub

    <Fact>
    Public Sub TheFeedCarriesOpenInterestAndTheLeImpactAndMarketShare()
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            oClient.ReceiveTimeout = 30000
            Dim oReader As New StreamReader(oClient.GetStream())
            Dim o3S As Message = Nothing, oLE As Message = Nothing
            While o3S Is Nothing OrElse oLE Is Nothing
                Dim oMsg As New Message
                oMsg.DataInMsg(oReader.ReadLine())
                If oMsg.MsgType = "3S" Then o3S = oMsg
                If oMsg.MsgType = "LE" AndAlso CDbl(oMsg.GetValue(Message.SET_LE.Change)) <> 0 AndAlso oMsg.GetValue(Message.SET_LE.MarketCode) = "SET" Then oLE = oMsg
            End While
            ' 019 reads a series' open interest at count-4 (tfex_book.txt, as Cmd 038 gives it).
            Dim strSeries As String = o3S.GetValue(Message.TFEX_3S.Symbol)
            Assert.Equal(Reply("038", strSeries).Split(";"c)(10), o3S.GetValue(o3S.GetFieldCount - 4))
            ' The LE impact is Cmd 014's for the line's change (the impact is in proportion to it).
            Dim strSymbol As String = oLE.GetValue(Message.SET_LE.Share)
            Dim arr014 As String() = Reply("014", strSymbol).Split(";"c)
            Dim dblPerChg As Double = CDbl(arr014(1)) / CDbl(arr014(3))
            Assert.InRange(CDbl(oLE.GetValue(Message.SET_LE.PointChgSET)), dblPerChg * CDbl(oLE.GetValue(Message.SET_LE.Change)) - 0.0001, dblPerChg * CDbl(oLE.GetValue(Message.SET_LE.Change)) + 0.0001)
            Assert.InRange(CDbl(oLE.GetValue(Message.SET_LE.PMkt)), 0.01, 100)
        End Using
    End Sub

    <Fact>
    Public Sub EachTfexOptionHasItsOwnBook()
        ' Price List > TFEX, group TXIO: the six options of tfex_series.txt; best bids as orderbook.txt.
        Dim arrRows As String()() = Reply("038", "S50Z26C875;S50Z26P850;S50Z26C850;S50Z26P875;S50Z26C900;S50Z26P900").Split("|"c).Select(Function(r) r.Split(";"c)).ToArray()
        Assert.Equal({"7.80", "8.50", "20.10", "17.00", "2.40", "36.20"}, arrRows.Select(Function(r) r(5)).ToArray())
    End Sub

    <Fact>
    Public Sub TheAdvancedBoardQuotesDerivativeWarrantsAndTfexSeriesWithTheirBook()
        ' #092_C as 048 asks: symbols, the columns Last (2), Bid1 (18), Off1 (24), packed with the user's key.
        Dim oPack As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = "USER"}
        oPack.UnCompressed = "'KBANK13C2409A','PTT','S50Z26'|'2','18','24'|True"
        oPack.Compressed = oFixture.NewService().ReturnValue("USER", "#092_C", oPack.Compressed)
        Dim arrRows As Dictionary(Of String, String)() = oPack.UnCompressed.Split("|"c).Select(Function(r) r.Split("#"c).ToDictionary(Function(f) f.Split(";"c)(0), Function(f) f.Split(";"c)(1))).ToArray()
        ' warrants.txt's last; the best bid and offer as the day's trades left the book.
        Assert.Equal("0.44", arrRows(0)("2"))
        Assert.Equal({"34.75", "34.50", "34.75"}, {arrRows(1)("2"), arrRows(1)("18"), arrRows(1)("24")})
        Assert.Equal({"863.80", "863.70", "864.00"}, {arrRows(2)("2"), arrRows(2)("18"), arrRows(2)("24")})
    End Sub

    <Fact>
    Public Sub TopWarrantsTakeTheDerivativeWarrantTypeAsTheProgramNamesIt()
        ' Cmd 0127 names the derivative warrants' type V; warrants.txt holds three.
        Assert.Equal(3, Reply("0038", "0|'V'|" & Date.Today.ToString("yyyy/MM/dd")).Split("|"c).Length)
    End Sub

    <Fact>
    Public Sub TfexValuesAreInThousandBahtAndImpactStockVolumesInShares()
        ' S50Z26: 345 contracts worth 59,601,800 baht, shown under AccVal(K฿); ADVANC 3,000 shares.
        Assert.Equal("59601.80", Reply("038", "S50Z26").Split(";"c)(9))
        Assert.Equal("59601.80", Rows("036", "4")(0)(9))
        Assert.Equal("3000", Reply("014", "ADVANC").Split(";"c)(9))
    End Sub

    <Fact>
    Public Sub ATradeLogPeriodEndingBeforeItStartsRunsPastMidnight()
        ' TFEX Trade Log Analysis' default period: S50Z26's three trades of tfex_trades.txt.
        Assert.Equal(3, Reply("0020", "S50Z26|07:40:00|03:00:00").Split("|"c)(1).Split("#"c).Length)
    End Sub

    <Fact>
    Public Sub TheFundamentalScanOfAnIndexTakesItsMembers()
        ' Symbol type 2 (SET50) with P/E under 40: SET50's members only (TNP, of mai, is left out).
        Dim fnScan = Function(strType As String) Decoded(Reply("0026", strType & "|0|p/e;40;;3;1").Split("|"c).Select(Function(r) r.Split(";"c)).ToArray())
        Assert.NotEmpty(fnScan("2"))
        Assert.Empty(fnScan("2").Except({"PTT", "AOT", "KBANK", "CPALL", "ADVANC"}))
        Assert.Contains("TNP", fnScan("0"))
    End Sub

End Class
