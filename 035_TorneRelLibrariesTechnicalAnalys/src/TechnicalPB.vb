''' <summary>
''' Projection bands: for each record, the highs and lows of the last Periods bars are projected
''' forward to that record along their linear-regression slopes. The highest projected high becomes
''' the top band and the lowest projected low the bottom band. Two TechnicalSLOP helpers supply the
''' slopes of the High and Low series. They are cached in CalculateTechnicals, and the two output
''' fields are stored in CalculateFields, so a later PartialRecords call can reuse both and
''' recompute only the last record.
''' </summary>
Public Class TechnicalPB
    Inherits Technical

    Public Const TOP_SLOPE_STRING As String = "PB.Top"
    Public Const BOTTOM_SLOPE_STRING As String = "PB.Btm"

    Public Sub New()
        Name = "Projection Bands"
        Symbol = "PB"
        Group = GroupTypes.General

        ' Periods sets both the regression window of the slope helpers and the look-back window of
        ' the projection.
        Dim p As New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(p)

        Dim ls = New LineSerie(TOP_SLOPE_STRING, System.Drawing.Color.GreenYellow)
        ls.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(ls)

        ls = New LineSerie(BOTTOM_SLOPE_STRING, System.Drawing.Color.GreenYellow)
        ls.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = True

        Description = "Projection Bands are plotted by finding the minimum and maximum prices over the specified number of days and projecting these forward (parallel to a linear regression line). The resulting plot consists of two bands representing the minimum and maximum price boundaries. Prices will always be contained by the bands"
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim periodsBasedOnSerieArray As Single = Parameters(0).Value

        Dim dbSource As Database = Me.Db

        LineSeries(0).DisplayName = [String].Format(".{0}({1}) {2}", TOP_SLOPE_STRING, periodsBasedOnSerieArray, getOptionalString())
        LineSeries(1).DisplayName = [String].Format(".{0}({1}) {2}", BOTTOM_SLOPE_STRING, periodsBasedOnSerieArray, getOptionalString())

        Dim totalRecords As Integer = dbSource.GetRecordCount()
        Dim i As Integer
        ' The first full window ends at index Periods-1; with Periods 14 the loop starts at record
        ' 13, whose window covers records 0 through 13.
        Dim startRecord As Integer = CInt(periodsBasedOnSerieArray - 1)


        Dim lsHigh As Technical = Nothing

        ' In partial mode the cached High slope helper is reused, and its result field gets one
        ' NULL_VALUE slot appended when it is one record short.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("linear_regression_slope_high") Then
            lsHigh = CalculateTechnicals("linear_regression_slope_high")
            lsHigh.CalculateMode = CalculationModes.PartialRecords
            If totalRecords <> lsHigh.Result.GetField("linear_regression_slope_high").Items.Count Then
                lsHigh.Result.GetField("linear_regression_slope_high").Items.Add(CStr(NULL_VALUE))
            End If
            startRecord = totalRecords - 1
        Else
            lsHigh = New TechnicalSLOP()
        End If
        ' New or cached, the helper is given the database, the mode, the High series and the same
        ' period before it recalculates.
        With lsHigh
            .Db = dbSource
            .CalculateMode = CalculateMode
            .CustomFieldSource = Rs.GetField("High")
            .Parameters(0).Value = Me.Parameters(0).Value
            .Calculate()
        End With


        ' Caching the helper lets the next partial call find it under this key.
        If CalculateTechnicals.ContainsKey("linear_regression_slope_high") Then
            CalculateTechnicals("linear_regression_slope_high") = lsHigh
        Else
            CalculateTechnicals.Add("linear_regression_slope_high", lsHigh)
        End If

        Dim lsLow As Technical = Nothing

        ' Same reuse and setup as the High slope, applied to the Low series.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("linear_regression_slope_low") Then
            lsLow = CalculateTechnicals("linear_regression_slope_low")
            lsLow.CalculateMode = CalculationModes.PartialRecords
            If totalRecords <> lsLow.Result.GetField("linear_regression_slope_low").Items.Count Then
                lsLow.Result.GetField("linear_regression_slope_low").Items.Add(CStr(NULL_VALUE))
            End If
            startRecord = totalRecords - 1
        Else
            lsLow = New TechnicalSLOP()
        End If

        With lsLow
            .Db = dbSource
            .CalculateMode = CalculateMode
            .CustomFieldSource = Rs.GetField("Low")
            .Parameters(0).Value = Me.Parameters(0).Value
            .Calculate()
        End With

        If CalculateTechnicals.ContainsKey("linear_regression_slope_low") Then
            CalculateTechnicals("linear_regression_slope_low") = lsLow
        Else
            CalculateTechnicals.Add("linear_regression_slope_low", lsLow)
        End If


        Dim fdATRTop As Field = Nothing

        ' Reused band fields are padded to the current record count, and only the last record is
        ' computed.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TOP_SLOPE_STRING) AndAlso CalculateFields(TOP_SLOPE_STRING) IsNot Nothing Then
            fdATRTop = CalculateFields(TOP_SLOPE_STRING)
            If totalRecords <> fdATRTop.Items.Count Then
                fdATRTop.Items.Add(CStr(NULL_VALUE))
            End If
            startRecord = totalRecords - 1
        Else
            fdATRTop = New Field(TOP_SLOPE_STRING, CInt(totalRecords))
        End If

        Dim fdATRBottom As Field = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BOTTOM_SLOPE_STRING) AndAlso CalculateFields(BOTTOM_SLOPE_STRING) IsNot Nothing Then
            fdATRBottom = CalculateFields(BOTTOM_SLOPE_STRING)
            If totalRecords <> fdATRBottom.Items.Count Then
                fdATRBottom.Items.Add(CStr(NULL_VALUE))
            End If
            startRecord = totalRecords - 1
        Else
            fdATRBottom = New Field(BOTTOM_SLOPE_STRING, CInt(totalRecords))
        End If

        ' maxH and minL hold the extremes of the current window and are reseeded for every record.
        Dim highLeft As Double = 0.0
        Dim HHighLeft As Double = 0.0
        Dim lowLeft As Double = 0.0
        Dim LLowLeft As Double = 0.0
        Dim maxH As Double = 0.0
        Dim minL As Double = 0.0

        'int loop to run each item
        Dim loopD As Int32 = 0


        ' Any exception is passed on to the caller, so a partially filled result is not
        ' published.
        Try

            For i = startRecord To totalRecords - 1

                ' The slopes are used at full precision, so the projection uses the exact slope.
                highLeft = CDbl(lsHigh.Result.GetValue("linear_regression_slope_high", (i)))
                lowLeft = CDbl(lsLow.Result.GetValue("linear_regression_slope_low", (i)))


                loopD = 0

                ' j counts bars back from i. Each past value is moved forward by slope × j: a high
                ' of 20 three bars back with slope 0.5 projects to 21.5.
                For j As Integer = CInt(periodsBasedOnSerieArray - 1) To 0 Step -1
                    HHighLeft = Rs.GetField("High").GetValue((i - j)) + (highLeft * j)
                    LLowLeft = Rs.GetField("Low").GetValue((i - j)) + (lowLeft * j)

                    ' The first projected pair seeds the extremes, so values from the previous
                    ' record's window don't carry over.
                    If loopD = 0 Then
                        minL = LLowLeft
                        maxH = HHighLeft
                    End If

                    If minL > LLowLeft Then
                        minL = LLowLeft
                    End If
                    If maxH < HHighLeft Then
                        maxH = HHighLeft
                    End If

                    loopD += 1
                Next
                ' With Periods 1, the window is just the record itself, so the bands equal its own
                ' high and low.
                fdATRTop.SetValue(i, maxH)
                fdATRBottom.SetValue(i, minL)

            Next

        Catch ex As Exception
            Throw
        End Try


        ' The previous result is disposed only after the loop has completed without throwing.
        If Me.Result IsNot Nothing Then Me.Result.Dispose()

        Dim rsResult As Recordset = New Recordset()


        rsResult.AddField(fdATRTop)
        rsResult.AddField(fdATRBottom)


        ' Storing the output fields here lets the next partial call append to them instead of
        ' rebuilding them.
        If CalculateFields.ContainsKey(fdATRTop.Fieldname) Then : CalculateFields(fdATRTop.Fieldname) = fdATRTop : Else : CalculateFields.Add(fdATRTop.Fieldname, fdATRTop) : End If
        If CalculateFields.ContainsKey(fdATRBottom.Fieldname) Then : CalculateFields(fdATRBottom.Fieldname) = fdATRBottom : Else : CalculateFields.Add(fdATRBottom.Fieldname, fdATRBottom) : End If


        Me.Result = rsResult

    End Sub

End Class
