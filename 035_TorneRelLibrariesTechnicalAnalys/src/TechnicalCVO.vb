' Computes a Chaikin volatility value for each record. The result of the "HML" technical is
' smoothed by a moving average, exponential by default and Periods long, into a field named
' "HLMA". Each record's output is the percentage change of that average against its value Rate of
' Change records earlier. The HML and moving-average technicals are kept in CalculateTechnicals
' and the output field in CalculateFields. A later partial-record run therefore recalculates both
' helpers and then only the newest output record.
Imports System.Math
Imports System.Drawing
Imports TorneRel.Libraries

Public Class TechnicalCVO
    Inherits Technical

    Public Const CVO_STRING As String = "CVO"

    Sub New()

        Name = "Chaikin Volatility Oscillator"
        Symbol = CVO_STRING
        Group = GroupTypes.Oscillator

        Dim P As Parameter
        Dim s As LineSerie

        ' deafult parameter for Chaikin Volatility Measurement

        MAType = MATypes.Exponential

        ' Periods is the length of the moving average applied to the HML series.
        P = New Parameter("Periods", 12, 65500, 1, 1)
        Parameters.Add(P)

        ' used for the period that the output value is seperated by
        P = New Parameter("Rate of Change", 2, 65500, 1, 1)
        ' Rate of Change sets how many records back the comparison value is taken, and defaults to
        ' 2.
        Parameters.Add(P)
        s = New LineSerie(CVO_STRING, Color.BurlyWood)
        LineSeries.Add(s)
        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False

        Description = "The Chaikin Volatility Oscillator is a moving average derivative of the Accumulation/Distribution index."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo Err_Handler

        Dim CVO As Double
        Dim MAhlPrev, MAhlCurr As Double
        Dim Db As Database
        Dim RsMo1, RsResult As Recordset
        Dim PeriodInDay, Rocsong As Single
        Dim FieldResult As Field
        Dim Roc As Technical
        Dim HML As Technical
        Dim StartRecord, Entry, Recordcount As Integer

        Dim CVO_STRING As String

        If Me.FieldResult Is Nothing Then
            CVO_STRING = TechnicalCVO.CVO_STRING
        Else
            CVO_STRING = Me.FieldResult.Fieldname
        End If

        Db = Me.Db
        RsResult = Me.Rs

        PeriodInDay = Parameters(0).Value
        Rocsong = Parameters(1).Value

        LineSeries(0).DisplayName = "." & TechnicalCVO.CVO_STRING & " " & getOptionalString()

        Recordcount = Db.GetRecordCount

        ' creates a new HLM field

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateTechnicals.ContainsKey("HML") Then

            HML = CalculateTechnicals("HML")
            HML.CalculateMode = CalculationModes.PartialRecords

        Else
            HML = New TechnicalHML()
            ' The field must be named "HML" because the moving average is fed through
            ' GetField("HML").
            HML.FieldResult = New Field("HML", Recordcount)

        End If
        With HML
            .Db = Db
            .Calculate()
        End With
        ' The HML technical is cached in both modes so that the next partial run finds it.
        If CalculateTechnicals.ContainsKey("HML") Then
            CalculateTechnicals("HML") = HML
        Else
            CalculateTechnicals.Add("HML", HML)
        End If

        ' create a new MA and use the fields from the previous HML
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateTechnicals.ContainsKey("Moving") Then

            Roc = CalculateTechnicals("Moving")

            Roc.CalculateMode = CalculationModes.PartialRecords
            ' The cached average is pointed at the current HML field before it recalculates.
            Roc.CustomFieldSource = HML.Result.GetField("HML")
            Roc.Calculate()

        Else
            '' THE MA is used as it is not going to be done an advean roc
            Roc = Technical.GetMovingTechnical(CType(MAType, MovingAverageType), Db, HML.Result.GetField("HML"), PeriodInDay, 0.65, New Field("HLMA"), 0D, Technical.CalculationModes.AllRecords, False, False, 0)

            If CalculateTechnicals.ContainsKey("Moving") Then
                CalculateTechnicals("Moving") = Roc
            Else
                CalculateTechnicals.Add("Moving", Roc)
            End If
        End If


        ' HML to eMA
        '------------------
        RsMo1 = Roc.Result

        ' get the first record to start from 
        StartRecord = GetStartRecord(RsMo1.GetField("HLMA")) + Rocsong

        FieldResult = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateFields.ContainsKey(CVO_STRING) AndAlso _
            Not CalculateFields(CVO_STRING) Is Nothing Then
            FieldResult = CalculateFields(CVO_STRING)

            ' this will occur if the last field hasnt been added yet
            If Recordcount <> FieldResult.Items.Count Then
                FieldResult.Items.Add(CType(Technical.NULL_VALUE, String))
            End If

            ' Partial mode ignores the computed start and recomputes only the newest record.
            StartRecord = Recordcount - 1
        Else
            FieldResult = New Field(CVO_STRING, Recordcount)
        End If

        ' A full run starts Rate of Change records after the first record that GetStartRecord
        ' reports for HLMA, so that Entry - Rate of Change lands on an averaged value.
        For Entry = StartRecord To Recordcount - 1

            ' With Rate of Change = 2, an HLMA of 2.2 now and 2.0 two records earlier give ((2.2 -
            ' 2.0) / 2.0) × 100 = 10.
            MAhlPrev = RsMo1.GetField("HLMA").GetValue(Entry - Rocsong)
            MAhlCurr = RsMo1.GetField("HLMA").GetValue(Entry)
            If MAhlPrev <> Technical.NULL_VALUE AndAlso MAhlCurr <> Technical.NULL_VALUE Then
                If MAhlPrev <> 0 AndAlso MAhlCurr <> 0 Then
                    CVO = ((MAhlCurr - MAhlPrev) / MAhlPrev) * 100
                End If

                If Not IsNotNullResult AndAlso CVO <> Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If

                ' Records where either average is null are not written, so their slots keep
                ' whatever the field already held.
                FieldResult.SetValue(Entry, CVO)

            End If

        Next

        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        Dim RsMo2 As Recordset
        RsMo2 = New Recordset()
        RsMo2.AddField(FieldResult)

        ' save any last minute changes made to the fields
        If Me.CalculateFields.ContainsKey(FieldResult.Fieldname) Then
            Me.CalculateFields(FieldResult.Fieldname) = FieldResult
        Else
            Me.CalculateFields.Add(FieldResult.Fieldname, FieldResult)
        End If
        Result = RsMo2

        Exit Sub
Err_Handler:
        ' Any runtime error is replaced by error 1105 with a generic message, so the original
        ' error detail is not passed on.
        Err.Raise(1105, "Oscillator.ChaikinVolitlity.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
