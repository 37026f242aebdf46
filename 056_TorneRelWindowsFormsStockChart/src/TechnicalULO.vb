' Computes the Ultimate Oscillator from the High, Low and Close fields of Rs. For each output bar
' it sums buying pressure over three trailing windows whose lengths are the three Cycle
' parameters. Buying pressure is the close minus the lower of the low and the previous close. It
' also sums the true range over the same windows, then combines the three pressure-to-range ratios
' with weights 4, 2 and 1. The shared Db cursor drives all indexing, and each window is positioned
' relative to where the previous one ended, so the windows must be walked in this order. Results
' go into a new Field, wrapped in a Recordset and assigned to Result.
#Region " Imports "
Imports TorneRel.Libraries.Database
Imports TorneRel.Libraries.Database.DataCaching
#End Region

''' <summary>
''' Ultimate Oscillator
''' </summary>
''' <remarks></remarks>
Public Class TechnicalULO
    Inherits Technical

    Public Const ULO_STRING As String = "ULO"

#Region " Constructors "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        Name = "Ultimate Oscillator"
        Symbol = ULO_STRING
        Group = GroupTypes.Oscillator

        Dim P3 As New Parameter("Cycle1", 7, 65500, 1, 1)
        Parameters.Add(P3)

        Dim P4 As New Parameter("Cycle2", 14, 65500, 1, 1)
        Parameters.Add(P4)

        Dim P5 As New Parameter("Cycle3", 28, 65500, 1, 1)
        Parameters.Add(P5)

        Dim Ls As New LineSerie(ULO_STRING, Color.BurlyWood)
        LineSeries.Add(Ls)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Ultimate Oscillator compares prices with three oscillators, " _
                 & "using three different periods for calculations."
    End Sub
#End Region


    ''' <summary>
    ''' Calculate
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calculate()
        Dim L1, cycleL1, cycleL2, cycleL3 As Double
        Dim db As Database
        Dim Result As Field = New Field()
        On Error GoTo Err_Renamed
        Dim i2 As Integer
        Dim i1 As Integer
        Dim i3 As Integer
        Dim i7 As Integer
        Dim startPosition As Integer
        Dim FieldNameResult As String
        If (Me.FieldNameResult.Length = 0) Then
            FieldNameResult = ULO_STRING
        Else
            FieldNameResult = Me.FieldNameResult
        End If

        db = Me.Db
        Dim cycleString1 As Single = Parameters(0).Value
        Dim cycleString2 As Single = Parameters(1).Value
        Dim cycleString3 As Single = Parameters(2).Value
        Dim Rs As Recordset = Me.Rs
        Dim lastRecord As Integer = db.getRecordCount()

        Result.initialize(lastRecord, FieldNameResult)

        ' startCycle becomes the longest of the three cycles, truncated to Integer by CInt.
        Dim startCycle As Integer = CInt(cycleString1)
        If cycleString2 > startCycle Then
            startCycle = CInt(cycleString2)
        End If
        If cycleString3 > startCycle Then
            startCycle = CInt(cycleString3)
        End If

        ' The extra two positions keep the longest window's first bar at record 2 or later, so
        ' reading the previous close at position minus one never falls below record 1. Example:
        ' cycles 7, 14 and 28 give startPosition 30, and the first 28-bar window spans records 2
        ' through 29.
        startPosition = startCycle + 2
        db.setPosition(startPosition)

        Dim trueLow As Double
        Dim H1, cycleH1, cycleH2, cycleH3 As Double
        ' Each pass covers bars i1 - cycle through i1 - 1 and writes at i1 - 1. Running to
        ' lastRecord + 1 therefore makes lastRecord the last bar written.
        For i1 = startPosition To lastRecord + 1
            cycleL1 = 0.0
            cycleL2 = 0.0
            cycleL3 = 0.0
            cycleH1 = 0.0
            cycleH2 = 0.0
            cycleH3 = 0.0

            ' After this loop the cursor sits at i1, which the next two windows use as their
            ' reference point.
            db.setPosition(CInt(i1 - cycleString1))
            For i2 = 1 To CInt(cycleString1)
                If Rs.getField("Low").getValue(db.getPosition()) _
                     < Rs.getField("Close").getValue(db.getPosition() - 1) Then
                    trueLow = Rs.getField("Low").getValue(db.getPosition())
                Else
                    trueLow = Rs.getField("Close").getValue(db.getPosition() - 1)
                End If

                ' L1 is the bar's buying pressure. The two checks that follow raise H1 from high
                ' minus low to the true range: the largest of that value, high minus previous
                ' close, and previous close minus low.
                L1 = Rs.getField("Close").getValue(db.getPosition()) - trueLow
                H1 = Rs.getField("High").getValue _
                        (db.getPosition()) - Rs.getField("Low").getValue(db.getPosition())
                If H1 < Rs.getField("High").getValue _
                  (db.getPosition()) - Rs.getField("Close").getValue _
                  (db.getPosition() - 1) Then
                    H1 = Rs.getField("High").getValue _
                      (db.getPosition()) - Rs.getField("Close").getValue _
                      (db.getPosition() - 1)
                End If
                If H1 < Rs.getField("Close").getValue(db.getPosition() - 1) _
                      - Rs.getField("Low").getValue(db.getPosition()) Then
                    H1 = Rs.getField("Close").getValue(db.getPosition() - 1) - _
                      Rs.getField("Low").getValue(db.getPosition())
                End If

                cycleL1 = cycleL1 + L1
                cycleH1 = cycleH1 + H1
                db.MoveNext()
            Next

            ' Stepping back cycleString2 from i1 starts the second window so that it also ends at
            ' i1 - 1.
            db.setPosition(CInt(db.getPosition() - cycleString2))
            For i3 = 1 To CInt(cycleString2)
                If Rs.getField("Low").getValue(db.getPosition()) < _
                    Rs.getField("Close").getValue(db.getPosition() - 1) Then
                    trueLow = Rs.getField("Low").getValue(db.getPosition())
                Else
                    trueLow = Rs.getField("Close").getValue(db.getPosition() - 1)
                End If
                L1 = Rs.getField("Close").getValue(db.getPosition()) - trueLow
                H1 = Rs.getField("High").getValue(db.getPosition()) - _
                  Rs.getField("Low").getValue(db.getPosition())
                If H1 < Rs.getField("High").getValue(db.getPosition()) - Rs.getField("Close").getValue(db.getPosition() - 1) Then
                    H1 = Rs.getField("High").getValue(db.getPosition()) - Rs.getField("Close").getValue(db.getPosition() - 1)
                End If
                If H1 < Rs.getField("Close").getValue(db.getPosition() - 1) - Rs.getField("Low").getValue(db.getPosition()) Then
                    H1 = Rs.getField("Close").getValue(db.getPosition() - 1) - Rs.getField("Low").getValue(db.getPosition())
                End If
                cycleL2 = cycleL2 + L1
                cycleH2 = cycleH2 + H1
                db.MoveNext()
            Next

            ' The third window likewise starts cycleString3 bars before i1 and ends at i1 - 1.
            db.setPosition(CInt(db.getPosition() - cycleString3))
            For i7 = 1 To CInt(cycleString3)
                If Rs.getField("Low").getValue(db.getPosition()) < _
                  Rs.getField("Close").getValue(db.getPosition() - 1) Then
                    trueLow = Rs.getField("Low").getValue(db.getPosition())
                Else
                    trueLow = Rs.getField("Close").getValue(db.getPosition() - 1)
                End If
                L1 = Rs.getField("Close").getValue(db.getPosition()) - trueLow
                H1 = Rs.getField("High").getValue(db.getPosition()) - _
                   Rs.getField("Low").getValue(db.getPosition())
                If H1 < Rs.getField("High").getValue(db.getPosition()) - _
                  Rs.getField("Close").getValue(db.getPosition() - 1) Then
                    H1 = Rs.getField("High").getValue(db.getPosition()) - _
                       Rs.getField("Close").getValue(db.getPosition() - 1)
                End If
                If H1 < Rs.getField("Close").getValue(db.getPosition() - 1) - _
                  Rs.getField("Low").getValue(db.getPosition()) Then
                    H1 = Rs.getField("Close").getValue(db.getPosition() - 1) - _
                       Rs.getField("Low").getValue(db.getPosition())
                End If
                cycleL3 = cycleL3 + L1
                cycleH3 = cycleH3 + H1
                db.MoveNext()
            Next

            ' Moves back from i1 to the last bar shared by all three windows, where the value is
            ' stored.
            db.MovePrevious()
            ' The weights 4, 2 and 1 sum to 7, so dividing by 7 gives a weighted average. Because
            ' close never exceeds high, each ratio is between 0 and 1, which keeps the result
            ' between 0 and 100. Example: ratios 0.5, 0.6 and 0.7 give (2.0 + 1.2 + 0.7) / 7 * 100
            ' ≈ 55.7.
            Dim ultimate As Double = ((4.0 * (cycleL1 / cycleH1)) + _
              (2.0 * (cycleL2 / cycleH2)) + (cycleL3 / cycleH3)) / 7.0 * 100.0
            Result.setValue(db.getPosition(), ultimate)

            db.MoveNext()
        Next

        db.MoveFirst()

        Dim AddResult As Recordset = New Recordset()
        AddResult.addField(Result)
        Me.Result = AddResult

        Exit Sub

' Any error raised in the loops is reported as error 1105 under this indicator's source name
' instead of the original error.
Err_Renamed:
        Err.Raise(1105, "Oscillator.UltimateOscillator.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class
