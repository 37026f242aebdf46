''' <summary>
''' Computes Wilder's average true range. True ranges come from a TechnicalTR instance, and the
''' series is seeded at record Periods - 1 with a simple moving average of those ranges. Each later
''' record is smoothed as (previous ATR × (Periods - 1) + current true range) / Periods. The TR and
''' moving-average technicals are cached in CalculateTechnicals and the running value in
''' CalculateValues, so a later partial-record run can recompute only the newest record from the
''' stored previous value.
''' </summary>
Public Class TechnicalATR
    Inherits Technical

    Public Const ATR_STRING As String = "ATR"

    Sub New()

        Name = "Average TrueRange"
        Symbol = ATR_STRING
        Group = GroupTypes.Oscillator

        Dim P As Parameter
        Dim s As LineSerie

        ' Periods defaults to 14 and is both the length of the seeding average and the smoothing
        ' divisor.
        P = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(P)

        s = New LineSerie(ATR_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(s)
        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False

        Description = "The Average True Range (Wilder) measures market volatility."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo Err_Handler

        ' no longer creates an recordset to calculates one
        ' calculates to fields and sets to the resultset provided or the results are stored internal


        Dim PMAtrValue, MAtrValue As Double
        Dim TR As Technical
        Dim Fd As Field
        Dim DbOut, RsTR As Recordset
        Dim PeriodInDay As Single
        Dim Db As Database
        Dim StartRecord, Entry As Integer

        Dim ATR_STRING As String

        If Me.FieldResult Is Nothing Then
            ATR_STRING = TechnicalATR.ATR_STRING
        Else
            ATR_STRING = Me.FieldResult.Fieldname
        End If

        Db = Me.Db
        PeriodInDay = Parameters(0).Value
        LineSeries(0).DisplayName = "." & TechnicalATR.ATR_STRING & " " & getOptionalString()

        Recordcount = Db.GetRecordCount

        ' creates a new TR 

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateTechnicals.ContainsKey("TR") Then

            ' Partial mode reuses the cached TR technical and lets it update its own last record
            ' against the current database.
            TR = CalculateTechnicals("TR")

            TR.CalculateMode = CalculationModes.PartialRecords
            TR.Db = Me.Db
            TR.Calculate()

        Else
            TR = New TechnicalTR()
            TR.Db = Db
            ' The field must be named "TR" because the true ranges are read back later with
            ' GetField("TR").
            TR.FieldResult = New Field("TR", Recordcount)

            TR.Calculate()

            If CalculateTechnicals.ContainsKey("TR") Then
                CalculateTechnicals("TR") = TR
            Else
                CalculateTechnicals.Add("TR", TR)
            End If
        End If

        RsTR = TR.Result

        StartRecord = PeriodInDay - 1

        Fd = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateFields.ContainsKey(ATR_STRING) AndAlso _
            Not CalculateFields(ATR_STRING) Is Nothing Then
            Fd = CalculateFields(ATR_STRING)

            ' this will occur if the last field hasnt been added yet
            If Recordcount <> Fd.Items.Count Then
                Fd.Items.Add(CType(Technical.NULL_VALUE, String))
                ' A record was appended since the last run, so the ATR cached for the old last
                ' record becomes the previous value for the new one and is also moved into
                ' PrevValue.
                PMAtrValue = CalculateValues("LastValue")
                CalculateValues("PrevValue") = CalculateValues("LastValue")
            Else
                ' With an unchanged record count the last record is being recalculated, so it is
                ' rebuilt from the value of the record before it rather than from its own earlier
                ' result.
                PMAtrValue = CalculateValues("PrevValue")
            End If

            StartRecord = Recordcount - 1
        Else
            Fd = New Field(ATR_STRING, Recordcount)
        End If

        Dim Mod1 As Technical = Nothing
        Dim RsMod1 As Recordset = Nothing
        ' creates a new MA using the just calculated TR

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateTechnicals.ContainsKey("Moving") Then

            Mod1 = CalculateTechnicals("Moving")

            Mod1.CalculateMode = CalculationModes.PartialRecords
            Mod1.Db = Me.Db

            ' for this condition used here only
            Mod1.CustomFieldSource = TR.Result.GetField("TR")
            Mod1.Calculate()

        Else
            ' The seed is a simple average of TR over Periods records, written to a field named
            ' "A", which is the name the loop reads back.
            Mod1 = GetMovingTechnical(MovingAverageType.Simple, _
                                    Db, _
                                    TR.Result.GetField("TR"), _
                                    PeriodInDay, _
                                    0, _
                                    New Field("A"), _
                                    0D, _
                                    CalculateMode, _
                                    False, _
                                    False, _
                                    0)

            If CalculateTechnicals.ContainsKey("Moving") Then
                CalculateTechnicals("Moving") = Mod1
            Else
                CalculateTechnicals.Add("Moving", Mod1)
            End If
        End If


        RsMod1 = Mod1.Result

        ' calculate ATR
        For Entry = StartRecord To Recordcount - 1

            ' Only record Periods - 1 takes the simple-average seed; every later record uses the
            ' smoothing formula.
            If Entry = PeriodInDay - 1 Then
                MAtrValue = RsMod1.GetField("A").GetValue(Entry)
            Else
                If TR.Result.GetField("TR").GetValue(Entry) <> Technical.NULL_VALUE AndAlso _
                   PMAtrValue <> Technical.NULL_VALUE Then
                    ' With Periods = 14, a previous ATR of 2.0 and a true range of 3.4 give (2.0 ×
                    ' 13 + 3.4) / 14 = 29.4 / 14 = 2.1.
                    MAtrValue = ((PMAtrValue * (PeriodInDay - 1)) + _
                                (TR.Result.GetField("TR").GetValue(Entry))) / PeriodInDay
                Else
                    ' A null true range or a null previous ATR makes this record null, and since
                    ' PMAtrValue then holds null, every later record in this run is null as well.
                    MAtrValue = Technical.NULL_VALUE
                End If
            End If

            ' store result in the correct location
            Fd.SetValue(Entry, MAtrValue)
            PMAtrValue = MAtrValue

            ' Records before the last store their value as PrevValue and the last stores its value
            ' as LastValue, so after a run PrevValue holds the ATR of the second-to-last record,
            ' which partial mode needs to redo the last one.
            If Entry <> Recordcount - 1 Then
                If CalculateValues.ContainsKey("PrevValue") Then
                    CalculateValues("PrevValue") = PMAtrValue
                Else
                    CalculateValues.Add("PrevValue", PMAtrValue)
                End If
            Else
                If CalculateValues.ContainsKey("LastValue") Then
                    CalculateValues("LastValue") = PMAtrValue
                Else
                    CalculateValues.Add("LastValue", PMAtrValue)
                End If
            End If
        Next

        ' need to reset the name cause of the move functon is requires it of the first field for it to sucessfully move
        Fd.Fieldname = ATR_STRING

        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        DbOut = New Recordset()
        DbOut.AddField(Fd)

        ' save any last minute changes made to the fields

        If Me.CalculateFields.ContainsKey(Fd.Fieldname) Then
            Me.CalculateFields(Fd.Fieldname) = Fd
        Else
            Me.CalculateFields.Add(Fd.Fieldname, Fd)
        End If

        Result = DbOut

        Exit Sub
Err_Handler:
        Err.Raise(1105, "Oscillator.AverageTrueRange.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
