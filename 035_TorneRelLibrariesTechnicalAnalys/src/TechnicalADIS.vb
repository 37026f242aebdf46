' Computes, for each bar, the number of advancing issues minus declining issues from the Adv and
' Dec fields of the shared recordset, and publishes the result as one ADIS field. The constructor
' registers a single line series under the same symbol. Calculate fills the field and caches it in
' CalculateFields under its name, so a later partial calculation can take that cached field back
' and recompute only the newest bar. The previous Result is disposed and replaced by a new
' Recordset holding the field.
Imports System.Drawing

Public Class TechnicalADIS
    Inherits Technical

#Region " Constructor "
    Public Sub New()
        Me.Name = "Advance/Decline Issue"
        Me.Symbol = ADLINE_STRING
        Me.Group = Technical.GroupTypes.General
        Dim linserie As LineSerie = New LineSerie(ADLINE_STRING, Color.GhostWhite)
        MyBase.LineSeries.Add(linserie)
        MyBase.LineSize = LineSizes.Thin 'Thickness of the line
        MyBase.CreateOnDefaultPanel = False
        Me.Description = "The Advancing-Declining Issues indicator is the simplest of the advance-decline indicators. It is simple the difference between the number of advancing issues AndAlso the number of declining issues. The values oscillate around zero. Extreme highs indicate overbought conditions, AndAlso extreme lows indicate oversold conditions. It is often smoothed with a moving average that can also act as a signal line."
        MyBase.UsingPSIMS = True
    End Sub

#End Region

#Region " Calculate "
    ''' <summary>
    ''' This string is the series name, the Field name and the key the partial branch looks up in
    ''' CalculateFields, so all three stay in step only while they share it.
    ''' </summary>
    Public Const ADLINE_STRING As String = "ADIS"
    Public Overrides Sub Calculate()
        Const FUNCTION_STRING As String = ADLINE_STRING

        ' Any runtime error in the routine jumps to ErrorHandler, which raises error 1105 in place
        ' of the original error.
        On Error GoTo ErrorHandler
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        Dim hi As Double
        Dim lo As Double

        'SET OPTIONAL STRING:

        Me.LineSeries(0).DisplayName = $".{ADLINE_STRING} {getOptionalString()}"

        Dim rowCount As Integer = db.GetRecordCount

        Dim startIndex As Integer = 0
        Dim calculateField As Field = Nothing

        'IF PARTIAL RECORD THEN DETERMINE WHERE TO START
        If MyBase.CalculateMode = CalculationModes.PartialRecords Then
            ' Partial mode reuses the field from the previous run. When the bar count has grown,
            ' one NULL_VALUE slot is appended for the new bar; in either case only the last bar,
            ' rowCount - 1, is recomputed.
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

        ' In full mode, or when nothing is cached yet, a new field of rowCount slots is built and
        ' every bar from 0 is computed.
        If calculateField Is Nothing Then calculateField = New Field(FUNCTION_STRING, rowCount)

        ' Cleared here and raised by the first non-null value below, so in partial mode it
        ' reflects only the bar recomputed in this call.
        MyBase.IsNotNullResult = False

        Dim i As Integer
        Dim value As Double
        For i = startIndex To rowCount - 1

            hi = rs.GetField("Adv").GetValue(i)
            lo = rs.GetField("Dec").GetValue(i)

            ' A bar with either count missing gives NULL_VALUE.
            If hi <> NULL_VALUE AndAlso lo <> NULL_VALUE Then
                ' Example: 1,200 advancing and 800 declining give 400; 500 and 900 give -400.
                value = hi - lo
            Else
                value = NULL_VALUE
            End If

            If MyBase.IsNotNullResult = False AndAlso value <> NULL_VALUE Then
                MyBase.IsNotNullResult = True
            End If
            ' The value is stored as text through Items rather than through SetValue.
            calculateField.Items(i) = CStr(value)
        Next i
        If Me.Result IsNot Nothing Then Me.Result.Dispose()
        Dim rs2 As New Recordset
        rs2.Fields.Add(calculateField) 'Adds the calculation to field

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
