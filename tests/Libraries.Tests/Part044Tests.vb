' Checks that a product Symbol totals Deals, Vol and OpenInt over the series in its Symbols
' dictionary and keeps the latest TimeStamp of them.
Imports TorneRel.Windows.Forms.MarketInfoTfex
Imports Xunit

Public Class Part044Tests

    <Fact>
    Public Sub ProductSumsItsSeriesAndTakesTheLatestTime()
        Dim oProduct As New Symbol With {.Symbol = "S50"}
        oProduct.Symbols.Add("S50H27", New Symbol With {.Deals = 3, .Vol = 100, .OpenInt = 10, .TimeStamp = "2026-12-14 16:30:00"})
        oProduct.Symbols.Add("S50M27", New Symbol With {.Deals = 4, .Vol = 50, .OpenInt = 20, .TimeStamp = "2026-12-14 09:15:00"})
        oProduct.CalculateValues()
        ' The second call must give the same totals as one pass (3 + 4 = 7 deals), so it may not
        ' add onto the first.
        oProduct.CalculateValues()
        Assert.Equal(7L, oProduct.Deals)
        Assert.Equal(150L, oProduct.Vol)
        Assert.Equal(30L, oProduct.OpenInt)
        Assert.Equal("2026-12-14 16:30:00", oProduct.TimeStamp)
    End Sub

End Class
