' Marks five-bar fractals in the High and Low fields. A high fractal is a bar whose High is
' strictly above the Highs of the two bars on each side; a low fractal is a bar whose Low is
' strictly below the two Lows on each side. Calculate slides a five-bar window across the data and
' writes each level found at the window's centre bar into FRACTALS, and also into MARKDOWN for a
' high or MARKUP for a low. All three fields are rebuilt in full on every call, then cached in
' CalculateFields by name and wrapped in a new Result recordset.
Imports System.Drawing

Public Class TechnicalFractals
    Inherits Technical

#Region " Constructor "
    Public Sub New()
        Me.Name = "Fractals"
        Me.Symbol = FRACTAL_STRING
        Me.Group = Technical.GroupTypes.General
        ' Calculate names the series by index 0, 1 and 2, so the order FRACTALS, MARKUP, MARKDOWN
        ' added here must match those assignments.
        Dim linserie As LineSerie = New LineSerie(FRACTAL_STRING, Color.SkyBlue) With {
            .DisplayType = LineSerie.LineSerieTypes.ZigZag
        }
        MyBase.LineSeries.Add(linserie)
        linserie = New LineSerie(MARKUP_STRING, ColorTranslator.FromHtml("#00FF00")) With {
            .DisplayType = LineSerie.LineSerieTypes.MarkUp
        }
        MyBase.LineSeries.Add(linserie)
        linserie = New LineSerie(MARKDOWN_STRING, ColorTranslator.FromHtml("#FF0000")) With {
            .DisplayType = LineSerie.LineSerieTypes.MarkDown
        }
        MyBase.LineSeries.Add(linserie)

        MyBase.LineSize = LineSizes.Medium 'Thickness of the line
        MyBase.CreateOnDefaultPanel = True
        Me.Description = "Fractal Technical Indicator is a series of at least five successive bars, with the highest HIGH in the middle, and two lower HIGHs on both sides. The reversing set is a series of at least five successive bars, with the lowest LOW in the middle, and two higher LOWs on both sides, which correlates to the sell fractal. The fractals have High and Low values and are indicated with the up and down arrows."
        MyBase.UsingPRSTFEX = True
    End Sub
#End Region

#Region " Calculate "
    Public Const FRACTAL_STRING As String = "FRACTALS"
    Public Const MARKUP_STRING As String = "MARKUP"
    Public Const MARKDOWN_STRING As String = "MARKDOWN"

    Public Overrides Sub Calculate()
        ' Any runtime error jumps to ErrorHandler, which raises error 1105 in place of the
        ' original error.
        On Error GoTo ErrorHandler
        Dim resultVar As String
        If Me.FieldResult Is Nothing Then
            resultVar = FRACTAL_STRING
        Else
            resultVar = Me.FieldResult.Fieldname
        End If

        Dim db As Database = MyBase.Db
        ' The High and Low fields are fetched once and then read by index inside the loop.
        Dim hiField As Field = Rs.GetField("High")
        Dim loField As Field = Rs.GetField("Low")

        'SET OPTIONAL STRING:

        Me.LineSeries(0).DisplayName = $".{FRACTAL_STRING} {getOptionalString()}"
        Me.LineSeries(1).DisplayName = $".{MARKUP_STRING} {getOptionalString()}"
        Me.LineSeries(2).DisplayName = $".{MARKDOWN_STRING} {getOptionalString()}"

        Dim RowCount As Integer = db.GetRecordCount
        ' The loop reads back to i - 4, so the start must be at least 4. Starting at 4, the first
        ' centre bar checked is bar 2, and bars 0 and 1 are never marked.
        Dim startIndex As Integer = 4

        Dim calculateField As Field = Nothing
        Dim calculateFieldMarkUp As Field = Nothing
        Dim calculateFieldMarkDown As Field = Nothing

        ' There is no partial mode here: every call creates new fields and scans all bars, so no
        ' earlier result is reused.
        calculateField = New Field(FRACTAL_STRING, RowCount)
        calculateFieldMarkUp = New Field(MARKUP_STRING, RowCount)
        calculateFieldMarkDown = New Field(MARKDOWN_STRING, RowCount)

        Dim loLoop1, loLoop2, loLoop3, loLoop4 As Double
        Dim hiLoop1, hiLoop2, hiLoop3, hiLoop4 As Double
        Dim value As Double
        Dim valueHigh As Double
        Dim valueLow As Double
        Dim hi As Double
        Dim lo As Double
        Dim i As Integer

        value = NULL_VALUE
        valueLow = NULL_VALUE
        valueHigh = NULL_VALUE
        ' With fewer than five bars the loop does not run and the three fields keep their initial
        ' contents. The window spans bars i - 4 to i with its centre at i - 2, so the last two
        ' bars are never centres and cannot be marked until later bars exist.
        For i = startIndex To RowCount - 1

            hi = hiField.GetValue(i)
            hiLoop1 = hiField.GetValue(i - 1)
            hiLoop2 = hiField.GetValue(i - 2)
            hiLoop3 = hiField.GetValue(i - 3)
            hiLoop4 = hiField.GetValue(i - 4)

            lo = loField.GetValue(i)
            loLoop1 = loField.GetValue(i - 1)
            loLoop2 = loField.GetValue(i - 2)
            loLoop3 = loField.GetValue(i - 3)
            loLoop4 = loField.GetValue(i - 4)


            ' The high test runs first, so a centre bar that passes both tests is recorded only as
            ' a high. Comparisons are strict, so a neighbour with an equal High rules the bar out.
            ' Example: Highs 10, 11, 15, 12, 9 mark bar i - 2 with 15.
            If hiLoop3 < hiLoop2 AndAlso hiLoop4 < hiLoop2 AndAlso hiLoop1 < hiLoop2 AndAlso hi < hiLoop2 Then
                value = hiLoop2
                valueHigh = hiLoop2
                valueLow = NULL_VALUE
            ElseIf loLoop3 > loLoop2 AndAlso loLoop4 > loLoop2 AndAlso loLoop1 > loLoop2 AndAlso lo > loLoop2 Then
                value = loLoop2
                valueLow = loLoop2
                valueHigh = NULL_VALUE
            End If
            ' Only found fractals are written; every other bar keeps whatever the new field held
            ' when created.
            If value <> NULL_VALUE Then
                calculateField.SetValue(i - 2, value)
            End If
            If valueHigh <> NULL_VALUE Then
                ' A high fractal goes to the MARKDOWN field and a low fractal to the MARKUP field.
                calculateFieldMarkDown.SetValue(i - 2, valueHigh)
            End If
            If valueLow <> NULL_VALUE Then
                calculateFieldMarkUp.SetValue(i - 2, valueLow)
            End If

            ' Cleared on each pass so a level found in one window is not written again at the next
            ' centre bar.
            valueLow = NULL_VALUE
            valueHigh = NULL_VALUE
            value = NULL_VALUE
        Next i
        If Me.Result IsNot Nothing Then Me.Result.Dispose()
        Dim rs2 As New Recordset
        rs2.AddField(calculateField) 'Adds the calculation to field
        rs2.AddField(calculateFieldMarkUp) 'Adds the calculation to field
        rs2.AddField(calculateFieldMarkDown) 'Adds the calculation to field

        'ADD TO CalculateFields
        If MyBase.CalculateFields.ContainsKey(calculateField.Fieldname) Then
            MyBase.CalculateFields(calculateField.Fieldname) = calculateField
        Else
            MyBase.CalculateFields.Add(calculateField.Fieldname, calculateField)
        End If
        If MyBase.CalculateFields.ContainsKey(calculateFieldMarkUp.Fieldname) Then
            MyBase.CalculateFields(calculateFieldMarkUp.Fieldname) = calculateFieldMarkUp
        Else
            MyBase.CalculateFields.Add(calculateFieldMarkUp.Fieldname, calculateFieldMarkUp)
        End If
        If MyBase.CalculateFields.ContainsKey(calculateFieldMarkDown.Fieldname) Then
            MyBase.CalculateFields(calculateFieldMarkDown.Fieldname) = calculateFieldMarkDown
        Else
            MyBase.CalculateFields.Add(calculateFieldMarkDown.Fieldname, calculateFieldMarkDown)
        End If

        'END OF CALCULTION ROUTINE
        Me.Result = rs2

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "General.FRACTALS.UnexpectedError", "An unexpected error has occured")
    End Sub
#End Region

End Class
