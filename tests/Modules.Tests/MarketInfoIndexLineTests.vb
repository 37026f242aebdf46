Imports prjMarketInfo
Imports TorneRel.Libraries.StockGridView
Imports Xunit

''' <summary>
''' Market Info reads an IS line's index as the chart does, by its group number
''' (95 SET50, 90 SET100 ...) with market A, so the block's volume, value, trades and breadth move.
''' </summary>
<Collection("SmartWS")>
Public Class MarketInfoIndexLineTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub AnIsLineMovesTheBlockOfItsGroupNumber()
        Using wc As New wcMarketInfo With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
            ControlDriver.Host(wc)
            Dim bLoaded As Boolean
            AddHandler wc.LoadComplete, Sub(s, t) bLoaded = True
            wc.LoadControl()
            Assert.True(ControlDriver.PumpUntil(Function() bLoaded))
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' SET50's block starts at row 14: its index row 16, then high ... unchanged (17-25).
            wc.DataIn("IS,A;13:00:00;;95;;880.15;8.00;0.92;25;300000;15000000;0;0;0;3;1;1;881.00;871.00")
            Assert.Equal({"SET50", "880.15", "+8.00", "+0.92", "13:00:00"}, Enumerable.Range(1, 5).Select(Function(c) oGrid.TextMatrix(16, c)).ToArray())
            Assert.Equal({"881.00", "871.00", "872.15", "300,000", "15,000,000", "25", "3", "1", "1"}, Enumerable.Range(17, 9).Select(Function(r) oGrid.TextMatrix(r, 2)).ToArray())
        End Using
    End Sub

End Class
