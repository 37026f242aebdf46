Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.XDRanking
Imports Xunit

<Collection("SmartWS")>
Public Class Part030Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 XDRanking does, with the saved AvgVal5.</summary>
    Private Function LoadXDRanking(ByVal strAvgVal5 As String) As StockGridList
        Dim oControl As New wcXDRanking With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        oControl.AvgVal5 = strAvgVal5
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return CType(FieldOf(oControl, "oGridList"), StockGridList)
    End Function

    <Fact>
    Public Sub ListsComingXDStocksAboveTheAvgVal5ByDividendYield()
        ' financials.txt: PTT 2.00, KBANK 6.50, CPALL 1.10 a share with XD dates ahead and
        ' AvgVal5 of 97.75, 23.78 and 25.67 M฿ (daily.txt); ADVANC, SCC and TNP fall below 20 M฿.
        Dim oGrid As StockGridList = LoadXDRanking("20")
        Assert.Equal({"PTT", "KBANK", "CPALL"}, {oGrid.TextMatrix(2, 1), oGrid.TextMatrix(3, 1), oGrid.TextMatrix(4, 1)})
        Assert.Equal("34.25", oGrid.TextMatrix(2, 2))
        Assert.Equal("2.00", oGrid.TextMatrix(2, 3))
        Assert.Equal("5.84", oGrid.TextMatrix(2, 4))
        Assert.Equal(Date.Today.AddDays(12), CDate(oGrid.TextMatrix(2, 5)))
        Assert.Equal("97.75", oGrid.TextMatrix(2, 6))
    End Sub

    <Fact>
    Public Sub AnEmptyResultShowsNoData()
        Dim oGrid As StockGridList = LoadXDRanking("100000")
        Assert.Equal("No Data.", oGrid.TextMatrix(2, 1))
    End Sub

End Class
