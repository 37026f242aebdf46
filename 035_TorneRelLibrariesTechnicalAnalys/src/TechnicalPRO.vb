' Computes a price oscillator: the percentage spread between a short and a long moving average of
' the configured source field. Calculate builds, or in partial mode reuses and refreshes, two
' moving-average technicals cached in CalculateTechnicals under "MovingLong" and "MovingShort". It
' then writes one result field, also cached in CalculateFields, so later partial runs only
' recompute the newest records. The long cycle must be larger than the short cycle, or Calculate
' raises before doing any work.
Imports System.Drawing

Public Class TechnicalPRO
    Inherits Technical

    Public Const PRO_STRING As String = "PRO"

    Public Sub New()
        Me.Name = "Price Oscillator"
        Me.Symbol = PRO_STRING
        Me.Group = Technical.GroupTypes.Oscillator
        Me.Source = SourceTypes.Close
        Me.MAType = MATypes.Simple

        Dim p As Parameter
        ' Calculate reads Parameters(0) as the long cycle and Parameters(1) as the short cycle, so
        ' they must stay in this order.
        p = New Parameter("Long Cycle", 25, 65500, 2, 1.0)
        Me.Parameters.Add(p)
        p = New Parameter("Short Cycle", 1, 65500, 1, 1.0)
        Me.Parameters.Add(p)

        Dim l As LineSerie
        l = New LineSerie(PRO_STRING, Color.BurlyWood)
        Me.LineSeries.Add(l)
        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Price Oscillator shows a spread of two moving averages."

        UsingPRSTFEX = True
    End Sub


    Public Overrides Sub Calculate()
        Dim f As String
        ' The output field is named by FieldResult when one is set, otherwise "PRO"; that name is
        ' also its CalculateFields cache key.
        If IsNothing(FieldResult) Then
            f = PRO_STRING
        Else
            f = FieldResult.Fieldname
        End If

        Dim data As Database = Me.Db
        Dim fastCycle As Single = Me.Parameters(0).Value
        Dim slowCycle As Single = Me.Parameters(1).Value

        Dim fieldSource As Field = Me.FieldSource

        Dim fastPeriod, slowPeriod As Double
        Dim recordNo, idx As Integer
        Dim iFirstIndex As Integer

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", PRO_STRING, getOptionalString())

        Dim tl, ts As Technical


        ' Raised before On Error is installed, so the caller sees error 1015 rather than the
        ' generic 1105 from the handler below.
        If (fastCycle <= slowCycle) Then
            'slowCycle must be less than fastCycle
            Err.Raise(1015, "PriceOscillator", "ShortCycle must be less than LongCycle")
            Result = Nothing
            Exit Sub
        End If
        On Error GoTo ErrorHandler

        recordNo = CInt(data.GetRecordCount)

        ' Partial mode reuses the cached long average and lets it refresh. Any other case builds a
        ' new MAType average over all records and stores it under the same key for later partial
        ' runs.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("MovingLong") Then
            tl = CalculateTechnicals("MovingLong")
            tl.CalculateMode = Technical.CalculationModes.PartialRecords
            tl.CustomFieldSource = fieldSource
            tl.Calculate()
        Else
            tl = Technical.GetMovingTechnical(CType(Me.MAType, MovingAverageType), _
                                                 data, fieldSource, _
                                                 fastCycle, 0.65, _
                                                 New Field("MA", recordNo), 0D, Technical.CalculationModes.AllRecords, False, False, 0)
            If CalculateTechnicals.ContainsKey("MovingLong") Then
                CalculateTechnicals("MovingLong") = tl
            Else
                CalculateTechnicals.Add("MovingLong", tl)
            End If
        End If

        Dim macdDM1 As Recordset = tl.Result

        ' Same reuse-or-rebuild logic for the short average, under its own key.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("MovingShort") Then
            ts = CalculateTechnicals("MovingShort")
            ts.CalculateMode = Technical.CalculationModes.PartialRecords
            ts.CustomFieldSource = fieldSource
            ts.Calculate()
        Else
            ts = Technical.GetMovingTechnical(CType(Me.MAType, MovingAverageType), _
                                                 data, fieldSource, _
                                                 slowCycle, 0.65, _
                                                 New Field("MA", recordNo), 0D, Technical.CalculationModes.AllRecords, False, False, 0)
            If CalculateTechnicals.ContainsKey("MovingShort") Then
                CalculateTechnicals("MovingShort") = ts
            Else
                CalculateTechnicals.Add("MovingShort", ts)
            End If
        End If
        Dim macdDM2 As Recordset = ts.Result

        ' In full mode the larger cycle marks where output starts, and the spread loop begins one
        ' index earlier: a long cycle of 25 starts it at 24.
        iFirstIndex = CInt(MaxVal(fastCycle, slowCycle))
        Dim field As Field = Nothing

        ' On a partial run the cached field gains one null slot when a record was appended, and
        ' iFirstIndex moves to the last slot, so only the last two indices are rewritten.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(f) AndAlso Not CalculateFields(f) Is Nothing Then
            field = CalculateFields(f)
            If recordNo <> field.Items.Count Then
                field.Items.Add(Technical.NULL_VALUE)
            End If
            iFirstIndex = recordNo - 1
        Else
            field = New Field(f, recordNo)
        End If

        ' Negative average values are set to zero in place on the moving-average results before
        ' the spread is taken.
        For idx = iFirstIndex To recordNo - 1
            If (macdDM1.GetValue("MA", idx) < 0) Then
                macdDM1.SetValue("MA", idx, 0)
            End If

            If (macdDM2.GetValue("MA", idx) < 0) Then
                macdDM2.SetValue("MA", idx, 0)
            End If
        Next

        For idx = iFirstIndex - 1 To recordNo - 1
            fastPeriod = CDbl(macdDM1.GetValue("MA", idx))
            slowPeriod = CDbl(macdDM2.GetValue("MA", idx))

            Dim value As Double
            ' Spread as a percent of the long average: short 55 against long 50 gives (55 - 50) /
            ' 50 * 100 = 10. A zero long average gives 0 when both inputs are non-null, avoiding a
            ' division by zero; otherwise the slot is null.
            If fastPeriod <> 0 Then
                value = (slowPeriod - fastPeriod) / fastPeriod * 100.0
            ElseIf fastPeriod <> Technical.NULL_VALUE AndAlso slowPeriod <> Technical.NULL_VALUE Then
                value = 0.0
            Else
                value = Technical.NULL_VALUE
            End If

            ' IsNotNullResult latches true at the first non-null value and is not reset here.
            If Not Me.IsNotNullResult AndAlso value <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            field.SetValue(idx, value)
        Next

        If Not Result Is Nothing Then Result.Dispose()
        Dim atResult As New Recordset
        atResult.AddField(field)

        If Me.CalculateFields.ContainsKey(field.Fieldname) Then
            Me.CalculateFields(field.Fieldname) = field
        Else
            Me.CalculateFields.Add(field.Fieldname, field)
        End If

        Result = atResult
        GoTo exit_sub

        ' Handle Errors
ErrorHandler:
        ' Any runtime error after On Error is replaced by error 1105.
        Err.Raise(1105, "Oscillator.PriceOscillator.UnexpectedError", "An unexpected error has occured")
        ' Exit the function
exit_sub:
        Exit Sub

    End Sub
End Class
