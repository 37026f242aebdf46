' Computes the Percentage Price Oscillator over the close field and publishes five output series
' in a fixed order: PPO, Signal, Hist, Buy and Sell. The constructor registers three parameters
' and five line series, and Calculate reads the parameters by index and names the series by index.
' Calculate builds a slow and a fast exponential moving average and turns their gap into a
' percentage. It smooths that percentage into a signal line, subtracts the two to get the
' histogram and, when simulating, marks crossover trades. Fields, sub-technicals and buy flags are
' cached between calls so that a partial-records run recomputes only the last row.
Imports System.Drawing
Imports TorneRel.Libraries.Recordsets


''' <summary>
''' The Percentage Price Oscillator (PPO) is a momentum oscillator that measures the difference between two moving averages as a percentage of the larger moving average. As with its cousin, MACD, the Percentage Price Oscillator is shown with a signal line, a histogram and a centerline. Signals are generated with signal line crossovers, centerline crossovers and divergences. Because these signals are no different than those associated with MACD, this article will focus on a few differences between the two. First, PPO readings are not subject to the price level of the security. Second, PPO readings for different securities can be compared, even when there are large differences in the price
''' </summary>
Public Class TechnicalPPO
    Inherits Technical

    ''' <summary>
    ''' These names serve as series names, output field names and keys into CalculateFields, so
    ''' renaming one stops an earlier call's cached field from being found.
    ''' </summary>
    Public Const PPO_STRING = "PPO"
    Public Const PPO_SIGNAL_STRING = "Signal"
    Public Const PPO_HIST_STRING = "Hist"
    Public Const PPO_BUY_STRING = "PPO.Buy"
    Public Const PPO_SELL_STRING = "PPO.Sell"
    Public Sub New()
        Me.Name = "Percentage Price Oscillator"
        Me.Symbol = PPO_STRING
        Me.Group = GroupTypes.Oscillator

        'Add parameters
        Dim lcParam As New Parameter("Long Cycle", 26, 999, 1, 1)
        ' Calculate reads parameters by position: index 0 is the long cycle, 1 the short cycle and
        ' 2 the signal periods, so the order of these Add calls must not change.
        Me.Parameters.Add(lcParam)
        lcParam = New Parameter("Short Cycle", 12, 999, 1, 1)
        Me.Parameters.Add(lcParam)
        lcParam = New Parameter("Signal Periods", 9, 999, 1, 1)
        Me.Parameters.Add(lcParam)

        ' Series are added in the order PPO, Signal, Hist, Buy, Sell. Calculate sets display names
        ' by index and adds result fields in the same order, and BuyFieldIndex 3 and
        ' SellFieldIndex 4 below point at the Buy and Sell positions.
        Dim lcList As LineSerie
        lcList = New LineSerie(PPO_STRING, Color.GreenYellow)
        Me.LineSeries.Add(lcList)
        lcList = New LineSerie(PPO_SIGNAL_STRING, Color.LightGray)
        Me.LineSeries.Add(lcList)
        lcList = New LineSerie(PPO_HIST_STRING, Color.Beige)
        lcList.DisplayType = LineSerie.LineSerieTypes.Histogram
        Me.LineSeries.Add(lcList)
        lcList = New LineSerie(PPO_BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#0080FF"))
        lcList.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(lcList)
        lcList = New LineSerie(PPO_SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#FF80C0"))
        lcList.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(lcList)

        Me.LineSize = LineSizes.Thin
        Me.SupportSimulation = True
        Me.BuyFieldIndex = 3
        Me.SellFieldIndex = 4
        Me.CreateOnDefaultPanel = False

        Me.Description = "The Percentage Price Oscillator (PPO) is a momentum oscillator that measures the difference between two moving averages as a percentage of the larger moving average. As with its cousin, MACD, the Percentage Price Oscillator is shown with a signal line, a histogram and a centerline. Signals are generated with signal line crossovers, centerline crossovers and divergences. Because these signals are no different than those associated with MACD, this article will focus on a few differences between the two. First, PPO readings are not subject to the price level of the security. Second, PPO readings for different securities can be compared, even when there are large differences in the price."

        Me.UsingPRSTFEX = True
        Me.SupportRealtimePortalCalculation = True
        'Set display up down color
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
        Me.exceptUsing = False
    End Sub


    ''' <summary>
    ''' The output PPO field takes its name from FieldResult when one is set, otherwise PPO. In
    ''' PartialRecords mode with cached fields and sub-technicals, only the last row is recomputed;
    ''' otherwise every row from the warm-up point on is filled.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim symbolName As String
        If Me.FieldResult Is Nothing Then
            symbolName = PPO_STRING
        Else
            symbolName = Me.FieldResult.Fieldname
        End If

        Dim db As Database = Me.Db
        Dim longcycle As Single = Me.Parameters(0).Value
        Dim shortcycle As Single = Me.Parameters(1).Value
        Dim signalPeriods As Single = Me.Parameters(2).Value

        Dim histoName As String
        histoName = PPO_HIST_STRING

        ' Example: with parameters 26, 12 and 9 the first series is shown as .PPO(26,12,9)
        ' followed by the optional string.
        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2},{3}) {4}", PPO_STRING, longcycle, shortcycle, signalPeriods, getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", PPO_SIGNAL_STRING, getOptionalString)
        Me.LineSeries(2).DisplayName = String.Format(".{0} {1}", PPO_HIST_STRING, getOptionalString)

        ' From here any runtime error jumps to ErrorHandler, which replaces it with error 1105 and
        ' a fixed message, so the original error number and text are not passed on.
        On Error GoTo ErrorHandler

        'Declare variables
        Dim dblTmp As Double            ' PPO value, then PPO - Signal
        Dim curValue, curSignal, preValue, preSignal As Double

        Dim lngTotal As Int32       '       ' Alias for db.CurrentRecordset.item("Total")

        Dim row As Int32        '; 

        Dim fldBuy As Field
        Dim fldSignal, fldPPO, fldHisto As Field
        Dim fldSell As Field
        Dim fLength As Int32
        Dim startIndex As Int32
        Dim recSlowEma, recFastEma, recResult As Recordset
        Dim crossAbove As Boolean

        Dim fEma1, fEma2, fEmaSignal As Technical
        Dim buyName, sellName As String

        'Init value
        If LastSignalPrice <> 0D Then
            lngTotal = db.GetRecordCount + 1
        Else
            lngTotal = db.GetRecordCount
        End If

        'Get result from slow EMA
        Dim lowField As Field = Me.GetFieldSource(SourceTypes.Close)
        ' In partial mode a cached EMA1 is reused and recalculated against the current database
        ' and source. Otherwise a new exponential average over longcycle periods is built and
        ' stored under EMA1, replacing any older entry.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("EMA1") Then
            fEma1 = Me.CalculateTechnicals("EMA1")
            fEma1.CalculateMode = CalculationModes.PartialRecords
            fEma1.Db = Me.Db
            If SupportRealtimePortalCalculation Then
                fEma1.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            fEma1.CustomFieldSource = lowField
            fEma1.Calculate()
        Else
            fEma1 = Technical.GetMovingTechnical(MovingAverageType.Exponential, Me.Db, lowField, longcycle, 0.65, New Field("EMA"), LastSignalPrice, Me.CalculateMode, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("EMA1") Then
                Me.CalculateTechnicals("EMA1") = fEma1
            Else
                Me.CalculateTechnicals.Add("EMA1", fEma1)
            End If
        End If


        recSlowEma = fEma1.Result
        'Get result from fast EMA
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("EMA2") Then
            fEma2 = Me.CalculateTechnicals("EMA2")
            fEma2.CalculateMode = CalculationModes.PartialRecords
            fEma2.Db = Me.Db
            If SupportRealtimePortalCalculation Then
                fEma2.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            fEma2.CustomFieldSource = lowField
            fEma2.Calculate()
        Else
            fEma2 = Technical.GetMovingTechnical(MovingAverageType.Exponential, Me.Db, lowField, shortcycle, 0.65, New Field("EMA"), LastSignalPrice, Me.CalculateMode, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("EMA2") Then
                Me.CalculateTechnicals("EMA2") = fEma2
            Else
                Me.CalculateTechnicals.Add("EMA2", fEma2)
            End If
        End If
        recFastEma = fEma2.Result

        ' Rows before the longer of the two cycles are skipped; for example, long 26 and short 12
        ' give startIndex 25. In realtime portal mode the scan starts at row 1.
        If EnabledRealtimePortalCalculation Then
            startIndex = 1
        Else
            If longcycle > shortcycle Then
                startIndex = longcycle - 1
            Else
                startIndex = shortcycle - 1
            End If
        End If

        db.SetPosition(startIndex)


        fLength = lngTotal - 1


        'Check if PPO field contains in CalculateFields variable (Use for realtime calculation or partial records calculation)
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(symbolName) Then
            fldPPO = Me.CalculateFields.Item(symbolName)
            'Check again to make sure PPO field don't contains in CalculateFields variable
            If lngTotal <> fldPPO.Items.Count Then
                fldPPO.Items.Add(Technical.NULL_VALUE)
            End If
            startIndex = fLength
        Else
            fldPPO = New Field(symbolName, lngTotal)
        End If

        ' PPO is the fast EMA minus the slow EMA as a percentage of the slow EMA. Example: fast
        ' 105 and slow 100 give (105 - 100) / 100 * 100 = 5. A row where either EMA is null gets
        ' NULL_VALUE.
        For row = startIndex To fLength Step 1
            If recFastEma.GetValue("EMA", row) <> NULL_VALUE AndAlso recSlowEma.GetValue("EMA", row) <> NULL_VALUE Then
                dblTmp = ((recFastEma.GetValue("EMA", row) - recSlowEma.GetValue("EMA", row)) / recSlowEma.GetValue("EMA", row)) * 100
            Else
                dblTmp = NULL_VALUE
            End If

            ' IsNotNullResult is set at the first non-null value and never cleared by this method.
            If Not Me.IsNotNullResult AndAlso dblTmp <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            fldPPO.SetValue(row, dblTmp)
        Next
        ' The signal line is an exponential average of the PPO field itself over signalPeriods. It
        ' is cached under EMASignal the same way as the two price averages, writes a field named
        ' Signal and is given 0 as LastSignalPrice.
        fEmaSignal = Nothing

        '#Seventh stage - Fill PPO_Signal values and add to recordset 

        'Get result from EMA of PPO value as signal

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("EMASignal") Then
            fEmaSignal = Me.CalculateTechnicals("EMASignal")
            fEmaSignal.CalculateMode = CalculationModes.PartialRecords
            fEmaSignal.Db = Me.Db
            If SupportRealtimePortalCalculation Then
                fEmaSignal.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            fEmaSignal.CustomFieldSource = fldPPO
            fEmaSignal.Calculate()
        Else
            fEmaSignal = Technical.GetMovingTechnical(MovingAverageType.Exponential, Me.Db, fldPPO, signalPeriods, 0.65, New Field(PPO_SIGNAL_STRING), 0D, Me.CalculateMode, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("EMASignal") Then
                Me.CalculateTechnicals("EMASignal") = fEmaSignal
            Else
                Me.CalculateTechnicals.Add("EMASignal", fEmaSignal)
            End If
        End If


        fldSignal = fEmaSignal.Result.GetField(PPO_SIGNAL_STRING)

        ' Reuse of the histogram field follows the PPO field's rule: one null slot is appended for
        ' a new bar and only the last row is recomputed.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(histoName) Then
            fldHisto = Me.CalculateFields.Item(histoName)
            'Check again to make sure histogram field don't contains in CalculateFields variable
            If lngTotal <> fldHisto.Items.Count Then
                fldHisto.Items.Add(Technical.NULL_VALUE)
            End If
            startIndex = fLength
        Else
            fldHisto = New Field(histoName, lngTotal)
        End If

        'Main code : Calculate and add value to field results
        For row = startIndex To fLength Step 1
            ' The histogram is PPO minus Signal. Example: PPO 5 and Signal 3 give 2; if either is
            ' null the row is NULL_VALUE.
            If fldPPO.GetValue(row) <> NULL_VALUE AndAlso fldSignal.GetValue(row) <> NULL_VALUE Then
                dblTmp = fldPPO.GetValue(row) - fldSignal.GetValue(row)
            Else
                dblTmp = NULL_VALUE
            End If
            If Not Me.IsNotNullResult AndAlso dblTmp <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            fldHisto.SetValue(row, dblTmp)
        Next

        buyName = PPO_BUY_STRING
        sellName = PPO_SELL_STRING

        crossAbove = False

        ' Trade signals are looked for only after the long cycle plus the signal periods, e.g. 26
        ' + 9 = 35; in partial mode the code below moves this to the last row.
        startIndex = longcycle + signalPeriods

        ' crossAbove tracks whether a buy is open. Its state is stored as a Double in two slots:
        ' PrevBuyFlag holds the state after the next-to-last row and LastBuyFlag the state after
        ' the last row. This lets the last bar be recomputed from the state before it.
        If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
            Me.CalculateValues.Add("PrevBuyFlag", CDbl(crossAbove))
        End If
        If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then
            Me.CalculateValues.Add("LastBuyFlag", CDbl(crossAbove))
        End If

        'Check if buy field contains in CalculateFields variable (Use for realtime calculation or partial records calculation)
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(buyName) Then
            fldBuy = Me.CalculateFields.Item(buyName)
            'Check again to make sure buy field don't contains in CalculateFields variable
            If lngTotal <> fldBuy.Items.Count Then
                fldBuy.Items.Add(Technical.NULL_VALUE)
                crossAbove = Me.CalculateValues("LastBuyFlag")
                Me.CalculateValues("PrevBuyFlag") = Me.CalculateValues("LastBuyFlag")
            Else
                crossAbove = Me.CalculateValues("PrevBuyFlag")
                fldBuy.Items(lngTotal - 1) = Technical.NULL_VALUE
            End If
            startIndex = lngTotal - 1
        Else
            fldBuy = New Field(buyName, lngTotal)
        End If

        'Check if sell field contains in CalculateFields variable (Use for realtime calculation or partial records calculation)
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sellName) Then
            fldSell = Me.CalculateFields.Item(sellName)
            'Check again to make sure sell field don't contains in CalculateFields variable
            If lngTotal <> fldSell.Items.Count Then
                fldSell.Items.Add(Technical.NULL_VALUE)
            Else
                ' The same bar is being redone, so any earlier sell mark on it is cleared before
                ' the loop may set it again.
                fldSell.Items(lngTotal - 1) = Technical.NULL_VALUE
            End If
            startIndex = lngTotal - 1
        Else
            fldSell = New Field(sellName, lngTotal)
        End If

        Me.LineSeries(3).DisplayName = String.Format(".{0} {1}", PPO_BUY_STRING, getOptionalString)
        Me.LineSeries(4).DisplayName = String.Format(".{0} {1}", PPO_SELL_STRING, getOptionalString)
        'Check buy signal            
        If Me.Simulation Then
            ' Each row is compared with row - 1, so startIndex must be at least 1.
            For row = startIndex To lngTotal - 1 Step 1
                curValue = fldPPO.GetValue(row)
                curSignal = fldSignal.GetValue(row)
                preValue = fldPPO.GetValue(row - 1)
                preSignal = fldSignal.GetValue(row - 1)
                If curValue <> NULL_VALUE AndAlso curSignal <> NULL_VALUE AndAlso preValue <> NULL_VALUE AndAlso preSignal <> NULL_VALUE Then
                    ' A buy is marked when no trade is open and either PPO is positive and above
                    ' Signal, or PPO has crossed above Signal since the previous row. Example:
                    ' previous PPO 1.0 under Signal 1.2, now 1.5 over 1.3, marks a buy at the
                    ' close price. The sell rule mirrors this with negative values and a downward
                    ' cross.
                    If (curValue > 0 AndAlso curValue > curSignal AndAlso Not crossAbove) OrElse (curValue > curSignal AndAlso preValue < preSignal AndAlso Not crossAbove) Then
                        fldBuy.SetValue(row, lowField.GetValue(row))
                        crossAbove = True
                    ElseIf (curValue < 0 AndAlso curValue < curSignal AndAlso crossAbove) OrElse (curValue < curSignal AndAlso preValue > preSignal AndAlso crossAbove) Then
                        fldSell.SetValue(row, lowField.GetValue(row))
                        crossAbove = False
                    End If
                End If
                ' The state after every row except the last goes to PrevBuyFlag, and the last
                ' row's state goes to LastBuyFlag.
                If row <> lngTotal - 1 Then
                    If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
                        Me.CalculateValues.Item("PrevBuyFlag") = CDbl(crossAbove)
                    Else
                        Me.CalculateValues.Add("PrevBuyFlag", CDbl(crossAbove))
                    End If
                Else
                    If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
                        Me.CalculateValues.Item("LastBuyFlag") = CDbl(crossAbove)
                    Else
                        Me.CalculateValues.Add("LastBuyFlag", CDbl(crossAbove))
                    End If
                End If

            Next
        End If

        'Create collection of technical result by recordset type class
        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If
        recResult = New Recordset

        ' Fields are added as PPO, Signal and Hist here, then Buy and Sell further down, matching
        ' the line series order and the buy and sell field indexes.
        recResult.AddField(fldPPO)
        recResult.AddField(fldSignal)
        recResult.AddField(fldHisto)

        'set calculate value
        UpdateFiledInfo(fldPPO)
        UpdateFiledInfo(fldSignal)
        ' Storing these fields lets the next partial-records call extend them instead of
        ' rebuilding every row; Signal is not stored here because it comes from the cached
        ' EMASignal technical.
        If Me.CalculateFields.ContainsKey(symbolName) Then
            Me.CalculateFields.Item(symbolName) = fldPPO
        Else
            Me.CalculateFields.Add(symbolName, fldPPO)
        End If

        If Me.CalculateFields.ContainsKey(histoName) Then
            Me.CalculateFields.Item(histoName) = fldHisto
        Else
            Me.CalculateFields.Add(histoName, fldHisto)
        End If

        If CalculateFields.ContainsKey(buyName) Then
            CalculateFields.Item(buyName) = fldBuy
        Else
            CalculateFields.Add(buyName, fldBuy)
        End If

        If CalculateFields.ContainsKey(sellName) Then
            CalculateFields.Item(sellName) = fldSell
        Else
            CalculateFields.Add(sellName, fldSell)
        End If

        recResult.AddField(fldBuy)
        recResult.AddField(fldSell)

        ' The EMA result recordsets are released once PPO has been computed from them.
        recSlowEma.Dispose()
        recFastEma.Dispose()

        Me.Result = recResult

        Return
' Reached only through On Error; the normal path leaves by the Return just above.
ErrorHandler:

        Err.Raise(1105, "Oscillator.PPO.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
