' Derives momentum from the output of a TechnicalPROC run over the source field: each non-null
' PROC value is shifted up by 100 and written to a momentum field. The PROC instance and the
' momentum field are cached in CalculateTechnicals and CalculateFields, so a partial-records run
' reuses them and recomputes only the newest record. Any runtime error in Calculate is turned into
' one generic error.
Imports System.Math
Imports System.Drawing

Public Class TechnicalMOM
    Inherits Technical


    Public Const MOM_STRING As String = "MOM"


    Public Sub New()
        Name = "Momentum"
        Symbol = MOM_STRING
        Group = GroupTypes.Oscillator
        Source = SourceTypes.Close

        Parameters.Add(New Parameter("Periods", 14, 65500, 1, 1))

        LineSeries.Add(New LineSerie(MOM_STRING, Color.BurlyWood))
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The momentum indicator calculates change of over a specified length of time as a ratio."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo err


        Dim Db As Database = Me.Db

        Dim FieldSource As Field = Me.FieldSource
        Dim Periods As Single = Parameters.Item(0).Value


        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", MOM_STRING, getOptionalString())

        Dim nRecords As Integer = Db.GetRecordCount
        Dim startRecord = GetStartRecord(FieldSource)

        Dim tPROC As TechnicalPROC
        If ((CalculateMode = CalculationModes.PartialRecords) AndAlso (CalculateTechnicals.ContainsKey(TechnicalPROC.PROC_STRING))) Then
            ' A cached PROC keeps the Periods it was created with, because the current parameter
            ' is not passed again in this branch.
            tPROC = CalculateTechnicals.Item(TechnicalPROC.PROC_STRING)
            tPROC.CalculateMode = CalculationModes.PartialRecords
            tPROC.Db = Db
            tPROC.CustomFieldSource = FieldSource
            tPROC.Calculate()
        Else
            tPROC = New TechnicalPROC
            tPROC.Db = Db
            tPROC.CustomFieldSource = FieldSource
            tPROC.Parameters.Item(0).Value = Periods
            tPROC.Calculate()
            If CalculateTechnicals.ContainsKey(TechnicalPROC.PROC_STRING) Then
                CalculateTechnicals.Item(TechnicalPROC.PROC_STRING) = tPROC
            Else
                CalculateTechnicals.Add(TechnicalPROC.PROC_STRING, tPROC)
            End If
        End If
        Dim PROCField As Field = tPROC.Result.Fields(0)


        ' Full runs start Periods records after the first record GetStartRecord reports, so start
        ' record 0 with 14 periods gives index 14. Earlier slots are not written.
        Dim startIndex As Integer = CType(startRecord + Periods, Integer)
        Dim fieldMom As Field = Nothing

        Dim fieldResultName As String = MOM_STRING

        ' A caller-supplied FieldResult renames the output, and that name is also the cache key.
        If FieldResult Is Nothing = False Then
            fieldResultName = FieldResult.Fieldname
        End If

        If ((CalculateMode = CalculationModes.PartialRecords) AndAlso (CalculateFields.ContainsKey(fieldResultName)) AndAlso (CalculateFields.Item(fieldResultName) Is Nothing = False)) Then
            fieldMom = CalculateFields.Item(fieldResultName)

            ' Only one NULL_VALUE slot is appended, so the partial path keeps the field in step
            ' only when at most one record was added since the last run.
            If nRecords <> fieldMom.Items.Count Then
                fieldMom.Items.Add(NULL_VALUE)
            End If

            startIndex = nRecords - 1
        Else
            fieldMom = New Field(fieldResultName, nRecords)
        End If

        Db.SetPosition(startIndex)

        Dim mom As Double
        For i As Integer = startIndex To nRecords - 1
            mom = PROCField.GetValue(i)

            ' Null PROC values leave the momentum slot unwritten; any other value is shifted, so a
            ' PROC value of -3 becomes 97.
            If mom <> NULL_VALUE Then
                mom += 100.0
                IsNotNullResult = True
                fieldMom.SetValue(i, mom)
            End If

            Db.MoveNext()
        Next

        If Result Is Nothing = False Then
            Result.Dispose()
        End If


        Dim rs As New Recordset
        rs.AddField(fieldMom)
        ' Caching the field under its name is what lets the next partial run find and extend it.
        If (CalculateFields.ContainsKey(fieldMom.Fieldname)) Then
            CalculateFields.Item(fieldMom.Fieldname) = fieldMom
        Else
            CalculateFields.Add(fieldMom.Fieldname, fieldMom)
        End If

        Result = rs


        tPROC.Dispose()

        Exit Sub
' Every error is re-raised with the same number, source and message, so the original error's
' details do not reach the caller.
err:
        Err.Raise(&H461, "Oscillator.Momentum.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
