' Computes, for each bar, the advancing value minus the declining value from the AdvValue and
' DecValue fields, and publishes the result as an ADLINEV field. Each bar's result depends only on
' that bar's two inputs; no total is carried between bars or between calls. Calculate caches the
' field in CalculateFields by name, so a partial run can reuse it and recompute only the last bar.
' The finished field is wrapped in a new Result recordset.
Imports System.Drawing

Public Class TechnicalADLINEV
    Inherits Technical

#Region " Constructor "
    Public Sub New()
        Me.Name = "Advance/Decline Line Value"
        Me.Symbol = ADLINE_STRING
        Me.Group = Technical.GroupTypes.General
        Dim linserie As LineSerie = New LineSerie(ADLINE_STRING, Color.Thistle)
        MyBase.LineSeries.Add(linserie)
        MyBase.LineSize = LineSizes.Thin 'Thickness of the line
        MyBase.CreateOnDefaultPanel = False
        Me.Description = "The Advance/Decline Line Value is the most popular advance/decline indicator. It is a cumulative total of the Advancing-Declining Value indicator. The Advance/Decline Line of a market (such as the NYSE OrElse NASDAQ) moves with the price of the market index. Look for agreement/divergence to confirm/deny price trends. "
        MyBase.UsingPRSTFEX = True
    End Sub
#End Region

#Region " Calculate "
    Public Const ADLINE_STRING As String = "ADLINEV"
    Public Overrides Sub Calculate()
        Const FUNCTION_STRING As String = ADLINE_STRING

        ' Any runtime error jumps to ErrorHandler, which raises error 1105 with this indicator's
        ' source name in place of the original error.
        On Error GoTo ErrorHandler
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs

        'SET OPTIONAL STRING:

        Me.LineSeries(0).DisplayName = $".{ADLINE_STRING} {getOptionalString()}"

        Dim rowCount As Integer = db.GetRecordCount

        Dim startIndex As Integer = 0
        Dim calculateField As Field = Nothing

        'IF PARTIAL RECORD THEN DETERMINE WHERE TO START
        If MyBase.CalculateMode = CalculationModes.PartialRecords Then
            ' With a cached field, one NULL_VALUE slot is appended when the bar count has grown,
            ' and the loop then covers only the last bar.
            If MyBase.CalculateFields.ContainsKey(FUNCTION_STRING) Then
                If MyBase.CalculateFields(FUNCTION_STRING) IsNot Nothing Then
                    calculateField = MyBase.CalculateFields(FUNCTION_STRING)
                    If rowCount <> calculateField.Items.Count Then
                        calculateField.Items.Add(MyBase.NULL_VALUE)
                    End If
                    startIndex = rowCount - 1
                End If
            End If
        End If

        ' Without a cached field, a fresh field of rowCount slots is filled from bar 0.
        If calculateField Is Nothing Then calculateField = New Field(FUNCTION_STRING, rowCount)

        ' Reset so that it ends True only if some bar computed in this call is not NULL_VALUE.
        MyBase.IsNotNullResult = False

        Dim i As Integer
        Dim adv As Double
        Dim dec As Double
        Dim calculateValue As Double
        For i = startIndex To rowCount - 1
            adv = rs.GetField("AdvValue").GetValue(i)
            dec = rs.GetField("DecValue").GetValue(i)
            If adv <> NULL_VALUE AndAlso dec <> NULL_VALUE Then
                ' Both sides must be present and at least one nonzero; otherwise the bar gets NULL_VALUE.
                ' Example: 5,000,000 and 3,000,000 give 2,000,000.
                If adv <> 0 OrElse dec <> 0 Then
                    calculateValue = adv - dec
                Else
                    ' Both values at zero give NULL_VALUE rather than 0.
                    calculateValue = NULL_VALUE
                End If
            Else
                calculateValue = NULL_VALUE
            End If

            If MyBase.IsNotNullResult = False AndAlso calculateValue <> NULL_VALUE Then
                MyBase.IsNotNullResult = True
            End If
            calculateField.SetValue(i, calculateValue)
            ' Moves the database cursor one row for each bar processed. The inputs themselves are
            ' read by index from rs, not from the cursor.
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
        Err.Raise(1105, "General.ADLINEV.UnexpectedError", "An unexpected error has occured")
    End Sub
#End Region

End Class
