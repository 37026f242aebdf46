' Computes the Percentage Volume Oscillator from volume. It takes the spread between a short and a
' long exponential average of volume as a percent of the long one, plus a signal line averaging
' that spread, their difference as a histogram, and optional buy and sell markers at the close
' price. Calculate runs in a fixed order because each stage reads the one before: the two volume
' averages, the PVO field, the signal average over the PVO field, the histogram, then the
' simulation pass. Averages are cached in CalculateTechnicals and fields in CalculateFields, so a
' partial run recomputes only the last record. The buy/sell state carried between runs lives in
' CalculateValues.
Imports System.Drawing

Public Class TechnicalPVO
    Inherits Technical

    Public Const PVO_STRING As String = "PVO"
    Public Const PVO_SIGNAL_STRING As String = "Signal"
    Public Const PVO_HIST_STRING As String = "Hist"
    Public Const PVO_BUY_STRING As String = "PVO.Buy"
    Public Const PVO_SELL_STRING As String = "PVO.Sell"

    Public Sub New()
        Me.Name = "Percentage Volume Oscillator"
        Me.Symbol = PVO_STRING
        Me.Group = Technical.GroupTypes.Oscillator

        Dim p As Parameter
        ' Calculate reads Parameters(0) as the long cycle, (1) as the short cycle and (2) as the
        ' signal periods. The line series below are also addressed by index when display names are
        ' set: 0 PVO, 1 Signal, 2 Hist, 3 Buy, 4 Sell.
        p = New Parameter("Long Cycle", 26.0, 999.0, 1.0, 1.0)
        Me.Parameters.Add(p)
        p = New Parameter("Short Cycle", 12.0, 999.0, 1.0, 1.0)
        Me.Parameters.Add(p)
        p = New Parameter("Signal Periods", 9.0, 999.0, 1.0, 1.0)
        Me.Parameters.Add(p)
        Dim l As LineSerie
        l = New LineSerie(PVO_STRING, Color.Yellow)
        Me.LineSeries.Add(l)
        l = New LineSerie(PVO_SIGNAL_STRING, Color.LightGray)
        Me.LineSeries.Add(l)
        l = New LineSerie(PVO_HIST_STRING, Color.Beige)
        l.DisplayType = LineSerie.LineSerieTypes.Histogram
        Me.LineSeries.Add(l)

        l = New LineSerie(PVO_BUY_STRING, ColorTranslator.FromHtml("#8000FF"))
        l.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(l)
        l = New LineSerie(PVO_SELL_STRING, ColorTranslator.FromHtml("#FFFF80"))
        l.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(l)

        Me.LineSize = Technical.LineSizes.Thin
        Me.SupportSimulation = True
        Me.BuyFieldIndex = 2
        Me.SellFieldIndex = 3

        Me.CreateOnDefaultPanel = False

        Me.Description = "The Percentage Volume Oscillator (PVO) is a momentum oscillator for " & _
        "volume. PVO measures the difference between two volume-based moving averages as a percentage " & _
        "of the larger moving average. As with MACD and the Percentage Price Oscillator (PPO), it is " & _
        "shown with a signal line, a histogram and a centerline. PVO is positive when the shorter " & _
        "volume EMA is above the longer volume EMA and negative when the shorter volume EMA is " & _
        "below. This indicator can be used to define the ups and downs for volume, which can then " & _
        "be use to confirm or refute other signals. Typically, a breakout or support break is " & _
        "validated when PVO is rising or positive."

        Me.UsingPRSTFEX = True
        Me.SupportRealtimePortalCalculation = True
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.SupportAlert = True
        Me.SupportSimulation = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"

        Me.exceptUsing = False


    End Sub


    Public Overrides Sub Calculate()
        Dim fieldResults As String
        ' The PVO field is named by FieldResult when set, otherwise "PVO"; that name is also its
        ' CalculateFields key.
        If IsNothing(FieldResult) Then
            fieldResults = PVO_STRING
        Else
            fieldResults = FieldResult.Fieldname
        End If

        Dim buyFieldName As String = PVO_BUY_STRING
        Dim sellFieldName As String = PVO_SELL_STRING
        Dim histFieldName As String = PVO_HIST_STRING

        Dim data As Database = Me.Db
        Dim fastCycle As Single = Me.Parameters(0).Value
        Dim slowCycle As Single = Me.Parameters(1).Value
        Dim signalPeriods As Single = Me.Parameters(2).Value

        Dim field As Field = Nothing

        Dim histField, signalField As Field
        Dim recordNo, idx, iFirstIndex As Integer
        Dim pvoValue As Double
        Dim prevSignal, pvo, signal, prevPvo As Double

        Dim prevBuyFlag As Boolean = False
        Dim iBuySignalIndex As Integer


        Dim et1, et2 As Technical

        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2},{3}) {4}", PVO_STRING, fastCycle, slowCycle, signalPeriods, getOptionalString())
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", PVO_SIGNAL_STRING, getOptionalString())
        Me.LineSeries(2).DisplayName = String.Format(".{0} {1}", PVO_HIST_STRING, getOptionalString())
        On Error GoTo ErrorHandler

        ' A non-zero LastSignalPrice adds one slot past the stored records, and the same price is
        ' passed to the two volume averages.
        If Me.LastSignalPrice <> 0 Then
            recordNo = CInt(data.GetRecordCount + 1)
        Else
            recordNo = CInt(data.GetRecordCount)
        End If

        Dim fd As Field = GetFieldSource(Technical.SourceTypes.Close)
        Dim volField As Field = GetFieldSource(Technical.SourceTypes.Volume)

        ' Partial mode reuses the cached long-cycle volume average, pointing it at the current
        ' database and volume field and passing on the realtime flag before it refreshes.
        ' Otherwise a new exponential average of volume over fastCycle periods is built in the
        ' current mode and cached as "EMA1".
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA1") Then
            et1 = CalculateTechnicals("EMA1")
            et1.CalculateMode = Technical.CalculationModes.PartialRecords
            et1.Db = Me.Db
            If Me.SupportRealtimePortalCalculation Then
                et1.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            et1.CustomFieldSource = volField
            et1.Calculate()
        Else
            et1 = Technical.GetMovingTechnical(MovingAverageType.Exponential, Db, _
                                                 volField, _
                                                 fastCycle, 0.65, _
                                                 New Field("EMA"), Me.LastSignalPrice, CalculateMode, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)

            If CalculateTechnicals.ContainsKey("EMA1") Then
                CalculateTechnicals("EMA1") = et1
            Else
                CalculateTechnicals.Add("EMA1", et1)
            End If

        End If
        Dim ememaField1 As Recordset = et1.Result

        ' Same for the short-cycle average under "EMA2"; the PVO formula divides by the EMA1
        ' values, so the keys must not be swapped.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA2") Then
            et2 = CalculateTechnicals("EMA2")
            et2.CalculateMode = Technical.CalculationModes.PartialRecords
            et2.Db = Me.Db
            If Me.SupportRealtimePortalCalculation Then
                et2.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            et2.CustomFieldSource = volField
            et2.Calculate()
        Else
            et2 = Technical.GetMovingTechnical(MovingAverageType.Exponential, Db, _
                                                 volField, _
                                                 slowCycle, 0.65, _
                                                 New Field("EMA"), Me.LastSignalPrice, CalculateMode, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)

            If CalculateTechnicals.ContainsKey("EMA2") Then
                CalculateTechnicals("EMA2") = et2
            Else
                CalculateTechnicals.Add("EMA2", et2)
            End If

        End If
        Dim ememaField2 As Recordset = et2.Result

        'Initialize the refresh index
        Dim firstIndex As Integer
        ' In realtime portal mode values start at index 1. Otherwise they start at the larger
        ' cycle minus one, e.g. 25 for cycles 26 and 12.
        If Me.EnabledRealtimePortalCalculation Then
            firstIndex = 1
        Else
            If fastCycle > slowCycle Then
                firstIndex = CInt(fastCycle - 1)
            Else
                firstIndex = CInt(slowCycle - 1)
            End If
        End If

        data.SetPosition(firstIndex)

        ' iFirstIndex is the inclusive last index of the loops below, not a starting point.
        ' recordNo already counts the signal price slot, so recordNo - 1 is the last slot with or
        ' without one.
        iFirstIndex = recordNo - 1

        ' On a partial run with a cached PVO field, one null slot is appended when the record
        ' count grew, and firstIndex moves to the last slot so only that value is recomputed.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(fieldResults) Then
            field = Me.CalculateFields(fieldResults)
            If recordNo <> field.Items.Count Then
                field.Items.Add(Technical.NULL_VALUE)
            End If
            firstIndex = iFirstIndex
        Else
            field = New Field(fieldResults, recordNo)
        End If

        For idx = firstIndex To iFirstIndex

            If idx = iFirstIndex Then
                prevSignal = 0
            End If
            ' PVO is (short EMA - long EMA) / long EMA * 100: volume averages of 1200 and 1000
            ' give 20. Either input being null makes the slot null.
            If (ememaField2.GetValue("EMA", idx) <> NULL_VALUE AndAlso ememaField1.GetValue("EMA", idx) <> NULL_VALUE) Then
                pvoValue = CDbl(((ememaField2.GetValue("EMA", idx) - ememaField1.GetValue("EMA", idx)) / ememaField1.GetValue("EMA", idx)) * 100)
            Else
                pvoValue = NULL_VALUE
            End If

            If Not Me.IsNotNullResult AndAlso pvoValue <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            field.SetValue(idx, pvoValue)


        Next

        Dim et3 As Technical = Nothing

        ' The signal line is an exponential average of the PVO field itself over signalPeriods, so
        ' it must follow the loop that fills that field. Its output field is named "Signal" and
        ' its technical is cached as "EMASignal".
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMASignal") Then
            et3 = CalculateTechnicals("EMASignal")
            et3.CalculateMode = Technical.CalculationModes.PartialRecords
            et3.Db = Me.Db
            If Me.SupportRealtimePortalCalculation Then
                et3.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If

            et3.CustomFieldSource = field
            et3.Calculate()
        Else
            et3 = Technical.GetMovingTechnical(MovingAverageType.Exponential, Db, _
                                                 field, _
                                                 signalPeriods, 0.65, _
                                                 New Field(PVO_SIGNAL_STRING), 0D, CalculateMode, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If CalculateTechnicals.ContainsKey("EMASignal") Then
                CalculateTechnicals("EMASignal") = et3
            Else
                CalculateTechnicals.Add("EMASignal", et3)
            End If
        End If

        signalField = et3.Result.GetField(PVO_SIGNAL_STRING)


        ' The histogram is PVO minus signal, e.g. 20 - 15 = 5, or null if either is null. Partial
        ' runs reuse the cached field and rewrite only its last slot.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(histFieldName) Then
            histField = CalculateFields(histFieldName)
            If recordNo <> histField.Items.Count Then
                histField.Items.Add(Technical.NULL_VALUE)
            End If
            firstIndex = iFirstIndex
        Else
            histField = New Field(histFieldName, recordNo)
        End If

        For idx = firstIndex To iFirstIndex
            Dim pvohist As Double
            If (field.GetValue(idx) <> NULL_VALUE) AndAlso (signalField.GetValue(idx) <> NULL_VALUE) Then
                pvohist = field.GetValue(idx) - signalField.GetValue(idx)
            Else
                pvohist = Technical.NULL_VALUE
            End If
            If Not Me.IsNotNullResult AndAlso pvohist <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            histField.SetValue(idx, pvohist)
        Next

        prevBuyFlag = False

        ' Full runs start the buy/sell scan at long cycle plus signal periods, 26 + 9 = 35 with
        ' defaults. The scan reads idx - 1, so the start has to be at least 1.
        iBuySignalIndex = CInt((fastCycle + signalPeriods))

        ' Flags are stored with CInt, where True becomes -1, which is why they are read back with
        ' <> 0. PrevBuyFlag holds the position state after the record before the last; LastBuyFlag
        ' holds it after the last record.
        If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
            Me.CalculateValues.Add("PrevBuyFlag", CInt(prevBuyFlag))
        End If

        If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then
            Me.CalculateValues.Add("LastBuyFlag", CInt(prevBuyFlag))
        End If

        Dim f1 As Field
        ' When a record was appended, the old last record is final, so the scan resumes from
        ' LastBuyFlag and that state becomes the new PrevBuyFlag. When the same last record is
        ' recalculated, the scan resumes from PrevBuyFlag and the last buy slot is cleared, so a
        ' signal on a still-changing record can be withdrawn or redone.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(buyFieldName) Then
            f1 = Me.CalculateFields(buyFieldName)
            If recordNo <> f1.Items.Count Then
                f1.Items.Add(Technical.NULL_VALUE)
                prevBuyFlag = CalculateValues("LastBuyFlag") <> 0
                'revalue for recalculate last signal
                Me.CalculateValues("PrevBuyFlag") = Me.CalculateValues("LastBuyFlag")
            Else
                prevBuyFlag = CalculateValues("PrevBuyFlag") <> 0
                f1.Items(recordNo - 1) = Technical.NULL_VALUE
            End If
            iBuySignalIndex = recordNo - 1
        Else
            f1 = New Field(buyFieldName, recordNo)
        End If

        Dim f2 As Field
        ' The sell field gets the same append-or-clear handling for its last slot, and the scan
        ' again covers only the last record.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sellFieldName) Then
            f2 = Me.CalculateFields(sellFieldName)
            If recordNo <> f2.Items.Count Then
                f2.Items.Add(Technical.NULL_VALUE)
            Else
                f2.Items(recordNo - 1) = Technical.NULL_VALUE
            End If

            iBuySignalIndex = recordNo - 1
        Else
            f2 = New Field(sellFieldName, recordNo)
        End If


        LineSeries(3).DisplayName = String.Format(".{0} {1}", PVO_BUY_STRING, getOptionalString())
        LineSeries(4).DisplayName = String.Format(".{0} {1}", PVO_SELL_STRING, getOptionalString())

        ' The scan runs only with Simulation on; otherwise the buy and sell fields enter the
        ' result without new markers.
        If Me.Simulation Then
            For idx = iBuySignalIndex To recordNo - 1
                pvo = field.GetValue(idx)
                signal = signalField.GetValue(idx)
                prevPvo = field.GetValue(idx - 1)
                prevSignal = signalField.GetValue(idx - 1)

                If pvo <> NULL_VALUE AndAlso signal <> NULL_VALUE AndAlso prevPvo <> NULL_VALUE AndAlso prevSignal <> NULL_VALUE Then
                    ' prevBuyFlag makes buys and sells alternate. A buy needs no open position and
                    ' either PVO above zero and above the signal, or PVO crossing above the signal
                    ' since the previous record; a sell needs an open position and the mirror
                    ' conditions. Markers hold that record's close price, e.g. PVO 3 over a signal
                    ' of 2 marks a buy.
                    If (pvo > 0 AndAlso pvo > signal AndAlso prevBuyFlag = False) OrElse (pvo > signal AndAlso prevPvo < prevSignal AndAlso prevBuyFlag = False) Then
                        f1.SetValue(idx, fd.GetValue(idx))
                        prevBuyFlag = True
                    ElseIf (pvo < 0 AndAlso pvo < signal AndAlso prevBuyFlag) OrElse (pvo < signal AndAlso prevPvo > prevSignal AndAlso prevBuyFlag) Then
                        f2.SetValue(idx, fd.GetValue(idx))
                        prevBuyFlag = False
                    End If
                End If

                ' Saving the state to PrevBuyFlag after every record but the last, and to
                ' LastBuyFlag after the last, lets the next partial run choose its starting state
                ' as described above.
                If idx <> recordNo - 1 Then
                    If CalculateValues.ContainsKey("PrevBuyFlag") Then
                        CalculateValues("PrevBuyFlag") = CInt(prevBuyFlag)
                    Else
                        CalculateValues.Add("PrevBuyFlag", CInt(prevBuyFlag))
                    End If
                Else
                    If CalculateValues.ContainsKey("LastBuyFlag") Then
                        CalculateValues("LastBuyFlag") = CInt(prevBuyFlag)
                    Else
                        CalculateValues.Add("LastBuyFlag", CInt(prevBuyFlag))
                    End If
                End If
            Next
        End If

        ' The result holds PVO, Signal, Hist, Buy and Sell in that order. The signal field is not
        ' kept in CalculateFields; partial runs get it again from the cached "EMASignal"
        ' technical.
        If Not Result Is Nothing Then Result.Dispose()
        Dim atResult As New Recordset
        atResult.AddField(field)
        atResult.AddField(signalField)
        atResult.AddField(histField)

        Me.UpdateFiledInfo(field)
        Me.UpdateFiledInfo(signalField)
        If Me.CalculateFields.ContainsKey(fieldResults) Then
            Me.CalculateFields(fieldResults) = field
        Else
            Me.CalculateFields.Add(fieldResults, field)
        End If

        If Me.CalculateFields.ContainsKey(histFieldName) Then
            Me.CalculateFields(histFieldName) = histField
        Else
            Me.CalculateFields.Add(histFieldName, histField)
        End If

        If Me.CalculateFields.ContainsKey(buyFieldName) Then
            Me.CalculateFields(buyFieldName) = f1
        Else
            Me.CalculateFields.Add(buyFieldName, f1)
        End If

        If Me.CalculateFields.ContainsKey(sellFieldName) Then
            Me.CalculateFields(sellFieldName) = f2
        Else
            Me.CalculateFields.Add(sellFieldName, f2)
        End If
        atResult.AddField(f1)
        atResult.AddField(f2)
        ememaField1.Dispose()
        ememaField2.Dispose()
        Result = atResult
        GoTo exit_sub

        ' Handle Errors
ErrorHandler:
        ' Any runtime error after On Error, including one raised inside the averages' own
        ' Calculate calls, surfaces as error 1105.
        Err.Raise(1105, "Oscillator.PVO.UnexpectedError", "An unexpected error has occured")
        ' Exit the function
exit_sub:
        Exit Sub

    End Sub

End Class
