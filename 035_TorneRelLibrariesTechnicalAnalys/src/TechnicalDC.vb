''' <summary>
''' Plots a Donchian price channel. The upper line comes from a TechnicalHHV child over the
''' high-period count, the lower line from a TechnicalLLV child over the low-period count, and the
''' center line is their midpoint. Calculate caches the two children in CalculateTechnicals under
''' "high_field" and "low_field". It then copies their values record by record into three fields,
''' which are returned in Result in upper, center, lower order. Errors before the copy loop raise
''' 1104, and errors during it raise 1105.
''' </summary>
Public Class TechnicalDC
    Inherits Technical
    Private Const DC_TOP_STRING As String = "DC.Upper"
    Private Const DC_BOTTOM_STRING As String = "DC.Lower"
    Private Const DC_MEDIAN_STRING As String = "DC.Center"

    Sub New()
        MyBase.New()

        Me.Name = "Donchian Channel"
        Me.Symbol = "DC"
        Me._IndicatorGroup = GroupTypes.Band
        Dim p As Parameter
        ' Calculate reads Parameters(0) as the HHV period and Parameters(1) as the LLV period, so
        ' their order matters.
        p = New Parameter("High Periods", 20, 65500, 1, 1) : Me.Parameters.Add(p)
        p = New Parameter("Low Periods", 20, 65500, 1, 1) : Me.Parameters.Add(p)

        Dim band1 As LineSerie = New LineSerie(DC_TOP_STRING, System.Drawing.Color.SkyBlue)
        LineSeries.Add(band1)

        band1 = New LineSerie(DC_MEDIAN_STRING, System.Drawing.Color.LightGreen)
        LineSeries.Add(band1)

        band1 = New LineSerie(DC_BOTTOM_STRING, System.Drawing.Color.SkyBlue)
        LineSeries.Add(band1)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.Description = "A simple Price Channel of the Highest High of Last x Periods and Lowest Low of Last x Periods. In addition the median of the upper and lower channel is plotted."
        Me.UsingPRSTFEX = True
        Me.isSignal = True
    End Sub
    Public Overrides Sub Calculate()
        Dim highPeriods As Single = Parameters(0).Value, lowPeriods As Single = Parameters(1).Value, _
        Db As Database = Me.Db, i As Integer, maxHigh As Decimal, minLow As Decimal, lowTech As Technical, highTech As Technical
        Recordcount = Db.GetRecordCount()
        ' Setup errors jump to ErrM; the handler switches to ErrA just before the copy loop.
        On Error GoTo ErrM
        Dim BollField As Field
        Dim start As Integer
        Dim ts As String = DC_TOP_STRING, ms As String = DC_MEDIAN_STRING, _
        bs As String = DC_BOTTOM_STRING, lowValue As Decimal, centerValue As Decimal

        BollField = FieldSource
        ' Display names carry both periods, for example ".DC.Upper(20,20) " followed by the
        ' optional string.
        LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", DC_TOP_STRING, highPeriods, lowPeriods, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0}({1},{2}) {3}", DC_MEDIAN_STRING, highPeriods, lowPeriods, getOptionalString())
        LineSeries(2).DisplayName = String.Format(".{0}({1},{2}) {3}", DC_BOTTOM_STRING, highPeriods, lowPeriods, getOptionalString())

        'generate the highest high
        start = 0

        ' In partial mode the cached HHV child is recalculated in partial mode. Otherwise a new
        ' child gets the high period and a result field sized to the record count, and it replaces
        ' any cached one.
        If CalculateMode = CalculationModes.PartialRecords _
        AndAlso Me.CalculateTechnicals.ContainsKey("high_field") = True Then
            highTech = CalculateTechnicals("high_field")
            highTech.CalculateMode = CalculationModes.PartialRecords
            highTech.Db = Db
            highTech.Calculate()
        Else
            highTech = New TechnicalHHV
            highTech.Parameters(0).Value = highPeriods
            highTech.Db = Db
            ' This field name is the one GetValue("high_field", i) reads in the loop below, so the
            ' two must match; the same holds for "low_field".
            highTech.FieldResult = New Field("high_field", Recordcount)
            highTech.Calculate()
            If Me.CalculateTechnicals.ContainsKey("high_field") = True Then
                Me.CalculateTechnicals("high_field") = highTech
            Else
                Me.CalculateTechnicals.Add("high_field", highTech)
            End If
        End If
        Dim dcHHV As Recordset = highTech.Result

        'generate the lowest low
        If CalculateMode = CalculationModes.PartialRecords _
AndAlso Me.CalculateTechnicals.ContainsKey("low_field") = True Then
            lowTech = CalculateTechnicals("low_field")
            lowTech.CalculateMode = CalculationModes.PartialRecords
            lowTech.Db = Db
            lowTech.Calculate()
        Else
            lowTech = New TechnicalLLV
            lowTech.Parameters(0).Value = lowPeriods
            lowTech.Db = Db
            lowTech.FieldResult = New Field("low_field", Recordcount)
            lowTech.Calculate()
            If Me.CalculateTechnicals.ContainsKey("low_field") = True Then
                Me.CalculateTechnicals("low_field") = lowTech
            Else
                Me.CalculateTechnicals.Add("low_field", lowTech)
            End If
        End If
        Dim dcLLV As Recordset = lowTech.Result

        'get initial fields
        Dim topBoll As Field = Nothing

        ' A cached upper field gets one NULL entry when a new record has arrived, and the loop
        ' then starts at the last record only; the center and lower fields follow the same rule.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(ts) = True Then
            topBoll = CalculateFields(ts)
            If Recordcount <> topBoll.Items.Count Then topBoll.Items.Add(Technical.NULL_VALUE)
            start = Recordcount - 1
        Else : topBoll = New Field(ts, Recordcount)
        End If

        Dim centerBoll As Field = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(ms) = True Then
            centerBoll = CalculateFields(ms)
            If Recordcount <> centerBoll.Items.Count Then centerBoll.Items.Add(Technical.NULL_VALUE)
            start = Recordcount - 1
        Else : centerBoll = New Field(ms, Recordcount)
        End If

        Dim btmBoll As Field = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(bs) = True Then
            btmBoll = CalculateFields(bs)
            If Recordcount <> btmBoll.Items.Count Then btmBoll.Items.Add(Technical.NULL_VALUE)
            start = Recordcount - 1
        Else : btmBoll = New Field(bs, Recordcount)
        End If

        'now create the records

        On Error GoTo ErrA
        Dim tRcd As New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        i = 0 : lowValue = 0 : centerValue = 0 : maxHigh = 0 : minLow = 0
        For i = start To Recordcount - 1
            'get the values
            minLow = dcLLV.GetValue("low_field", i)
            maxHigh = dcHHV.GetValue("high_field", i)

            'add them to their fields
            If CType(maxHigh, Double) <> Technical.NULL_VALUE Then topBoll.Items(i) = maxHigh
            ' A NULL from either child leaves the matching item as it was instead of copying the
            ' NULL marker into it.
            If CType(minLow, Double) <> Technical.NULL_VALUE Then btmBoll.Items(i) = minLow

            'and now calculate the median price
            If CType(maxHigh, Double) <> Technical.NULL_VALUE AndAlso CType(minLow, Double) <> Technical.NULL_VALUE Then
                ' Midpoint in Decimal arithmetic: a high of 110 and a low of 90 give (110 + 90) /
                ' 2 = 100. It is written only when both sides are present.
                centerBoll.Items(i) = Decimal.Divide(Decimal.Add(maxHigh, minLow), CDec(2))
            End If

        Next
        'add the fields
        tRcd.AddField(topBoll)
        tRcd.AddField(centerBoll)
        tRcd.AddField(btmBoll)
        Result = tRcd
        ' This Return keeps normal execution from falling through into the error labels below.
        Return
ErrM:       Err.Raise(1104, "Bands.Donchain", "Error calculating")
        Return
ErrA:       Err.Raise(1105, "Bands.Donchain.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
