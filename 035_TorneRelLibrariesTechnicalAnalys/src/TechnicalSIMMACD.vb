' Turns MACD into buy and sell signals at closing prices. Calculate gets MACD and signal-line
' values from a TechnicalMACD, which is cached in CalculateTechnicals under "TMACD". It scans bars
' for bullish or bearish conditions and carries the position flag between runs through PrevBuyFlag
' and LastBuyFlag, as the other simulators do. When EnabledSignalPrice is set, Calculate then
' calls FindSignalPrice, which steps a hypothetical last price up or down and recomputes a fresh
' MACD each time. The search looks for a price that would produce the next expected signal, with
' FindPriceCount limiting how deep the recursion goes.
Imports System.Drawing

Public Class TechnicalSIMMACD
    Inherits Technical

    Public Const MACD_STRING As String = "MACD"
    Public Const MACD_SIGNAL_STRING As String = "Signal"
    Public Const MACD_HIST_STRING As String = "Hist"

    Public Const MACD_BUY_STRING As String = "SIM_MACD.Buy"
    Public Const MACD_SELL_STRING As String = "SIM_MACD.Sell"

    ''' <summary>
    ''' Counts the recursive FindSignalPrice calls. Calculate resets it to 0 before starting a
    ''' search, and the search stops recursing once it passes 50.
    ''' </summary>
    Private FindPriceCount As Integer = 0
    Public Sub New()
        Name = "Simulate  Moving Average Convergence / Divergence"
        Symbol = "SIM_MACD"
        Group = GroupTypes.Simulate
        Dim p As Parameter
        Dim l As LineSerie

        ' Parameter order is relied on by index: 0 is long cycle, 1 is short cycle and 2 is signal
        ' periods. Both Calculate and FindSignalPrice copy them into TechnicalMACD in that order.
        p = New Parameter("Long Cycle", 26, 999, 1, 1)
        Parameters.Add(p)
        p = New Parameter("Short Cycle", 12, 999, 1, 1)
        Parameters.Add(p)
        p = New Parameter("Signal Periods", 9, 999, 1, 1)
        Parameters.Add(p)

        l = New LineSerie(MACD_BUY_STRING, ColorTranslator.FromHtml("#800080"))
        l.DisplayType = LineSerie.LineSerieTypes.BuySignal
        LineSeries.Add(l)
        l = New LineSerie(MACD_SELL_STRING, ColorTranslator.FromHtml("#660000"))
        l.DisplayType = LineSerie.LineSerieTypes.SellSignal
        LineSeries.Add(l)

        LineSize = LineSizes.Thin
        BuyFieldIndex = 0
        SellFieldIndex = 1
        Simulation = True
        ' Because both flags are set, Calculate records the next expected signal and runs the
        ' signal price search after its scan.
        SupportSignalPrice = True
        EnabledSignalPrice = True
        SupportAlert = True
        CreateOnDefaultPanel = True
        Description = "Simulate with MACD indicator." & _
            "BUY when MACD>0 AndAlso MACD>Signal AndAlso SELL" & _
            "when MACD<0 AndAlso MACD<Signal"
        SupportSimulation = True
        UsingPRSTFEX = True
        Me.SupportRealtimePortalCalculation = True
    End Sub

    <System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Public Overrides Sub Calculate()
        Dim PRICEFIELDNAME As String
        Dim buyName As String = MACD_BUY_STRING
        Dim sellName As String = MACD_SELL_STRING
        Dim SIGNALFIELDNAME, HISTFIELDNAME As String
        If Me.FieldResult Is Nothing Then
            PRICEFIELDNAME = MACD_STRING
        Else
            PRICEFIELDNAME = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db
        Dim priceRs As Recordset = Me.Rs
        Dim SLongCycle As Single = Me.Parameters(0).Value
        Dim SShortCycle As Single = Me.Parameters(1).Value
        Dim SSignalPeriods As Single = Me.Parameters(2).Value
        SIGNALFIELDNAME = MACD_SIGNAL_STRING
        HISTFIELDNAME = MACD_HIST_STRING

        ' Any runtime error from here on jumps to ERRORLABEL, where it is replaced by error 1105.
        ' The normal path leaves through the Return before that label.
        On Error GoTo ERRORLABEL

        Dim declaredCount As Integer = currentDb.GetRecordCount


        LineSeries(0).DisplayName = String.Format(".{0} {1}", MACD_BUY_STRING, getOptionalString)
        LineSeries(1).DisplayName = String.Format(".{0} {1}", MACD_SELL_STRING, getOptionalString)

        Dim MACD As Technical = Nothing
        ' In partial mode the cached MACD is recalculated on the current database. Otherwise a new
        ' MACD is created with this technical's Simulation flag and cycles, then cached.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TMACD") Then
            MACD = Me.CalculateTechnicals("TMACD")
            MACD.CalculateMode = CalculationModes.PartialRecords
            MACD.Db = Db
            If Me.SupportRealtimePortalCalculation Then
                MACD.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            MACD.Calculate()
        Else
            MACD = New TechnicalMACD
            With MACD
                .Db = Db
                .Simulation = Me.Simulation
                .Parameters(0).Value = SLongCycle
                .Parameters(1).Value = SShortCycle
                .Parameters(2).Value = SSignalPeriods
                If Me.SupportRealtimePortalCalculation Then
                    MACD.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
                End If
                .Calculate()
            End With
            If Me.CalculateTechnicals.ContainsKey("TMACD") Then
                Me.CalculateTechnicals("TMACD") = MACD
            Else
                Me.CalculateTechnicals.Add("TMACD", MACD)
            End If
        End If
        With MACD
            Dim MACDRefCount As Integer
            Dim macdR As Recordset = .Result
            Dim buyQ As Boolean = False

            Dim i As Integer
            Dim MacdVal, SigVal, MacdValLast, SigValLast As Double
            ' Without realtime portal calculation the scan starts at long cycle plus signal
            ' periods. With the defaults that is 26 + 9 = 35, so bars 0 to 34 get no signals. With
            ' realtime portal calculation the scan starts at bar 1, because each bar reads the one
            ' before it.
            If Me.EnabledRealtimePortalCalculation Then
                i = 1
            Else
                i = CInt(SLongCycle + SSignalPeriods)
            End If

            If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then Me.CalculateValues.Add("PrevBuyFlag", CDbl(buyQ))
            If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then Me.CalculateValues.Add("LastBuyFlag", CDbl(buyQ))


            Dim buyFields As Field
            ' Same incremental scheme as the other simulators. When the bar count has grown, a
            ' slot is appended and the state after the old last bar is restored. When the count is
            ' unchanged, the last slot is cleared and the state before that bar is restored.
            ' Either way only the last bar is rescanned.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(buyName) Then
                buyFields = Me.CalculateFields(buyName)
                If declaredCount <> buyFields.Items.Count Then
                    buyFields.Items.Add(NULL_VALUE)
                    buyQ = Not Me.CalculateValues("LastBuyFlag") = 0
                    Me.CalculateValues("PrevBuyFlag") = Me.CalculateValues("LastBuyFlag")
                Else
                    buyQ = Not Me.CalculateValues("PrevBuyFlag") = 0
                    buyFields.Items(declaredCount - 1) = NULL_VALUE
                End If
                i = declaredCount - 1
            Else
                buyFields = New Field(buyName, declaredCount)
            End If

            Dim sellFields As Field
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sellName) Then
                sellFields = Me.CalculateFields(sellName)
                If declaredCount <> sellFields.Items.Count Then
                    sellFields.Items.Add(NULL_VALUE)
                Else
                    sellFields.Items(declaredCount - 1) = NULL_VALUE
                End If
                i = declaredCount - 1
            Else
                sellFields = New Field(sellName, declaredCount)
            End If
            For MACDRefCount = i To declaredCount - 1
                MacdVal = macdR.GetField(MACD_STRING).GetValue(MACDRefCount)
                SigVal = macdR.GetField(MACD_SIGNAL_STRING).GetValue(MACDRefCount)
                MacdValLast = macdR.GetField(MACD_STRING).GetValue(MACDRefCount - 1)
                SigValLast = macdR.GetField(MACD_SIGNAL_STRING).GetValue(MACDRefCount - 1)

                ' A bar where any of the four values is NULL_VALUE gets no signal, and the
                ' position flags are not saved for that bar.
                If MacdVal <> NULL_VALUE AndAlso SigVal <> NULL_VALUE AndAlso MacdValLast <> NULL_VALUE AndAlso SigValLast <> NULL_VALUE Then
                    ' AndAlso binds tighter than OrElse, so a buy fires either when MACD is above
                    ' zero and above the signal while flat, or on any upward cross whether or not
                    ' a position is open. Example: with buyQ True, MACD 0.5 and signal 0.3 after
                    ' 0.2 and 0.25 on the previous bar, the cross clause still marks a buy. The
                    ' ElseIf means a bar that meets the buy test is never checked for a sell.
                    If (MacdVal > 0) AndAlso (MacdVal > SigVal) AndAlso (buyQ = False) OrElse (MacdVal > SigVal) AndAlso (MacdValLast < SigValLast) Then
                        buyFields.SetValue(MACDRefCount, CDbl(priceRs.GetValue("Close", MACDRefCount)))
                        buyQ = True
                        ' After a buy the next expected signal is a sell, so NextBuySellFlag
                        ' becomes "S" and LastSignalColor takes the sell series colour. The sell
                        ' branch below mirrors this with "B" and the buy colour. LastSignalKey
                        ' uses the buy series name in both branches.
                        If Me.EnabledSignalPrice Then
                            Me.NextBuySellFlag = "S"
                            Me.LastSignalKey = "#" & LineSeries(0).Name
                            Me.LastSignalColor = LineSeries(1).LineColor
                        End If
                    ElseIf (MacdVal < 0) AndAlso (MacdVal < SigVal) AndAlso (buyQ = True) OrElse (MacdVal < SigVal) AndAlso (MacdValLast > SigValLast) Then
                        sellFields.SetValue(MACDRefCount, CDbl(priceRs.GetValue("Close", MACDRefCount)))
                        buyQ = False
                        If Me.EnabledSignalPrice Then
                            Me.NextBuySellFlag = "B"
                            Me.LastSignalKey = "#" & LineSeries(0).Name
                            Me.LastSignalColor = LineSeries(0).LineColor
                        End If
                    End If

                    ' Bars before the last update PrevBuyFlag, and the last bar updates
                    ' LastBuyFlag, which is what partial runs restore from.
                    If MACDRefCount <> declaredCount - 1 Then
                        If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
                            Me.CalculateValues("PrevBuyFlag") = CDbl(buyQ)
                        Else
                            Me.CalculateValues.Add("PrevBuyFlag", CDbl(buyQ))
                        End If
                    Else
                        If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
                            Me.CalculateValues("LastBuyFlag") = CDbl(buyQ)
                        Else
                            Me.CalculateValues.Add("LastBuyFlag", CDbl(buyQ))
                        End If
                    End If
                End If
            Next

            ' The search starts one price step away from the last close: upward when a buy is
            ' expected and signal prices are supported, otherwise downward. LastSignalPrice 0
            ' means no price has been found yet.
            If Me.EnabledSignalPrice Then
                Dim lastprice As Decimal = priceRs.GetValue("Close", declaredCount - 1)
                LastSignalPrice = 0
                FindPriceCount = 0
                If NextBuySellFlag = "B" AndAlso Me.SupportSignalPrice Then
                    FindSignalPrice(lastprice + Me.GetPriceStep(lastprice), NextBuySellFlag)
                Else
                    FindSignalPrice(lastprice - Me.GetPriceStep(lastprice), NextBuySellFlag)
                End If
            End If

            ' Set regardless of the MACD technical's own IsNotNullResult.
            Me.IsNotNullResult = True

            ' The previous result is disposed before the new buy and sell recordset replaces it.
            ' The same fields are cached for the next partial run.
            If Me.Result IsNot Nothing Then Me.Result.Dispose()

            Dim resultRs = New Recordset()
            resultRs.AddField(buyFields)
            resultRs.AddField(sellFields)
            If Me.CalculateFields.ContainsKey(buyName) Then
                Me.CalculateFields(buyName) = buyFields
            Else
                Me.CalculateFields.Add(buyName, buyFields)
            End If
            If Me.CalculateFields.ContainsKey(sellName) Then
                Me.CalculateFields(sellName) = sellFields
            Else
                Me.CalculateFields.Add(sellName, sellFields)
            End If
            Me.Result = resultRs
            Return
        End With

' Reached only through On Error; whatever error occurred is replaced with error 1105 and a fixed
' message.
ERRORLABEL:
        Err.Raise(1105, "Oscillator.MACD.UnexpectedError", "An unexpected error has occured")

    End Sub

    ''' <summary>
    ''' Calculates a fresh MACD on the same database, passing the candidate Price in as
    ''' LastSignalPrice, and tests only the last bar. If the requested signal, "B" or "S", appears
    ''' there, Price is stored in this technical's LastSignalPrice. If not, the method calls itself
    ''' with Price moved by one price step, as long as FindPriceCount is still 50 or less.
    ''' </summary>
    Public Overrides Sub FindSignalPrice(ByVal Price As Decimal, ByVal FindBuySell As String)
        Dim PRICEFIELDNAME As String
        Dim buyName As String = MACD_BUY_STRING
        Dim sellName As String = MACD_SELL_STRING
        Dim SIGNALFIELDNAME, HISTFIELDNAME As String
        If Me.FieldResult Is Nothing Then
            PRICEFIELDNAME = MACD_STRING
        Else
            PRICEFIELDNAME = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db
        Dim priceRs As Recordset = Me.Rs
        Dim SLongCycle As Single = Me.Parameters(0).Value
        Dim SShortCycle As Single = Me.Parameters(1).Value
        Dim SSignalPeriods As Single = Me.Parameters(2).Value
        ' Incremented on every call, including each recursive one, so the 50-step limit counts the
        ' calls made since Calculate reset the counter.
        FindPriceCount += 1
        SIGNALFIELDNAME = MACD_SIGNAL_STRING
        HISTFIELDNAME = MACD_HIST_STRING

        Dim declaredCount As Integer = currentDb.GetRecordCount

        Dim buyFields = New Field(buyName, declaredCount)
        Dim sellFields As New Field(sellName, declaredCount)

        ' A new MACD is built for each candidate price rather than using the cached one, and it is
        ' disposed at the end of the call.
        Dim MACD = New TechnicalMACD
        With MACD
            .Db = Me.Db
            .Parameters(0).Value = SLongCycle
            .Parameters(1).Value = SShortCycle
            .Parameters(2).Value = SSignalPeriods
            .LastSignalPrice = Price
            .Calculate()

            Dim macdR As Recordset = .Result

            Dim buyQ As Boolean = False
            Dim i As Integer

            Dim MacdVal, SigVal, MacdValLast, SigValLast As Double
            Dim buyflag As Boolean = True

            ' The count is taken from the MACD result itself, so the bar tested is that
            ' recordset's last one.
            declaredCount = macdR.GetField(MACD_STRING).GetRecordCount

            ' The range covers a single index, the last bar, and compares it with the bar before
            ' it.
            For i = declaredCount - 1 To declaredCount - 1
                MacdVal = macdR.GetField(MACD_STRING).GetValue(i)
                SigVal = macdR.GetField(MACD_SIGNAL_STRING).GetValue(i)
                MacdValLast = macdR.GetField(MACD_STRING).GetValue(i - 1)
                SigValLast = macdR.GetField(MACD_SIGNAL_STRING).GetValue(i - 1)

                If MacdVal <> NULL_VALUE AndAlso SigVal <> NULL_VALUE AndAlso MacdValLast <> NULL_VALUE AndAlso SigValLast <> NULL_VALUE Then
                    ' The same conditions as in Calculate, but without the position checks. A
                    ' match only counts when it agrees with the direction asked for in
                    ' FindBuySell.
                    If (MacdVal > 0) AndAlso (MacdVal > SigVal) OrElse (MacdVal > SigVal) AndAlso (MacdValLast < SigValLast) Then
                        If FindBuySell = "B" Then
                            buyFields.SetValue(i, CDbl(priceRs.GetValue("Close", i)))
                            buyQ = True
                            buyflag = False

                            LastSignalPrice = Price
                        End If
                    ElseIf (MacdVal < 0) AndAlso (MacdVal < SigVal) OrElse (MacdVal < SigVal) AndAlso (MacdValLast > SigValLast) Then
                        If FindBuySell = "S" Then
                            sellFields.SetValue(i, CDbl(priceRs.GetValue("Close", i)))
                            buyQ = False
                            buyflag = True
                            LastSignalPrice = Price
                        End If
                    End If

                End If
            Next
            ' Example: last close 100 and a constant step of 0.5. Calculate tries 100.5 as call 1,
            ' and each unmatched call recurses with the next price. Recursion stops once
            ' FindPriceCount passes 50, so call 51 tries 125.5 and is the last. The direction is
            ' taken from NextBuySellFlag, which matches the FindBuySell value passed in by
            ' Calculate.
            If LastSignalPrice = 0 AndAlso FindPriceCount <= 50 Then
                If NextBuySellFlag = "B" Then
                    FindSignalPrice(Price + Me.GetPriceStep(Price), NextBuySellFlag)
                Else
                    FindSignalPrice(Price - Me.GetPriceStep(Price), NextBuySellFlag)
                End If
            End If
        End With
        ' Each recursion level disposes its own MACD only after any deeper call has returned.
        MACD.Dispose()

    End Sub
End Class
