Imports System.Math
Imports System.Drawing
Imports TorneRel.Libraries

''' <summary>
''' Coppock curve. The Roc1 and Roc2 PROC fields are added record by record, and the sum is smoothed
''' by a moving average of MAType over WMA records.
''' </summary>
Public Class TechnicalCPC
    Inherits Technical

    '11-period Rate of Change of the index (or stock in case of one company)
    '+14-period Rate of Change of the index (or stock in case of one company)
    '10 Weighted Average 
    'The Coppock Curve is a momentum indicator developed by Edwin 'Sedge' Coppock, who was an economist by training. Coppock introduced the indicator in Barron's in October 1965. The goal of this indicator is to identify long-term buying opportunities in the S&P 500 and Dow Industrials. The signal is very simple. Coppock used monthly data to identify buying opportunities when the indicator moved from negative territory to positive territory. Although Coppock did not use it for sell signals, many technical analysts consider a cross from positive to negative territory as a sell signal.

    Public Const CPC_STRING As String = "CPC"

    Sub New()

        Name = "Coppock Curve"
        Symbol = CPC_STRING
        Group = GroupTypes.Oscillator

        Dim P As Parameter
        Dim s As LineSerie

        ' Weighted by default; passed to the moving average built below.
        MAType = Technical.MATypes.Weighted

        P = New Parameter("Roc1", 11, 65500, 1, 1)
        Parameters.Add(P)
        P = New Parameter("Roc2", 14, 65500, 1, 1)
        Parameters.Add(P)
        P = New Parameter("WMA", 10, 65500, 1, 1)
        Parameters.Add(P)


        s = New LineSerie(CPC_STRING, Color.SkyBlue)
        LineSeries.Add(s)
        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False

        Description = "The Coppock Curve is a momentum indicator developed by Edwin 'Sedge' Coppock, who was an economist by training. Coppock introduced the indicator in Barron's in October 1965. The goal of this indicator is to identify long-term buying opportunities in the S&P 500 and Dow Industrials. The signal is very simple. Coppock used monthly data to identify buying opportunities when the indicator moved from negative territory to positive territory. Although Coppock did not use it for sell signals, many technical analysts consider a cross from positive to negative territory as a sell signal."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()


        Dim ResultValue As Double
        Dim RsMo3 As Recordset = Nothing

        Dim Db As Database
        Dim ROC1Period, ROC2Period, SmoothedPeriod As Single
        Dim FieldClose As Field
        Dim StartRecord, Entry, Recordcount As Integer
        Dim RsResult As Recordset

        Dim CPC_STRING As String

        If Me.FieldResult Is Nothing Then
            CPC_STRING = TechnicalCPC.CPC_STRING
        Else
            CPC_STRING = Me.FieldResult.Fieldname
        End If


        Db = Me.Db
        ROC1Period = Parameters(0).Value
        ROC2Period = Parameters(1).Value
        SmoothedPeriod = Parameters(2).Value
        FieldClose = Me.FieldSource
        LineSeries(0).DisplayName = "." & TechnicalCPC.CPC_STRING & " " & getOptionalString()

        Recordcount = Db.GetRecordCount

        Dim Mo1 As Technical = Nothing

        ' In partial mode the cached PROC is reused without setting its period again, so a changed
        ' Roc1 takes effect only on a full recalculation.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateTechnicals.ContainsKey("roc1") Then

            Mo1 = CalculateTechnicals("roc1")

            With Mo1
                .Db = Me.Db
                .CalculateMode = CalculationModes.PartialRecords
                .Calculate()
            End With
        Else
            Mo1 = New TechnicalPROC()
            With Mo1
                .Db = Me.Db
                .FieldResult = New Field("roc1")
                .Parameters(0).Value = ROC1Period
                .Calculate()
            End With

            If CalculateTechnicals.ContainsKey("roc1") Then
                CalculateTechnicals("roc1") = Mo1
            Else
                CalculateTechnicals.Add("roc1", Mo1)
            End If
        End If

        ' The rate-of-change field is also stored in CalculateFields under its own name.
        If Me.CalculateFields.ContainsKey(Mo1.Result.GetField("roc1").Fieldname) Then
            Me.CalculateFields(Mo1.Result.GetField("roc1").Fieldname) = Mo1.Result.GetField("roc1")
        Else
            Me.CalculateFields.Add(Mo1.Result.GetField("roc1").Fieldname, Mo1.Result.GetField("roc1"))
        End If

        Dim Mo2 As Technical = Nothing

        ' Same pattern as roc1; a changed Roc2 also needs a full recalculation.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateTechnicals.ContainsKey("roc2") Then

            Mo2 = CalculateTechnicals("roc2")
            With Mo2
                .Db = Me.Db
                .CalculateMode = CalculationModes.PartialRecords
                .Calculate()
            End With
        Else
            Mo2 = New TechnicalPROC()
            With Mo2
                .Db = Me.Db
                .FieldResult = New Field("roc2")
                .Parameters(0).Value = ROC2Period
                .Calculate()
            End With

            If CalculateTechnicals.ContainsKey("roc2") Then
                CalculateTechnicals("roc2") = Mo2
            Else
                CalculateTechnicals.Add("roc2", Mo2)
            End If
        End If

        If Me.CalculateFields.ContainsKey(Mo2.Result.GetField("roc2").Fieldname) Then
            Me.CalculateFields(Mo2.Result.GetField("roc2").Fieldname) = Mo2.Result.GetField("roc2")
        Else
            Me.CalculateFields.Add(Mo2.Result.GetField("roc2").Fieldname, Mo2.Result.GetField("roc2"))
        End If

        ' 10 Weighted Average (Smoothed for ROC1)
        ' 11-period Rate of Change of the index  +14-period Rate of Change of the index  

        Dim FieldResult As Field
        Dim A As Double

        ' creates fields to add to the recordset
        '----------------------------------
        FieldResult = Nothing
        ' In partial mode the cached result field is reused, with one slot appended when a record
        ' has been added since the last call.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateFields.ContainsKey(CPC_STRING) AndAlso _
            Not CalculateFields(CPC_STRING) Is Nothing Then
            FieldResult = CalculateFields(CPC_STRING)

            ' this will occur if the last field hasnt been added yet
            If Recordcount <> FieldResult.Items.Count Then
                FieldResult.Items.Add(CType(Technical.NULL_VALUE, String))
            End If

            StartRecord = Recordcount - 1
        Else
            FieldResult = New Field(CPC_STRING, Recordcount)
        End If
        '----------------------------------

        ' combine the result (ADD) 
        '--------------------------
        Try
            ' In partial mode this begins one record before the newest, so the previous record is
            ' refreshed as well.
            Entry = StartRecord - 1

            For Entry = Entry To Recordcount - 1
                Try
                    ' Both rates must be present, otherwise the record is null. Example: roc1 3.0
                    ' and roc2 5.0 give 8.0.
                    If Mo2.Result.GetField("roc2").GetValue(Entry) <> Technical.NULL_VALUE AndAlso _
                        Mo1.Result.GetField("roc1").GetValue(Entry) <> Technical.NULL_VALUE Then

                        ResultValue = Mo2.Result.GetField("roc2").GetValue(Entry) + Mo1.Result.GetField("roc1").GetValue(Entry) ' roc2+roc1
                    Else
                        ResultValue = Technical.NULL_VALUE
                    End If
                Catch ex As Exception
                    ' an error generally occurs when the field is empty in paritial record mode
                    ResultValue = Technical.NULL_VALUE
                End Try

                ' Null results are not written, so that slot keeps whatever the field already
                ' held.
                If ResultValue <> Technical.NULL_VALUE Then

                    If Not IsNotNullResult AndAlso A <> Technical.NULL_VALUE Then
                        IsNotNullResult = True
                    End If

                    If ResultValue <> Technical.NULL_VALUE Then
                        FieldResult.SetValue(Entry, ResultValue)
                    End If
                End If

            Next

        Catch ex As Exception

        End Try


        ' creates a new MA usinhg the just calculated ROC (ROC2 + ROC1) 
        '--------------------------------------------------------------
        Dim Tech As Technical

        StartRecord = SmoothedPeriod

        ' In partial mode the cached average is pointed at this call's combined field before it
        ' recalculates.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateTechnicals.ContainsKey("Moving") Then

            Tech = CalculateTechnicals("Moving")

            Tech.CalculateMode = CalculationModes.PartialRecords
            Tech.CustomFieldSource = FieldResult

            ' for this condition used here only
            Tech.Calculate()

        Else
            ' The full build always runs in AllRecords mode and writes a field named "MA", which
            ' is read below by that name.
            Tech = GetMovingTechnical(CType(MAType, MovingAverageType), _
                Db, FieldResult, SmoothedPeriod, 0.65, _
                New Field("MA", Recordcount), 0D, Technical.CalculationModes.AllRecords, False, False, 0)

            If CalculateTechnicals.ContainsKey("Moving") Then
                CalculateTechnicals("Moving") = Tech
            Else
                CalculateTechnicals.Add("Moving", Tech)
            End If
        End If

        RsMo3 = Tech.Result

        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        RsResult = New Recordset()
        ' The output is the smoothed field, not the raw sum of the two rates.
        RsResult.AddField(RsMo3.GetField("MA"))

        ' save any last minute changes made to the fields
        If Me.CalculateFields.ContainsKey(FieldResult.Fieldname) Then
            ' The cache entry under the result name keeps the raw combined field.
            Me.CalculateFields(FieldResult.Fieldname) = FieldResult
        Else
            Me.CalculateFields.Add(FieldResult.Fieldname, FieldResult)
        End If
        Result = RsResult
    End Sub

End Class
