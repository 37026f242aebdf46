' Computes, for each bar, the ratio of advancing issues to declining issues from the Adv and Dec
' fields, and publishes the result as an ADRATIO field. On a partial run, Calculate takes the
' field cached in CalculateFields and recomputes only the last bar. Otherwise it builds a new
' field and fills it from bar 0. The finished field is cached again by name and wrapped in a new
' Result recordset that replaces the disposed old one.
Imports System.Drawing

Public Class TechnicalADRATIO
    Inherits Technical

#Region " Constructor "
    Public Sub New()
        Me.Name = "Advance/Decline Ratio"
        Me.Symbol = ADLINE_STRING
        Me.Group = Technical.GroupTypes.General
        Dim linserie As LineSerie = New LineSerie(ADLINE_STRING, Color.DarkSeaGreen)
        MyBase.LineSeries.Add(linserie)
        MyBase.LineSize = LineSizes.Thin 'Thickness of the line
        MyBase.CreateOnDefaultPanel = False
        Me.Description = "The Advance/Decline Ratio is the ratio of the number of advancing issues to the number of declining issues. The values can be read easily. For instance, a value of two means that there were twice as many advancing issues as declining issues. Numbers below one mean that there were more declining issues than advancing issues. For instance, a value of 0.5 means that there were half as many advancing issues as declining issues. The A/D Ratio is often smoothed with a moving average. "
        MyBase.UsingPSIMS = True
    End Sub
#End Region

#Region " Calculate "
    Public Const ADLINE_STRING As String = "ADRATIO"
    Public Overrides Sub Calculate()
        Const FUNCTION_STRING As String = ADLINE_STRING

        ' Any runtime error jumps to ErrorHandler, which raises error 1105 in place of the
        ' original error.
        On Error GoTo ErrorHandler
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs

        'SET OPTIONAL STRING:

        Me.LineSeries(0).DisplayName = $".{ADLINE_STRING} {getOptionalString()}"

        Dim rowCount As Integer = db.GetRecordCount

        Dim startIndex As Integer = 0
        Dim calculateField As Field = Nothing
        Dim calculateValue As Double
        'IF PARTIAL RECORD THEN DETERMINE WHERE TO START
        If MyBase.CalculateMode = CalculationModes.PartialRecords Then
            If MyBase.CalculateFields.ContainsKey(FUNCTION_STRING) Then
                If MyBase.CalculateFields(FUNCTION_STRING) IsNot Nothing Then
                    calculateField = MyBase.CalculateFields(FUNCTION_STRING)
                    ' When the bar count has grown since the cached run, one NULL_VALUE slot is
                    ' appended for the new bar before the last bar is recomputed.
                    If rowCount <> calculateField.Items.Count Then
                        calculateField.Items.Add(MyBase.NULL_VALUE)
                    End If
                    startIndex = rowCount - 1
                End If
            End If
        End If

        ' Without a cached field, or in full mode, every bar from 0 is computed into a new field
        ' of rowCount slots.
        If calculateField Is Nothing Then calculateField = New Field(FUNCTION_STRING, rowCount)

        ' Cleared here so that it ends True only if a bar computed in this call gives a real
        ' ratio.
        MyBase.IsNotNullResult = False

        Dim i As Integer
        Dim adv As Double
        Dim dec As Double
        For i = startIndex To rowCount - 1

            adv = rs.GetField("Adv").GetValue(i)
            dec = rs.GetField("Dec").GetValue(i)

            If adv <> NULL_VALUE AndAlso dec <> NULL_VALUE Then
                ' Both counts must be nonzero: the check keeps a zero Dec out of the divisor and
                ' turns a zero Adv into NULL_VALUE instead of 0. Example: 300 and 150 give 2; 100
                ' and 200 give 0.5.
                If adv <> 0 AndAlso dec <> 0 Then
                    calculateValue = adv / dec
                Else
                    calculateValue = NULL_VALUE
                End If
            Else
                calculateValue = NULL_VALUE
            End If

            If MyBase.IsNotNullResult = False AndAlso calculateValue <> NULL_VALUE Then
                MyBase.IsNotNullResult = True
            End If
            calculateField.SetValue(i, calculateValue)
            ' Moves the database cursor one row per bar processed, while the inputs are read by
            ' index from rs.
            db.MoveNext()
        Next i
        If Me.Result IsNot Nothing Then Me.Result.Dispose()
        Dim rs2 As New Recordset
        rs2.AddField(calculateField) 'Adds the calculation to field

        'ADD TO CalculateFields
        If MyBase.CalculateFields.ContainsKey(calculateField.Fieldname) Then
            MyBase.CalculateFields(calculateField.Fieldname) = calculateField
        Else
            MyBase.CalculateFields.Add(calculateField.Fieldname, calculateField)
        End If

        'END OF CALCULTION ROUTINE
        Me.Result = rs2

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "General.ADLINEB.UnexpectedError", "An unexpected error has occured")
    End Sub
#End Region

End Class
