''' <summary>
''' Computes Williams' Accumulation/Distribution from High, Low and Close as a running total, with
''' no parameters. Each bar adds an amount measured against the prior close. The total is stored bar
''' by bar in a Recordset with one field, placed in Result.
''' </summary>
Public Class clsTechnicalWLAD : Inherits Technical

    Public Const WLAD_STRING = "WLAD"

    Public Sub New()

        Me.Name = "Williams’ Accumulation/Distribution"
        Me.Symbol = WLAD_STRING
        Me.Group = GroupTypes.Oscillator

        Dim newLineSerie As LineSerie
        newLineSerie = New LineSerie(WLAD_STRING, Drawing.Color.BurlyWood)
        Me.LineSeries.Add(newLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Accumulation/Distribution indicator shows a relationship of price and volume."

    End Sub

    Public Overrides Sub Calculate()

        Dim db As Database
        Dim nField As New Field
        On Error GoTo UnexpectedError

        Dim Field As String
        Dim recPrice As Recordset
        Dim NumPeriods As Integer
        Dim i As Integer
        Dim rsResult As Recordset
        Dim AccDist As Double
        Dim TrueLow As Double
        Dim TrueHigh As Double
        If Me.FieldNameResult.Length = 0 Then
            Field = WLAD_STRING
        Else
            Field = Me.FieldNameResult
        End If

        db = Me.Db
        recPrice = Me.Rs

        NumPeriods = db.getRecordCount
        nField.initialize(NumPeriods, Field)

        ' Starting at position 2 gives every bar a prior close. The cursor and i move together, so
        ' values are written at positions 2 to NumPeriods, and position 1 keeps what initialize
        ' set.
        db.setPosition(2)
        For i = 2 To NumPeriods

            TrueHigh = recPrice.getField("Close").getValue(db.getPosition - 1)
            If recPrice.getField("High").getValue(db.getPosition) > TrueHigh Then
                TrueHigh = recPrice.getField("High").getValue(db.getPosition) 'High or prior close, whichever is higher
            End If

            TrueLow = recPrice.getField("Close").getValue(db.getPosition - 1)
            If recPrice.getField("Low").getValue(db.getPosition) < TrueLow Then
                TrueLow = recPrice.getField("Low").getValue(db.getPosition) 'Low or prior close, whichever is lower
            End If

            ' An up close adds Close minus the true low, and a down close adds Close minus the
            ' true high, which is zero or negative. An unchanged close adds nothing. Example:
            ' prior close 20, high 22, low 19 and close 21 add 21 − 19 = 2.
            If recPrice.getField("Close").getValue(db.getPosition) > recPrice.getField("Close").getValue(db.getPosition - 1) Then
                AccDist = recPrice.getField("Close").getValue(db.getPosition) - TrueLow
            ElseIf recPrice.getField("Close").getValue(db.getPosition) < recPrice.getField("Close").getValue(db.getPosition - 1) Then
                AccDist = recPrice.getField("Close").getValue(db.getPosition) - TrueHigh
            Else
                AccDist = 0
            End If
            ' Adding the previous position's stored value makes the field cumulative, so the bars
            ' must be processed in ascending order.
            nField.setValue(db.getPosition, AccDist + nField.getValue(db.getPosition - 1))

            db.MoveNext()
        Next
        db.MoveFirst()

        rsResult = New Recordset
        rsResult.addField(nField)

        Me.Result = rsResult

        Exit Sub
UnexpectedError:
        Err.Raise(1105, "Oscillator.WilliamsAccumultaionDistribution.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
