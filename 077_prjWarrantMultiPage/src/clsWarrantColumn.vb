Imports TorneRel.Libraries.Warrant

''' <summary>
''' One warrant of a page: the user's entries (symbol, trading days a year, dividend yield %, risk
''' free rate %), the day's figures from Cmd 0168 and the real-time LE/IS prices, and the measures
''' 010 libWarrant works out from them.
''' </summary>
Public Class clsWarrantColumn
    Public Symbol As String = ""
    Public TradingDay As String = ""
    Public Dividend As String = ""
    Public RiskFreeRate As String = ""

    ''' <summary>False until the server has described the warrant.</summary>
    Public Loaded As Boolean
    Public Underlying As String = ""
    Public ShareType As String = ""
    Public Exercise, Ratio, Prev, Last, Volume, BoardLot, UnderlyingPrev, UnderlyingLast, DailyDeviation As Double
    Public Expiry As Date

    Public ReadOnly Property PChg As Double
        Get
            Return If(Prev = 0 OrElse Last = 0, 0, (Last - Prev) * 100 / Prev)
        End Get
    End Property

    Public ReadOnly Property UnderlyingPChg As Double
        Get
            Return If(UnderlyingPrev = 0 OrElse UnderlyingLast = 0, 0, (UnderlyingLast - UnderlyingPrev) * 100 / UnderlyingPrev)
        End Get
    End Property

    ''' <summary>The prices the measures use: the last trade, or the previous close before it.</summary>
    Private ReadOnly Property W As Double
        Get
            Return If(Last = 0, Prev, Last)
        End Get
    End Property
    Private ReadOnly Property S As Double
        Get
            Return If(UnderlyingLast = 0, UnderlyingPrev, UnderlyingLast)
        End Get
    End Property

    ''' <summary>
    ''' Volatility %, BS value, premium on BS %, all-in premium %, gearing, delta, elasticity and
    ''' in/out of the money, as the board shows them; blanks where an input is missing. The yearly
    ''' volatility is the daily deviation of the underlying's log returns times the root of the
    ''' trading days; a warrant is priced as a call on Ratio shares.
    ''' </summary>
    Public Function Measures(ByVal oLib As libWarrant, ByVal dtmToday As Date) As String()
        Dim arr() As String = {"", "", "", "", "", "", "", ""}
        If Not Loaded OrElse S = 0 OrElse Exercise = 0 OrElse Ratio = 0 Then Return arr
        Dim dblDays As Double = Val(If(TradingDay = "", "253", TradingDay))
        Dim dblVolatility As Double = DailyDeviation * Math.Sqrt(dblDays)
        arr(0) = (dblVolatility * 100).ToString("0.00")
        Dim dblYears As Double = CDbl(oLib.GetPeriodYears(dtmToday.ToString("yyyy-MM-dd"), Expiry.ToString("yyyy-MM-dd")))
        Dim strRate As String = Val(RiskFreeRate).ToString
        Dim strYield As String = (Val(Dividend) / 100).ToString
        If dblYears > 0 AndAlso dblVolatility > 0 Then
            Dim dblBS As Double = CDbl(oLib.GetBlackSholesC(CSng(S), Exercise, strRate, strYield, CSng(dblVolatility ^ 2), CSng(dblYears), "C")) * Ratio
            arr(1) = dblBS.ToString("0.0000")
            If dblBS <> 0 AndAlso W <> 0 Then arr(2) = CDbl(oLib.GetPremiumOnBS(W.ToString, dblBS)).ToString("0.00")
            arr(5) = CDbl(oLib.GetDelta()).ToString("0.0000")
        End If
        If W <> 0 Then
            arr(3) = CDbl(oLib.GetAllInPremium(W.ToString, Ratio.ToString, CDec(Exercise), CDec(S))).ToString("0.00")
            Dim dblGearing As Double = CDbl(oLib.GerGearingRatio(S, W.ToString, Ratio.ToString))
            arr(4) = dblGearing.ToString("0.00")
            If arr(5) <> "" Then arr(6) = CDbl(oLib.GerDeltaElasticity(dblGearing.ToString)).ToString("0.00")
        End If
        arr(7) = CDbl(oLib.GetInOutMoney(S, Exercise, Ratio, "C")).ToString("0.0000")
        Return arr
    End Function
End Class
