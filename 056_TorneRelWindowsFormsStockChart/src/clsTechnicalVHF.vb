''' <summary>
''' Computes the Vertical Horizontal Filter on the close source. For each bar it divides the spread
''' between the highest and lowest value in a trailing window by the sum of absolute changes from
''' bar to bar over the same window. A single Periods parameter (28 by default) sets the window, and
''' the result is a Recordset with one field, placed in Result.
''' </summary>
Public Class clsTechnicalVHF : Inherits Technical

    Public Const VHF_STRING = "VHF"

    Private m_Periods As Int16

    Public Sub New()

        Me.Name = "Vertical Horizontal Filter"
        Me.Symbol = VHF_STRING
        Me.Group = GroupTypes.Oscillator

        Me.Source = SourceTypes.Close

        Dim newParam As Parameter
        newParam = New Parameter("Periods", 28, 65500, 1, 1)
        Me.Parameters.Add(newParam)

        Dim newLineSerie As LineSerie
        newLineSerie = New LineSerie(VHF_STRING, Drawing.Color.BurlyWood)
        Me.LineSeries.Add(newLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Vertical Horizontal Filter (VHF) identifies whether a market is in a trending or choppy movement phase."

    End Sub

    Public Overrides Sub Calculate()

        Dim db As Database
        Dim nField As New Field
        Dim LowestClose As Double
        Dim HighestClose As Double
        Dim Sum As Double
        Dim j As Integer
        Dim Field As String
        Dim NumPeriods As Integer
        Dim fSource As Field
        Dim Periods As Single
        Dim Start As Integer
        Dim i As Integer
        Dim rsResult As New Recordset
        On Error GoTo UnexpectedError

        If Me.FieldNameResult.Length = 0 Then
            Field = VHF_STRING
        Else
            Field = Me.FieldNameResult
        End If

        db = Me.Db
        fSource = Me.FieldSource

        Periods = CSng(Me.Parameters(0).Value)

        NumPeriods = db.getRecordCount
        nField.initialize(NumPeriods, Field)

        ' The loop visits i from Periods+2 and writes each value at i-1. The first value lands at
        ' Periods+1, and each window of positions i-Periods to i-1 has a prior bar for the change
        ' sum.
        Start = Periods + 2
        db.setPosition(Start)
        For i = Start To NumPeriods + 1

            db.setPosition(i - Periods)
            HighestClose = fSource.getValue(db.getPosition)
            LowestClose = HighestClose
            ' Both running values start at the window's first close and end as its minimum and
            ' maximum. Math.Abs in the division makes their order irrelevant.
            For j = 1 To CInt(Periods)

                If fSource.getValue(db.getPosition) < HighestClose Then
                    HighestClose = fSource.getValue(db.getPosition)
                ElseIf fSource.getValue(db.getPosition) > LowestClose Then
                    LowestClose = fSource.getValue(db.getPosition)
                End If

                db.MoveNext()
            Next

            Sum = 0
            db.setPosition(i - Periods)

            ' Example with Periods 3 and closes 10, 12, 11, 13 at positions 1 to 4: window 2 to 4
            ' has range 13 − 11 = 2 and changes 2 + 1 + 2 = 5, so 0.4 is written at position 4.
            For j = 1 To CInt(Periods)

                Sum += Math.Abs(fSource.getValue(db.getPosition) - fSource.getValue(db.getPosition - 1))

                db.MoveNext()
            Next

            db.MovePrevious()
            'VHF = (Highest Close - Lowest Close) / SUM(|Current Price point - Previous Price|, n = user defined period
            nField.setValue(db.getPosition, Math.Abs(LowestClose - HighestClose) / Sum)
            db.MoveNext()
        Next

        ' Positions 0 to Periods come before the first written value, and those still holding 0
        ' are marked with Technical.NULL_VALUE.
        For i = 0 To Periods
            If nField.getValue(i) = 0 Then
                nField.setValue(i, Technical.NULL_VALUE)
            End If
        Next
        db.MoveFirst()

        rsResult.addField(nField)

        Me.Result = rsResult

        Exit Sub
UnexpectedError:
        Err.Raise(1105, "Oscillator.VerticalHorizontalFilter.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
