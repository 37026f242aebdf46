' Tests the three-best-bid/offer control on a SET stock and on a TFEX series, both against the
' shared server and through direct calls. Loaded fills the symbol lists, hosts the control, sets
' SymbolList, then calls LoadControl and pumps until LoadComplete reports that symbol and market.
' Level reads the four bid/offer columns of one row. Later steps push feed lines with DataIn or
' call the private reply handler through reflection and read the grid again.
Imports SmartWS
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.ThreeBestBidOffer
Imports Xunit

<Collection("SmartWS")>
Public Class Part058Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 BidOfferSET / BidOfferTFEX do, loaded on one symbol.</summary>
    Private Function Loaded(ByVal strSymbol As String, ByVal strMarket As String) As wcThreeBBO
        Dim wc As New wcThreeBBO With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Parameter = 5}
        wc.SymbolListSet = New List(Of String) From {"PTT", "AOT"}
        wc.SymbolListTfex = New List(Of String) From {"S50Z26"}
        wc.oListOfSymbolDR = New List(Of String)
        wc.oListOfSymbolDRx = New List(Of String)
        wc.dictIPO = New Dictionary(Of String, Single)
        wc.ComboBox.AutoCompleteCustomSource.AddRange({"PTT", "AOT", "S50Z26"})
        ControlDriver.Host(wc)
        wc.FontName = "Arial"
        wc.FontSize = 9
        Dim strLoaded As String = Nothing
        ' Both the symbol and the market must match, so a completion for another load cannot end
        ' the wait.
        AddHandler wc.LoadComplete, Sub(s, t) If s = strSymbol AndAlso t = strMarket Then strLoaded = s
        wc.SymbolList = strSymbol
        wc.LoadControl()
        Assert.True(ControlDriver.PumpUntil(Function() strLoaded IsNot Nothing))
        Return wc
    End Function

    ''' <summary>Columns 5 to 8 of a row: bid volume, bid, offer, offer volume.</summary>
    Private Function Level(ByVal oGrid As StockGridList, ByVal intRow As Integer) As String()
        ' Columns 5 through 8, in the order the summary gives.
        Return Enumerable.Range(5, 4).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    <Fact>
    Public Sub ShowsTheSetQuoteAndFollowsLiveBids()
        Using wc As wcThreeBBO = Loaded("PTT", "SET")
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' data/trades.txt: PTT traded 34.50, 34.25, 34.75 (prev 34.25); data/orderbook.txt levels.
            Assert.Equal({"PTT", "34.75", "0.50", "1.46"}, Enumerable.Range(1, 4).Select(Function(c) oGrid.TextMatrix(2, c)).ToArray())
            Assert.Equal({"1,460,000", "34.50", "34.75", "2,010,000"}, Level(oGrid, 2))
            ' Row 2 is the first level and row 6 the fifth, so rows 2 to 6 hold five levels.
            Assert.Equal({"120,000", "33.50", "35.75", "70,000"}, Level(oGrid, 6))
            Assert.Equal({"44.50", "24.00", "34.25"}, {oGrid.TextMatrix(10, 2), oGrid.TextMatrix(10, 3), oGrid.TextMatrix(10, 4)})
            ' The day's volume, 380,000 shares, sits at row 8, column 7.
            Assert.Equal("380,000", oGrid.TextMatrix(8, 7))

            ' A live bid/offer line; its first bid is 34.60 for 500.
            wc.DataIn("TPB,PTT;34.60;500;34.50;1800;34.25;3200;1101;10:50:00;34.00;4100;33.75;950")
            ' DataIn updates the grid before it returns, with no pumping. The volume 500 shows as
            ' 50,000, 100 times the feed value.
            Assert.Equal({"50,000", "34.60"}, Level(oGrid, 2).Take(2).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ShowsTheFiveLevelTfexQuote()
        Using wc As wcThreeBBO = Loaded("S50Z26", "TFEX")
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' Loading a TFEX series switches the control to the TFEX layout.
            Assert.Equal(enumBidOfferType.BBOTfex, wc.BidOfferType)
            Assert.Equal({"S50Z26", "863.80"}, {oGrid.TextMatrix(2, 1), oGrid.TextMatrix(2, 2)})
            Assert.Equal({"46", "863.70", "864.00", "47"}, Level(oGrid, 2))
            ' Row 3 is the second level; skipping the bid columns and reversing gives the offer
            ' volume 40 first, then the offer 864.10.
            Assert.Equal({"40", "864.10"}, Level(oGrid, 3).Skip(2).Reverse().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AQuoteRecordOf88FieldsIsShown()
        Using wc As wcThreeBBO = Loaded("PTT", "SET")
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' The Cmd 005 reply of AOT as a server without the four trailing underlying fields sends it.
            Dim arrFields As String() = oFixture.NewService().ReturnValue("USER", "005", "AOT").Split(";"c).Take(88).ToArray()
            ' The event args are built through their non-public constructor: a results array
            ' holding the reply, no error, not cancelled and no user state.
            Dim e As Object = Activator.CreateInstance(GetType(TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs),
                Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, New Object() {New Object() {String.Join(";", arrFields)}, Nothing, False, Nothing}, Nothing)
            ' The private completion handler is called directly, as if the web call had just
            ' returned.
            GetType(wcThreeBBO).GetMethod("ws_ReturnValueCompleted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(wc, {Nothing, e})
            ' Field 1 of the reply, formatted with two decimals, must appear as the price in row
            ' 2.
            Assert.Equal(Format(CDbl(arrFields(1)), "#,##0.00"), oGrid.TextMatrix(2, 2))
        End Using
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListKeepsTheShownQuote()
        Using wc As wcThreeBBO = Loaded("PTT", "SET")
            Dim bRequested As Boolean
            AddHandler wc.StartGetWs, Sub(s, t) bRequested = True
            wc.SymbolList = "XYZ"
            ' A symbol outside both lists is refused: SymbolList still reads PTT and no web
            ' request starts.
            Assert.Equal("PTT", wc.SymbolList)
            Assert.False(bRequested)
        End Using
    End Sub

End Class
