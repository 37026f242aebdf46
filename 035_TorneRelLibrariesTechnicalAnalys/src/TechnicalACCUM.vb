' Builds a running total from closing prices and publishes it as a one-field recordset for
' charting. The constructor registers one yellow line series. Calculate walks the records in step
' with the database cursor. For the SETV and TFEXV symbol types it adds each close onto the
' previous total; for other types it adds each close-to-close change. Totals are stored in Result
' and also in CalculateFields under the output field name, so a later partial run can reuse them
' and recompute only the final record. The second-to-last and last totals are also left in
' CalculateValues as PrevValue and LastValue.
Imports TorneRel.Libraries.Configuration
Imports TorneRel.Libraries.Reference

Public Class TechnicalACCUM
    Inherits Technical


    ''' <summary>
    ''' Names the line series and, when FieldResult is Nothing, also the output field and its
    ''' CalculateFields key.
    ''' </summary>
    Public Const ACCUM_STRING As String = "ACCUM"

    Public Sub New()

        Me.Name = "Accumulate"
        Me.Symbol = ACCUM_STRING
        Me.Group = Technical.GroupTypes.Index

        Dim line As LineSerie = New LineSerie(TechnicalACCUM.ACCUM_STRING, System.Drawing.Color.Yellow)
        Me.LineSeries.Add(line)
        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.Description = "The Accumulate of Chg"
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim fieldHIGH As Field
        Dim dataHIGH As Decimal
        Dim db As Database
        Dim fieldLOW As Field
        Dim dataLOW As Decimal

        Dim fieldOPEN As Field
        Dim dataOPEN As Decimal
        Dim fieldCLOSE As Field
        Dim dataClose As Decimal

        Dim fieldAccum As Field
        Dim dataAccum As Decimal
        Dim PrevPreviousClose As Decimal
        Dim PreviousValue As Decimal
        Dim position As Integer
        Dim rec_count As Integer

        Dim newRS As Recordset
        Dim startPosition As Integer
        Dim strAccum As String

        ' The output field name is also the cache key, so the lookup below and the store at the
        ' end must use the same name; a set FieldResult replaces the default.
        If FieldResult Is Nothing Then
            strAccum = ACCUM_STRING
        Else
            strAccum = FieldResult.Fieldname
        End If

        db = Me.Db
        fieldHIGH = Me.GetFieldSource(Technical.SourceTypes.High)
        fieldLOW = Me.GetFieldSource(Technical.SourceTypes.Low)
        fieldOPEN = Me.GetFieldSource(Technical.SourceTypes.Open)
        fieldCLOSE = Me.GetFieldSource(Technical.SourceTypes.Close)

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalACCUM.ACCUM_STRING, Me.getOptionalString)

        'check the count of the records
        rec_count = db.GetRecordCount()

        ' Only errors from here on become error 1105; failures in GetFieldSource or GetRecordCount
        ' above propagate unchanged.
        On Error GoTo Error_Handler
        PreviousValue = 0
        ' A full run starts at record 1 because each step needs the record before it, so the loop
        ' never writes record 0.
        startPosition = 1
        fieldAccum = Nothing
        ' A fresh field is built unless this is a partial run and a non-Nothing field is cached
        ' under the same name.
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(strAccum) OrElse Me.CalculateFields(strAccum) Is Nothing Then
            fieldAccum = New Field(strAccum, rec_count)
        Else
            Dim fieldPrev As Field = Me.CalculateFields(strAccum)
            ' The cached totals are copied into a field sized for the current record count, and
            ' the last record is recomputed from the total at the record before it.
            fieldAccum = New Field(strAccum, rec_count)
            For position = 0 To rec_count - 2
                fieldAccum.SetValue(position, fieldPrev.GetValue(position))
            Next
            ' The cached total at rec_count - 2 seeds the sum, so the cache must hold at least
            ' rec_count - 1 values and rec_count must be at least 2.
            PreviousValue = fieldPrev.GetValue(rec_count - 2)
            startPosition = rec_count - 1
        End If

        ' Results are written at db.GetPosition, so the cursor must start at startPosition, and
        ' the MoveNext at the end of each pass keeps it equal to position.
        db.SetPosition(startPosition)
        dataHIGH = 0
        dataLOW = 0
        dataClose = 0
        dataOPEN = 0
        PrevPreviousClose = fieldCLOSE.GetValue(startPosition - 1)
        For position = startPosition To rec_count - 1
            dataClose = fieldCLOSE.GetValue(position)
            dataOPEN = fieldOPEN.GetValue(position)
            dataHIGH = fieldHIGH.GetValue(position)
            dataLOW = fieldLOW.GetValue(position)

            ' Example with closes 10, 12, 11: record 1 gives 0 + 12 = 12 and record 2 gives 12 +
            ' 11 = 23; a full run never adds the close of record 0.
            If SymbolType = Technical.SymbolTypes.SymbolSETV OrElse SymbolType = Technical.SymbolTypes.SymbolTFEXV Then
                If Not System.Convert.ToDouble(dataClose) = Technical.NULL_VALUE Then
                    dataAccum = PreviousValue + dataClose
                Else
                    dataAccum = System.Convert.ToDouble(Technical.NULL_VALUE)
                End If
            Else

                ' Example with closes 10, 12, 11: record 1 gives 0 + (12 - 10) = 2 and record 2
                ' gives 2 + (11 - 12) = 1. A NULL_VALUE close, or a previous close of zero or
                ' NULL_VALUE, yields NULL_VALUE for that record.
                If Not PrevPreviousClose = 0 AndAlso Not System.Convert.ToDouble(dataClose) = Technical.NULL_VALUE AndAlso Not System.Convert.ToDouble(PrevPreviousClose) = Technical.NULL_VALUE Then
                    dataAccum = PreviousValue + (dataClose - PrevPreviousClose)
                Else
                    dataAccum = System.Convert.ToDouble(Technical.NULL_VALUE)
                End If
            End If

            ' Updated on every pass, null or not, so the next record is measured against this
            ' record's close.
            PrevPreviousClose = dataClose

            ' This method only ever sets the flag and never clears it.
            If Not Me.IsNotNullResult AndAlso Not System.Convert.ToDouble(dataAccum) = Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            fieldAccum.SetValue(db.GetPosition, dataAccum)

            PreviousValue = dataAccum
            ' After a full run, PrevValue holds the total at rec_count - 2 and LastValue the final
            ' total; a partial run updates only LastValue.
            If Not position = rec_count - 1 Then
                If (Me.CalculateValues.ContainsKey("PrevValue")) Then
                    Me.CalculateValues("PrevValue") = System.Convert.ToDouble(PreviousValue)
                Else
                    Me.CalculateValues.Add("PrevValue", System.Convert.ToDouble(PreviousValue))
                End If
            Else
                If Me.CalculateValues.ContainsKey("LastValue") Then
                    Me.CalculateValues("LastValue") = System.Convert.ToDouble(PreviousValue)
                Else
                    Me.CalculateValues.Add("LastValue", System.Convert.ToDouble(PreviousValue))
                End If
            End If

            db.MoveNext()

        Next

        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        newRS = New Recordset()
        newRS.AddField(fieldAccum)

        ' This stored field is what the partial branch above reads on the next call.
        If Me.CalculateFields.ContainsKey(fieldAccum.Fieldname) Then
            Me.CalculateFields(fieldAccum.Fieldname) = fieldAccum
        Else
            Me.CalculateFields.Add(fieldAccum.Fieldname, fieldAccum)
        End If

        Me.Result = newRS

        Exit Sub

Error_Handler:
        ' Raises a generic error 1105; the original error's number and message are not passed on.
        Err.Raise(1105, "Index.Accumulate.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)
    End Sub


End Class
