' Tests of wcBidOfferVol, set up through Loaded. Loaded hosts the control, answers GetParameter
' with a depth of 5 and waits for the LoadComplete that names the requested symbol and market. The
' first test reads the price levels and the bid/offer percentage bar. The second types a TFEX
' symbol into a SET window and watches ItemChange.
Imports prjBidOfferVol
Imports Xunit

<Collection("SmartWS")>
Public Class Part075Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 BidOfferVol does: the window's default depth of 5 (no BBO_NUM).</summary>
    Private Function Loaded(ByVal strSymbol As String, ByVal strMarket As String) As wcBidOfferVol
        Dim wc As New wcBidOfferVol With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        wc.SymbolListSet = New List(Of String) From {"PTT", "AOT"}
        wc.SymbolListTfex = New List(Of String) From {"S50Z26"}
        wc.ComBoBox.AutoCompleteCustomSource.AddRange({"PTT", "AOT", "S50Z26"})
        ' The control asks for its depth through GetParameter, and the handler answers by setting
        ' Parameter to 5. That gives prices in rows 7 to 11 and leaves row 12 empty.
        AddHandler wc.GetParameter, Sub(s) wc.Parameter = 5
        ControlDriver.Host(wc)
        wc.FontName = "Arial"
        wc.FontSize = 9
        Dim strLoaded As String = Nothing
        ' LoadComplete may fire for other symbols or markets, so only the requested symbol and
        ' market pair ends the wait.
        AddHandler wc.LoadComplete, Sub(s, t) If s = strSymbol AndAlso t = strMarket Then strLoaded = s
        wc.BidOfferVolType = enumBidOfferVolType.en_BidOfferVol_SET
        wc.SymbolList = strSymbol
        wc.LoadControl()
        Assert.True(ControlDriver.PumpUntil(Function() strLoaded IsNot Nothing))
        Return wc
    End Function

    <Fact>
    Public Sub ShowsFiveLevelsAndTheirBidOfferVolumePercentages()
        Using wc As wcBidOfferVol = Loaded("PTT", "SET")
            Dim oGrid As clsGridList.clsGridList = wc.oGridList
            Assert.Equal("34.50", oGrid.TextMatrix(7, 2))
            Assert.Equal("33.50", oGrid.TextMatrix(11, 2))
            Assert.Equal("", oGrid.TextMatrix(12, 2))
            ' data/orderbook.txt, five levels less the day's sell of 60,000 and buy of 200,000: bids 2,405,000 and offers 2,740,000.
            Dim oBar As clsGridList.clsGridList = GetType(prjBidOfferVol10Spread.wcBidOfferVol).GetField("gGridlist", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(wc)
            ' The total is 2,405,000 + 2,740,000 = 5,145,000. Bids are 2,405,000 / 5,145,000 ≈
            ' 46.74% and offers are 2,740,000 / 5,145,000 ≈ 53.26%.
            Assert.Equal("46.74%", oBar.TextMatrix(1, 1))
            Assert.Equal("53.26%", oBar.TextMatrix(1, 2))
        End Using
    End Sub

    <Fact>
    Public Sub ATfexSymbolTypedInASetWindowSwitchesItsType()
        Using wc As wcBidOfferVol = Loaded("PTT", "SET")
            Dim oChanged As enumBidOfferVolType? = Nothing
            AddHandler wc.ItemChange, Sub(s, t) oChanged = t
            wc.SymbolList = "S50Z26"
            ' The type switch happens in response to the new symbol, so the test pumps messages
            ' until ItemChange has delivered a value.
            Assert.True(ControlDriver.PumpUntil(Function() oChanged.HasValue))
            Assert.Equal(enumBidOfferVolType.en_BidOfferVol_TFEX, oChanged.Value)
            Assert.Equal(enumBidOfferVolType.en_BidOfferVol_TFEX, wc.BidOfferVolType)
        End Using
    End Sub

End Class
