''' <summary>
''' Keltner Channel bands built from three helper technicals: a typical-price series from
''' TechnicalTYP, a moving average of that series from GetMovingTechnical, and an ATR from
''' TechnicalATR. The helpers are cached in CalculateTechnicals under "TYP", "MovingAvg" and "ATR".
''' In PartialRecords mode the cached helpers are recalculated in place, and output fields found in
''' CalculateFields are reused so only the last record is computed. The middle band copies the
''' average, and the outer bands sit the multiplier times the ATR above and below it. Failures while
''' preparing the helpers raise error 1104; failures in the band loop raise 1105.
''' </summary>
Public Class TechnicalKC
    Inherits Technical

    ''' <summary>
    ''' These names label both the output fields and the three line series.
    ''' </summary>
    Const KC_TOP_STRING As String = "KC.Top"
    Const KC_BOTTOM_STRING As String = "KC.Btm"
    Const KC_MEDIAN_STRING As String = "KC.Avg"

    Public Sub New()
        Name = "KeltnerChannel"
        Symbol = "KC"
        _IndicatorGroup = GroupTypes.Band
        MAType = MATypes.Simple

        ' The three parameters are read positionally in Calculate: moving-average period, ATR
        ' period, multiplier.
        Dim p As New Parameter("Moving Periods", 10, 65500, 1, 1)
        Parameters.Add(p)

        p = New Parameter("ATR Periods", 10, 65500, 1, 1)
        Parameters.Add(p)

        p = New Parameter("Multiply", 2, 65500, 1, 1)
        Parameters.Add(p)

        Dim ls As LineSerie

        ls = New LineSerie(KC_TOP_STRING, System.Drawing.ColorTranslator.FromHtml("#FF00FF"))
        LineSeries.Add(ls)

        ls = New LineSerie(KC_MEDIAN_STRING, System.Drawing.ColorTranslator.FromHtml("#00FFFF"))
        LineSeries.Add(ls)

        ls = New LineSerie(KC_BOTTOM_STRING, System.Drawing.ColorTranslator.FromHtml("#FF00FF"))
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        SupportOverlays = True
        isOverlaysOnly = True

        Description = "The Keltner Channel, KC, was developed by Chester W. Keltner AndAlso is a technical indicator that looks like the Simple Moving Average Envelopes OrElse Bollinger Bands. It is constituted of two lines that adapt to changes in the security's volatility by using the ATR OrElse average true range indicator."
        UsingPRSTFEX = True
        isSignal = True
    End Sub

    Public Overrides Sub Calculate()
        Dim mp As Double = Parameters(0).Value
        Dim atrp As Double = Parameters(1).Value
        Dim multiply As Double = Parameters(2).Value

        Dim Db As Database = Me.Db

        ' Recordcount sizes every new field and bounds the band loop.
        Recordcount = Db.GetRecordCount()

        ' Any error up to the band loop jumps to L0 and is re-raised as error 1104.
        On Error GoTo L0

        Dim Fsource As Field = FieldSource

        Dim KC_TOP_STRING As String = Global.TorneRel.Libraries.TechnicalAnalysis.TechnicalKC.KC_TOP_STRING
        Dim KC_MEDIAN_STRING As String = Global.TorneRel.Libraries.TechnicalAnalysis.TechnicalKC.KC_MEDIAN_STRING
        Dim KC_BOTTOM_STRING As String = Global.TorneRel.Libraries.TechnicalAnalysis.TechnicalKC.KC_BOTTOM_STRING

        LineSeries(0).DisplayName = [String].Format(".{0} {1}", KC_TOP_STRING, getOptionalString())
        LineSeries(1).DisplayName = [String].Format(".{0} {1}", KC_MEDIAN_STRING, getOptionalString())
        LineSeries(2).DisplayName = [String].Format(".{0} {1}", KC_BOTTOM_STRING, getOptionalString())

        ' Zero means every record is computed; each partial-mode reuse branch below moves this to
        ' the last record only.
        Dim startRecord As Integer = 0

        Dim tD As Decimal
        Dim xD As Decimal
        Dim sD As Decimal
        Dim ttD As Decimal
        Dim tpcalc As Technical


        ' Partial mode recalculates the cached typical-price helper instead of building a new one;
        ' otherwise a fresh helper is computed over all records and cached for later partial
        ' calls.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("TYP") Then
            tpcalc = CalculateTechnicals("TYP")
            tpcalc.CalculateMode = CalculationModes.PartialRecords
            tpcalc.Db = Db
            tpcalc.Calculate()
        Else
            tpcalc = New TechnicalTYP()
            tpcalc.Db = Db
            tpcalc.FieldResult = New Field("TYP", CInt(Recordcount))
            tpcalc.Calculate()

            If CalculateTechnicals.ContainsKey("TYP") Then
                CalculateTechnicals("TYP") = tpcalc
            Else
                CalculateTechnicals.Add("TYP", tpcalc)
            End If
        End If

        Dim tpResult As Recordset = tpcalc.Result

        Dim AverageCalc As Technical = Nothing

        ' The cached average is pointed at the fresh TYP field before recalculating, so it
        ' averages the updated typical prices.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("MovingAvg") Then
            AverageCalc = CalculateTechnicals("MovingAvg")
            AverageCalc.CalculateMode = CalculationModes.PartialRecords
            AverageCalc.Db = Db
            AverageCalc.CustomFieldSource = tpResult.GetField("TYP")
            AverageCalc.Calculate()

            startRecord = Recordcount - 1
        Else
            ' Builds the MAType average of the TYP field over mp periods into a field named
            ' KC.Avg, which the loop later reads by that name.
            AverageCalc = GetMovingTechnical(MAType, Db, tpResult.GetField("TYP"), mp, 0.8, New Field(KC_MEDIAN_STRING), Decimal.Zero, CalculateMode, False, False, 0)
            If CalculateTechnicals.ContainsKey("MovingAvg") Then
                CalculateTechnicals("MovingAvg") = AverageCalc
            Else
                CalculateTechnicals.Add("MovingAvg", AverageCalc)
            End If
        End If

        Dim avgResult As Recordset = AverageCalc.Result
        Dim atrCalc As Technical

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("ATR") Then
            atrCalc = CalculateTechnicals("ATR")
            atrCalc.CalculateMode = CalculationModes.PartialRecords
            atrCalc.Db = Db
            atrCalc.Calculate()
        Else
            atrCalc = New TechnicalATR()
            ' The ATR helper's first parameter receives the ATR period as a Single.
            atrCalc.Parameters(0).Value = CSng(atrp)
            atrCalc.Db = Db
            atrCalc.FieldResult = New Field("ATR", CInt(Recordcount))
            atrCalc.Calculate()

            If CalculateTechnicals.ContainsKey("ATR") Then
                CalculateTechnicals("ATR") = atrCalc
            Else
                CalculateTechnicals.Add("ATR", atrCalc)
            End If
        End If

        Dim rsATR As Recordset = atrCalc.Result
        Dim rsLower As Field = Nothing

        ' A reused field one record short gets one NULL_VALUE slot appended, so index
        ' Recordcount-1 exists before the loop writes to it.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(KC_TOP_STRING) Then
            rsLower = CalculateFields(KC_TOP_STRING)
            If Recordcount <> rsLower.Items.Count Then
                rsLower.Items.Add(CStr(NULL_VALUE))
            End If

            startRecord = Recordcount - 1
        Else
            rsLower = New Field(KC_TOP_STRING, CInt(Recordcount))
        End If


        Dim rsAverage As Field = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(KC_MEDIAN_STRING) Then
            rsAverage = CalculateFields(KC_MEDIAN_STRING)
            If Recordcount <> rsAverage.Items.Count Then
                rsAverage.Items.Add(CStr(NULL_VALUE))
            End If

            startRecord = Recordcount - 1
        Else
            rsAverage = New Field(KC_MEDIAN_STRING, CInt(Recordcount))
        End If

        Dim rsUpper As Field = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(KC_BOTTOM_STRING) Then
            rsUpper = CalculateFields(KC_BOTTOM_STRING)
            If Recordcount <> rsUpper.Items.Count Then
                rsUpper.Items.Add(CStr(NULL_VALUE))
            End If

            startRecord = Recordcount - 1
        Else
            rsUpper = New Field(KC_BOTTOM_STRING, CInt(Recordcount))
        End If

        ' From here on, errors jump to L1 and are re-raised as error 1105.
        On Error GoTo L1

        Dim rsResult As Recordset = New Recordset()

        If Me.Result IsNot Nothing Then Me.Result.Dispose()

        Dim recid As Integer = 0

        sD = 0
        tD = 0
        ttD = 0
        xD = 0

        ' Values are stored into the fields' Items as strings.
        For recid = startRecord To Recordcount - 1

            ttD = rsATR.GetValue("ATR", recid)
            xD = avgResult.GetValue(KC_MEDIAN_STRING, recid)

            If tD <> NULL_VALUE AndAlso xD <> NULL_VALUE Then
                sD = xD
                rsAverage.Items(recid) = CStr(sD)
            End If

            ' Example: average 100, ATR 2.5, multiplier 2 stores 105 in the KC.Top field and 95 in
            ' the KC.Btm field; a NULL_VALUE ATR leaves both untouched.
            If ttD <> NULL_VALUE AndAlso xD <> NULL_VALUE Then
                ' multiply is a Double, so the product comes out as a Double and CDec brings it
                ' back to Decimal.
                sD = CDec(xD + multiply * ttD)
                rsLower.Items(recid) = CStr(sD)

                sD = CDec(xD - multiply * ttD)
                rsUpper.Items(recid) = CStr(sD)
            End If
        Next

        ' Fields are added as top, average, bottom, matching the order of LineSeries.
        rsResult.AddField(rsLower)
        rsResult.AddField(rsAverage)
        rsResult.AddField(rsUpper)

        Me.Result = rsResult
        ' Returning here keeps the success path from running into the error handlers below.
        Return
L0:

        Err.Raise(1104, "Bands.KeltnerChannel", "Error calculating")
        Return
L1:

        Err.Raise(1105, "Bands.HighLowBands.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
