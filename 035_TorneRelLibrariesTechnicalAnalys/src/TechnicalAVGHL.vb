' Computes the midpoint of each bar's High and Low and publishes the result as an AVGHL field. For
' a partial run, Calculate reuses the field cached in CalculateFields and recomputes only the last
' bar. Otherwise it fills a new field from bar 0. Either way it then caches the field by name and
' wraps it in a new Result recordset.
Imports System.Drawing

Public Class TechnicalAVGHL
    Inherits Technical

#Region " Constructor "
    Public Sub New()
        Me.Name = "Average High Low"
        Me.Symbol = AVG_STRING
        Me.Group = Technical.GroupTypes.General
        Dim linserie As LineSerie = New LineSerie(AVG_STRING, Color.BurlyWood)
        MyBase.LineSeries.Add(linserie)
        MyBase.LineSize = LineSizes.Thin 'Thickness of the line
        MyBase.CreateOnDefaultPanel = True
        Me.Description = "The Average HL Price is the average of the high AndAlso low."
        MyBase.UsingPRSTFEX = True
    End Sub
#End Region

#Region " Calculate "
    Public Const AVG_STRING As String = "AVGHL"
    Public Overrides Sub Calculate()
        Const FUNCTION_STRING As String = AVG_STRING

        ' Any runtime error jumps to ErrorHandler, which raises error 1105 in place of the
        ' original error.
        On Error GoTo ErrorHandler
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs

        'SET OPTIONAL STRING:

        Me.LineSeries(0).DisplayName = $".{AVG_STRING} {getOptionalString()}"

        Dim rowCount As Integer = db.GetRecordCount

        Dim startIndex As Integer = 0
        Dim calculateField As Field = Nothing
        'IF PARTIAL RECORD THEN DETERMINE WHERE TO START
        If MyBase.CalculateMode = CalculationModes.PartialRecords Then
            ' A cached field from the previous run is reused. One NULL_VALUE slot is appended when
            ' a bar has been added, and only the last bar is recomputed.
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

        ' In full mode, or with nothing cached, a new field of rowCount slots is filled from bar
        ' 0.
        If calculateField Is Nothing Then calculateField = New Field(FUNCTION_STRING, rowCount)

        Dim hi As Double
        Dim lo As Double
        Dim i As Integer
        Dim value As Double
        For i = startIndex To rowCount - 1

            hi = rs.GetField("High").GetValue(i)
            lo = rs.GetField("Low").GetValue(i)
            ' A NULL_VALUE input gives NULL_VALUE. Example: High 12 and Low 10 give 11.
            value = If(hi = NULL_VALUE OrElse lo = NULL_VALUE, NULL_VALUE, (hi + lo) / 2)

            ' This routine only sets the flag to True; it does not clear it before the loop.
            If MyBase.IsNotNullResult = False AndAlso value <> NULL_VALUE Then
                MyBase.IsNotNullResult = True
            End If
            calculateField.SetValue(i, value)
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
        Err.Raise(1105, "General.AvgOHLCPrice.UnexpectedError", "An unexpected error has occured")
    End Sub
#End Region

End Class
