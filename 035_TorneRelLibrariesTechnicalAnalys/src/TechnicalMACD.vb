' Computes MACD as the difference of two exponential moving averages of the source field, plus a
' signal line that is an exponential average of that difference. When Simulation is on, it also
' fills buy and sell marker fields at crossover points. Each average comes from a sub-technical
' kept in CalculateTechnicals, output fields are kept in CalculateFields, and the buy/sell state
' is carried between calls in CalculateValues, so a partial calculation recomputes only the newest
' record. Any runtime error inside Calculate is re-raised as one generic error.
Imports System.Drawing

Public Class TechnicalMACD
    Inherits Technical
    ''' <summary>
    ''' Public names for the output fields; MACD_STRING is replaced by FieldResult's name when one
    ''' is set.
    ''' </summary>
    Public Const MACD_STRING As String = "MACD"
    Public Const MACD_SIGNAL_STRING As String = "Signal"
    Public Const MACD_HIST_STRING As String = "Hist"
    Public Const MACD_BUY_STRING As String = "MACD.Buy"
    Public Const MACD_SELL_STRING As String = "MACD.Sell"
    Public Sub New()
        Name = "Moving Average Convergence / Divergence"
        Symbol = MACD_STRING
        Group = GroupTypes.Oscillator
        Dim p As Parameter
        Dim ls As LineSerie
        ' Calculate reads the parameters by position: long cycle, short cycle, signal periods
        ' (defaults 26, 12, 9).
        p = New Parameter("Long Cycle", 26, 999, 1, 1)
        Parameters.Add(p)
        p = New Parameter("Short Cycle", 12, 999, 1, 1)
        Parameters.Add(p)
        p = New Parameter("Signal Periods", 9, 999, 1, 1)
        Parameters.Add(p)
        ls = New LineSerie(MACD_STRING, Color.BurlyWood)
        LineSeries.Add(ls)
        ls = New LineSerie(MACD_SIGNAL_STRING, Color.Aqua)
        LineSeries.Add(ls)
        ls = New LineSerie(MACD_BUY_STRING, ColorTranslator.FromHtml("#800080"))
        ls.DisplayType = LineSerie.LineSerieTypes.BuySignal
        LineSeries.Add(ls)
        ls = New LineSerie(MACD_SELL_STRING, ColorTranslator.FromHtml("#660000"))
        ls.DisplayType = LineSerie.LineSerieTypes.SellSignal
        LineSeries.Add(ls)
        LineSize = LineSizes.Thin
        Source = SourceTypes.Close
        SupportSimulation = True
        ' Buy and sell indexes equal the positions at which the BuySignal and SellSignal series
        ' are added above.
        BuyFieldIndex = 2
        SellFieldIndex = 3
        CreateOnDefaultPanel = False
        Description = "The MACD is a moving average oscillator that shows potential overbought/oversold phases of market fluctuation. The MACD is a calculation of two moving averages of the underlying price/indicator."
        UsingPRSTFEX = True
        SupportRealtimePortalCalculation = True
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
        exceptUsing = False
    End Sub

    ''' <summary>
    ''' Order matters here: both EMAs must exist before the MACD loop, and FMACD must be filled
    ''' before the signal EMA is built on it.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim nRecord As Integer
        Dim Num, numB As Double

        Dim MACDstring As String
        ' The MACD field name, and so its CalculateFields key, follows FieldResult when one is
        ' assigned.
        If FieldResult Is Nothing Then
            MACDstring = MACD_STRING
        Else
            MACDstring = FieldResult.Fieldname
        End If

        Dim Rs As Database = Db

        Dim longCycle, shortCycle, signalPeriods As Single

        longCycle = Parameters(0).Value
        shortCycle = Parameters(1).Value
        signalPeriods = Parameters(2).Value
        Dim MACD_SIGNAL_STRING_STR, MACD_HIST_STRING_STR As String

        MACD_SIGNAL_STRING_STR = MACD_SIGNAL_STRING
        MACD_HIST_STRING_STR = MACD_HIST_STRING

        LineSeries(0).DisplayName = String.Format(".{0}({1},{2},{3}) {4}", MACD_STRING, longCycle, shortCycle, signalPeriods, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", MACD_SIGNAL_STRING, getOptionalString())

        On Error GoTo err_

        ' A non-zero LastSignalPrice adds one record beyond the database count; the same value is
        ' passed to both source EMAs.
        If LastSignalPrice <> 0 Then
            nRecord = Rs.GetRecordCount + 1
        Else
            nRecord = Rs.GetRecordCount
        End If

        Dim RecordFrom As Integer
        Dim RecordTo As Integer
        Dim FSource As Field
        FSource = FieldSource

        ' longCycle linear (26 periods)
        Dim ma1 As Technical
        ' In partial mode the cached long EMA is pointed at the current Db, source and field and
        ' then recalculated. Otherwise a new exponential average over longCycle is created with
        ' result field "EMA1" and cached.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA1") Then
            ma1 = CalculateTechnicals("EMA1")
            ma1.CalculateMode = CalculationModes.PartialRecords
            ma1.Db = Db
            If SupportRealtimePortalCalculation Then
                ma1.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            ma1.Source = Source
            ma1.CustomFieldSource = FSource
            ma1.Calculate()
        Else
            ma1 = GetMovingTechnical(MovingAverageType.Exponential, Db, FSource, longCycle, 0.65, New Field("EMA1"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
            If CalculateTechnicals.ContainsKey("EMA1") Then
                CalculateTechnicals("EMA1") = ma1
            Else
                CalculateTechnicals.Add("EMA1", ma1)
            End If
        End If
        Dim result1 As Recordset = ma1.Result
        ' shortCycle linear (12 periods)
        Dim ma2 As Technical
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA2") Then
            ma2 = CalculateTechnicals("EMA2")
            ma2.CalculateMode = CalculationModes.PartialRecords
            ma2.Db = Db
            If SupportRealtimePortalCalculation Then
                ma2.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            ma2.Source = Source
            ma2.CustomFieldSource = FSource
            ma2.Calculate()
        Else
            ma2 = GetMovingTechnical(MovingAverageType.Exponential, Db, FSource, shortCycle, 0.65, New Field("EMA2"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
            If CalculateTechnicals.ContainsKey("EMA2") Then
                CalculateTechnicals("EMA2") = ma2
            Else
                CalculateTechnicals.Add("EMA2", ma2)
            End If
        End If
        Dim result2 As Recordset = ma2.Result

        ' Full calculation starts at the larger cycle minus one, e.g. 26 and 12 give index 25;
        ' realtime portal calculation starts at 1.
        If EnabledRealtimePortalCalculation Then
            RecordFrom = 1
        Else
            If longCycle > shortCycle Then
                RecordFrom = longCycle - 1
            Else
                RecordFrom = shortCycle - 1
            End If
        End If

        Rs.SetPosition(RecordFrom)


        ' MACD
        Dim FMACD, FSignalEMA As Field
        RecordTo = nRecord - 1

        ' In partial mode only the last record is recomputed into the stored field, after a slot
        ' is appended if the record count grew.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(MACDstring) Then
            FMACD = CalculateFields(MACDstring)
            If nRecord <> FMACD.Items.Count Then FMACD.Items.Add(Technical.NULL_VALUE)
            RecordFrom = RecordTo
        Else
            FMACD = New Field(MACDstring, nRecord)
        End If

        For i = RecordFrom To RecordTo
            If i = RecordTo Then
                numB = 0
            End If

            ' MACD is EMA2 minus EMA1, which with default parameters is the short-cycle average
            ' minus the long one; e.g. 105.2 - 104.0 = 1.2. Either side at NULL_VALUE gives
            ' NULL_VALUE.
            If result2.GetValue("EMA2", i) <> Technical.NULL_VALUE AndAlso result1.GetValue("EMA1", i) <> Technical.NULL_VALUE Then
                Num = result2.GetValue("EMA2", i) - result1.GetValue("EMA1", i)
            Else
                Num = Technical.NULL_VALUE
            End If

            If Not IsNotNullResult AndAlso Num <> Technical.NULL_VALUE Then
                IsNotNullResult = True
            End If
            FMACD.SetValue(i, Num)
        Next i
        Dim ma3 As Technical = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMASignal") Then
            ma3 = CalculateTechnicals("EMASignal")
            ma3.CalculateMode = CalculationModes.PartialRecords
            ma3.Db = Db
            If SupportRealtimePortalCalculation Then
                ma3.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            ma3.CustomFieldSource = FMACD
            ma3.Calculate()
        Else
            ' The signal line is an exponential average of the MACD field over signalPeriods, with
            ' its result field named "Signal" and a last-signal price of 0.
            ma3 = GetMovingTechnical(MovingAverageType.Exponential, Db, FMACD, signalPeriods, 0.65, New Field(MACD_SIGNAL_STRING), 0, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)

            If CalculateTechnicals.ContainsKey("EMASignal") Then
                CalculateTechnicals("EMASignal") = ma3
            Else
                CalculateTechnicals.Add("EMASignal", ma3)
            End If
        End If
        FSignalEMA = ma3.Result.GetField(MACD_SIGNAL_STRING)


        Dim SignalBuy As String = MACD_BUY_STRING
        Dim SignalSell As String = MACD_SELL_STRING
        Dim IsBuy As Boolean
        Dim FieldSignalBuy As Field
        Dim FieldSignalSell As Field
        IsBuy = False
        ' In full mode, signal scanning starts at index longCycle + signalPeriods (26 + 9 = 35 by
        ' default).
        RecordFrom = longCycle + signalPeriods

        ' Flags are stored with CInt, so False is 0 and True is -1; they are read back by
        ' comparing with 0.
        If Not CalculateValues.ContainsKey("PrevBuyFlag") Then
            CalculateValues.Add("PrevBuyFlag", CInt(IsBuy))
        End If

        If Not CalculateValues.ContainsKey("LastBuyFlag") Then
            CalculateValues.Add("LastBuyFlag", CInt(IsBuy))
        End If

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(SignalBuy) Then
            FieldSignalBuy = CalculateFields(SignalBuy)

            ' A new record means the previous last record is final, so its end state in
            ' LastBuyFlag becomes both the starting state and the new PrevBuyFlag. Otherwise the
            ' last record is being recalculated: the state before it is restored from PrevBuyFlag
            ' and its old buy mark is cleared.
            If nRecord <> FieldSignalBuy.Items.Count Then
                FieldSignalBuy.Items.Add(Technical.NULL_VALUE)
                IsBuy = Not (CalculateValues("LastBuyFlag") = 0)
                CalculateValues("PrevBuyFlag") = CalculateValues("LastBuyFlag")
            Else
                IsBuy = Not (CalculateValues("PrevBuyFlag") = 0)
                FieldSignalBuy.Items(nRecord - 1) = Technical.NULL_VALUE
            End If
            RecordFrom = nRecord - 1
        Else
            FieldSignalBuy = New Field(SignalBuy, nRecord)
        End If


        ' Sell marks get the same append-or-clear handling, so a repeated pass over the last
        ' record does not keep a stale mark.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(SignalSell) Then
            FieldSignalSell = CalculateFields(SignalSell)
            If nRecord <> FieldSignalSell.Items.Count Then
                FieldSignalSell.Items.Add(Technical.NULL_VALUE)
            Else
                FieldSignalSell.Items(nRecord - 1) = Technical.NULL_VALUE
            End If
            RecordFrom = nRecord - 1
        Else
            FieldSignalSell = New Field(SignalSell, nRecord)
        End If

        LineSeries(2).DisplayName = String.Format(".{0} {1}", MACD_BUY_STRING, getOptionalString())
        LineSeries(3).DisplayName = String.Format(".{0} {1}", MACD_SELL_STRING, getOptionalString())

        Dim MD1, MD2, SD1, SD2 As Double

        If Simulation Then

            ' Each step compares record i with i - 1, so RecordFrom must be at least 1.
            For i = RecordFrom To nRecord - 1
                MD1 = FMACD.GetValue(i)
                SD1 = FSignalEMA.GetValue(i)
                MD2 = FMACD.GetValue(i - 1)
                SD2 = FSignalEMA.GetValue(i - 1)

                If MD1 <> Technical.NULL_VALUE AndAlso SD1 <> Technical.NULL_VALUE AndAlso MD2 <> Technical.NULL_VALUE AndAlso SD2 <> Technical.NULL_VALUE Then
                    ' A buy fires when not already long and MACD is above the signal while
                    ' positive, or has just crossed above it; the source price at i is stored as
                    ' the marker. A sell mirrors this while long, below zero or on a downward
                    ' cross.
                    If (MD1 > 0 AndAlso MD1 > SD1 AndAlso IsBuy = False) OrElse (MD1 > SD1 AndAlso MD2 < SD2 AndAlso Not IsBuy) Then
                        ' Update Buy Operation.
                        FieldSignalBuy.SetValue(i, FSource.GetValue(i))
                        IsBuy = True
                    ElseIf (MD1 < 0 AndAlso MD1 < SD1 AndAlso IsBuy <> False) OrElse (MD1 < SD1 AndAlso MD2 > SD2 AndAlso IsBuy) Then
                        ' Update Sell Operation.
                        FieldSignalSell.SetValue(i, FSource.GetValue(i))
                        IsBuy = False
                    End If
                End If

                ' State after every earlier record goes to PrevBuyFlag and state after the last
                ' record goes to LastBuyFlag, which is what the partial branch above restores
                ' from.
                If i <> nRecord - 1 Then
                    If CalculateValues.ContainsKey("PrevBuyFlag") Then
                        CalculateValues("PrevBuyFlag") = CInt(IsBuy)
                    Else
                        CalculateValues.Add("PrevBuyFlag", CInt(IsBuy))
                    End If
                ElseIf CalculateValues.ContainsKey("LastBuyFlag") Then
                    CalculateValues("LastBuyFlag") = CInt(IsBuy)
                Else
                    CalculateValues.Add("LastBuyFlag", CInt(IsBuy))
                End If

            Next i
        End If

        ' The previous Result is released before the new one is built.
        If Result IsNot Nothing Then Result.Dispose()
        Dim res As Recordset
        res = New Recordset
        res.AddField(FMACD)
        res.AddField(FSignalEMA)
        UpdateFiledInfo(FMACD)
        UpdateFiledInfo(FSignalEMA)

        If CalculateFields.ContainsKey(MACDstring) Then CalculateFields(MACDstring) = FMACD Else CalculateFields.Add(MACDstring, FMACD)

        If CalculateFields.ContainsKey(SignalBuy) Then CalculateFields(SignalBuy) = FieldSignalBuy Else CalculateFields.Add(SignalBuy, FieldSignalBuy)
        If CalculateFields.ContainsKey(SignalSell) Then CalculateFields(SignalSell) = FieldSignalSell Else CalculateFields.Add(SignalSell, FieldSignalSell)
        res.AddField(FieldSignalBuy)
        res.AddField(FieldSignalSell)

        ' The two EMA recordsets are disposed once MACD has been computed from them.
        result1.Dispose()
        result2.Dispose()

        Result = res

        Exit Sub

' Any error after On Error GoTo lands here and is re-raised as error 1105 with a fixed message;
' the original error details are not passed on.
err_:

        Err.Raise(1105, "Oscillator.MACD.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class
