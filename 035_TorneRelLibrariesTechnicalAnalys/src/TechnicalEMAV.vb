' Computes an exponential moving average of the source field as a single overlay line, optionally
' shifted. The first value is seeded from a simple moving average, which is cached in
' CalculateTechnicals as SMA1, or from the first source value in realtime portal mode. Later
' values then follow EMA = value × alpha + previous EMA × (1 − alpha). The last EMA seed and the
' record count are kept in CalculateValues, and the result field is kept in CalculateFields, so
' that a partial call can extend the series by one record.
Imports TorneRel.Libraries.DatabaseSystem

Public Class TechnicalEMAV
    Inherits Technical

    Private Const EMAV_STRING As String = "EMAV"

    Public Sub New()
        Name = "Exponential Moving Average"
        Symbol = EMAV_STRING
        Group = GroupTypes.MovingAverage
        Source = SourceTypes.Close

        Dim param As New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(param)

        param = New Parameter("Shifts", 0, 65500, -65500, 1)
        Parameters.Add(param)

        Dim serie As New LineSerie(EMAV_STRING, GetRandomColor())
        LineSeries.Add(serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True

        Description = "An Exponential Moving Average is similar to a Simple Moving Average. An EMA is calculated by applying a small percentage of the current value to the previous value. An EMA applies more weight to recent values."
        UsingPRSTFEX = True
        SupportRealtimePortalCalculation = True
        SupportOverlays = True

        isOverlaysOnly = True
        exceptUsing = False
        isSignal = True
    End Sub

    Public Overrides Sub Calculate()

        Dim currentDb As Database = Me.Db

        Dim alpha, EMA0, EMA1 As Double

        Dim recordCount As Integer
        Dim startRecord As Integer
        Dim startCalc As Integer

        Dim sourceField As Field = Me.FieldSource

        ' Parameters(0) is the period count and Parameters(1) the shift, in the order the
        ' constructor added them.
        Dim Parameter1Value As Single = Parameters(0).Value
        Dim Parameter2Value As Single = Parameters(1).Value

        Dim FieldResultname As String
        If FieldResult Is Nothing Then
            FieldResultname = EMAV_STRING
        Else
            FieldResultname = FieldResult.Fieldname
        End If

        LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", EMAV_STRING, GlobalFunctions.GetStringShortSource(sourceField.Fieldname), Parameter1Value, getOptionalString())

        ' The handler only covers the code below, so a failure while building the display name
        ' above is not turned into error 1105.
        On Error GoTo ErrHandler

        If LastSignalPrice <> 0 AndAlso SignalPriceMode = Technical.SignalPriceModes.FutureMode Then
            recordCount = sourceField.GetRecordCount() + 1
        Else
            recordCount = sourceField.GetRecordCount()
        End If

        ' The smoothing factor is 2/(N+1); for example N = 14 gives 2/15 ≈ 0.1333.
        alpha = 2 / (Parameter1Value + 1)

        startRecord = GetStartRecord(sourceField)

        Dim lastCalcRecord As Integer
        If LastSignalPrice <> 0 AndAlso SignalPriceMode = Technical.SignalPriceModes.FutureMode Then
            lastCalcRecord = recordCount
        Else
            lastCalcRecord = recordCount - 1
        End If

        ' In realtime portal mode the calculation runs from record 0. Otherwise it starts at the
        ' first full window, for example startRecord 0 and N = 14 give 13.
        If EnabledRealtimePortalCalculation Then
            startCalc = 0
        Else
            startCalc = startRecord + Parameter1Value - 1
        End If

        Dim resultField As Field = Nothing

        ' Partial mode reuses the cached field, adds one NULL_VALUE slot when its length differs,
        ' and recomputes only the last record.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldResultname) Then
            resultField = CalculateFields(FieldResultname)
            If recordCount <> resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If
            startCalc = lastCalcRecord
        Else
            resultField = New Field(FieldResultname, recordCount)
        End If

        ' The database cursor is set to startCalc and advanced once per loop pass, keeping it
        ' aligned with i.
        currentDb.SetPosition(startCalc)

        Dim smaTechnical As Technical = Nothing

        If EnabledRealtimePortalCalculation Then
            EMA0 = sourceField.GetValue(startRecord)
        Else
            ' A cached SMA1 is recalculated in partial mode with this indicator's database, source
            ' and realtime setting. Otherwise a new SMA over the same period is built and stored.
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("SMA1") Then

                smaTechnical = CalculateTechnicals("SMA1")
                smaTechnical.CalculateMode = Technical.CalculationModes.PartialRecords
                smaTechnical.Db = Db

                If SupportRealtimePortalCalculation Then
                    smaTechnical.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                smaTechnical.Source = Source
                smaTechnical.CustomFieldSource = sourceField
                smaTechnical.Calculate()
            Else
                smaTechnical = GetMovingTechnical(MovingAverageType.Simple, currentDb, sourceField, Parameter1Value, 0.65R, New Field("SMA1"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("SMA1") Then
                    CalculateTechnicals("SMA1") = smaTechnical
                Else
                    CalculateTechnicals.Add("SMA1", smaTechnical)
                End If
            End If
            Dim smaRecordset As Recordset = smaTechnical.Result
            ' The seed is the SMA value at startCalc, the average of the first full window.
            EMA0 = smaRecordset.Fields(0).GetValue(startCalc)
        End If

        If Not EnabledRealtimePortalCalculation Then
            ' In partial mode a stored PrevEMA replaces the seed; otherwise the seed just computed
            ' is saved as PrevEMA.
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateValues.ContainsKey("PrevEMA") Then
                EMA0 = CalculateValues("PrevEMA")
            ElseIf CalculateValues.ContainsKey("PrevEMA") Then
                CalculateValues("PrevEMA") = EMA0
            Else
                CalculateValues.Add("PrevEMA", EMA0)
            End If
        Else
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateValues.ContainsKey("PrevEMA") Then 'for Realtime quote
                EMA0 = CalculateValues("PrevEMA")
            Else
                EMA0 = sourceField.GetValue(startRecord)
                If CalculateValues.ContainsKey("PrevEMA") Then
                    CalculateValues("PrevEMA") = EMA0
                Else
                    CalculateValues.Add("PrevEMA", EMA0)
                End If
            End If
        End If


        Dim value As Double

        For i As Integer = startCalc To lastCalcRecord
            ' On a full run the first record takes the seed as is, so the recursion starts from
            ' the SMA.
            If i = startCalc AndAlso Not EnabledRealtimePortalCalculation AndAlso CalculateMode = CalculationModes.AllRecords Then
                EMA1 = EMA0
            Else
                If LastSignalPrice <> 0 AndAlso i = lastCalcRecord Then
                    value = LastSignalPrice
                Else
                    value = sourceField.GetValue(i)
                End If
                ' In partial mode the previous EMA is read from the result field's preceding
                ' record, overriding PrevEMA.
                If CalculateMode = CalculationModes.PartialRecords Then
                    ' Worked example: with alpha 2/15, a previous EMA of 100 and a value of 115
                    ' give 115 × 2/15 + 100 × 13/15 = 102.
                    EMA0 = resultField.GetValue(i - 1)
                End If
                ' If the value or the previous EMA is NULL_VALUE, EMA1 keeps its last value, so
                ' the line carries forward across gaps.
                If value <> NULL_VALUE AndAlso EMA0 <> NULL_VALUE Then
                    EMA1 = value * alpha + EMA0 * (1.0R - alpha)
                End If
            End If

            If i = lastCalcRecord Then
                If CalculateValues.ContainsKey("Recordcount") Then
                    CalculateValues("Recordcount") = recordCount
                Else
                    CalculateValues.Add("Recordcount", recordCount)
                End If
            End If

            If Not IsNotNullResult AndAlso EMA1 <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            ' A zero EMA is not written, which leaves that record as the field already held it.
            If EMA1 <> 0 Then
                resultField.SetValue(i, EMA1)
            End If
            EMA0 = EMA1
            currentDb.MoveNext()
        Next


        ' The unshifted-stage field is registered before the shift below is applied.
        If CalculateFields.ContainsKey(FieldResultname) Then
            CalculateFields(FieldResultname) = resultField
        Else
            CalculateFields.Add(FieldResultname, resultField)
        End If

        Dim newField As Field = resultField
        ' The shift is applied only when Shifts is non-zero.
        If Parameter2Value <> 0 Then
            ReplaceShift(newField, Parameter2Value)
        End If

        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        Dim fieldSet As New Recordset
        fieldSet.AddField(newField)

        UpdateFiledInfo(newField)

        Result = fieldSet

        Exit Sub
' Any runtime error after On Error is re-raised as error 1105 with a generic message, and the
' original error details are lost.
ErrHandler:
        Err.Raise(1105, "MovingAverage.ExponentialMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
