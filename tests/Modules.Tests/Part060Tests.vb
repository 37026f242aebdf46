Imports System.IO
Imports System.Net.Sockets
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Windows.Forms.Tickers
Imports Xunit

<Collection("SmartWS")>
Public Class Part060Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' Created as 069 Ticker does for TickerNormal with its default preset (SET, mai, warrants and
    ''' foreign shares; up, unchanged and down), then LoadControl.
    ''' </summary>
    Private Function LoadTicker() As wcTickers
        Dim oControl As New wcTickers With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Host(oControl)
        With oControl
            .FontName = "TAHOMA"
            .FontSize = 8
            .Rows = 10
            .PermissionSET = True
            .DisplayBuySellSet = True
            .TickerType = TickerStyle.Single
            .ModeDisplay = TickerStyle.Waterfall
            .BuySellStyle = BSStyle.Text
            .FilterType = FilType.Filter
            .FilterSet = YesNo.Yes
            .FilterMai = YesNo.Yes
            .FilterWarrant = YesNo.Yes
            .FilterForeign = YesNo.Yes
            .FilterUp = YesNo.Yes
            .FilterNoChg = YesNo.Yes
            .FilterDown = YesNo.Yes
            ' BackGroundProcess: the mai list (symbols.txt)
            .oClsTicker.oListMaiSymbol = New List(Of String) From {"BE8", "TNP"}
            .LoadControl()
        End With
        Return oControl
    End Function

    <Fact>
    Public Sub ShowsEachTradeOfTheFeedOnTop()
        Dim oControl As wcTickers = LoadTicker()
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridlist"), clsGridList.clsGridList)
        ' A server whose day runs (the shared one's day is over).
        Using oDay As New ServerFixture(False), oClient As New TcpClient("127.0.0.1", oDay.RealtimePort)
            oClient.ReceiveTimeout = 10000
            Dim oReader As New StreamReader(oClient.GetStream())
            For i As Integer = 1 To 2
                ' The feed's SET trades (its TFEX trades and bid/offer changes come between them).
                Dim strLine As String = oReader.ReadLine()
                While Not strLine.StartsWith("LE,")
                    strLine = oReader.ReadLine()
                End While
                oControl.DataIn(strLine)
                Dim oMsg As New Message
                oMsg.DataInMsg(strLine)
                Assert.Equal(oMsg.GetValue(Message.SET_LE.Share), oGrid.TextMatrix(2, 2))
                Assert.Equal(oMsg.GetValue(Message.SET_LE.Side), oGrid.TextMatrix(2, 3))
                Assert.Equal(CDbl(oMsg.GetValue(Message.SET_LE.ExcPrice)), CDbl(oGrid.TextMatrix(2, 6)))
            Next
        End Using
        ' The first trade has moved down a row.
        Assert.NotEqual("", oGrid.TextMatrix(3, 2))
    End Sub

    <Fact>
    Public Sub AGroupFilterShowsOnlyTheTradesOfItsSymbols()
        ' The ETF group that 069 Ticker hands over (FilterETF, oListETF), with the boards off.
        Dim oControl As wcTickers = LoadTicker()
        oControl.FilterSet = YesNo.No
        oControl.FilterMai = YesNo.No
        oControl.FilterETF = YesNo.Yes
        oControl.oClsTicker.oListETF = New List(Of String) From {"KBANK"}
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridlist"), clsGridList.clsGridList)
        oControl.DataIn(Part012Tests.LeLine("KBANK", "149.00", "1.00", "148.00", "0"))
        oControl.DataIn(Part012Tests.LeLine("PTT", "35.00", "0.75", "34.25", "0"))
        Assert.Equal("KBANK", oGrid.TextMatrix(2, 2))
        Assert.Equal("", oGrid.TextMatrix(3, 2))
    End Sub

    <Fact>
    Public Sub ABoardOfMoreThan256SymbolsShowsTheTradesOfItsSymbols()
        ' A linked board of 300 symbols, as 069 Template hands it over (BoardSymbolList).
        Dim oControl As wcTickers = LoadTicker()
        oControl.FilterType = FilType.Board
        oControl.BoardSymbolList = String.Join(";", Enumerable.Range(1, 299).Select(Function(i) "S" & i)) & ";KBANK"
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridlist"), clsGridList.clsGridList)
        oControl.DataIn(Part012Tests.LeLine("PTT", "35.00", "0.75", "34.25", "0"))
        oControl.DataIn(Part012Tests.LeLine("KBANK", "149.00", "1.00", "148.00", "0"))
        Assert.Equal("KBANK", oGrid.TextMatrix(2, 2))
        Assert.Equal("", oGrid.TextMatrix(3, 2))
    End Sub

End Class
