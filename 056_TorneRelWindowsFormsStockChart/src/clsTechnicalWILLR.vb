''' <summary>
''' Computes Williams' %R from High, Low and Close. For each bar it places the close between the
''' highest high and lowest low of a trailing window, scaled to 0 at the high and -100 at the low.
''' Periods (14 by default) sets the window, and the result is a Recordset with one field, placed in
''' Result.
''' </summary>
Public Class clsTechnicalWILLR : Inherits Technical

    Public Const WILLR_STRING = "WILLR"

    Public Sub New()

        Me.Name = "Williams' %R"
        Me.Symbol = WILLR_STRING
        Me.Group = GroupTypes.Oscillator

        Dim newParam As Parameter
        newParam = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(newParam)

        Dim newLineSerie As LineSerie
        newLineSerie = New LineSerie(WILLR_STRING, Drawing.Color.BurlyWood)
        Me.LineSeries.Add(newLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "Williams’ %R measures overbought/oversold levels."

    End Sub

    Public Overrides Sub Calculate()

        Dim db As Database
        Dim nField As New Field
        Dim HighestHigh As Double
        Dim LowestLow As Double
        Dim Range As Double
        Dim j As Integer
        Dim Field As String
        Dim recPrice As Recordset
        Dim Periods As Single
        Dim Start As Integer
        Dim i As Integer
        Dim NumPeriods As Integer
        Dim rsResult As New Recordset
        On Error GoTo UnexpectedError

        If Me.FieldNameResult.Length = 0 Then
            Field = WILLR_STRING
        Else
            Field = Me.FieldNameResult
        End If

        db = Me.Db
        recPrice = Me.Rs

        Periods = CSng(Me.Parameters(0).Value)

        NumPeriods = db.getRecordCount
        nField.initialize(NumPeriods, Field)

        ' Start is Periods+1 and each value is written at i-1, so the first value lands at
        ' position Periods and covers positions 1 to Periods.
        Start = Periods + 1
        db.setPosition(Start)
        For i = Start To NumPeriods + 1

            ' HighestHigh starts at 0, so any positive high replaces it; LowestLow starts at the
            ' window's first low.
            HighestHigh = 0
            LowestLow = recPrice.getField("Low").getValue(i - Periods)
            db.setPosition(i - Periods)
            For j = 1 To CInt(Periods)

                If recPrice.getField("High").getValue(db.getPosition) > HighestHigh Then
                    HighestHigh = recPrice.getField("High").getValue(db.getPosition)
                End If

                If recPrice.getField("Low").getValue(db.getPosition) < LowestLow Then
                    LowestLow = recPrice.getField("Low").getValue(db.getPosition)
                End If

                db.MoveNext()
            Next

            db.MovePrevious()

            ' Example: highest high 50, lowest low 40 and close 45 give (50 − 45) / 10 × −100 =
            ' −50. A flat window writes 0 so there is no division by zero.
            Range = HighestHigh - LowestLow
            If Range <> 0 Then
                nField.setValue(db.getPosition, (HighestHigh - recPrice.getField("Close").getValue(db.getPosition)) / Range * -100)
            Else
                nField.setValue(db.getPosition, 0)
            End If

            db.MoveNext()
        Next

        ' Positions 0 to Periods-1 come before the first value, and those still at 0 are marked
        ' with Technical.NULL_VALUE.
        For i = 0 To Periods - 1
            If nField.getValue(i) = 0 Then
                nField.setValue(i, Technical.NULL_VALUE)
            End If
        Next

        db.MoveFirst()

        rsResult.addField(nField)

        Me.Result = rsResult

        Exit Sub
UnexpectedError:
        Err.Raise(1105, "Oscillator.WilliamsPctR.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
