' Keeps one symbol's quote fields and turns them into derived figures for display. CalPriceAdvance
' is the entry point. It works out change, buy/sell/unclassified volume shares, swing and
' fluctuation from the stored strings. When the symbol's ShareType is in the caller's warrant
' list, it also runs CalPriceWarrant, which fills the *_W warrant fields through the shared
' libWarrant object. Most numeric inputs are strings read through ChkVal, and an exception in
' either routine is rethrown with a prefix naming that routine.
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Warrant
Partial Public Class clsSymbol

    ''' <summary>
    ''' OffVol7 to OffVol10 are plain Decimal pass-throughs with no change check.
    ''' </summary>
    Public Property OffVol7() As Decimal
        Get
            Return decOffVol7
        End Get
        Set(ByVal Value As Decimal)
            decOffVol7 = Value
        End Set
    End Property

    Public Property OffVol8() As Decimal
        Get
            Return decOffVol8
        End Get
        Set(ByVal Value As Decimal)
            decOffVol8 = Value
        End Set
    End Property

    Public Property OffVol9() As Decimal
        Get
            Return decOffVol9
        End Get
        Set(ByVal Value As Decimal)
            decOffVol9 = Value
        End Set
    End Property

    Public Property OffVol10() As Decimal
        Get
            Return decOffVol10
        End Get
        Set(ByVal Value As Decimal)
            decOffVol10 = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter formats a numeric string to StringFormat decimal places through FormatNumber and
    ''' returns any non-numeric text, such as a placeholder, unchanged.
    ''' </summary>
    Public Property Bid1() As String
        Get
            If IsNumeric(strBid1) = True Then
                Return FormatNumber(CDbl(strBid1), StringFormat)
            Else
                Return strBid1
            End If
        End Get
        Set(ByVal Value As String)
            ' Assigns only when the value differs; nothing else happens on a change.
            If strBid1 <> Value Then
                strBid1 = Value
            End If
        End Set
    End Property

    Public Property Off1() As String
        Get
            If IsNumeric(strOff1) = True Then
                Return FormatNumber(CDbl(strOff1), StringFormat)
            Else
                Return strOff1
            End If
        End Get
        Set(ByVal Value As String)
            If strOff1 <> Value Then
                strOff1 = Value
            End If
        End Set
    End Property

    Public Property OffVol1() As Double
        Get
            Return dblOffVol1
        End Get
        Set(ByVal Value As Double)
            If dblOffVol1 <> Value Then
                dblOffVol1 = Value
            End If
        End Set
    End Property

    Public Property AccVol() As String
        Get
            Return strAccVol
        End Get
        Set(ByVal Value As String)
            If strAccVol <> Value Then
                strAccVol = Value
            End If
        End Set
    End Property

    Public Property AccVal() As String
        Get
            Return strAccVal
        End Get
        Set(ByVal Value As String)
            If strAccVal <> Value Then
                strAccVal = Value
            End If
        End Set
    End Property

    Public Property Ceiling() As String
        Get
            Return strCeiling
        End Get
        Set(ByVal Value As String)
            If strCeiling <> Value Then
                strCeiling = Value
            End If
        End Set
    End Property

    Public Property Floor() As String
        Get
            Return strFloor
        End Get
        Set(ByVal Value As String)
            If strFloor <> Value Then
                strFloor = Value
            End If
        End Set
    End Property

    Public Property Secnum() As Double
        Get
            Return dblSecnum
        End Get
        Set(ByVal Value As Double)
            If dblSecnum <> Value Then
                dblSecnum = Value
            End If
        End Set
    End Property

    Public Property Row() As Single
        Get
            Return sngRow
        End Get
        Set(ByVal Value As Single)
            If sngRow <> Value Then
                sngRow = Value
            End If
        End Set
    End Property

    Public Property PO() As String
        Get
            Return strPO
        End Get
        Set(ByVal Value As String)
            If strPO <> Value Then
                strPO = Value
            End If
        End Set
    End Property

    Public Property Prev() As String
        Get
            Return strPrev
        End Get
        Set(ByVal Value As String)
            If strPrev <> Value Then
                strPrev = Value
            End If
        End Set
    End Property

    Public Property BoardLot() As String
        Get
            Return strBoardLot
        End Get
        Set(ByVal Value As String)
            If strBoardLot <> Value Then
                strBoardLot = Value
            End If
        End Set
    End Property

    Public Property Time() As String
        Get
            Return strTime
        End Get
        Set(ByVal Value As String)
            If strTime <> Value Then
                strTime = Value
            End If
        End Set
    End Property


    Public Sub CalPriceWarrant()

        'คำนวณราคา

        Dim RefferrentNu As Integer = 1
        Dim BlackScholesWarrant As Double = 0

        Try
            ' A year of 2540 or more is taken as a Buddhist-era year and shifted back by 543 to
            ' the Gregorian year. Month and day are not zero-padded, as in 2024-3-5.
            If Now.Year < 2540 Then
                DateNow_W = Now.Year & "-" & Now.Month & "-" & Now.Day
            Else
                DateNow_W = Now.Year - 543 & "-" & Now.Month & "-" & Now.Day
            End If

            ' With no expiry date the routine returns early, so every warrant field keeps its
            ' previous value.
            If ItemPeriod_W = "" Then Return
            Try
                Period_W = libWarrant.GetPeriodYears(DateNow_W, CDate(ItemPeriod_W).ToString("yyyy-MM-dd"))
            Catch ex As Exception
                ' If the library call throws, the code falls back to calendar days divided by 365,
                ' rounded to 2 places. For example, 146 days gives 0.4 years.
                Period_W = Math.Round(DateDiff(DateInterval.Day, CDate(DateNow_W), CDate(CDate(ItemPeriod_W).ToString("yyyy-MM-dd"))) / 365, 2)
            End Try

            ' Converts a percentage volatility into variance. For example, 25 becomes 0.25
            ' squared, which is 0.0625.
            Ssq_W = (ChkVal(Volatility_W) / 100) ^ 2

            If RefferrentNu = 1 Then
                BlackScholesWarrant = libWarrant.GetBlackSholes(ChkVal(StrS_W), StrK_W, RiskFreeRate_W, ChkVal(DividentYield_W), Ssq_W, ChkVal(Period_W), NoWarrant_W, ChkVal(Nu_W), ChkVal(ConverRatio_W))
            End If

            ' Only the 4-decimal formatted value is stored. The unrounded BlackScholesWarrant is
            ' kept for the premium and zero checks below.
            BlackScholes_W = FormatNumber(BlackScholesWarrant, 4)
            AllInPremium_W = libWarrant.GetAllInPremium(ChkVal(StrW_W), ChkVal(ConverRatio_W), StrK_W, ChkVal(StrS_W))

            If BlackScholesWarrant <> 0 Then
                PremiumOnBS_W = libWarrant.GetPremiumOnBS(ChkVal(StrW_W), BlackScholesWarrant)
                ' When the warrant price is zero, GearingRatio_W is not assigned here and keeps
                ' whatever it held before, which then feeds the elasticity call.
                If ChkVal(StrW_W) <> 0 Then
                    GearingRatio_W = libWarrant.GerGearingRatio(ChkVal(StrS_W), ChkVal(StrW_W), ChkVal(ConverRatio_W))
                End If
                Delta_W = libWarrant.GetDelta()
                DeltaElaticity_W = libWarrant.GerDeltaElasticity(GearingRatio_W)
            Else
                ' A zero model price resets all four model-based ratios so that no stale values
                ' remain on display.
                PremiumOnBS_W = 0
                GearingRatio_W = 0
                Delta_W = 0
                DeltaElaticity_W = 0
            End If

            InOutMoney_W = libWarrant.GetInOutMoney(ChkVal(LastStkPrice_W), ChkVal(ExcercisePrice_W), ChkVal(ConverRatio_W), OptionType_W)

            If OptionType_W = "P" Then
                ' For a put, the discount/premium is (warrant price ÷ ratio + exercise − stock) ×
                ' ratio, rounded to 2 places.
                DiscountPremium = FormatNumber((((CDbl(Last) / CDbl(ConverRatio_W)) + CDbl(ExcercisePrice_W)) - CDbl(LastStkPrice_W)) * CDbl(ConverRatio_W), 2)
            Else
                ' For a call it is stock − (warrant price ÷ ratio + exercise), times the ratio.
                ' For example, stock 10, warrant 0.5, ratio 2 and exercise 8 give (10 − 8.25) × 2
                ' = 3.5.
                DiscountPremium = FormatNumber((CDbl(LastStkPrice_W) - ((CDbl(Last) / CDbl(ConverRatio_W)) + CDbl(ExcercisePrice_W))) * CDbl(ConverRatio_W), 2)
            End If

            If DiscountPremium <> 0 AndAlso IsNumeric(Last) AndAlso CDbl(Last) <> 0 Then
                ' Expressed as a percentage of the warrant price. With the figures above, 3.5 ÷
                ' 0.5 × 100 = 700.
                PerDiscountPremium = FormatNumber(Convert.ToDouble(DiscountPremium) / CDbl(Last) * 100, 2)
            Else
                PerDiscountPremium = 0.00
            End If
        Catch ex As Exception
            ' Callers see only the prefixed message text.
            Throw New Exception("Sub CalPriceWarrant " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Black-Scholes price with continuous dividend yield. Ssq is the variance, not the volatility.
    ''' rf is a percentage, but Q is used as a fraction.
    ''' </summary>
    Private Function BSOPM(ByVal S As String, ByVal k As String, ByVal rf As String, ByVal Q As String, ByVal Ssq As String, ByVal TimeL As String, ByVal OpType As String) As Double
        Try
            Dim d1 As Double = 0.0
            Dim d2 As Double = 0.0
            Dim Nd1 As Double = 0.0
            Dim Nd2 As Double = 0.0
            Dim rfRate As Object = CDbl(rf) / 100
            ' d1 = (ln(S/K) + (r − Q + σ²/2)·T) / √(σ²·T). A zero TimeL or Ssq divides by zero
            ' here.
            d1 = ((Math.Log(CDbl(S) / CDbl(k)) + ((rfRate - Q) + (CDbl(Ssq) / 2)) * TimeL) / (CDbl(Ssq) * TimeL) ^ 0.5)
            d2 = d1 - Math.Sqrt(CDbl(Ssq) * TimeL)
            If (UCase(OpType) = "C") Then
                Nd1 = libWarrant.NormDist(d1, 0.0, 1.0)
                ' The N(d1) value, or N(−d1) for a put, is written into libWarrant as a side
                ' effect, so later library calls can read it.
                libWarrant.Nd1 = Nd1
                Nd2 = libWarrant.NormDist(d2, 0.0, 1.0)
                ' Call: S·e^(−QT)·N(d1) − K·e^(−rT)·N(d2).
                Return CDbl(S) * Nd1 / Math.Exp(CDbl(Q) * TimeL) - (CDbl(k) * Nd2 / Math.Exp(rfRate * TimeL))
            Else
                Nd1 = libWarrant.NormDist(d1 * -1, 0.0, 1.0)
                libWarrant.Nd1 = Nd1
                Nd2 = libWarrant.NormDist(d2 * -1, 0.0, 1.0)
                ' Put: K·e^(−rT)·N(−d2) − S·e^(−QT)·N(−d1). Any OpType other than "C", in any
                ' case, is priced as a put.
                Return CDbl(k) * Nd2 / Math.Exp(rfRate * TimeL) - (CDbl(S) * Nd1 / Math.Exp(CDbl(Q) * TimeL))
            End If
        Catch ex As Exception
            ' The original message is dropped, so callers get only a generic exception.
            Throw New Exception
        End Try
    End Function


    Public Sub CalPriceAdvance(ByVal wcPriceSet As wcPriceSETAdvance)

        Try
            'Chg
            If Me.SymbolType = enumSymbolType.SetMai Then
                ' For SET/mai symbols, change is forced to zero when there is neither a previous
                ' close nor an IPO price, or when there is no last price.
                If (CDec(ChkVal(Prev)) = 0 AndAlso Me.IPO = 0) OrElse CDec(ChkVal(Last)) = 0 Then
                    Chg = (0)
                    PerChg = (0)

                ElseIf CDec(ChkVal(Prev)) = 0 AndAlso Me.IPO <> 0 Then
                    ' On a first trading day the IPO price is the base. For example, last 12 and
                    ' IPO 10 give Chg 2 and PerChg 20. When Prev is nonzero, Chg and PerChg are
                    ' left as they were set elsewhere.
                    Chg = CDec(ChkVal(Last)) - Me.IPO
                    PerChg = (CDec(ChkVal(Chg)) * 100) / Me.IPO
                End If

            End If

            'BuyVol
            If CDec(ChkVal(BuyVol)) <> 0 AndAlso CDec(ChkVal(AccVol)) <> 0 Then
                ' For example, BuyVol 300 out of AccVol 1000 gives 30.
                PerBuyVol = (CDec(ChkVal(BuyVol)) / CDec(ChkVal(AccVol))) * 100
            Else
                PerBuyVol = "0.00"
            End If

            'SellVol
            If CDec(ChkVal(SellVol)) <> 0 AndAlso CDec(ChkVal(AccVol)) <> 0 Then
                PerSellVol = (CDec(ChkVal(SellVol)) / CDec(ChkVal(AccVol))) * 100
            Else
                PerSellVol = "0.00"
            End If

            'AtoCVol
            If CDec(ChkVal(AccVol)) <> 0 AndAlso (CDec(ChkVal(BuyVol)) + CDec(ChkVal(SellVol))) <> 0 Then
                ' Volume not classed as buy or sell is the remainder. For example, 1000 − (300 +
                ' 500) = 200, which is 20 percent.
                AtoCVol = CDec(ChkVal(AccVol)) - (CDec(ChkVal(BuyVol)) + CDec(ChkVal(SellVol)))
                PerAtoCVol = (CDec(ChkVal(AtoCVol)) / CDec(ChkVal(AccVol))) * 100
            ElseIf CDec(ChkVal(AccVol)) <> 0 AndAlso (CDec(ChkVal(BuyVol)) + CDec(ChkVal(SellVol))) = 0 Then
                ' With no classified volume, all accumulated volume counts here, so PerAtoCVol is
                ' 100.
                AtoCVol = CDec(ChkVal(AccVol))
                PerAtoCVol = (CDec(ChkVal(AtoCVol)) / CDec(ChkVal(AccVol))) * 100
            Else
                AtoCVol = 0
                PerAtoCVol = 0
            End If

            'Swing
            Swing = CDec(ChkVal(High)) - CDec(ChkVal(Low))

            'PerSwing
            If (CDec(ChkVal(Prev)) = 0 AndAlso Me.IPO = 0) OrElse CDec(ChkVal(Last)) = 0 Then
                PerSwing = (0)
            ElseIf CDec(ChkVal(Prev)) = 0 AndAlso Me.IPO <> 0 Then
                ' Unlike the other percentages, PerSwing is a fraction and is not multiplied by
                ' 100. For example, a swing of 0.5 over a base of 10 gives 0.05.
                PerSwing = (CDec(ChkVal(Swing))) / Me.IPO
            ElseIf CDec(ChkVal(Prev)) <> 0 Then
                PerSwing = CDec(ChkVal(Swing)) / CDec(ChkVal(Prev))
            End If

            'PerFluct
            If IsNumeric(Avg) AndAlso CDec(ChkVal(Avg)) <> 0 Then
                ' Range as a percentage of the average price. For example, high 11, low 9 and
                ' average 10 give 20.
                PerFluct = ((CDec(ChkVal(High)) - CDec(ChkVal(Low))) / CDec(ChkVal(Avg))) * 100
            Else
                PerFluct = "0.00"
            End If

            ' Warrant pricing runs only when the caller supplies a list of warrant share types
            ' that contains this symbol's ShareType.
            If Symbol <> "" AndAlso wcPriceSet.listIsWarrant IsNot Nothing AndAlso wcPriceSet.listIsWarrant.Contains(ShareType) Then
                CalPriceWarrant()

            Else
                ExpirDate_W = "N/A"
            End If
        Catch ex As Exception
            ' A warrant failure arrives here already prefixed, so the message reads "Sub Calculate
            ' Sub CalPriceWarrant …".
            Throw New Exception("Sub Calculate " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The SET list is checked before the TFEX list, so a symbol in both is classed SetMai. A
    ''' symbol in neither list returns the enum's default zero value, and so does any exception,
    ''' which is swallowed. The result is returned boxed as Object.
    ''' </summary>
    Private Function GetSymbolType() As Object
        Dim symbolKind As enumSymbolType
        Try
            If Symbol = "" Then
                symbolKind = enumSymbolType.None
            ElseIf arrIsSETSymbols.Contains(Symbol) Then
                symbolKind = enumSymbolType.SetMai
            ElseIf arrIsTFEXSymbols.Contains(Symbol) Then
                symbolKind = enumSymbolType.Tfex
            End If

        Catch ex As Exception

        End Try
        Return symbolKind
    End Function

    ''' <summary>
    ''' Display precision is 2 decimal places, or 4 for TFEX symbols listed in oListOfTFEXInterest.
    ''' Any exception is swallowed and leaves 2.
    ''' </summary>
    Private Function CalNumberDigit() As Object
        Dim dig As Integer = 2
        Try
            If Symbol <> "" AndAlso Me.SymbolType = enumSymbolType.Tfex Then
                If oListOfTFEXInterest.Contains(Symbol) Then
                    dig = 4
                End If
            End If
        Catch ex As Exception
        End Try
        Return dig
    End Function
End Class
