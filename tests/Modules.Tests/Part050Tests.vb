Imports TorneRel.Windows.Forms.PriceTfexMultiPages
Imports Xunit

<Collection("SmartWS")>
Public Class Part050Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' Created and loaded as 069 PriceTFEX does: one page holding the series list; LoadControl reads
    ''' the market list (Cmd 0046) and then the page (Cmd 038).
    ''' </summary>
    Private Function LoadPriceTfex(ByVal strSymbolList As String) As wcPriceTfexMultiPages
        Dim oControl As New wcPriceTfexMultiPages With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        ' RefreshProperties: the module's font (mdlMain's TAHOMA 8) and colours
        oControl.FontName = "TAHOMA"
        oControl.FontSize = 8
        oControl.BgColor = Color.Black
        oControl.GridColor = Color.DimGray
        oControl.FlashColor = Color.Yellow
        oControl.InnitialPages(1, 5)
        oControl.nPageIndex = 0
        oControl.SymbolList = strSymbolList
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return oControl
    End Function

    <Fact>
    Public Sub ShowsSeriesWithBookVolumeAndOpenInterestAndFollowsTrades()
        ' S50Z26: last trade 863.8 on a prior settlement of 862.3, 345 contracts worth 59,601.8 K฿
        ' at 200 a point (tfex_trades.txt, tfex_series.txt); book 46 at 863.7, 47 at 864.0
        ' (orderbook.txt as the day's buy of 85 at 864.2 left it).
        Dim oControl As wcPriceTfexMultiPages = LoadPriceTfex("S50Z26;GOZ26")
        Dim oGrid As clsGridList.clsGridList = oControl.oGridList
        Assert.Equal("S50Z26", oGrid.TextMatrix(2, 1))
        Assert.Equal({863.8, 1.5, 46, 863.7, 864.0, 47, 345, 59601.8, 862.3},
                     {2, 3, 4, 5, 6, 7, 8, 9, 11}.Select(Function(c) CDbl(oGrid.TextMatrix(2, c))).ToArray())
        Assert.Equal("GOZ26", oGrid.TextMatrix(3, 1))

        ' A trade at 864.5 on the feed (3S: ... prior, ceiling, floor at the end).
        oControl.DataIn("3S,S50Z26;10:40:00;863.5;864.5;863.0;864.50;10;1729000;355;61330800;2.20;B;0;0;0;0;0;862.3;1120.99;603.61")
        Assert.Equal(864.5, CDbl(oGrid.TextMatrix(2, 2)))
        Assert.Equal(355, CDbl(oGrid.TextMatrix(2, 8)))
    End Sub

    <Fact>
    Public Sub ASeriesTypedIntoARowIsLoadedThere()
        ' As 069 PriceTFEX fills the editor's list, then space (the row after S50Z26), "goz26", Enter.
        Dim oControl As wcPriceTfexMultiPages = LoadPriceTfex("S50Z26")
        Dim oChanged As String = Nothing
        AddHandler oControl.ItemChange, Sub(p, s, r) oChanged = s
        oControl.ComboBox.AutoCompleteCustomSource = New AutoCompleteStringCollection From {"S50Z26", "GOZ26"}
        oControl.OnSpacebar()
        Part067Tests.TypeAndEnter(oControl.ComboBox, "goz26")
        Assert.True(PumpUntil(Function() oChanged IsNot Nothing))
        Assert.Equal("GOZ26", oControl.oGridList.TextMatrix(3, 1))
        Assert.Equal(2662.9, CDbl(oControl.oGridList.TextMatrix(3, 2)))
    End Sub

    <Fact>
    Public Sub LeavesTheRowOfAnUnknownSeriesBlank()
        Dim oGrid As clsGridList.clsGridList = LoadPriceTfex("NOSUCH;S50Z26").oGridList
        Assert.Equal("", oGrid.TextMatrix(2, 1))
        Assert.Equal("S50Z26", oGrid.TextMatrix(3, 1))
    End Sub

    <Fact>
    Public Sub ALongerListThanThePageStillLetsTradesIn()
        ' Six series for five rows: the page is not loaded, but the board must not stay busy.
        Dim oControl As wcPriceTfexMultiPages = LoadPriceTfex("S50Z26;GOZ26;S50H27;S50M27;GOH27;S50U27")
        oControl.DataIn("3S,S50Z26;10:40:00;863.5;864.5;863.0;864.50;10;1729000;355;61330800;2.20;B;0;0;0;0;0;862.3;1120.99;603.61")
        Assert.Equal(864.5, Val(oControl.oGridList.TextMatrix(2, 2)))
    End Sub

End Class
