''' <summary>
''' Computes the Ultimate Oscillator from High, Low and Close in the price recordset and puts it in
''' Result as a Recordset with one field. The constructor sets three cycle parameters (7, 14 and 28
''' by default), and Calculate reads them back by index 0 to 2, so their order is fixed. For each
''' bar, Calculate walks three trailing windows that all end on that bar. It sums buying pressure
''' and true range in each window, then blends the three ratios with weights 4, 2 and 1. Any runtime
''' error in Calculate is trapped and raised again as error 1105.
''' </summary>
Public Class clsTechnicalULO : Inherits Technical

    Public Const ULO_STRING = "ULO"

    Public Sub New()

        Me.Name = "Ultimate Oscillator"
        Me.Symbol = ULO_STRING
        Me.Group = GroupTypes.Oscillator

        Dim newParam As Parameter
        ' Calculate takes Parameters(0), (1) and (2) as the windows weighted 4, 2 and 1, so
        ' reordering these Add calls changes which period gets which weight.
        newParam = New Parameter("Cycle1", 7, 65500, 1, 1)
        Me.Parameters.Add(newParam)
        newParam = New Parameter("Cycle2", 14, 65500, 1, 1)
        Me.Parameters.Add(newParam)
        newParam = New Parameter("Cycle3", 28, 65500, 1, 1)
        Me.Parameters.Add(newParam)

        Dim newLineSerie As LineSerie
        newLineSerie = New LineSerie(ULO_STRING, Drawing.Color.BurlyWood)
        Me.LineSeries.Add(newLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Ultimate Oscillator compares prices with three oscillators, using three different periods for calculations."

    End Sub
    Public Overrides Sub Calculate()

        Dim Value As Double
        Dim BP As Double
        Dim BP1 As Double
        Dim BP2 As Double
        Dim BP3 As Double
        Dim TR As Double
        Dim TR1 As Double
        Dim TR2 As Double
        Dim TR3 As Double
        Dim C1 As Single
        Dim C2 As Single
        Dim C3 As Single
        Dim db As Database
        Dim nField As New Field
        On Error GoTo UnexpectedError

        Dim Field As String
        Dim recPrice As Recordset
        Dim Periods As Integer
        Dim NumPeriods As Integer
        Dim Start As Integer
        Dim i As Integer
        Dim j As Integer
        ' An empty FieldNameResult falls back to the symbol, so a caller that needs a different
        ' output field name must set it before Calculate.
        If Me.FieldNameResult.Length = 0 Then
            Field = ULO_STRING
        Else
            Field = Me.FieldNameResult
        End If

        db = Me.Db

        C1 = Me.Parameters(0).Value
        C2 = Me.Parameters(1).Value
        C3 = Me.Parameters(2).Value
        recPrice = Me.Rs

        NumPeriods = db.getRecordCount
        nField.initialize(NumPeriods, Field)

        ' Periods becomes the longest of the three cycles, whichever parameter holds it, because
        ' the longest window decides the first bar with enough history.
        Periods = CInt(C1)

        If C2 > Periods Then
            Periods = CInt(C2)
        End If
        If C3 > Periods Then
            Periods = CInt(C3)
        End If

        ' The loop visits i, and every window ends at i-1, where the value is written. With the
        ' defaults, Periods is 28 and Start is 30, so the first value lands at 29. Its 28-bar
        ' window covers bars 2 to 29 and can still read a prior close at bar 1. Running i to
        ' NumPeriods+1 makes the last window end on the final record.
        Start = Periods + 2
        db.setPosition(Start)

        For i = Start To NumPeriods + 1

            'Initialize BP to 0
            BP1 = 0
            BP2 = 0
            BP3 = 0

            'Initialize TR to 0
            TR1 = 0
            TR2 = 0
            TR3 = 0

            'BP = Close - Minimum(Low or Prior Close).
            'TR = Maximum(High or Prior Close)  -  Minimum(Low or Prior Close)

            'CHECKED WITH http://www.esignal.com
            db.setPosition(i - C1)
            ' Window one covers positions i-C1 to i-1. Each step also reads the close at
            ' getPosition-1, and the loop leaves the cursor at i.
            For j = 1 To C1
                ' Value becomes the true low, the smaller of this bar's low and the prior close;
                ' on a tie either gives the same number.
                If recPrice.getField("Low").getValue(db.getPosition) < recPrice.getField("Close").getValue(db.getPosition - 1) Then
                    Value = recPrice.getField("Low").getValue(db.getPosition)
                Else
                    Value = recPrice.getField("Close").getValue(db.getPosition - 1)
                End If
                BP = recPrice.getField("Close").getValue(db.getPosition) - Value

                ' TR starts as High minus Low and is raised to High minus the prior close, or the
                ' prior close minus Low, when either is larger.
                TR = recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Low").getValue(db.getPosition)
                If TR < recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Close").getValue(db.getPosition - 1) Then
                    TR = recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Close").getValue(db.getPosition - 1)
                End If
                If TR < recPrice.getField("Close").getValue(db.getPosition - 1) - recPrice.getField("Low").getValue(db.getPosition) Then
                    TR = recPrice.getField("Close").getValue(db.getPosition - 1) - recPrice.getField("Low").getValue(db.getPosition)
                End If

                BP1 += BP
                TR1 += TR

                db.MoveNext()
            Next

            ' After the first loop the cursor is back at i, so stepping back C2 starts window two
            ' at i-C2, and it again ends at i-1. Window three does the same with C3.
            db.setPosition(db.getPosition - C2)
            For j = 1 To C2
                If recPrice.getField("Low").getValue(db.getPosition) < recPrice.getField("Close").getValue(db.getPosition - 1) Then
                    Value = recPrice.getField("Low").getValue(db.getPosition)
                Else
                    Value = recPrice.getField("Close").getValue(db.getPosition - 1)
                End If
                BP = recPrice.getField("Close").getValue(db.getPosition) - Value

                TR = recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Low").getValue(db.getPosition)
                If TR < recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Close").getValue(db.getPosition - 1) Then
                    TR = recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Close").getValue(db.getPosition - 1)
                End If
                If TR < recPrice.getField("Close").getValue(db.getPosition - 1) - recPrice.getField("Low").getValue(db.getPosition) Then
                    TR = recPrice.getField("Close").getValue(db.getPosition - 1) - recPrice.getField("Low").getValue(db.getPosition)
                End If

                BP2 += BP
                TR2 += TR

                db.MoveNext()
            Next

            db.setPosition(db.getPosition - C3)
            For j = 1 To C3
                If recPrice.getField("Low").getValue(db.getPosition) < recPrice.getField("Close").getValue(db.getPosition - 1) Then
                    Value = recPrice.getField("Low").getValue(db.getPosition)
                Else
                    Value = recPrice.getField("Close").getValue(db.getPosition - 1)
                End If
                BP = recPrice.getField("Close").getValue(db.getPosition) - Value

                TR = recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Low").getValue(db.getPosition)
                If TR < recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Close").getValue(db.getPosition - 1) Then
                    TR = recPrice.getField("High").getValue(db.getPosition) - recPrice.getField("Close").getValue(db.getPosition - 1)
                End If
                If TR < recPrice.getField("Close").getValue(db.getPosition - 1) - recPrice.getField("Low").getValue(db.getPosition) Then
                    TR = recPrice.getField("Close").getValue(db.getPosition - 1) - recPrice.getField("Low").getValue(db.getPosition)
                End If

                BP3 += BP
                TR3 += TR

                db.MoveNext()
            Next

            'ULO = 100 x [(4 x Average 7)  +  (2 x Average 14)  +  Average 28] / (4 + 2 + 1)
            db.MovePrevious()
            ' MovePrevious has put the cursor on i-1, the last bar in every window, so the value
            ' is stored on the bar it describes. Example: ratios 0.5, 0.6 and 0.4 give (2 + 1.2 +
            ' 0.4) / 7 × 100 ≈ 51.43.
            Value = (4 * (BP1 / TR1) + 2 * (BP2 / TR2) + BP3 / TR3) / 7 * 100
            nField.setValue(db.getPosition, Value)

            db.MoveNext()
        Next

        ' Blanks positions 0 through the longest cycle, whichever parameter holds it,
        ' so this covers every bar before the first value.
        For i = 0 To Periods
            nField.setValue(i, Technical.NULL_VALUE)
        Next
        ' The Database cursor goes back to the first record for whatever code uses the same
        ' Database next.
        db.MoveFirst()

        Dim recResult As New Recordset
        recResult.addField(nField)

        Me.Result = recResult

        Exit Sub
UnexpectedError:
        ' Any failure in the body is replaced by error 1105 with a generic message, so the caller
        ' does not see the original error text.
        Err.Raise(1105, "Oscillator.UltimateOscillator.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
