''' <summary>
''' Three band indicators each build a centre line plus an upper and a lower line from the chart's
''' price database and return them together as one Recordset in Result. Each Calculate reads its
''' settings from Parameters and raises numbered errors for input out of range. It then hands the
''' centre line to another Technical object: it sets that object's Db, source field, period and
''' result field name, calls its Calculate and takes its Result. The bands are then filled record by
''' record while the shared Db cursor moves, and the cursor is put back on the first record before
''' Result is set.
''' </summary>
Public Class TechnicalBB
	Inherits Technical

	' Constants
    Private Const BB_TOP_STRING As String = "BB.Top"
    ''' <summary>
    ''' These strings name both the line series registered in New and the fields Calculate writes,
    ''' which is how each drawn line is matched to its data, so change both sides together.
    ''' </summary>
    Private Const BB_BOTTOM_STRING As String = "BB.Btm"
    Private Const BB_MEDIAN_STRING As String = "BB.Avg"

    Public Sub New()
        Name = "Bollinger"
        Symbol = "BB"
        Group = GroupTypes.Band
        MAType = MATypes.Simple
        Source = SourceTypes.Close

        Dim a As LineSerie
        Dim p As Parameter

        ' min = 20, max = 65500, steps = 1 (undocumented)
        p = New Parameter("Periods", 20, 65500, 1, 1)
        ' Calculate reads Parameters(0) as the period and Parameters(1) as the deviation
        ' multiplier, so the order in which they are added matters.
        Parameters.Add(p)

        p = New Parameter("Standard Deviations", 2, 100, 0.01, 0.01)
        Parameters.Add(p)

        ' The median series is registered first, ahead of top and bottom.
        a = New LineSerie(BB_MEDIAN_STRING, System.Drawing.ColorTranslator.FromHtml("#FFFFC0"))
        LineSeries.Add(a)

        a = New LineSerie(BB_TOP_STRING, System.Drawing.ColorTranslator.FromHtml("#FFC0C0"))
        LineSeries.Add(a)

        a = New LineSerie(BB_BOTTOM_STRING, System.Drawing.ColorTranslator.FromHtml("#FFFFC0"))
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True

        Description = "Bollinger Bands are similar in comparison to moving average envelopes. Bollinger Bands are calculated using standard deviations instead of shifting bands by a fixed percentage."
    End Sub

	' Bollinger Bands
	Public Overrides Sub Calculate()
		' This empty recordset is replaced by the moving average's Result, which already holds the
		' median field; top and bottom are appended to it at the end.
		Dim TempRs As New Recordset
		Dim BollingerTopField As New Field
		Dim BollingerBottomField As New Field

		Dim TempDb As Database
		Dim TempFieldSource As Field

		Dim TempMA As Technical

		' The period is held as a Single and is converted to Integer when it becomes StartRecord
		' below.
		Dim NumberDaysMA As Single
		Dim NumberDaysStd As Single

		Dim BollingerTopName As String
		Dim BollingerBottomName As String
        Dim BollingerMAName As String

        ' Get the source data from the current database/dataseries
        TempDb = Db
        TempFieldSource = FieldSource

        NumberDaysMA = Parameters(0).Value
        NumberDaysStd = Parameters(1).Value

        ' Validate the input
        If MAType < 1 Or MAType > 8 Then
            ' No On Error statement is active yet, so these validation errors (1100 to 1102) go
            ' straight to the caller rather than to the labels at the end.
            Err.Raise(1100, "Bands.BollingerBands", "Invalid Moving Average Type")
        End If

        ' The period may not exceed the number of records, so every window fits in the data.
        If NumberDaysMA < 1 Or NumberDaysMA > Db.getRecordCount() Then
            Err.Raise(1101, "Bands.BollingerBands", "Periods " & CStr(NumberDaysMA) & " is Invalid Periods")
        End If

        If NumberDaysStd < 0 Or NumberDaysStd > 100 Then
            Err.Raise(1102, "Bands.BollingerBands", "Invalid Standard Deviations")
        End If

        ' Calculate the technical
        BollingerTopName = BB_TOP_STRING
        BollingerMAName = BB_MEDIAN_STRING
        BollingerBottomName = BB_BOTTOM_STRING

        ' BB Line
        BollingerTopField.initialize(Db.getRecordCount(), BollingerTopName)
        ' Only top and bottom are created here; the median field is produced by the moving-average
        ' object under the BB.Avg name.
        BollingerBottomField.initialize(Db.getRecordCount(), BollingerBottomName)

        'MA Line
        On Error GoTo MAError

        TempMA = Nothing

        ' MAType picks the averaging class. A value that matches no case leaves TempMA as Nothing,
        ' and the next line then fails and is reported as error 1104.
        Select Case MAType
            Case MATypes.Simple
                TempMA = New TechnicalSMAV
            Case MATypes.Exponential
                TempMA = New TechnicalEMAV
            Case MATypes.TimeSeries
                TempMA = New TechnicalTSMAV
            Case MATypes.Triangular
                TempMA = New TechnicalTAMAV
            Case MATypes.Variable
                TempMA = New TechnicalVMAV
            Case MATypes.Weighted
                TempMA = New TechnicalWMAV
            Case MATypes.VIDYA
                TempMA = New TechnicalVIDYA
            Case MATypes.Modified
                TempMA = New TechnicalMMAV
        End Select

        TempMA.Db = TempDb
        TempMA.FieldSource = TempFieldSource

        ' Only the period is passed on; the averaging object's other parameters keep whatever its
        ' own constructor set.
        TempMA.Parameters(0).Value = NumberDaysMA
        ' Naming the average's output BB.Avg makes that field double as the median band line.
        TempMA.FieldNameResult = BollingerMAName
        TempMA.Calculate()

        TempRs = TempMA.Result

        ' Calculate the values
        On Error GoTo UnexpectedError

        Dim StartRecord As Integer
        Dim i As Integer
        Dim n As Integer

        Dim BB As Double
        Dim MA As Double

        ' The first complete window ends at record NumberDaysMA, so the bands start there.
        StartRecord = NumberDaysMA

        TempDb.setPosition(StartRecord)
        ' Walks backward from just before StartRecord to record 1 and marks those records
        ' NULL_VALUE, because they have no full window.
        For i = StartRecord - 1 To 1 Step -1
            BollingerTopField.setValue(i, NULL_VALUE)
            BollingerBottomField.setValue(i, NULL_VALUE)

            Db.MovePrevious()
        Next i

        TempDb.setPosition(StartRecord)
        For i = StartRecord To Db.getRecordCount()
            BB = 0
            ' The cursor equals i here, so this is the moving-average value for the current
            ' record.
            MA = TempRs.getValue(BollingerMAName, TempDb.getPosition())
            For n = 1 To NumberDaysMA
                ' NULL_VALUE source entries add nothing to the sum, but the divisor below stays
                ' NumberDaysMA.
                If TempFieldSource.getValue(TempDb.getPosition()) <> NULL_VALUE Then
                    BB = BB + (TempFieldSource.getValue(TempDb.getPosition()) - MA) ^ 2
                End If

                ' At record 1 the cursor cannot step back further, so any remaining passes read
                ' record 1 again.
                If (TempDb.getPosition() > 1) Then
                    TempDb.MovePrevious()
                End If
            Next n
            ' Puts the cursor back on i after the inner loop has walked it backward.
            TempDb.setPosition(i)

            ' Population standard deviation times the multiplier. For period 3, values 1, 2, 3 and
            ' average 2, the squares sum to 2, sqrt(2/3) is about 0.816, and with multiplier 2
            ' this gives 1.633.
            BB = NumberDaysStd * Math.Sqrt(BB / NumberDaysMA)
            ' When the median is exactly 0, top and bottom are not written for that record.
            ' Otherwise, with median 2 and deviation 1.633, top is 3.633 and bottom is 0.367.
            If TempRs.getValue(BollingerMAName, i) <> 0 Then
                BollingerTopField.setValue(i, TempRs.getValue(BollingerMAName, i) + BB)
                BollingerBottomField.setValue(i, TempRs.getValue(BollingerMAName, i) - BB)
            End If

            ' Steps to i+1 so that the cursor matches the next loop value.
            TempDb.MoveNext()
        Next i

        ' Create the recordset
        TempRs.addField(BollingerTopField)
		TempRs.addField(BollingerBottomField)

		' Resets the shared cursor so later users of Db start at the first record.
		TempDb.MoveFirst()
		Result = TempRs
		Return

MAError:
		' Any failure while choosing or running the moving average lands here.
		Err.Raise(1104, "Bands.BollingerBands.MAError", "Error calculating moving average")
		Return

UnexpectedError:
		Err.Raise(1105, "Bands.BollingerBands.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' Moving-average envelope: a moving average of the source, shifted up and down by a fixed fraction
''' of itself.
''' </summary>
Public Class TechnicalENV
	Inherits Technical

	' Constants
    Private Const ENV_TOP_STRING As String = "ENV.Top"
    Private Const ENV_BOTTOM_STRING As String = "ENV.Btm"
    Private Const ENV_MEDIAN_STRING As String = "ENV.Avg"

    Public Sub New()
        Name = "Moving Average Envelop"
        Symbol = "ENV"
        _IndicatorGroup = GroupTypes.Band
        _MAType = MATypes.Simple
        _Source = SourceTypes.Close

        Dim a As LineSerie
        Dim p As Parameter

        ' min = 10, max = 65500, steps = 1 (undocumented)
        p = New Parameter("Periods", 10, 65500, 1, 1)
        Parameters.Add(p)

        ' Calculate uses Shifts as a fraction of the average, so 0.03 gives bands 3 percent above
        ' and below.
        p = New Parameter("Shifts", 0.03, 99, 0.01, 0.01)
        Parameters.Add(p)

        a = New LineSerie(ENV_TOP_STRING, System.Drawing.ColorTranslator.FromHtml("#FFC0FF"))
        LineSeries.Add(a)

        a = New LineSerie(ENV_MEDIAN_STRING, System.Drawing.Color.White)
        LineSeries.Add(a)

        a = New LineSerie(ENV_BOTTOM_STRING, System.Drawing.ColorTranslator.FromHtml("#FFC0FF"))
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True

        Description = "Moving Average Envelopes consist of moving averages calculated from the underling price, shifted up and down by a fixed percentage."
    End Sub

	Public Overrides Sub Calculate()
		Dim TempRs As New Recordset
		Dim EnvelopTopField As New Field
		Dim EnvelopMAField As New Field
		Dim EnvelopBottomField As New Field

		Dim TempDb As Database
		Dim TempFieldSource As Field

		Dim NumberDays As Single
		Dim MAShift As Single

		Dim EnvelopTopName As String
        Dim EnvelopBottomName As String
        Dim EnvelopMAName As String

        Dim NumberRecords As Integer
        Dim i As Integer

		' Get the source data from the current database/dataseries
        NumberDays = Parameters(0).Value
        MAShift = Parameters(1).Value

        EnvelopTopName = ENV_TOP_STRING
        EnvelopMAName = ENV_MEDIAN_STRING
        EnvelopBottomName = ENV_BOTTOM_STRING

        TempDb = Db
        TempFieldSource = FieldSource

        ' The record count is read once and used both to validate the period and to size the three
        ' output fields.
        NumberRecords = Db.getRecordCount()

        ' Validate the input
        If MAType < 1 Or MAType > 8 Then
            Err.Raise(1100, "Bands.MovingAverageEnvelope", "Invalid Moving Average Type")
        End If

        If NumberDays < 1 Or NumberDays > NumberRecords Then
            Err.Raise(1101, "Bands.MovingAverageEnvelope", "Invalid Periods")
        End If

        ' A shift of 1 already means 100 percent, so values up to 100 pass validation.
        If MAShift < 0 Or MAShift > 100 Then
            Err.Raise(1102, "Bands.MovingAverageEnvelope", "Invalid Shift")
        End If

        ' Calculate the technical
        EnvelopTopField.initialize(NumberRecords, EnvelopTopName)
        EnvelopMAField.initialize(NumberRecords, EnvelopMAName)
		EnvelopBottomField.initialize(NumberRecords, EnvelopBottomName)

        'MA Line
        On Error GoTo MAError

        Dim TempMA As Double

		' Every case runs the same steps: set Db, source, period and the scratch result name Temp,
		' then calculate and take Result.
		Select Case MAType
			Case MATypes.Simple
				Dim SMA = New TechnicalSMAV

                SMA.Db = Db
                ' The source is passed through CustomFieldSource, not FieldSource as in the
                ' Bollinger code.
                SMA.CustomFieldSource = TempFieldSource

                SMA.Parameters(0).Value = NumberDays
                SMA.FieldNameResult = "Temp"
                SMA.Calculate()

                TempRs = SMA.Result

			Case MATypes.Exponential
				Dim EMA = New TechnicalEMAV

                EMA.Db = Db
                EMA.CustomFieldSource = TempFieldSource

                EMA.Parameters(0).Value = NumberDays
				EMA.FieldNameResult = "Temp"
                EMA.Calculate()

                TempRs = EMA.Result

			Case MATypes.TimeSeries
                Dim TSMA = New TechnicalTSMAV

                TSMA.Db = Db
                TSMA.CustomFieldSource = TempFieldSource

                TSMA.Parameters(0).Value = NumberDays
                TSMA.FieldNameResult = "Temp"
                TSMA.Calculate()

                TempRs = TSMA.Result

			Case MATypes.Triangular
                Dim TAMA = New TechnicalTAMAV

                TAMA.Db = Db
                TAMA.CustomFieldSource = TempFieldSource

                TAMA.Parameters(0).Value = NumberDays
                TAMA.FieldNameResult = "Temp"
                TAMA.Calculate()

                TempRs = TAMA.Result

			Case MATypes.Variable
                Dim VMA = New TechnicalVMAV

                VMA.Db = Db
                VMA.CustomFieldSource = TempFieldSource

                VMA.Parameters(0).Value = NumberDays
                VMA.FieldNameResult = "Temp"
                VMA.Calculate()

                TempRs = VMA.Result

			Case MATypes.Weighted
				Dim WMA = New TechnicalWMAV

                WMA.Db = Db
                WMA.CustomFieldSource = TempFieldSource

                WMA.Parameters(0).Value = NumberDays
                WMA.FieldNameResult = "Temp"
                WMA.Calculate()

                TempRs = WMA.Result

			Case MATypes.VIDYA
				Dim VIDYA = New TechnicalVIDYA

                VIDYA.Db = Db
                VIDYA.CustomFieldSource = TempFieldSource

                VIDYA.Parameters(0).Value = NumberDays
                ' VIDYA alone gets a second parameter, fixed here at 0.65.
                VIDYA.Parameters(1).Value = 0.65
                VIDYA.FieldNameResult = "Temp"
                VIDYA.Calculate()

                TempRs = VIDYA.Result

			Case MATypes.Modified
                Dim MMA = New TechnicalMMAV

                MMA.Db = Db
                MMA.CustomFieldSource = TempFieldSource

                MMA.Parameters(0).Value = NumberDays
                MMA.FieldNameResult = "Temp"
                MMA.Calculate()

                TempRs = MMA.Result

		End Select

		' Calculate the values
		On Error GoTo UnexpectedError

		' Unlike the Bollinger code, this loop covers every record from the first one and relies
		' on the average itself to be NULL_VALUE where it has no value.
		TempDb.MoveFirst()

        For i = 1 To NumberRecords
            TempMA = TempRs.getValue("Temp", TempDb.getPosition())

            ' Records whose average is NULL_VALUE are left as the fields were initialized. With
            ' average 100 and shift 0.03, top is 103 and bottom is 97.
            If TempMA <> NULL_VALUE Then
                EnvelopTopField.setValue(TempDb.getPosition(), TempMA + (TempMA * MAShift))
                EnvelopMAField.setValue(TempDb.getPosition(), TempMA)
                EnvelopBottomField.setValue(TempDb.getPosition(), TempMA - (TempMA * MAShift))
            End If

            TempDb.MoveNext()
        Next

        TempRs.addField(EnvelopTopField)
        TempRs.addField(EnvelopMAField)
        TempRs.addField(EnvelopBottomField)
        ' The scratch Temp field is dropped, so the result holds only the three named envelope
        ' fields.
        TempRs.removeField("Temp")

        TempDb.MoveFirst()
        Result = TempRs

		Return

MAError:
		' Failures inside the Select above are reported as 1104.
		Err.Raise(1104, "Bands.MovingAverageEnvelope.MAError", "Error calculating moving average")
		Return

UnexpectedError:
		Err.Raise(1105, "Bands.MovingAverageEnvelope.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' High/low bands: three VIDYA averages, over highs, closes and lows, give the top, median and
''' bottom lines.
''' </summary>
Public Class TechnicalHL
	Inherits Technical

	' Constants
    Private Const HL_TOP_STRING As String = "HL.Top"
    Private Const HL_BOTTOM_STRING As String = "HL.Btm"
    Private Const HL_MEDIAN_STRING As String = "HL.Avg"

    Public Sub New()
        Name = "HighLow"
        Symbol = "HL"
        _IndicatorGroup = GroupTypes.Band

        Dim a As LineSerie
        Dim p As Parameter

        ' min = 14, max = 200, steps = 1 (undocumented)
        p = New Parameter("Periods", 14, 200, 1, 1)
        Parameters.Add(p)

        a = New LineSerie(HL_MEDIAN_STRING, System.Drawing.ColorTranslator.FromHtml("#FFC0FF"))
        LineSeries.Add(a)

        a = New LineSerie(HL_TOP_STRING, System.Drawing.ColorTranslator.FromHtml("#C0FFFF"))
        LineSeries.Add(a)

        a = New LineSerie(HL_BOTTOM_STRING, System.Drawing.ColorTranslator.FromHtml("#C0FFFF"))
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True

        Description = "High Low Bands consist of triangular moving averages calculated from the underling price, shifted up and down by a fixed percentage, and include a median value."
    End Sub

	Public Overrides Sub Calculate()
		Dim TempRs As New Recordset
		Dim MedianField As Field
		Dim HighField As Field
		Dim LowField As Field

		Dim NumberDays As Single

		Dim HlTopName As String
        Dim HLMedianName As String
        Dim HLBottomName As String

        Dim VIDYAMedian As Recordset
        Dim VIDYAHigh As Recordset
        Dim VIDYALow As Recordset

		' Get the source data from the current database/dataseries
        NumberDays = Parameters(0).Value

        HlTopName = HL_TOP_STRING
        HLMedianName = HL_MEDIAN_STRING
        HLBottomName = HL_BOTTOM_STRING

        ' Validate the input
		If NumberDays < 6 Or NumberDays > Db.getRecordCount() Then
            Err.Raise(1102, "Bands.HighLowBands", "Invalid Periods")
        End If

        ' Calculate the technical
        On Error GoTo MAError

        ' The three inputs are always High, Close and Low, whatever Source is set to.
        HighField = GetFieldSource(SourceTypes.High)
        MedianField = GetFieldSource(SourceTypes.Close)
        LowField = GetFieldSource(SourceTypes.Low)

        Dim VIDYA As Technical = Nothing
        ' One VIDYA instance is reused for all three runs, so every setting it needs must be set
        ' again before each Calculate.
        VIDYA = New TechnicalVIDYA

        VIDYA.Db = Db
        VIDYA.CustomFieldSource = HighField
        VIDYA.Parameters(0).Value = NumberDays
        ' The second parameter is set once to 0.8 and stays at that value for the median and low
        ' runs.
        VIDYA.Parameters(1).Value = 0.8
        VIDYA.FieldNameResult = HlTopName
        VIDYA.Calculate()

        ' Each Result is stored in its own variable before the next run, and only the field named
        ' for that run is taken from it later.
        VIDYAHigh = VIDYA.Result

        VIDYA.CustomFieldSource = MedianField
        VIDYA.FieldNameResult = HLMedianName
        ' The median uses half the period. CInt rounds halves to even, so a period of 15 gives 8,
        ' 14 gives 7 and 13 gives 6.
        VIDYA.Parameters(0).Value = CInt(NumberDays / 2)
        VIDYA.Calculate()

        VIDYAMedian = VIDYA.Result

        VIDYA.CustomFieldSource = LowField
        VIDYA.FieldNameResult = HLBottomName
        ' The period has to be restored, because the median run left it at half.
        VIDYA.Parameters(0).Value = NumberDays
        VIDYA.Calculate()

        VIDYALow = VIDYA.Result

        ' Create the recordset
        On Error GoTo UnexpectedError

        ' The result contains just these three fields, in the order top, median, bottom.
        TempRs.addField(VIDYAHigh.getField(HlTopName))
        TempRs.addField(VIDYAMedian.getField(HLMedianName))
        TempRs.addField(VIDYALow.getField(HLBottomName))

        ' Returns the cursor to the first record for later users of Db.
        Db.MoveFirst()
        Result = TempRs

        Exit Sub

MAError:
        Err.Raise(1104, "Bands.HighLowBands.MAError", "Error calculating moving average")
        Exit Sub

UnexpectedError:
        Err.Raise(1105, "Bands.HighLowBands.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class
