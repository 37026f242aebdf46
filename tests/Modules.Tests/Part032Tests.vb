Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.Top30Active
Imports Xunit

<Collection("SmartWS")>
Public Class Part032Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 TopActive does, with the permissions it sets.</summary>
    Private Function LoadTopActive(ByVal eType As enumMostActiveType, ByVal strAvgVal5 As String) As StockGridList
        Dim oControl As New wcTop30Active With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .ParamSymbolType = "Gainer;Loser;Volume;Value",
                                                .DisplayAdvanceMode = enumPermission.Enable, .DisplayFilterAVGVAL5Mode = enumPermission.Enable,
                                                .DisplayTimerMode = enumPermission.Enable, .MostActiveType = eType}
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        oControl.cTextBox.Text = strAvgVal5
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return CType(FieldOf(oControl, "oGridlist"), StockGridList)
    End Function

    <Fact>
    Public Sub RanksTheMainBoardByVolume()
        ' trades.txt: PTT 380,000, AOT 75,000, CPALL 40,000, DELTA 27,000, KBANK 13,000 shares.
        Dim oGrid As StockGridList = LoadTopActive(enumMostActiveType.MostActiveMainboardVolume, "")
        Assert.Equal({"PTT", "AOT", "CPALL", "DELTA", "KBANK"}, {1, 2, 3, 4, 5}.Select(Function(r) oGrid.TextMatrix(r, QuoteField.Symbol)).ToArray())
        Assert.Equal("34.75", oGrid.TextMatrix(1, QuoteField.Last))
        Assert.Equal("0.50", oGrid.TextMatrix(1, QuoteField.Chg))
        Assert.Equal("380,000", oGrid.TextMatrix(1, 10))
        Assert.Equal("34.25", oGrid.TextMatrix(1, QuoteField.Prev))
    End Sub

    <Fact>
    Public Sub TheAvgVal5FilterKeepsOnlyStocksAboveIt()
        ' daily.txt: only PTT (97,750 K฿) and AOT (62,600 K฿) average above 50,000 K฿.
        Dim oGrid As StockGridList = LoadTopActive(enumMostActiveType.MostActiveMainboardGainer, "50000")
        Assert.Equal({"PTT", "AOT", ""}, {1, 2, 3}.Select(Function(r) oGrid.TextMatrix(r, QuoteField.Symbol)).ToArray())
        Assert.Equal("1.46", oGrid.TextMatrix(1, QuoteField.PChg))
    End Sub

End Class
