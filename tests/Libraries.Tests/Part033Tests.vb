Imports TorneRel.Libraries.Beta
Imports Xunit

Public Class Part033Tests

    ' Market returns +10, +10, -10 %; the stock moves exactly twice as much: +20, +20, -20 %.
    ' Over the last 3 returns with n = 2: Sx = 10, Sy = 20, Sxx = 300, Sxy = 600, Syy = 1200.
    ' Beta = (2*600 - 10*20) / (2*300 - 10^2) = 1000 / 500 = 2; Alpha = (20 - 2*10) / 2 = 0;
    ' r = 1000 / Sqrt(500 * (2*1200 - 20^2)) = 1.
    <Fact>
    Public Sub StockMovingTwiceTheMarketHasBetaTwo()
        Dim oBeta As New ClsBeta
        Dim arrResult() As String = Nothing
        AddHandler oBeta.CalculateCompleted, Sub(b, a, r, r2) arrResult = {b, a, r, r2}
        oBeta.InputData("2", "100;110;121;108.9", "100;120;144;115.2")
        oBeta.Calculate()
        Assert.Equal(2.0, CDbl(arrResult(0)))
        Assert.Equal(0.0, CDbl(arrResult(1)))
        Assert.Equal(1.0, CDbl(arrResult(2)))
        Assert.Equal(1.0, CDbl(arrResult(3)))
    End Sub

    ' Market +10, +10, -10 %; stock 0, +10, -10 %. Period 2 takes the last 2 returns, where the
    ' stock moves one to one with the market: beta 1, alpha 0, r 1.
    <Fact>
    Public Sub PeriodCountsOnlyThatManyReturns()
        Dim oBeta As New ClsBeta
        Dim arrResult() As String = Nothing
        AddHandler oBeta.CalculateCompleted, Sub(b, a, r, r2) arrResult = {b, a, r, r2}
        oBeta.InputData("2", "100;110;121;108.9", "100;100;110;99")
        oBeta.Calculate()
        Assert.Equal({1.0, 0.0, 1.0}, {CDbl(arrResult(0)), CDbl(arrResult(1)), CDbl(arrResult(2))})
    End Sub

    <Fact>
    Public Sub PeriodZeroReportsEmptyValues()
        Dim oBeta As New ClsBeta
        Dim arrResult() As String = Nothing
        AddHandler oBeta.CalculateCompleted, Sub(b, a, r, r2) arrResult = {b, a, r, r2}
        oBeta.InputData("0", "100;110;121", "100;120;144")
        oBeta.Calculate()
        Assert.Equal({"", "", "", ""}, arrResult)
    End Sub

End Class
