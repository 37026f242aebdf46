' Loads the top warrant ranking from the shared server with the share-type tables it needs and
' reads the private grid. LoadTop30Warrant takes the IPO price dictionary, dates the request today
' and waits for LoadComplete. The tests compare the order by premium and several columns, and how
' the change column behaves without a base price.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.Top30Warrant
Imports Xunit

<Collection("SmartWS")>
Public Class Part028Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 Top30Warrant does, with the share types the shell holds.</summary>
    Private Function LoadTop30Warrant(ByVal dictIPO As Dictionary(Of String, Single)) As StockGridList
        Dim oControl As New wcTop30Warrant With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .DateNow = Date.Today.ToString("yyyy/MM/dd")}
        oControl.dictShareType = New Dictionary(Of String, String) From {{"S", "Stock"}, {"W", "Warrant"}, {"DW", "Derivative Warrant"}}
        ' W and DW count as warrant types; the first test lists those of type W.
        oControl.dictShareTypeIsWarrant = New List(Of String) From {"W", "DW"}
        oControl.dictIPO = dictIPO
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return CType(FieldOf(oControl, "oGridlist"), StockGridList)
    End Function

    <Fact>
    Public Sub ListsTheWarrantsOfTheTypeByPremium()
        ' warrants.txt, type W: AOT-W2 (0.72 + 70.00 - 61.50) / 61.50 = 14.99 %, BE8-W1 4.80 %,
        ' PTT-W1 1.73 %, against the underlyings' last prices in trades.txt.
        Dim oGrid As StockGridList = LoadTop30Warrant(New Dictionary(Of String, Single))
        ' Rows 1 to 3 are ordered by premium from highest down, 14.99, 4.80 and 1.73; only three W
        ' warrants exist, so row 4 is empty.
        Assert.Equal({"AOT-W2", "BE8-W1", "PTT-W1"}, {1, 2, 3}.Select(Function(r) oGrid.TextMatrix(r, WarrantColumn.Symbol)).ToArray())
        Assert.Equal("14.99", oGrid.TextMatrix(1, WarrantColumn.PerDiscountPremium))
        ' AOT-W2 against 70.00: (61.50 − 70.00) / 70.00 = −12.14 %.
        Assert.Equal("-12.14", oGrid.TextMatrix(1, WarrantColumn.InOutMoney))
        Assert.Equal("150,000", oGrid.TextMatrix(1, WarrantColumn.AccVol))
        Assert.Equal("95", oGrid.TextMatrix(1, WarrantColumn.RemainDay))
        Assert.Equal("", oGrid.TextMatrix(4, WarrantColumn.Symbol))
    End Sub

    <Fact>
    Public Sub ChgIsNotApplicableWithoutPrevOrIPOPrice()
        ' BE8-W1 trades for the first day (Prev 0).
        Assert.Equal("N/A", LoadTop30Warrant(New Dictionary(Of String, Single)).TextMatrix(2, WarrantColumn.Chg))
        ' Given an IPO price of 2.5, BE8-W1 has a base to compare with, and its change shows 0.00
        ' instead of N/A.
        Dim oGrid As StockGridList = LoadTop30Warrant(New Dictionary(Of String, Single) From {{"BE8-W1", 2.5}})
        Assert.Equal("0.00", oGrid.TextMatrix(2, WarrantColumn.Chg))
    End Sub

End Class
