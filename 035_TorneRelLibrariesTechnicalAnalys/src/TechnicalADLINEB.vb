Imports System.Drawing

''' <summary>
''' Share of advancing issues among advancing plus declining issues, for each bar.
''' </summary>
Public Class TechnicalADLINEB
    Inherits Technical

#Region " Constructor "
    Public Sub New()
        Me.Name = "Advance/Decline Line Breadth"
        Me.Symbol = ADLINE_STRING
        Me.Group = Technical.GroupTypes.General
        Dim linserie As LineSerie = New LineSerie(ADLINE_STRING, Color.CornflowerBlue)
        MyBase.LineSeries.Add(linserie)
        MyBase.LineSize = LineSizes.Thin 'Thickness of the line
        MyBase.CreateOnDefaultPanel = False
        Me.Description = "The Advance/Decline Line Breadth indicator displays the number of advancing issues as a percentage of the total advancing AndAlso declining issues. The values range from zero to 100. Because it is not cumulative, the indicator is often smoothed with a moving average. See also Breadth Thrust. "
        MyBase.UsingPSIMS = True
    End Sub
#End Region

#Region " Calculate "
    Public Const ADLINE_STRING As String = "ADLINEB"
    Public Overrides Sub Calculate()
        Const FUNCTION_STRING As String = ADLINE_STRING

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
                    ' A new bar gets a placeholder so the field matches the record count before
                    ' the last index is written.
                    If rowCount <> calculateField.Items.Count Then
                        calculateField.Items.Add(MyBase.NULL_VALUE)
                    End If
                    startIndex = rowCount - 1
                End If
            End If
        End If

        If calculateField Is Nothing Then calculateField = New Field(FUNCTION_STRING, rowCount)

        db.MoveFirst()
        MyBase.IsNotNullResult = False

        Dim adv As Double
        Dim dec As Double
        Dim i As Integer
        For i = startIndex To rowCount - 1

            adv = rs.GetField("Adv").GetValue(i)
            dec = rs.GetField("Dec").GetValue(i)

            If adv <> NULL_VALUE AndAlso dec <> NULL_VALUE Then
                ' A bar is skipped only when both counts are zero, which avoids dividing by zero.
                ' One zero side is allowed and gives 0 or 1.
                If adv <> 0 OrElse dec <> 0 Then
                    ' The result is a fraction from 0 to 1. For example, 300 advancing and 100
                    ' declining give 0.75.
                    calculateValue = adv / (adv + dec)
                    ' Only computable bars are written. Skipped bars keep what the field held
                    ' before, which in partial mode is the appended NULL_VALUE.
                    calculateField.SetValue(i, calculateValue)
                End If
            End If
            ' calculateValue is not reset per bar, so this tests the latest computed value, not
            ' necessarily this bar's.
            If MyBase.IsNotNullResult = False AndAlso calculateValue <> NULL_VALUE Then
                MyBase.IsNotNullResult = True
            End If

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
        ' Any runtime error is replaced by error 1105 with a generic message.
        Err.Raise(1105, "General.ADLINEB.UnexpectedError", "An unexpected error has occured")
    End Sub
#End Region

End Class
