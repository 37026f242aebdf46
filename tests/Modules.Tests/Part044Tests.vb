' Tests the TFEX market info board. Loaded hosts the control and waits for LoadComplete. After
' that, row 2 holds the TXI market, rows 3 and 4 hold its classes TXIF and TXIO, and the TXS rows
' follow. Feed lines passed to DataIn update the board at once: "38" carries class totals and "3I"
' carries a market status.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.MarketInfoTfex
Imports Xunit

<Collection("SmartWS")>
Public Class Part044Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up and loaded as 069 MarketInfoTfex does.</summary>
    Private Function Loaded() As wcMarketInfoTfex
        Dim wc As New wcMarketInfoTfex With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        Dim bLoaded As Boolean
        ' The handler is attached before LoadControl so that an early LoadComplete is not missed.
        AddHandler wc.LoadComplete, Sub(s, t) bLoaded = True
        wc.LoadControl()
        Assert.True(ControlDriver.PumpUntil(Function() bLoaded))
        Return wc
    End Function

    Private Shared Function RowText(ByVal oGrid As StockGridList, ByVal intRow As Integer) As String()
        ' Returns the text of columns 1 to 6 of one row.
        Return Enumerable.Range(1, 6).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    <Fact>
    Public Sub ShowsEachMarketSummingItsClasses()
        Using wc As wcMarketInfoTfex = Loaded()
            ' FieldOf reads the private grid field by its name.
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' The expected status is computed by the server's own function for the current time,
            ' so the assertions hold at any hour.
            Dim strStatus As String = SmartWS.Cmd0046.SessionStatus("DAYNIGHT", Date.Now.TimeOfDay.TotalMinutes)
            ' data/tfex_trades.txt and tfex_book.txt: TXIF (S50Z26, S50H27) 4 deals, 360 contracts,
            ' open interest 412,350 + 20,412; TXIO (the six S50Z26 options) 2 deals, 65 contracts,
            ' open interest 70,740.
            Assert.Equal({"TXI", "425", "503,502", "6", strStatus, "10:02:45"}, RowText(oGrid, 2))
            ' The market row above is the sum of its classes: volume 360 + 65 = 425, open interest
            ' 432,762 + 70,740 = 503,502, and deals 4 + 2 = 6.
            Assert.Equal({"TXIF", "360", "432,762", "4", strStatus, "10:02:45"}, RowText(oGrid, 3))
            Assert.Equal({"TXIO", "65", "70,740", "2", strStatus, "09:55:17"}, RowText(oGrid, 4))
            Assert.Equal({"TXS", "TXSF"}, {oGrid.TextMatrix(5, 1), oGrid.TextMatrix(6, 1)})
        End Using
    End Sub

    <Fact>
    Public Sub FollowsClassTotalsAndMarketStatus()
        Using wc As wcMarketInfoTfex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' "38" gives class, time, deals and volume. TXIF goes to 10 deals and 500 contracts,
            ' and the market row becomes 565 = 500 + 65 and 12 = 10 + 2. Open interest stays the
            ' same. Column 5, the status, is left out of the comparison.
            wc.DataIn("38,TXIF;10:30:00;10;500")
            Assert.Equal({"TXIF", "500", "432,762", "10", "10:30:00"}, RowText(oGrid, 3).Where(Function(s, i) i <> 4).ToArray())
            Assert.Equal({"TXI", "565", "503,502", "12", "10:30:00"}, RowText(oGrid, 2).Where(Function(s, i) i <> 4).ToArray())
            ' A status for market TXI is expected on the market row and on both of its class rows.
            wc.DataIn("3I,TXI;I;12:30:00")
            Assert.Equal({"I", "I", "I"}, {oGrid.TextMatrix(2, 5), oGrid.TextMatrix(3, 5), oGrid.TextMatrix(4, 5)})
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickGivesTheRowsSymbol()
        Using wc As wcMarketInfoTfex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim strSymbol As String = Nothing
            AddHandler wc.DoubleClickColumn, Sub(s, r, c) strSymbol = s
            oGrid.RowSel = 3
            oGrid.ColSel = 1
            ' The private double-click handler is called by reflection. With row 3 selected, the
            ' event gives that row's symbol.
            wc.GetType().GetMethod("PictureBox1_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.PictureBox, EventArgs.Empty})
            Assert.Equal("TXIF", strSymbol)
        End Using
    End Sub

    <Fact>
    Public Sub AClassNotOnTheBoardIsIgnored()
        Using wc As wcMarketInfoTfex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim strError As String = Nothing
            AddHandler wc.SendErrorMsg, Sub(s, m) strError = m
            Dim arrBefore As String() = RowText(oGrid, 3)
            ' Neither the unknown class nor the unknown market changes a row or raises
            ' SendErrorMsg.
            wc.DataIn("38,XXXF;10:30:00;10;500")
            wc.DataIn("3I,XXX;I;12:30:00")
            Assert.Equal(arrBefore, RowText(oGrid, 3))
            Assert.Null(strError)
        End Using
    End Sub

End Class
