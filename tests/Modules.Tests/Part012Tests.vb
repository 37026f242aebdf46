Imports clsGridList
Imports TorneRel.Windows.Forms.ImpactStock
Imports Xunit

<Collection("SmartWS")>
Public Class Part012Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 ImpactStock does: one page holding the symbol list.</summary>
    Private Function LoadImpactStock(ByVal strSymbolList As String) As wcImpactStock
        Dim oControl As New wcImpactStock With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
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
        oControl.intPageIndex = 0
        oControl.SymbolList = strSymbolList
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return oControl
    End Function

    <Fact>
    Public Sub ShowsEachStocksPointImpactOnItsIndexAndFollowsTrades()
        ' PTT: prev 34.25, last 34.75 (trades.txt); 28,562,996,250 shares on the SET's 1,385.42
        ' points give +4.0567. BE8 (mai) weighs on the MAI index.
        Dim oControl As wcImpactStock = LoadImpactStock("PTT;BE8")
        Dim oGrid As clsGridList.clsGridList = oControl.oGridList
        Assert.Equal("PTT", oGrid.TextMatrix(2, 1))
        Assert.Equal(4.06, Math.Round(CDbl(oGrid.TextMatrix(2, 2)), 2))
        Assert.Equal(34.75, CDbl(oGrid.TextMatrix(2, 3)))
        Assert.Equal(0.5, CDbl(oGrid.TextMatrix(2, 4)))
        Assert.Equal("BE8", oGrid.TextMatrix(3, 1))
        Assert.Equal(3.77, Math.Round(CDbl(oGrid.TextMatrix(3, 2)), 2))

        ' A trade at 35.00 on the feed: last and impact move.
        oControl.DataIn(LeLine("PTT", "35.00", "0.75", "34.25", "8.1134"))
        Assert.Equal(35.0, CDbl(oGrid.TextMatrix(2, 3)))
        Assert.Equal(8.11, Math.Round(CDbl(oGrid.TextMatrix(2, 2)), 2))
    End Sub

    <Fact>
    Public Sub ASymbolTypedIntoARowIsLoadedThere()
        ' As 069 ImpactStock fills the editor's list, then space (the row after PTT), "kbank", Enter.
        Dim oControl As wcImpactStock = LoadImpactStock("PTT")
        Dim oChanged As String = Nothing
        AddHandler oControl.ItemChange, Sub(p, s, r) oChanged = s
        oControl.ComboBox.AutoCompleteCustomSource = New AutoCompleteStringCollection From {"PTT", "KBANK"}
        oControl.OnSpacebar()
        Part067Tests.TypeAndEnter(oControl.ComboBox, "kbank")
        Assert.True(PumpUntil(Function() oChanged IsNot Nothing))
        Assert.Equal("KBANK", oControl.oGridList.TextMatrix(3, 1))
        Assert.Equal(149.0, CDbl(oControl.oGridList.TextMatrix(3, 3)))
    End Sub

    <Fact>
    Public Sub LeavesTheRowOfAnUnknownSymbolBlank()
        Dim oGrid As clsGridList.clsGridList = LoadImpactStock("NOSUCH;PTT").oGridList
        Assert.Equal("", oGrid.TextMatrix(2, 1))
        Assert.Equal("PTT", oGrid.TextMatrix(3, 1))
    End Sub

    <Fact>
    Public Sub AListLongerThanThePageStillLetsTradesThrough()
        ' The page has 5 slots, so a sixth symbol makes the load fail; trades must still show.
        Dim oControl As wcImpactStock = LoadImpactStock("PTT")
        oControl.LoadSymbolList("PTT;AOT;KBANK;SCB;CPALL;BE8", 0)
        oControl.DataIn(LeLine("PTT", "35.00", "0.75", "34.25", "8.1134"))
        Assert.Equal(35.0, CDbl(oControl.oGridList.TextMatrix(2, 3)))
    End Sub

    ''' <summary>An LE line as the real-time feed sends it (38 fields, then the tail fields).</summary>
    Friend Shared Function LeLine(ByVal strSymbol As String, ByVal strLast As String, ByVal strChg As String, ByVal strPrev As String, ByVal strImpact As String) As String
        Dim f(44) As String
        For i As Integer = 0 To 44
            f(i) = ""
        Next
        f(0) = strSymbol : f(1) = strLast : f(2) = "4000" : f(3) = strLast : f(4) = strPrev : f(5) = "10" : f(6) = "10:30:00"
        f(7) = "13900000" : f(8) = strPrev : f(9) = strPrev : f(10) = strChg : f(11) = "2.19" : f(12) = "50" : f(16) = strImpact
        f(18) = "B" : f(38) = "35.00" : f(40) = "100" : f(41) = "A" : f(42) = "44.50" : f(43) = "24.00"
        Return "LE," & String.Join(";", f)
    End Function

End Class
