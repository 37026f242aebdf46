''' <summary>
''' Draws a flat line at the close of the second-to-last record across every record.
''' </summary>
Public Class TechnicalPREV
    Inherits Technical

    ''' <summary>
    ''' Serves as both the key of the result field in CalculateFields and the suffix of the series
    ''' display name.
    ''' </summary>
    Public Const PREV_STRING As String = "Prev"

    Public Sub New()
        Name = "Previous Value"
        Symbol = "PREV"
        Group = GroupTypes.Miscellaneous


        Dim serie As New LineSerie(PREV_STRING, Color.FromArgb(234, 166, 26))
        serie.LineStyle = LineStyles.DashDot
        LineSeries.Add(serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        CreateOnActivePanel = False
        Description = "Previous Value Line."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim FieldResultname As String = PREV_STRING
        If FieldResultname = "" Then
            FieldResultname = PREV_STRING
        End If
        ' Any runtime error in the rest of the method jumps to ErrHandler, which raises its own
        ' error in place of the original one.
        On Error GoTo ErrHandler

        Dim currentDb As Database = Me.Db
        Dim currentRs As Recordset = Me.Rs
        Dim value As Double
        Dim recordCount, i As Integer

        LineSeries(0).DisplayName = String.Format(".{0}", PREV_STRING)

        recordCount = CInt(currentDb.GetRecordCount())
        Dim startCalc As Integer = 0

        Dim resultField As Field = Nothing

        ' Partial mode reuses the stored field only when an earlier run saved one under this name;
        ' otherwise a fresh field is sized to the record count.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldResultname) Then
            resultField = CalculateFields(FieldResultname)
            ' One NULL_VALUE placeholder is appended for the new record, and the loop below then
            ' overwrites it.
            If recordCount <> resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If
            ' A partial update rewrites every slot, because the level moves whenever a record
            ' is appended.
            startCalc = 0
        Else
            resultField = New Field(FieldResultname, recordCount)
        End If


        ' For example, with 100 records every point gets the close at index 98.
        value = currentRs.GetValue("Close", recordCount - 2)
        For i = startCalc To recordCount - 1
            ' The same value goes into every slot, so the first iteration alone decides whether
            ' IsNotNullResult becomes True.
            If Not IsNotNullResult AndAlso value <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            resultField.SetValue(i, value)
        Next

        ' The previous result recordset is disposed before it is replaced.
        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        Dim newRecordset As New Recordset
        newRecordset.AddField(resultField)

        ' Saving the field here lets the next partial run find and extend it.
        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = newRecordset

        Exit Sub
ErrHandler:
        Err.Raise(1105, "Level.PREV.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
