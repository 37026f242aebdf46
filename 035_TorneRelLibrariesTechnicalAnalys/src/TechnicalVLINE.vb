''' <summary>
''' Draws a horizontal line at the single Value parameter by writing that constant into every record
''' of one result field. A full calculation fills all records. A partial one, finding the field
''' cached in CalculateFields, appends a slot and writes only the last record. The database cursor
''' is advanced once per record written.
''' </summary>
Public Class TechnicalVLINE
    Inherits Technical

    Public Const VALUE_STRING As String = "VLINE"

    Public Sub New()
        Name = "Value Line"
        Symbol = VALUE_STRING
        Group = GroupTypes.Miscellaneous

        Dim Param As New Parameter("Value", 0, 999999, -999999, 1)
        Parameters.Add(Param)

        Dim serie As New LineSerie(VALUE_STRING, Color.FromArgb(255, 128, 0))
        serie.LineStyle = LineStyles.DashDot
        LineSeries.Add(serie)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        Description = "Value Line."
    End Sub

    Public Overrides Sub Calculate()
        Dim FieldResultname As String = VALUE_STRING
        If FieldResultname = "" Then
            FieldResultname = VALUE_STRING
        End If
        On Error GoTo ErrHandler

        Dim currentDb As Database = Me.Db

        ' The parameter is a Single, so the plotted level carries Single precision even though the
        ' field stores Double values.
        Dim ValueParam As Single = Parameters(0).Value


        Dim recordCount, i As Integer
        LineSeries(0).DisplayName = String.Format(".{0} {1}", VALUE_STRING, getOptionalString())

        recordCount = CInt(currentDb.GetRecordCount())
        Dim startCalc As Integer = 0

        Dim resultField As Field = Nothing

        ' In partial mode the cached field gains one NULL_VALUE slot when its length differs from
        ' the record count, and only that last record is filled.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldResultname) Then
            resultField = CalculateFields(FieldResultname)
            If recordCount <> resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If
            startCalc = recordCount - 1
        Else
            resultField = New Field(FieldResultname, recordCount)
        End If


        For i = startCalc To recordCount - 1
            ' IsNotNullResult is set unless the chosen value equals NULL_VALUE itself, in which
            ' case the line counts as empty.
            If Not IsNotNullResult AndAlso ValueParam <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            resultField.SetValue(i, ValueParam)
            currentDb.MoveNext()
        Next


        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        Dim newRecordset As New Recordset
        newRecordset.AddField(resultField)

        ' The field is stored under its fixed name so that a partial call can find it and append
        ' to it.
        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = newRecordset

        Exit Sub
ErrHandler:
        ' Any runtime error after On Error is re-raised as error 1105 with a generic message.
        Err.Raise(1105, "Level.OBL.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
