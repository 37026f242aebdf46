''' <summary>
''' Plots how far each close has moved, in percent, from the close at record 0 of the recordset. For
''' example, a first close of 50 and a later close of 55 give (55 − 50) × 100 / 50 = 10. A
''' NULL_VALUE close carries the previous close forward. The result field is cached in
''' CalculateFields so that a partial call recomputes only the newest record.
''' </summary>
Public Class TechnicalPCHG
    Inherits Technical

    Public Const PCHG_STRING As String = "PChg"

    Public Sub New()
        Name = "Percent Change"
        Symbol = "PCHG"
        Group = GroupTypes.Miscellaneous


        Dim serie As New LineSerie(PCHG_STRING, Color.FromArgb(128, 255, 255))
        LineSeries.Add(serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False

        Description = "Percent Change."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim FieldResultname As String = PCHG_STRING
        If FieldResultname = "" Then
            FieldResultname = PCHG_STRING
        End If
        On Error GoTo ErrHandler

        LineSeries(0).DisplayName = String.Format(".{0} {1}", PCHG_STRING, getOptionalString())

        Dim currentDb As Database = Me.Db
        Dim currentRs As Recordset = Me.Rs
        Dim value, ValueResult, firstvalue As Double
        Dim recordCount, i As Integer

        recordCount = currentDb.GetRecordCount()
        Dim startCalc As Integer = 0

        Dim resultField As Field = Nothing

        ' Partial mode reuses the cached field, adds one NULL_VALUE slot when its length differs,
        ' and recomputes only the last record.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldResultname) Then
            resultField = CalculateFields(FieldResultname)
            If recordCount <> resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If
            startCalc = recordCount - 1
        Else
            resultField = New Field(FieldResultname, recordCount)
        End If

        ' The base is always record 0 regardless of any start record; a zero base gives infinity
        ' or NaN, because Double division does not throw.
        firstvalue = CDbl(currentRs.GetValue("Close", 0))

        ' On partial updates, start from the last non-null close before the first recalculated record.
        For i = startCalc - 1 To 0 Step -1
            If CDbl(currentRs.GetValue("Close", i)) <> NULL_VALUE Then
                value = CDbl(currentRs.GetValue("Close", i))
                Exit For
            End If
        Next

        ' On a full run startCalc is 0, so the backward search above does not run and value starts
        ' at 0 until the first non-null close.
        For i = startCalc To recordCount - 1
            If CDbl(currentRs.GetValue("Close", i)) <> NULL_VALUE Then
                value = CDbl(currentRs.GetValue("Close", i))
            End If
            ValueResult = ((value - firstvalue) * 100) / firstvalue
            If Not IsNotNullResult AndAlso ValueResult <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            resultField.SetValue(i, ValueResult)
        Next

        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        Dim newRecordset As New Recordset
        newRecordset.AddField(resultField)

        ' The field is cached under its name so that the next partial call can extend it instead
        ' of rebuilding it.
        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = newRecordset


        Exit Sub
ErrHandler:
        ' Any runtime error after On Error is re-raised as error 1105 with a generic message.
        Err.Raise(1105, "Level.PCHG.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
