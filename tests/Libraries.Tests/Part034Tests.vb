Imports TorneRel.Libraries.DailyBeta
Imports Xunit

Public Class Part034Tests

    ' Same series as Part033Tests: the stock's daily returns are exactly twice the market's, so
    ' over period 2 beta is 2, alpha 0 and the correlation 1 (worked out there).
    <Fact>
    Public Sub StockMovingTwiceTheMarketHasBetaTwo()
        Dim oBeta As New Beta
        oBeta.InitialBeta(New List(Of String) From {"100", "110", "121", "108.9"},
                          New List(Of String) From {"100", "120", "144", "115.2"})
        Assert.Equal(2D, CDec(oBeta.GetValueBeta(2)))
        Assert.Equal(0D, CDec(oBeta.GetValueAlpha(2)))
        Assert.Equal(1D, CDec(oBeta.GetValueCorrCoeff(2)))
        Assert.Equal(1D, CDec(oBeta.GetValueCoeffDeter(2)))
    End Sub

    ' Same series as Part033Tests.PeriodCountsOnlyThatManyReturns: over the last 2 returns the
    ' stock moves one to one with the market.
    <Fact>
    Public Sub PeriodCountsOnlyThatManyReturns()
        Dim oBeta As New Beta
        oBeta.InitialBeta(New List(Of String) From {"100", "110", "121", "108.9"},
                          New List(Of String) From {"100", "100", "110", "99"})
        Assert.Equal({1D, 0D, 1D}, {CDec(oBeta.GetValueBeta(2)), CDec(oBeta.GetValueAlpha(2)), CDec(oBeta.GetValueCorrCoeff(2))})
    End Sub

End Class
