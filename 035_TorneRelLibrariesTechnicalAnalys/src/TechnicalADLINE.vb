' Builds a running total, bar by bar, of advancing minus declining issues from the Adv and Dec
' fields, adding Close instead when those counts are zero or missing. Calculate writes the total
' into an ADLINE field, caches that field in CalculateFields and wraps it in a new Result
' recordset. Between calls it keeps two totals in CalculateValues: "PrevValue" for the bar before
' the last and "LastValue" for the last bar. A partial run uses them to resume the sum and
' recompute only the newest bar.
Imports System.Drawing

Public Class TechnicalADLINE
    Inherits Technical

#Region " Constructor "
    Public Sub New()
        Me.Name = "Advance/Decline Line"
        Me.Symbol = ADLINE_STRING
        Me.Group = Technical.GroupTypes.General
        Dim linserie As LineSerie = New LineSerie(ADLINE_STRING, Color.BurlyWood)
        linserie.DisplayType = LineSerie.LineSerieTypes.Line
        MyBase.LineSeries.Add(linserie)
        MyBase.LineSize = LineSizes.Thin 'Thickness of the line
        MyBase.CreateOnDefaultPanel = False
        Me.Description = "The Advance/Decline Line is the most popular advance/decline indicator. It is a cumulative total of the Advancing-Declining Issues indicator. The Advance/Decline Line of a market (such as the NYSE OrElse NASDAQ) moves with the price of the market index. Look for agreement/divergence to confirm/deny price trends. "
        MyBase.UsingPSIMS = True
    End Sub

#End Region

#Region " Calculate "
    Public Const ADLINE_STRING As String = "ADLINE"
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
        ' Decimal running total. It starts at zero in a full run and is seeded from
        ' CalculateValues in a partial run.
        Dim calculateValue As Decimal
        'IF PARTIAL RECORD THEN DETERMINE WHERE TO START
        If MyBase.CalculateMode = CalculationModes.PartialRecords Then
            If MyBase.CalculateFields.ContainsKey(FUNCTION_STRING) Then
                If MyBase.CalculateFields(FUNCTION_STRING) IsNot Nothing Then
                    calculateField = MyBase.CalculateFields(FUNCTION_STRING)
                    ' A grown bar count means a new bar, so the old last total becomes the
                    ' starting sum and is also kept as PrevValue. An unchanged count means the
                    ' last bar is being recomputed, so the sum restarts from the total before it.
                    ' Example: with totals 100 and 150 on bars 0 and 1, a third bar starts from
                    ' 150; with no new bar the sum restarts from 100 and bar 1 is redone.
                    If rowCount <> calculateField.Items.Count Then
                        calculateField.Items.Add(MyBase.NULL_VALUE)
                        calculateValue = CalculateValues("LastValue")
                        CalculateValues("PrevValue") = CalculateValues("LastValue")
                    Else
                        calculateValue = CalculateValues("PrevValue")
                    End If
                    ' Only the last bar is recomputed; the totals before it stay in the cached
                    ' field.
                    startIndex = rowCount - 1
                End If
            End If
        End If

        If calculateField Is Nothing Then calculateField = New Field(FUNCTION_STRING, rowCount)

        MyBase.IsNotNullResult = False

        Dim i As Integer
        For i = startIndex To rowCount - 1
            If rs.GetField("Adv").GetValue(i) <> NULL_VALUE AndAlso rs.GetField("Dec").GetValue(i) <> NULL_VALUE Then
                ' The difference is used only when both counts are nonzero. A zero in either count
                ' adds Close instead, provided Close is present.
                If rs.GetField("Adv").GetValue(i) <> 0 AndAlso rs.GetField("Dec").GetValue(i) <> 0 Then
                    ' A total equal to NULL_VALUE is reset to zero before the difference is added.
                    If calculateValue = NULL_VALUE Then calculateValue = 0
                    ' Example: Adv 300 and Dec 200 add 100. A later bar with Adv 150 and Dec 250
                    ' brings the total back to 0.
                    calculateValue += (rs.GetField("Adv").GetValue(i) - rs.GetField("Dec").GetValue(i))
                ElseIf rs.GetField("Close").GetValue(i) <> NULL_VALUE Then
                    calculateValue += rs.GetField("Close").GetValue(i)
                End If
            ElseIf rs.GetField("Close").GetValue(i) <> NULL_VALUE Then
                'FIELDS DONT EXIST
                calculateValue += rs.GetField("Close").GetValue(i)
            End If

            ' Raised by the first total not equal to NULL_VALUE. A bar with no usable input stores
            ' the unchanged total from the bar before.
            If MyBase.IsNotNullResult = False AndAlso calculateValue <> NULL_VALUE Then
                MyBase.IsNotNullResult = True
            End If
            calculateField.Items(i) = CStr(calculateValue)
            'IF PARTIAL RECORD:
            If i <> rowCount - 1 Then
                If CalculateValues.ContainsKey("PrevValue") Then
                    CalculateValues("PrevValue") = CDbl(calculateValue)
                Else
                    CalculateValues.Add("PrevValue", CDbl(calculateValue))
                End If
            Else
                If CalculateValues.ContainsKey("LastValue") Then
                    CalculateValues("LastValue") = CDbl(calculateValue)
                Else
                    CalculateValues.Add("LastValue", CDbl(calculateValue))
                End If
            End If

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
        Err.Raise(1105, "General.ADLINE.UnexpectedError", "An unexpected error has occured")
    End Sub
#End Region

End Class
