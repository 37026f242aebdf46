' Checks libWarrant against hand-worked figures: the Black-Scholes call with and without dilution,
' its delta, and the premium, gearing and moneyness helpers, several of which take their inputs as
' strings.
Imports TorneRel.Libraries.Warrant
Imports Xunit

Public Class WarrantTests

    ' S = K = 100, r = 5 %, no yield, variance 0.04 (sigma 0.2), one year: d1 = 0.35, d2 = 0.15,
    ' 100 * N(0.35) - 100 * exp(-0.05) * N(0.15) = 10.4506.
    <Fact>
    Public Sub PricesAWarrantByBlackScholes()
        Dim oWarrant As New libWarrant()
        Dim dblPrice As Double = CDbl(oWarrant.GetBlackSholes(100, 100, "5", "0", 0.04F, 1, "0", 1000, "1"))
        Assert.Equal(10.4506, dblPrice, 2)
        ' This is the delta of the call just priced: N(d1) = N(0.35) ≈ 0.6368.
        Assert.Equal(0.6368, CDbl(oWarrant.GetDelta()), 3)
        ' 500 warrants on 1000 shares at ratio 1 dilute by 1000 / (1000 + 500).
        Dim dblDiluted As Double = CDbl(oWarrant.GetBlackSholes(100, 100, "5", "0", 0.04F, 1, "500", 1000, "1"))
        Assert.InRange(dblDiluted, 5.0, 10.0)
        Assert.Equal(10.4506, CDbl(oWarrant.GetBlackSholesC(100, 100, "5", "0", 0.04F, 1, "C")), 2)
    End Sub

    <Fact>
    Public Sub WorksOutPremiumGearingAndPeriod()
        Dim oWarrant As New libWarrant()
        ' With price 0.50 and ratio 2, one share costs 0.50 / 2 = 0.25 of warrant. That gives a
        ' premium of (4 + 0.25 - 4) / 4 = 6.25 % and a gearing of 4 / 0.25 = 16.
        Assert.Equal(6.25, CDbl(oWarrant.GetAllInPremium("0.50", "2", 4D, 4D)))
        Assert.Equal(16.0, CDbl(oWarrant.GerGearingRatio(4.0, "0.50", "2")))
        Assert.Equal(0.25, CDbl(oWarrant.GetPeriodYears("2024-01-02 10:00", "2024-04-02")))
        Assert.Equal(-0.5, CDbl(oWarrant.GetInOutMoney(4.0, 4.5, 1, "C")))
    End Sub

End Class
