' Computes an Aroon oscillator for each record. For the high and the low sources it looks back
' over a trailing window of Periods records and finds how many records back the highest high and
' the lowest low lie. Those counts go into fields named "High" and "Low". A third pass turns each
' count into an Aroon up or down score and writes their difference into the result field. The
' passes must run in this order because the third reads the fields the first two fill. In
' partial-record mode the fields cached in CalculateFields by an earlier run are reused and only
' the newest record is recalculated, so a full run must come first; every run writes all three
' fields back to that cache.
Imports System.Drawing

Public Class TechnicalAROONO
    Inherits Technical
    ' In MetaStock format output,
    ' - AROONO need InputParameter : Periods
    '      OutputResult : AROON_OSC
    Public Const AROON_UP_STRING As String = "AROONO"
    Public Const AROON_DOWN_STRING As String = "AROON_DOWN"

    Sub New()

        Name = "Aroon Oscillator"
        Symbol = AROON_UP_STRING
        Group = GroupTypes.Oscillator

        Dim P As Parameter
        Dim s As LineSerie

        ' Periods defaults to 25 and serves both as the lookback window and as the divisor of the
        ' Aroon scores.
        P = New Parameter("Periods", 25, 65500, 1, 1)
        Parameters.Add(P)

        ' AROON_OSC
        s = New LineSerie(AROON_UP_STRING, Color.Aquamarine)
        LineSeries.Add(s)

        SupportSimulation = True
        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False

        Description = "The Aroon Oscillator is a single line that is defined as the difference between Aroon(up) and Aroon(down). All three take a single parameter which is the number of time periods to use in the calculation. Since Aroon(up) and Aroon(down) both oscillate between 0 and +100, the Aroon Oscillator ranges from -100 to +100 with zero serving as the crossover line."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo Err_Handler

        ' no longer creates an recordset to calculates one
        ' calculates to fields and sets to the resultset provided or the results are stored internal

        ' Define variables
        Dim Db As Database
        Dim AROON, AROOND, HH, LL As Double
        Dim PeriodInDay As Single
        Dim FieldHigh, FieldLow, FieldResult, FieldSourceHigh, FieldSourceLow As Field
        Dim HighestValue, LowestValue As Double
        Dim Prd, Entry, Recordcount As Integer
        Dim RsResult As Recordset

        Dim StartRecord As Integer

        Dim AROON_UP_STRING As String
        ' A result field supplied by the caller renames the output, and that name is also the key
        ' under which the output is cached in CalculateFields.
        If Me.FieldResult Is Nothing Then
            AROON_UP_STRING = TechnicalAROONO.AROON_UP_STRING
        Else
            AROON_UP_STRING = Me.FieldResult.Fieldname
        End If

        Dim AROON_DOWN_STRING As String
        If Me.FieldResult Is Nothing Then
            AROON_DOWN_STRING = TechnicalAROONO.AROON_DOWN_STRING
        Else
            AROON_DOWN_STRING = Me.FieldResult.Fieldname
        End If

        ' Initialize variables
        Db = Me.Db
        FieldSourceHigh = GetFieldSource(SourceTypes.High)
        FieldSourceLow = GetFieldSource(SourceTypes.Low)
        PeriodInDay = Parameters(0).Value
        LineSeries(0).DisplayName = "." & TechnicalAROONO.AROON_UP_STRING & "(" & _
                                    PeriodInDay & ") " & getOptionalString()

        Recordcount = Db.GetRecordCount

        ' Periods - 1 is the first record with a full window, because the inner loop reads back as
        ' far as Entry - (Periods - 1); for Periods = 25 the first computed record is 24.
        StartRecord = PeriodInDay - 1
        FieldHigh = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateFields.ContainsKey("High") AndAlso _
            Not CalculateFields("High") Is Nothing Then
            FieldHigh = CalculateFields("High")

            ' this will occur if the last field hasnt been added yet
            If Recordcount <> FieldHigh.Items.Count Then
                ' A record has been added since the cached field was built, so a null placeholder
                ' is appended to keep the field as long as the record count before the last slot
                ' is overwritten.
                FieldHigh.Items.Add(CType(Technical.NULL_VALUE, String))
            End If

            ' Only the newest record is recomputed in partial mode; Max keeps the start from
            ' falling below the first full window when there are fewer records than Periods.
            StartRecord = Math.Max(Recordcount - 1, StartRecord)
        Else
            FieldHigh = New Field("High", Recordcount)
        End If

        ' START FINDING CLOSEST NEXT PEAK
        ' ======================================================================================
        Dim RecentPeakPeriod As Integer

        RecentPeakPeriod = 0
        For Entry = StartRecord To Recordcount - 1
            HighestValue = FieldSourceHigh.GetValue(Entry)
            ' Prd 0 is the current record and a value replaces the high only when strictly
            ' greater, so when the highest high repeats, its most recent occurrence wins and the
            ' smaller count is kept.
            RecentPeakPeriod = 0

            For Prd = 0 To PeriodInDay - 1
                HH = FieldSourceHigh.GetValue(Entry - Prd)
                If HH > HighestValue Then
                    HighestValue = HH
                    RecentPeakPeriod = Prd
                End If
            Next

            If Not IsNotNullResult AndAlso HighestValue <> Technical.NULL_VALUE Then
                IsNotNullResult = True
            End If

            ' The stored value is a count of records since the highest high, from 0 to Periods -
            ' 1, not a price.
            FieldHigh.SetValue(Entry, RecentPeakPeriod)
        Next

        ' ======================================================================================
        ' END FINDING CLOSEST NEXT PEAK


        ' START FINDING CLOSEST NEXT RESISTANCE LINE
        ' ======================================================================================
        StartRecord = PeriodInDay - 1

        FieldLow = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateFields.ContainsKey("Low") AndAlso _
            Not CalculateFields("Low") Is Nothing Then
            FieldLow = CalculateFields("Low")

            ' this will occur if the last field hasnt been added yet
            If Recordcount <> FieldLow.Items.Count Then
                FieldLow.Items.Add(CType(Technical.NULL_VALUE, String))
            End If

            StartRecord = Math.Max(Recordcount - 1, StartRecord)
        Else
            FieldLow = New Field("Low", Recordcount)
        End If

        For Entry = StartRecord To Recordcount - 1
            LowestValue = FieldSourceLow.GetValue(Entry)
            ' This scan is the same as the high pass but tracks the lowest low, and
            ' RecentPeakPeriod is reused to hold the count of records since that low.
            RecentPeakPeriod = 0

            For Prd = 0 To PeriodInDay - 1
                LL = FieldSourceLow.GetValue(Entry - Prd)
                If LL < LowestValue Then
                    LowestValue = LL
                    RecentPeakPeriod = Prd
                End If
            Next

            If Not IsNotNullResult AndAlso LowestValue <> Technical.NULL_VALUE Then
                IsNotNullResult = True
            End If

            FieldLow.SetValue(Entry, RecentPeakPeriod)
        Next

        ' ======================================================================================
        ' END FINDING CLOSEST NEXT RESISTANCE LINE

        ' Calculate Result follow Aroon Formulatoin as below:
        ' AROON_UP = (PeriodInDay - Difference between current period and 14 days latest high) / PeriodInDay * 100
        ' AROON_DOWN = (PeriodInDay - Difference between current period and 14 days latest low) / PeriodInDay * 100
        ' AROON_OSCILLATOR = AROON_UP - AROON_DOWN
        ' ======================================================================================

        StartRecord = PeriodInDay - 1
        FieldResult = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateFields.ContainsKey(AROON_UP_STRING) AndAlso _
            Not CalculateFields(AROON_UP_STRING) Is Nothing Then
            FieldResult = CalculateFields(AROON_UP_STRING)

            ' this will occur if the last field hasnt been added yet
            If Recordcount <> FieldResult.Items.Count Then
                FieldResult.Items.Add(CType(Technical.NULL_VALUE, String))
            End If

            StartRecord = Math.Max(Recordcount - 1, StartRecord)
        Else
            FieldResult = New Field(AROON_UP_STRING, Recordcount)
        End If

        For Entry = StartRecord To Recordcount - 1
            HighestValue = FieldHigh.GetValue(Entry)
            LowestValue = FieldLow.GetValue(Entry)
            ' With Periods = 25, a high 5 records back and a low 20 records back give up = (25 -
            ' 5) / 25 * 100 = 80 and down = (25 - 20) / 25 * 100 = 20, so the oscillator is 60.
            ' Each score lies between 100 / Periods and 100 because the count never exceeds
            ' Periods - 1.
            AROON = ((PeriodInDay - HighestValue) / PeriodInDay) * 100
            AROOND = ((PeriodInDay - LowestValue) / PeriodInDay) * 100

            If Not IsNotNullResult AndAlso AROON <> Technical.NULL_VALUE Then
                IsNotNullResult = True
            End If
            If Not IsNotNullResult AndAlso AROOND <> Technical.NULL_VALUE Then
                IsNotNullResult = True
            End If

            FieldResult.SetValue(Entry, AROON - AROOND)
        Next

        ' ======================================================================================

        If Result Is Nothing = False Then
            ' The previous Result recordset is disposed before it is replaced.
            Result.Dispose()
        End If

        RsResult = New Recordset()
        RsResult.AddField(FieldResult)

        ' save any last minute changes made to the fields
        If Me.CalculateFields.ContainsKey(FieldHigh.Fieldname) Then
            Me.CalculateFields(FieldHigh.Fieldname) = FieldHigh
        Else
            Me.CalculateFields.Add(FieldHigh.Fieldname, FieldHigh)
        End If
        If Me.CalculateFields.ContainsKey(FieldLow.Fieldname) Then
            Me.CalculateFields(FieldLow.Fieldname) = FieldLow
        Else
            Me.CalculateFields.Add(FieldLow.Fieldname, FieldLow)
        End If
        If Me.CalculateFields.ContainsKey(FieldResult.Fieldname) Then
            Me.CalculateFields(FieldResult.Fieldname) = FieldResult
        Else
            Me.CalculateFields.Add(FieldResult.Fieldname, FieldResult)
        End If
        Result = RsResult

        Exit Sub
Err_Handler:
        ' Any runtime error in the method is replaced by error 1105 with a generic message, so the
        ' original error detail is not passed on.
        Err.Raise(1105, "General.AROON_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
