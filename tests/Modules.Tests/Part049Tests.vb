Imports TorneRel.Windows.Forms.PriceSetMultiPage
Imports Xunit

<Collection("SmartWS")>
Public Class Part049Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 PriceSET does: one page holding the symbol list.</summary>
    Private Function LoadPriceSet(ByVal strSymbolList As String, Optional ByVal intPages As Integer = 1) As wcPriceMultiPage
        Dim oControl As New wcPriceMultiPage With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        ' RefreshProperties: the module's font (mdlMain's TAHOMA 8) and colours
        oControl.FontName = "TAHOMA"
        oControl.FontSize = 8
        oControl.BgColor = Color.Black
        oControl.GridColor = Color.DimGray
        oControl.FlashColor = Color.Yellow
        oControl.InnitialPages(intPages, 5)
        oControl.nPageIndex = 0
        oControl.SymbolList = strSymbolList
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return oControl
    End Function

    <Fact>
    Public Sub ShowsLastChangeBookAndValueAndFollowsTheBook()
        ' KBANK: last 149.00 on a prev of 148.00, 1,933 K฿ traded (trades.txt); best bid
        ' 96,000 shares at 148.50, offer 120,500 at 149.00 less the day's buy of 5,000 (orderbook.txt,
        ' trades.txt), in board lots of 100.
        Dim oControl As wcPriceMultiPage = LoadPriceSet("KBANK;TNP")
        Dim oGrid As clsGridList.clsGridList = oControl.oGridList
        Assert.Equal("KBANK", oGrid.TextMatrix(2, 1))
        Assert.Equal({149.0, 1.0, 960, 148.5, 149.0, 1155, 1933},
                     {2, 3, 5, 6, 7, 8, 10}.Select(Function(c) CDbl(oGrid.TextMatrix(2, c))).ToArray())
        Assert.Equal("10:06:05", oGrid.TextMatrix(2, 11))
        Assert.Equal("TNP", oGrid.TextMatrix(3, 1))

        ' A new best bid on the feed: 1,500 lots at 149.00.
        oControl.DataIn("TPB,KBANK;149.00;1500;148.50;900;148.00;700;1103;10:40:00")
        Assert.Equal(149.0, CDbl(oGrid.TextMatrix(2, 6)))
        Assert.Equal(1500, CDbl(oGrid.TextMatrix(2, 5)))
    End Sub

    <Fact>
    Public Sub ASymbolTypedIntoARowIsLoadedThere()
        ' As 069 PriceSET fills the editor's list, then space (the row after KBANK), "delta", Enter.
        Dim oControl As wcPriceMultiPage = LoadPriceSet("KBANK")
        Dim oChanged As String = Nothing
        AddHandler oControl.ItemChange, Sub(p, s, r) oChanged = s
        oControl.ComboBox.AutoCompleteCustomSource = New AutoCompleteStringCollection From {"KBANK", "DELTA"}
        oControl.OnSpacebar()
        Part067Tests.TypeAndEnter(oControl.ComboBox, "delta")
        Assert.True(PumpUntil(Function() oChanged IsNot Nothing))
        Assert.Equal("DELTA", oControl.oGridList.TextMatrix(3, 1))
        Assert.Equal(96.75, CDbl(oControl.oGridList.TextMatrix(3, 2)))
    End Sub

    <Fact>
    Public Sub LeavesTheRowOfAnUnknownSymbolBlank()
        Dim oGrid As clsGridList.clsGridList = LoadPriceSet("NOSUCH;KBANK").oGridList
        Assert.Equal("", oGrid.TextMatrix(2, 1))
        Assert.Equal("KBANK", oGrid.TextMatrix(3, 1))
    End Sub

    <Fact>
    Public Sub AResetReachesTheSymbolOnEveryPage()
        ' KBANK (secnum 1103) on three pages; the SS line of its reset carries new limits.
        Dim oControl As wcPriceMultiPage = LoadPriceSet("KBANK", 3)
        For intPage As Integer = 1 To 2
            Dim oPage As clsListOfSymbols = oControl.oPages.ListOfSymbols(intPage)
            oPage.Symbols(0).Symbol = "KBANK"
            oPage.ListOfSymbol.Add("KBANK", oPage.Symbols(0))
        Next
        oControl.dictSymbolSecnum("1103") = "KBANK"
        Try
            Dim arrFields As String() = Enumerable.Repeat("", 28).ToArray()
            arrFields(0) = "1103" : arrFields(1) = "1" : arrFields(2) = "2" : arrFields(10) = "190.50" : arrFields(11) = "103.50" : arrFields(27) = "RESET"
            oControl.DataIn("SS," & String.Join(";", arrFields))
            Assert.Equal({190.5, 190.5, 190.5}, oControl.oPages.ListOfSymbols.Select(Function(p) p.ListOfSymbol("KBANK").Ceiling).ToArray())
        Finally
            oControl.dictSymbolSecnum.Remove("1103")
        End Try
    End Sub

End Class
