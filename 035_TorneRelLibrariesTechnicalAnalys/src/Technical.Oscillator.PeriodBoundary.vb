' Builds a projection oscillator from the high, low and close fields of Rs. Two TechnicalSLOP
' instances give the regression slope of highs and of lows. For each record, the last nPeriods
' highs and lows are projected forward to that record along those slopes. The highest projected
' high and the lowest projected low form the upper and lower band, and the close's position in the
' band is stored as a percentage in the OSCILLATOR field, which a TechnicalEMAV then smooths over
' the Smooth periods. Slope instances, the EMA and all fields are cached so a partial-records run
' recomputes only the last record.
Imports System.Math
Imports System.Drawing

Public Class TechnicalPBO
    Inherits Technical

    ''' <summary>
    ''' "PBO" names the symbol, the first line series and the upper band field; the plotted
    ''' oscillator values themselves live in the field named "OSCILLATOR".
    ''' </summary>
    Public Const TOP_SLOPE_STRING As String = "PBO"
    Public Const SMOOTH_STRING As String = "SMOOTH"
    Public Const BOTTOM_SLOPE_STRING As String = "BOTTOM_PB"

    Public Sub New()
        Name = "Projection Oscillator"
        Symbol = TOP_SLOPE_STRING
        Group = GroupTypes.Oscillator
        Parameters.Add(New Parameter("Periods", 14, 65500, 1, 1))
        Parameters.Add(New Parameter("Smooth", 3, 65500, 1, 1))

        Dim c As LineSerie = New LineSerie(TOP_SLOPE_STRING, Color.BurlyWood)
        c.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(c)

        c = New LineSerie(SMOOTH_STRING, Color.SkyBlue)
        c.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(c)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Projection Oscillator is based on the Projection Bands indicator. The Oscillator calculates where the close lies within the band as a percentage. Therefore, an Oscillator value of 50 would mean that the close is in the middle of the band. A value of 100 would mean that the close is equal to the top band, and zero means that it is equal to the low band. The calculation is similar to a Stochastic which uses the raw highest high and lowest low value, whereas the Projection Oscillator adds the regression line component, making it more sensitive."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database = Me.Db

        Dim fieldTop_Slope As Field

        Dim fieldBottom_Slope As Field
        Dim fieldOscillator As Field

        Dim dOscillator As Double

        Dim nPeriods As Single = Parameters.Item(0).Value
        ' Both display names show the Periods value, including the name of the smoothing line.
        LineSeries.Item(0).DisplayName = String.Format(".{0}({1}) {2}", TOP_SLOPE_STRING, nPeriods, getOptionalString)
        LineSeries.Item(1).DisplayName = String.Format(".{0}({1}) {2}", SMOOTH_STRING, nPeriods, getOptionalString)

        Dim nRecords As Integer = Db.GetRecordCount
        Dim i, iRecords As Integer

        Dim tHIGH_SLOPE As Technical
        Dim tLOW_SLOPE As Technical

        ' This is the first record with a full look-back window on a full run: 14 periods gives
        ' index 13, covering records 0 to 13.
        Dim startIndex As Integer = nPeriods - 1

        tHIGH_SLOPE = Nothing

        If (CalculateMode = CalculationModes.PartialRecords) AndAlso (CalculateTechnicals.ContainsKey("linear_regression_slope_high")) Then
            tHIGH_SLOPE = CalculateTechnicals.Item("linear_regression_slope_high")
            tHIGH_SLOPE.CalculateMode = CalculationModes.PartialRecords

            ' A new record since the last run gets a NULL_VALUE slot, and from here on only the
            ' last record is recomputed.
            If nRecords <> tHIGH_SLOPE.Result.GetField("linear_regression_slope_high").Items.Count Then
                tHIGH_SLOPE.Result.GetField("linear_regression_slope_high").Items.Add(NULL_VALUE)
            End If

            startIndex = nRecords - 1
        Else
            tHIGH_SLOPE = New TechnicalSLOP
        End If

        ' This block runs for both cached and new instances, so the periods parameter is refreshed
        ' on every call, and the source is always the High field of Rs.
        With tHIGH_SLOPE
            .Db = Db
            .CalculateMode = CalculateMode
            ' Rs must provide fields named High, Low and Close: the slope instances read the first
            ' two, and the band loop reads all three.
            .CustomFieldSource = Rs.GetField("High")
            .Parameters.Item(0).Value = Parameters.Item(0).Value
            .Calculate()
        End With

        If CalculateTechnicals.ContainsKey("linear_regression_slope_high") Then
            CalculateTechnicals.Item("linear_regression_slope_high") = tHIGH_SLOPE
        Else
            CalculateTechnicals.Add("linear_regression_slope_high", tHIGH_SLOPE)
        End If

        tLOW_SLOPE = Nothing

        If (CalculateMode = CalculationModes.PartialRecords) AndAlso (CalculateTechnicals.ContainsKey("linear_regression_slope_low")) Then
            tLOW_SLOPE = CalculateTechnicals.Item("linear_regression_slope_low")
            tLOW_SLOPE.CalculateMode = CalculationModes.PartialRecords

            If nRecords <> tLOW_SLOPE.Result.GetField("linear_regression_slope_low").Items.Count Then
                tLOW_SLOPE.Result.GetField("linear_regression_slope_low").Items.Add(NULL_VALUE)
            End If

            startIndex = nRecords - 1
        Else
            tLOW_SLOPE = New TechnicalSLOP
        End If

        With tLOW_SLOPE
            .Db = Db
            .CalculateMode = CalculateMode
            .CustomFieldSource = Rs.GetField("Low")
            .Parameters.Item(0).Value = Parameters.Item(0).Value
            .Calculate()
        End With

        If CalculateTechnicals.ContainsKey("linear_regression_slope_low") Then
            CalculateTechnicals.Item("linear_regression_slope_low") = tLOW_SLOPE
        Else
            CalculateTechnicals.Add("linear_regression_slope_low", tLOW_SLOPE)
        End If

        fieldTop_Slope = Nothing

        If (CalculateMode = CalculationModes.PartialRecords) AndAlso (CalculateFields.ContainsKey(TOP_SLOPE_STRING)) AndAlso (CalculateFields.Item(TOP_SLOPE_STRING) Is Nothing = False) Then
            fieldTop_Slope = CalculateFields.Item(TOP_SLOPE_STRING)

            If nRecords <> fieldTop_Slope.Items.Count Then
                fieldTop_Slope.Items.Add(NULL_VALUE)
            End If

            startIndex = nRecords - 1
        Else
            fieldTop_Slope = New Field(TOP_SLOPE_STRING, nRecords)
        End If

        fieldBottom_Slope = Nothing
        fieldOscillator = Nothing

        If (CalculateMode = CalculationModes.PartialRecords) AndAlso (CalculateFields.ContainsKey(BOTTOM_SLOPE_STRING)) AndAlso (CalculateFields.Item(BOTTOM_SLOPE_STRING) Is Nothing = False) Then
            fieldBottom_Slope = CalculateFields.Item(BOTTOM_SLOPE_STRING)
            ' OSCILLATOR is fetched from the cache without its own check and relies on having been
            ' stored alongside BOTTOM_PB by an earlier run.
            fieldOscillator = CalculateFields.Item("OSCILLATOR")

            If nRecords <> fieldBottom_Slope.Items.Count Then
                fieldBottom_Slope.Items.Add(NULL_VALUE)
                fieldOscillator.Items.Add(NULL_VALUE)
            End If

            startIndex = nRecords - 1
        Else
            fieldBottom_Slope = New Field(BOTTOM_SLOPE_STRING, nRecords)
            fieldOscillator = New Field("OSCILLATOR", nRecords)
        End If

        Dim TopLine As Double = 0
        Dim BottomLine As Double = 0
        Dim iTopSlope As Double = 0
        Dim iBottomSlope As Double = 0
        Dim ValueHigh As Double = 0
        Dim ValueLow As Double = 0
        Dim iTopPoint As Double = 0
        Dim iBottomPoint As Double = 0
        Dim ptr As Integer = 0

        Try
            For iRecords = startIndex To nRecords - 1
                ' FormatNumber rounds each slope to two decimals before use, so a slope of 0.1234
                ' is applied as 0.12.
                iTopSlope = FormatNumber(tHIGH_SLOPE.Result.GetValue("linear_regression_slope_high", iRecords), 2)
                iBottomSlope = FormatNumber(tLOW_SLOPE.Result.GetValue("linear_regression_slope_low", iRecords), 2)
                ptr = 0

                ' i counts bars back from the current record, oldest first, and each bar is raised
                ' by i times the slope; with a slope of 0.5, a high of 10 two bars back projects
                ' to 11.
                For i = CType(nPeriods - 1, Integer) To 0 Step -1
                    ' Increment thru bar highs and lows and find the highest and lowest lines
                    TopLine = Rs.GetField("High").GetValue(iRecords - i) + (iTopSlope * i)
                    BottomLine = Rs.GetField("Low").GetValue(iRecords - i) + (iBottomSlope * i)

                    ' The first bar of each window seeds both extremes, so values from the
                    ' previous record's window never carry over.
                    If ptr = 0 Then
                        ValueLow = BottomLine
                        ValueHigh = TopLine
                    End If

                    ' OK, so find the highest and lowest values
                    If ValueLow > BottomLine Then ValueLow = BottomLine
                    If ValueHigh < TopLine Then ValueHigh = TopLine
                    ptr += 1

                Next
                fieldTop_Slope.SetValue(iRecords, ValueHigh)
                fieldBottom_Slope.SetValue(iRecords, ValueLow)

                ' A close of 105 in a band from 100 to 110 gives 50. A band of zero width yields
                ' Infinity or NaN, since Double division does not throw.
                dOscillator = (Rs.GetField("Close").GetValue(iRecords) - ValueLow) / (ValueHigh - ValueLow)
                dOscillator *= 100
                fieldOscillator.SetValue(iRecords, dOscillator)
            Next
        Catch ex As Exception

        End Try

        Dim tEma As Technical

        tEma = Nothing

        ' A cached EMA keeps the smoothing period and result field it was created with; only its
        ' source and mode are refreshed.
        If (CalculateMode = CalculationModes.PartialRecords) AndAlso (CalculateTechnicals.ContainsKey(SMOOTH_STRING)) Then
            tEma = CalculateTechnicals.Item(SMOOTH_STRING)

            With tEma
                .Db = Db
                .CustomFieldSource = fieldOscillator
                .CalculateMode = CalculationModes.PartialRecords
                .Calculate()
            End With
        Else
            tEma = New TechnicalEMAV

            With tEma
                .Db = Db
                .CustomFieldSource = fieldOscillator
                ' Naming the EMA's output SMOOTH is what lets it be fetched with
                ' GetField(SMOOTH_STRING) below and cached under that name.
                .FieldResult = New Field(SMOOTH_STRING)
                .Parameters.Item(0).Value = Parameters.Item(1).Value
                .Calculate()
            End With

            If CalculateTechnicals.ContainsKey(SMOOTH_STRING) Then
                CalculateTechnicals.Item(SMOOTH_STRING) = tEma
            Else
                CalculateTechnicals.Add(SMOOTH_STRING, tEma)
            End If
        End If

        If CalculateFields.ContainsKey(tEma.Result.GetField(SMOOTH_STRING).Fieldname) Then
            CalculateFields.Item(tEma.Result.GetField(SMOOTH_STRING).Fieldname) = tEma.Result.GetField(SMOOTH_STRING)
        Else
            CalculateFields.Add(tEma.Result.GetField(SMOOTH_STRING).Fieldname, tEma.Result.GetField(SMOOTH_STRING))
        End If

        If Result Is Nothing = False Then
            Result.Dispose()
        End If

        ' Result holds OSCILLATOR and then SMOOTH, the same order as the two line series.
        Dim rsResult As New Recordset
        rsResult.AddField(fieldOscillator)
        rsResult.AddField(tEma.Result.GetField(SMOOTH_STRING))

        ' The band fields are kept only in the cache, for the partial-records branches above, and
        ' are not part of Result.
        If (CalculateFields.ContainsKey(fieldTop_Slope.Fieldname)) Then
            CalculateFields.Item(fieldTop_Slope.Fieldname) = fieldTop_Slope
        Else
            CalculateFields.Add(fieldTop_Slope.Fieldname, fieldTop_Slope)
        End If

        If (CalculateFields.ContainsKey(fieldBottom_Slope.Fieldname)) Then
            CalculateFields.Item(fieldBottom_Slope.Fieldname) = fieldBottom_Slope
        Else
            CalculateFields.Add(fieldBottom_Slope.Fieldname, fieldBottom_Slope)
        End If

        If (CalculateFields.ContainsKey(fieldOscillator.Fieldname)) Then
            CalculateFields.Item(fieldOscillator.Fieldname) = fieldOscillator
        Else
            CalculateFields.Add(fieldOscillator.Fieldname, fieldOscillator)
        End If

        Result = rsResult
    End Sub

End Class
