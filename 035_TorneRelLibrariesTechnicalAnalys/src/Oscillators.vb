''' <summary>
''' The True Range is used by other technical analysis. It defines possible price move in the market by the level of volatility.
''' The True Range indicator is an indicator of volatility.
''' </summary>
Public Class TechnicalTR
	Inherits Technical

	''' <summary>
	''' TrueRange Symbol
	''' </summary>
	Public Const TR_STRING As String = "TR"

	''' <summary>
	''' Create instane of class TechnicalTR
	''' </summary>
	Sub New()
		Name = "TrueRange"
		Symbol = TR_STRING
		Group = GroupTypes.Oscillator

		Dim LNS_TRUERANGE As New LineSerie(TR_STRING, Drawing.Color.BurlyWood)
		LineSeries.Add(LNS_TRUERANGE)

		LineSize = Technical.LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "No detail."
		UsingPRSTFEX = True
	End Sub

	''' <summary>
	''' Calculates the technical indicator.
	''' </summary>
	Public Overrides Sub Calculate()
		' From here any runtime error jumps to ErrHandler at the end. That handler raises error
		' 1105 with a fixed message, so the caller sees that code rather than the original error.
		On Error GoTo ErrHandler

		Dim Current_TR As Double
		Dim TR_Yesterday As Double
		Dim TR_Close As Double
		Dim FieldOutputName As String

		' The output name is also the key into CalculateFields. It must stay the same between a
		' full calculation and later partial ones, or the stored field will not be found.
		If FieldResult Is Nothing Then
			FieldOutputName = TR_STRING
		Else
			FieldOutputName = FieldResult.Fieldname
		End If

		'-------------------------------------------------------------------'
		Dim Database As Database = Db
		Dim Recordset As Recordset = Rs
		LineSeries(0).DisplayName = String.Format(".{0} {1}", TR_STRING, getOptionalString)
		'-------------------------------------------------------------------'

		Dim RecordCount As Integer = Database.GetRecordCount
		Dim RecordStart As Integer
		Dim RecordOffset As Integer = 0

		Dim FieldTR As Field = Nothing
		' Partial mode reuses the field saved by an earlier call and computes only the last
		' record. Any other case, including a partial call with nothing stored yet, falls through
		' to a full pass from index 0.
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldOutputName) _
		 AndAlso CalculateFields(FieldOutputName) IsNot Nothing Then

			FieldTR = CalculateFields(FieldOutputName)
			' When the bar count has grown, one NULL_VALUE item is appended so the field has a
			' slot for the newest record before SetValue writes it.
			If RecordCount <> FieldTR.Items.Count Then
				FieldTR.Items.Add(Technical.NULL_VALUE)
			End If
			' Only the final index is recalculated; earlier values in the stored field are kept as
			' they were.
			RecordOffset = RecordCount - 1

		Else
			' Full pass: a fresh field sized to the record count, filled from index 0 by the loop
			' below.
			FieldTR = New Field(FieldOutputName, RecordCount)
		End If

		For RecordStart = RecordOffset To RecordCount - 1

			' Calculate Current High minus Current Low
			Current_TR = Recordset.GetValue("High", RecordStart) - Recordset.GetValue("Low", RecordStart)

			' Record 0 has no previous close. Record 0 can only be the first loop pass, so the two
			' gap terms still hold their initial 0 there and TR is simply High minus Low.
			If RecordStart > 0 Then
				' Calculate Current High minus Previous Close
				TR_Yesterday = Math.Abs(Recordset.GetValue("High", RecordStart) - Recordset.GetValue("Close", RecordStart - 1))

				' Calculate Current Low minus Previous Close
				TR_Close = Math.Abs(Recordset.GetValue("Close", RecordStart - 1) - Recordset.GetValue("Low", RecordStart))
			End If

			' Starting at 0 means the result is never negative. Example: High 12, Low 10 and
			' previous Close 9 give spans of 2, 3 and 1, so TR is 3; the gap from the previous
			' close outweighs the day's own range.
			Dim maxTR As Double = 0

			' Take largest of Current_TR, TR_Yesterday, and TR_Close as TR
			If Current_TR > maxTR Then
				maxTR = Current_TR
			End If

			If TR_Yesterday > maxTR Then
				maxTR = TR_Yesterday
			End If

			If TR_Close > maxTR Then
				maxTR = TR_Close
			End If

			' IsNotNullResult is a one-way flag. It is set on the first value that differs from
			' NULL_VALUE and is never cleared in this method.
			If Not Me.IsNotNullResult AndAlso maxTR <> Technical.NULL_VALUE Then
				Me.IsNotNullResult = True
			End If

			FieldTR.SetValue(RecordStart, maxTR)
		Next

		FieldTR.SetName(FieldOutputName)
		'------------------------------------------------------------------------
		If Result IsNot Nothing Then
			' The previous result recordset is disposed before a new one is built, since Result is
			' replaced on every call.
			Result.Dispose()
		End If
		Dim RecordResult As New Recordset
		RecordResult.AddField(FieldTR)
		' Saving the field under its name is what lets the next call's PartialRecords branch find
		' it and update only the newest record.
		If CalculateFields.ContainsKey(FieldTR.Fieldname) Then
			CalculateFields(FieldTR.Fieldname) = FieldTR
		Else
			CalculateFields.Add(FieldTR.Fieldname, FieldTR)
		End If
		Result = RecordResult
		Return

ErrHandler:
		Err.Raise(1105, "Oscillator.TrueRange.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' The Triple Exponential Average as described in "Encyclopedia of Technical Market Indicators" by Colby and Meyers (1988).
''' Triple smoothing eliminates almost all cycles with a period less than the moving average length. The trix oscillates around zero.
''' </summary>
Public Class TechnicalTRIX
	Inherits Technical

	''' <summary>
	''' TRIX Symbol
	''' </summary>
	Public Const TRIX_STRING As String = "TRIX"

	''' <summary>
	''' Create instane of class TechnicalTRIX
	''' </summary>
	Sub New()
		Name = TRIX_STRING
		Symbol = TRIX_STRING
		Group = GroupTypes.Oscillator
		' Source is set to Close here; Calculate reads the selected series through FieldSource.
		Source = SourceTypes.Close

		' Calculate reads this parameter as Period and uses it as the length of all three averages
		' and to place the first output index.
		Dim PARM_PERIOD As New Parameter("Periods", 12, 65500, 2, 1)
		Parameters.Add(PARM_PERIOD)

		Dim LNS_TRIX As New LineSerie(TRIX_STRING, Drawing.Color.BurlyWood)
		LineSeries.Add(LNS_TRIX)

		LineSize = Technical.LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "TRIX is a momentum oscillator that shows the rate of change of an exponentially averaged closing price."
		UsingPRSTFEX = True
	End Sub

	''' <summary>
	''' Calculates the technical indicator.
	''' </summary>
	Public Overrides Sub Calculate()
		On Error GoTo ErrHandler

		Dim FieldOutputName As String

		If FieldResult Is Nothing Then
			FieldOutputName = TRIX_STRING
		Else
			FieldOutputName = FieldResult.Fieldname
		End If

		'-------------------------------------------------------------------'
		Dim Database As Database = Db
		Dim SourceField As Field = FieldSource
		' Period is a Single. Where it is assigned into integer variables below, VB converts it
		' implicitly.
		Dim Period As Single = Parameters(0).Value
		LineSeries(0).DisplayName = String.Format(".{0} {1}", TRIX_STRING, getOptionalString)
		'-------------------------------------------------------------------'

		Dim i As Integer
		Dim RecordCount As Integer = Database.GetRecordCount
		'-----------------------------------------------------
		' SINGLE EXPONENTIAL MOVING AVERAGE - 1
		'-----------------------------------------------------
		Dim myMoving As Technical
		' Three exponential averages are chained: Moving1 smooths the source, Moving2 smooths
		' Moving1's EMA1 field, and Moving3 smooths Moving2's EMA2 field. Each is kept in
		' CalculateTechnicals so a partial call only advances it. The order matters because each
		' stage reads the previous stage's Result.
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("Moving1") Then
			myMoving = CalculateTechnicals("Moving1")
			myMoving.CalculateMode = CalculationModes.PartialRecords
			myMoving.CustomFieldSource = SourceField
			myMoving.Calculate()
		Else
			' A full pass, or a partial call with no stored average, builds a new exponential
			' average over the source that writes into a field named EMA1. It then registers it,
			' overwriting any earlier entry under the same key.
			myMoving = GetMovingTechnical(MovingAverageType.Exponential, Db, SourceField, Period, 0.65, New Field("EMA1", RecordCount), 0D, CalculationModes.AllRecords, False, False, 0)
			If CalculateTechnicals.ContainsKey("Moving1") Then
				CalculateTechnicals("Moving1") = myMoving
			Else
				CalculateTechnicals.Add("Moving1", myMoving)
			End If
		End If
		Dim MovingResult As Recordset = myMoving.Result

		'-----------------------------------------------------
		' SINGLE EXPONENTIAL MOVING AVERAGE - 2
		'-----------------------------------------------------
		Dim myMoving2 As Technical
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("Moving2") Then
			myMoving2 = CalculateTechnicals("Moving2")
			myMoving2.CalculateMode = CalculationModes.PartialRecords
			' In partial mode the stored second stage is re-pointed at the just-updated EMA1 field
			' before recalculating, so it sees the new last value.
			myMoving2.CustomFieldSource = MovingResult.GetField("EMA1")
			myMoving2.Calculate()
		Else
			myMoving2 = GetMovingTechnical(MovingAverageType.Exponential, Db, MovingResult.GetField("EMA1"), Period, 0.65, New Field("EMA2", RecordCount), 0D, CalculationModes.AllRecords, False, False, 0)
			If CalculateTechnicals.ContainsKey("Moving2") Then
				CalculateTechnicals("Moving2") = myMoving2
			Else
				CalculateTechnicals.Add("Moving2", myMoving2)
			End If
		End If
		MovingResult = myMoving2.Result

		'-----------------------------------------------------
		' SINGLE EXPONENTIAL MOVING AVERAGE - 3
		'-----------------------------------------------------
		Dim myMoving3 As Technical
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("Moving3") Then
			myMoving3 = CalculateTechnicals("Moving3")
			myMoving3.CalculateMode = CalculationModes.PartialRecords
			myMoving3.CustomFieldSource = MovingResult.GetField("EMA2")
			myMoving3.Calculate()
		Else
			myMoving3 = GetMovingTechnical(MovingAverageType.Exponential, Db, MovingResult.GetField("EMA2"), Period, 0.65, New Field("EMA3", RecordCount), 0D, CalculationModes.AllRecords, False, False, 0)
			If CalculateTechnicals.ContainsKey("Moving3") Then
				CalculateTechnicals("Moving3") = myMoving3
			Else
				CalculateTechnicals.Add("Moving3", myMoving3)
			End If
		End If
		MovingResult = myMoving3.Result

		' EMA3, the triple-smoothed series, is the only input to the rate-of-change loop.
		Dim fld_EMA As Field = MovingResult.GetField("EMA3")

		Dim RecordStart As Integer
		Dim RecordEnd As Integer
		RecordStart = GetStartRecord(SourceField)
		' RecordEnd is still 0 here, so this yields 3 × Period − 2. With the default Period of 12
		' that is 24 + 11 − 1 = 34, the first index written in a full pass.
		RecordEnd = RecordEnd + Period * 2 + (Period - 1) - 1
		Dim myField As Field = Nothing
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldOutputName) _
		 AndAlso CalculateFields(FieldOutputName) IsNot Nothing Then

			myField = CalculateFields(FieldOutputName)
			If RecordCount <> myField.Items.Count Then
				myField.Items.Add(Technical.NULL_VALUE)
			End If
			' As in the other indicators, partial mode recomputes only the last record.
			RecordEnd = RecordCount - 1
		Else
			myField = New Field(FieldOutputName, RecordCount)
		End If

		' The cursor is kept in step with i. Each pass steps back one to read the prior EMA3
		' value, forward to the current record, and forward again for the next pass, so
		' GetPosition equals i when the value is written.
		Database.SetPosition(RecordEnd)
		For i = RecordEnd To RecordCount - 1
			Database.MovePrevious()
			Dim ValueBeforehand As Double = fld_EMA.GetValue(Database.GetPosition)

			Database.MoveNext()
			' TRIX is the one-bar percent change of EMA3. Example: a prior value of 50 and a
			' current value of 51 give (51 − 50) / 50 × 100 = 2. A prior value of 0 would divide
			' by zero, so that record is passed over and its slot is not written.
			If ValueBeforehand <> 0 Then
				ValueBeforehand = (fld_EMA.GetValue(Database.GetPosition) - ValueBeforehand) / ValueBeforehand * 100
				If Not Me.IsNotNullResult AndAlso ValueBeforehand <> Technical.NULL_VALUE Then
					Me.IsNotNullResult = True
				End If

				myField.SetValue(Database.GetPosition, ValueBeforehand)
			End If

			Database.MoveNext()
		Next

		'------------------------------------------------------------------------
		If Result IsNot Nothing Then
			Result.Dispose()
		End If
		Dim MyRecordset As New Recordset
		MyRecordset.AddField(myField)
		' The output field is stored by name so the next partial call can reuse it.
		If CalculateFields.ContainsKey(myField.Fieldname) Then
			CalculateFields(myField.Fieldname) = myField
		Else
			CalculateFields.Add(myField.Fieldname, myField)
		End If
		Result = MyRecordset
		Return

ErrHandler:
		Err.Raise(1105, "Oscillator.TRIX.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' The Ultimate Oscillator measures market momentum using a method invented by Larry Williams in 1976.
''' This technique uses three different maxima to capture price swings within the indicator.
''' </summary>
Public Class TechnicalULO
	Inherits Technical

	''' <summary>
	''' Ultimate Oscillator Symbol
	''' </summary>
	Public Const ULO_STRING As String = "ULO"

	''' <summary>
	''' Create instane of class TechnicalULO
	''' </summary>
	Sub New()
		Name = "Ultimate Oscillator"
		Symbol = ULO_STRING
		Group = GroupTypes.Oscillator

		' There are three lookback lengths, 7, 14 and 28 by default, which Calculate reads in this
		' order as Cycle1 to Cycle3.
		Dim PARM_CYCLE1 As New Parameter("Cycle1", 7, 65500, 1, 1)
		Parameters.Add(PARM_CYCLE1)
		Dim PARM_CYCLE2 As New Parameter("Cycle2", 14, 65500, 1, 1)
		Parameters.Add(PARM_CYCLE2)
		Dim PARM_CYCLE3 As New Parameter("Cycle3", 28, 65500, 1, 1)
		Parameters.Add(PARM_CYCLE3)

		Dim LNS_ULO As New LineSerie(ULO_STRING, Drawing.Color.BurlyWood)
		LineSeries.Add(LNS_ULO)

		LineSize = Technical.LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "The Ultimate Oscillator compares prices with three oscillators, using three different periods for calculations."
		UsingPRSTFEX = True
	End Sub

	''' <summary>
	''' Calculates the technical indicator.
	''' </summary>
	Public Overrides Sub Calculate()
		On Error GoTo ErrHandler

		Dim FieldOutputName As String

		If FieldResult Is Nothing Then
			FieldOutputName = ULO_STRING
		Else
			FieldOutputName = FieldResult.Fieldname
		End If

		'-------------------------------------------------------------------'
		Dim Database As Database = Db
		Dim Cycle1 As Single = Parameters(0).Value
		Dim Cycle2 As Single = Parameters(1).Value
		Dim Cycle3 As Single = Parameters(2).Value
		Dim Recordset As Recordset = Rs
		LineSeries(0).DisplayName = String.Format(".{0} {1}", ULO_STRING, getOptionalString)
		'-------------------------------------------------------------------'

		'-----------------------------------------------------
		' ULTIMATE OSCILLATOR CALCUATIONS
		'-----------------------------------------------------
		Dim RecordCount As Integer = Database.GetRecordCount
		Dim i As Integer
		' Cycle becomes the largest of the three lengths, so a full pass starts where the longest
		' window fits. With the defaults, RecordStart is 28 − 1 = 27.
		Dim Cycle As Integer = Cycle1
		If Cycle2 > Cycle Then
			Cycle = Cycle2
		End If
		If Cycle3 > Cycle Then
			Cycle = Cycle3
		End If
		Dim RecordStart As Integer = Cycle - 1

		Dim FieldULO As Field = Nothing
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldOutputName) _
		 AndAlso CalculateFields(FieldOutputName) IsNot Nothing Then

			FieldULO = CalculateFields(FieldOutputName)
			If RecordCount <> FieldULO.Items.Count Then
				FieldULO.Items.Add(Technical.NULL_VALUE)
			End If
			' In partial mode only the newest record is recomputed, after a slot has been appended
			' for it.
			RecordStart = RecordCount - 1
		Else
			FieldULO = New Field(FieldOutputName, RecordCount)
		End If

		Dim BPSum1 As Double
		Dim BPSum2 As Double
		Dim TRSum1 As Double
		Dim TRSum2 As Double
		Dim Average1 As Double
		Dim Average2 As Double
		' The weights are 1, 2 and 4: the shortest cycle gets 4 and the longest gets 1, and their
		' total of 7 normalises the blend below.
		Dim D1 As Double = 1
		Dim D2 As Double = 2
		Dim D3 As Double = 4
		Dim ULO As Double

		For i = RecordStart To RecordCount - 1
			CalculateSum(Recordset, i, Cycle1, BPSum1, TRSum1)
			CalculateSum(Recordset, i, Cycle2, BPSum2, TRSum2)
			' Average1 and Average2 are reused here as the buying-pressure and true-range sums for
			' Cycle3.
			CalculateSum(Recordset, i, Cycle3, Average1, Average2)
			' Each term is buying pressure over true range for one window. Example: ratios 0.6,
			' 0.5 and 0.4 give 4×0.6 + 2×0.5 + 1×0.4 = 3.8, and 3.8 / 7 × 100 ≈ 54.3. The result
			' stays within 0 to 100 whenever each ratio lies within 0 to 1.
			ULO = D3 * (BPSum1 / TRSum1) + D2 * (BPSum2 / TRSum2) + D1 * (Average1 / Average2)
			Dim ValueBeforehand As Double = ULO / (D3 + D2 + D1) * 100
			FieldULO.SetValue(i, ValueBeforehand)
		Next

		'------------------------------------------------------------------------
		If Result IsNot Nothing Then
			Result.Dispose()
		End If
		Dim MyRecordset As New Recordset
		MyRecordset.AddField(FieldULO)

		' Storing the field under its name lets the PartialRecords branch above find it next time.
		If CalculateFields.ContainsKey(FieldULO.Fieldname) Then
			CalculateFields(FieldULO.Fieldname) = FieldULO
		Else
			CalculateFields.Add(FieldULO.Fieldname, FieldULO)
		End If
		Result = MyRecordset
		Return

ErrHandler:
		Err.Raise(1105, "Oscillator.UltimateOscillator.UnexpectedError", "An unexpected error has occured")
	End Sub

	''' <summary>
	''' Calculates the sum of buying and true pressures.
	''' </summary>
	''' <param name="BPSum">The sum of buying pressure.</param>
	''' <param name="TRSum">The sum of true pressure.</param>
	Private Sub CalculateSum(ByVal OHLCV As Recordset, ByVal Record As Integer, ByVal Cycle As Integer, ByRef BPSum As Double, ByRef TRSum As Double)
		' Both sums are ByRef outputs reset at entry, so values from the caller's previous window
		' never carry into a new one.
		BPSum = 0
		TRSum = 0
		Dim RecordLoop As Integer
		' The window covers Record and the Cycle − 1 records before it. For example, Record 10
		' with Cycle 7 reads indices 10 down to 4.
		For RecordLoop = 0 To Cycle - 1
			Dim Temp As Integer = Record - RecordLoop
			' Indices 0 and below are skipped because each bar needs the previous close at Temp −
			' 1. Near the start of the data a window therefore sums fewer bars than Cycle.
			If Temp > 0 Then
				Dim Low As Double = OHLCV.GetField("Low").GetValue(Temp)
				Dim LastClose As Double = OHLCV.GetField("Close").GetValue(Temp - 1)
				Dim High As Double = OHLCV.GetField("High").GetValue(Temp)
				Dim Close As Double = OHLCV.GetField("Close").GetValue(Temp)

				' Minimum is the lower of today's Low and the previous close, so buying pressure
				' is measured from that true low up to Close.
				Dim Minimum As Double
				If Low < LastClose Then
					Minimum = Low
				Else
					Minimum = LastClose
				End If

				Dim BP As Double = (Close - Minimum)
				Dim TRhighlow As Double = High - Low
				Dim TRhighclose As Double = High - LastClose
				Dim TRcloselow As Double = LastClose - Low
				' TR is the largest of the three spans. Example: Low 10, High 13, Close 12 and
				' previous Close 9 give Minimum 9 and BP 3. The spans are then 3, 4 and −1, so TR
				' is 4.
				Dim TR As Double = TRhighlow

				If TRhighclose > TR Then
					TR = TRhighclose
				End If

				If TRcloselow > TR Then
					TR = TRcloselow
				End If

				TRSum = TRSum + TR

				BPSum = BPSum + BP
			End If
		Next RecordLoop
	End Sub
End Class

''' <summary>
''' The Variable Accumulation/Distribution is a pure volume/price indicator, which can be used to confirm a trend and warn of potential reversal through divergence, two important points in the famous Dow Theory.
''' Divergence occures when prices move in opposite direction of the indicator.
''' </summary>
Public Class TechnicalVAD
	Inherits Technical

	''' <summary>
	''' Variable Accumulation/Distribution Symbol
	''' </summary>
	Public Const VAD_STRING As String = "VAD"

	''' <summary>
	''' Creates instane of class TechnicalVAD
	''' </summary>
	Sub New()
		Name = "Variable Accumulation/Distribution"
		Symbol = VAD_STRING
		Group = GroupTypes.Oscillator

		' Calculate uses this Period both to place the first computed record and as the length of
		' the simple moving average.
		Dim PARM_PERIOD As New Parameter("Periods", 10, 65500, 1, 1)
		Parameters.Add(PARM_PERIOD)

		Dim LNS_VAD As New LineSerie(VAD_STRING, Drawing.Color.BurlyWood)
		LineSeries.Add(LNS_VAD)

		LineSize = Technical.LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "The Variable Accumulation/Distribution."
		UsingPRSTFEX = True
	End Sub

	''' <summary>
	''' Calculates the technical indicator.
	''' </summary>
	Public Overrides Sub Calculate()
		On Error GoTo ErrHandler

		Dim FieldOutputName As String

		If FieldResult Is Nothing Then
			FieldOutputName = VAD_STRING
		Else
			FieldOutputName = FieldResult.Fieldname
		End If

		'-------------------------------------------------------------------'
		Dim Database As Database = Db
		Dim SourceField As Field = FieldSource
		Dim Recordset As Recordset = Rs
		Dim Period As Single = Parameters(0).Value
		LineSeries(0).DisplayName = String.Format(".{0} {1}", VAD_STRING, getOptionalString)
		'-------------------------------------------------------------------'

		'-----------------------------------------------------
		' VARIABLE ACCUMULATION DISTRIBUTION CALCULATIONS
		'-----------------------------------------------------
		Dim RecordCount As Integer = Database.GetRecordCount
		Dim i As Integer
		' A full pass starts at Period − 1, index 9 with the default of 10.
		Dim RecordStart As Integer = Period - 1
		Dim FieldADL As Field = Nothing
		' Raw per-bar values go to an intermediate field keyed "TEMP" rather than the output name.
		' The output field belongs to the moving average built below.
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey("TEMP") _
		 AndAlso CalculateFields("TEMP") IsNot Nothing Then

			FieldADL = CalculateFields("TEMP")
			If RecordCount <> FieldADL.Items.Count Then
				FieldADL.Items.Add(Technical.NULL_VALUE)
			End If
			RecordStart = RecordCount - 1
		Else
			FieldADL = New Field("TEMP", RecordCount)
		End If

		' The loop reads values by index, not through the cursor; the cursor is only placed at the
		' first computed record.
		Database.SetPosition(RecordStart)
		Dim Close As Single
		Dim Open As Single
		Dim High As Single
		Dim Low As Single
		For i = RecordStart To RecordCount - 1
			Close = Recordset.GetValue("Close", i)
			Open = Recordset.GetValue("Open", i)
			High = Recordset.GetValue("High", i)
			Low = Recordset.GetValue("Low", i)

			Dim ADL As Single
			' A bar with no range would divide by zero, so its value is set to 0. Otherwise the
			' open-to-close move is taken as a share of the range and scaled by volume. Example:
			' Open 10, Close 11, High 12, Low 9 and Volume 3000 give 1 / 3 × 3000 = 1000, computed
			' in Single precision.
			If High - Low = 0 Then
				ADL = 0
			Else
				ADL = (Close - Open) / (High - Low) * Recordset.GetValue("Volume", i)
			End If
			FieldADL.SetValue(i, ADL)
		Next

		Database.MoveFirst()

		Dim myMoving As Technical
		' The smoothing stage is a simple moving average of the TEMP field, and its output field
		' carries FieldOutputName. It is stored under "Moving" so partial calls re-point it at the
		' updated TEMP field and advance it.
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("Moving") Then
			myMoving = CalculateTechnicals("Moving")
			myMoving.CalculateMode = CalculationModes.PartialRecords
			myMoving.CustomFieldSource = FieldADL
			myMoving.Calculate()
		Else
			myMoving = GetMovingTechnical(MovingAverageType.Simple, Db, FieldADL, Period, 0, New Field(FieldOutputName, RecordCount), 0D, CalculationModes.AllRecords, False, False, 0)
			If CalculateTechnicals.ContainsKey("Moving") Then
				CalculateTechnicals("Moving") = myMoving
			Else
				CalculateTechnicals.Add("Moving", myMoving)
			End If
		End If

		'------------------------------------------------------------------------
		If Result IsNot Nothing Then
			Result.Dispose()
		End If
		Dim RecordResult As New Recordset
		' The indicator's result is the moving average's own recordset; the Recordset created on
		' the line above is replaced at once.
		RecordResult = myMoving.Result
		' It is the TEMP field, not the output, that is saved in CalculateFields, matching the key
		' the partial branch above looks up.
		If CalculateFields.ContainsKey(FieldADL.Fieldname) Then
			CalculateFields(FieldADL.Fieldname) = FieldADL
		Else
			CalculateFields.Add(FieldADL.Fieldname, FieldADL)
		End If
		Result = RecordResult
		Return

ErrHandler:
		Err.Raise(1105, "Oscillator.VariableAccumulationDistribution.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' The Vertical Horizontal Filter (VHF) identifies whether a market is in a trending or choppy movement phase.
''' </summary>
Public Class TechnicalVHF
	Inherits Technical

	''' <summary>
	''' Vertical Horizontal Filter Symbol
	''' </summary>
	Public Const VHF_STRING As String = "VHF"

	''' <summary>
	''' Creates instane of class TechnicalVHF
	''' </summary>
	Sub New()
		Name = "Vertical Horizontal Filter"
		Symbol = VHF_STRING
		Group = GroupTypes.Oscillator

		' Source is Close by default; Calculate reads the chosen series through FieldSource.
		Source = SourceTypes.Close

		Dim PARM_PERIOD As New Parameter("Periods", 7, 65500, 1, 1)
		Parameters.Add(PARM_PERIOD)

		Dim LNS_VHF As New LineSerie(VHF_STRING, Drawing.Color.BurlyWood)
		LineSeries.Add(LNS_VHF)

		LineSize = Technical.LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "The Vertical Horizontal Filter (VHF) identifies whether a market is in a trending OrElse choppy movement phase."
		UsingPRSTFEX = True
	End Sub

	''' <summary>
	''' Calculates the technical indicator.
	''' </summary>
	Public Overrides Sub Calculate()
		On Error GoTo ErrHandler

		Dim LastPrice As Double
		Dim Temp As Double
		Dim NetChange As Double
		Dim Minimum As Double
		Dim Maximum As Double
		Dim PriorPrice As Double
		Dim FieldOutputName As String

		If FieldResult Is Nothing Then
			FieldOutputName = VHF_STRING
		Else
			FieldOutputName = FieldResult.Fieldname
		End If

		'-------------------------------------------------------------------'
		Dim Database As Database = Db
		Dim SourceField As Field = FieldSource
		Dim Period As Single = Parameters(0).Value
		Dim RecordStart As Integer = GetStartRecord(SourceField)
		Dim RecordResult As Double = 0
		LineSeries(0).DisplayName = String.Format(".{0} {1}", VHF_STRING, getOptionalString)
		'-------------------------------------------------------------------'

		'-----------------------------------------------------
		' VERTICAL HORIZONTAL FILTER CALCULATIONS
		'-----------------------------------------------------
		Dim RecordCount As Integer = Database.GetRecordCount
		Dim i, k As Integer
		' Output begins Period records after the start index because each value reads back to i −
		' Period. Example: a start of 0 and Period 7 give RecordEnd 7, so the first window reads
		' indices 7 down to 1 and their priors down to 0.
		Dim RecordEnd As Integer = RecordStart + Period
		Dim FieldVHF As Field = Nothing
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldOutputName) _
		 AndAlso CalculateFields(FieldOutputName) IsNot Nothing Then

			FieldVHF = CalculateFields(FieldOutputName)
			If RecordCount <> FieldVHF.Items.Count Then
				FieldVHF.Items.Add(Technical.NULL_VALUE)
			End If
			RecordEnd = RecordCount - 1
		Else
			FieldVHF = New Field(FieldOutputName, RecordCount)
		End If

		Database.SetPosition(RecordEnd)
		For i = RecordEnd To RecordCount - 1

			'-----------------------------------------------------
			' DETERMINING MAXIMUM AND MINIMUM PRICES
			' DURING THE PERIOD
			'-----------------------------------------------------
			Minimum = 0
			' Despite the names, LastPrice tracks the lowest value in the window and Minimum the
			' highest. Minimum starts at 0 and LastPrice at the current value. Because of the
			' ElseIf, a value that lowers LastPrice is not also tested against Minimum.
			LastPrice = SourceField.GetValue(i)
			For k = 0 To Period - 1
				Temp = SourceField.GetValue(i - k)

				If Temp < LastPrice Then
					LastPrice = Temp
				ElseIf Temp > Minimum Then
					Minimum = Temp
				End If
				Database.MoveNext()
			Next k

			'-----------------------------------------------------
			' DETERMINING THE ABSOLUTE SUM
			'-----------------------------------------------------
			NetChange = 0
			' NetChange sums the absolute one-step changes across the window, the path length the
			' price travelled.
			For k = 0 To Period - 1
				Temp = SourceField.GetValue(i - k)
				PriorPrice = SourceField.GetValue(i - k - 1)

				NetChange = NetChange + Math.Abs(Temp - PriorPrice)
			Next k

			'-----------------------------------------------------
			' CALCULATING VERTICAL HORIZONTAL FILTER
			'-----------------------------------------------------
			Maximum = Math.Abs(Minimum - LastPrice)

			' Maximum is the window's high-low range, and VHF is that range over the path length.
			' Example: closes 10, 11, 10, 12 with Period 3 at the last index give a range of 12 −
			' 10 = 2 and a path of 2 + 1 + 1 = 4, so VHF is 0.5. When NetChange is 0, RecordResult
			' keeps the previous pass's value, or its initial 0.
			If NetChange <> 0 Then
				RecordResult = Maximum / NetChange
			End If

			If Not Me.IsNotNullResult AndAlso RecordResult <> Technical.NULL_VALUE Then
				Me.IsNotNullResult = True
			End If

			FieldVHF.SetValue(i, RecordResult)
		Next

		'------------------------------------------------------------------------
		If Result IsNot Nothing Then
			Result.Dispose()
		End If
		Dim MyRecordset As New Recordset
		MyRecordset.AddField(FieldVHF)
		If CalculateFields.ContainsKey(FieldVHF.Fieldname) Then
			CalculateFields(FieldVHF.Fieldname) = FieldVHF
		Else
			CalculateFields.Add(FieldVHF.Fieldname, FieldVHF)
		End If
		Result = MyRecordset
		Return

ErrHandler:
		Err.Raise(1105, "Oscillator.VerticalHorizontalFilter.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' Volume Oscillator shows a spread of two different moving average volumes over a specified period of time.
''' It illustrates a momentum in the volume activity in the price trend to help to confirm a trend.
''' </summary>
Public Class TechnicalVOLO
	Inherits Technical

	''' <summary>
	''' Volume Oscillator Symbol
	''' </summary>
	Public Const VOLO_STRING As String = "VOLO"

	''' <summary>
	''' Creates instane of class TechnicalVOLO
	''' </summary>
	Sub New()
		Name = "Volume  Oscillator"
		Symbol = VOLO_STRING
		Group = GroupTypes.Oscillator

		' MAType is used for both volume averages below.
		MAType = MATypes.Simple

		' The parameters are Short Term 1, Long Term 25 and Point 2, read as Parameters(0) to
		' Parameters(2). Point selects the form of the output in Calculate.
		Dim PARM_SHORT As New Parameter("Short Term", 1, 65500, 1, 1)
		Parameters.Add(PARM_SHORT)
		Dim PARM_LONG As New Parameter("Long Term", 25, 65500, 1, 1)
		Parameters.Add(PARM_LONG)
		Dim PARM_POINT As New Parameter("Point", 2, 2, 1, 1)
		Parameters.Add(PARM_POINT)

		Dim LNS_VOLO As New LineSerie(VOLO_STRING, Drawing.Color.BurlyWood)
		LineSeries.Add(LNS_VOLO)

		LineSize = Technical.LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "The Volume Oscillator shows a spread of two different moving averages of volume over a specified period of time."
		UsingPRSTFEX = True
	End Sub

	''' <summary>
	''' Calculates the technical indicator.
	''' </summary>
	Public Overrides Sub Calculate()
		Dim VolumeOsc As Double
		Dim Value1 As Double
		Dim Value2 As Double
		' These two recordsets are replaced by the averages' results before they are read.
		Dim VolumeData1 As New Recordset
		Dim VolumeData2 As New Recordset
		On Error GoTo ErrHandler

		Dim FieldOutputName As String

		If FieldResult Is Nothing Then
			FieldOutputName = VOLO_STRING
		Else
			FieldOutputName = FieldResult.Fieldname
		End If

		'-------------------------------------------------------------------'
		Dim Database As Database = Db
		Dim ShortTerm As Single = Parameters(0).Value
		Dim LongTerm As Single = Parameters(1).Value
		Dim Point As Single = Parameters(2).Value
		' The volume series is fetched directly, independent of the Source setting.
		Dim VolumeField As Field = GetFieldSource(Technical.SourceTypes.Volume)
		LineSeries(0).DisplayName = String.Format(".{0} {1}", VOLO_STRING, getOptionalString)
		'-------------------------------------------------------------------'

		'-----------------------------------------------------
		' VOLUME MOVING AVERAGE - 1
		'-----------------------------------------------------
		Dim RecordCount As Integer = Database.GetRecordCount
		Dim myMoving As Technical
		' Moving1 averages volume over ShortTerm into MA1, and Moving2 averages it over LongTerm
		' into MA2. Both read raw volume, so neither depends on the other. Partial mode re-points
		' each at the volume field and advances it.
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("Moving1") Then
			myMoving = CalculateTechnicals("Moving1")
			myMoving.CalculateMode = CalculationModes.PartialRecords
			myMoving.CustomFieldSource = VolumeField
			myMoving.Calculate()
		Else
			myMoving = GetMovingTechnical(MAType, Database, VolumeField, ShortTerm, 0.65, New Field("MA1", RecordCount), 0D, CalculationModes.AllRecords, False, False, 0)
			If CalculateTechnicals.ContainsKey("Moving1") Then
				CalculateTechnicals("Moving1") = myMoving
			Else
				CalculateTechnicals.Add("Moving1", myMoving)
			End If
		End If

		VolumeData1 = myMoving.Result

		'-----------------------------------------------------
		' VOLUME MOVING AVERAGE - 2
		'-----------------------------------------------------
		Dim myMoving2 As Technical
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("Moving2") Then
			myMoving2 = CalculateTechnicals("Moving2")
			myMoving2.CalculateMode = CalculationModes.PartialRecords
			myMoving2.CustomFieldSource = VolumeField
			myMoving2.Calculate()
		Else
			myMoving2 = GetMovingTechnical(MAType, Database, VolumeField, LongTerm, 0.65, New Field("MA2", RecordCount), 0D, CalculationModes.AllRecords, False, False, 0)
			If CalculateTechnicals.ContainsKey("Moving2") Then
				CalculateTechnicals("Moving2") = myMoving2
			Else
				CalculateTechnicals.Add("Moving2", myMoving2)
			End If
		End If
		VolumeData2 = myMoving2.Result

		'-----------------------------------------------------
		' VOLUME OSCILLATOR CALCULATIONS
		'-----------------------------------------------------
		Dim i As Integer
		' RecordStart is the longer length minus one, 25 − 1 = 24 with the defaults: the first
		' index where both averages have a full window.
		Dim RecordStart As Integer = LongTerm - 1
		If ShortTerm > RecordStart Then
			RecordStart = ShortTerm - 1
		End If


		Dim myField As Field = Nothing
		If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldOutputName) _
		 AndAlso CalculateFields(FieldOutputName) IsNot Nothing Then

			myField = CalculateFields(FieldOutputName)
			If RecordCount <> myField.Items.Count Then
				myField.Items.Add(Technical.NULL_VALUE)
			End If
			RecordStart = RecordCount - 1
		Else
			myField = New Field(FieldOutputName, RecordCount)
		End If

		For i = RecordStart To RecordCount - 1
			Value1 = VolumeData1.GetField("MA1").GetValue(i)
			Value2 = VolumeData2.GetField("MA2").GetValue(i)

			' A NULL_VALUE from either average is counted as 0.
			If Value1 = Technical.NULL_VALUE Then
				Value1 = 0
			End If
			If Value2 = Technical.NULL_VALUE Then
				Value2 = 0
			End If

			' Point 1 gives the plain difference of the averages. Point 2 gives it as a percent of
			' the long average: 1200 and 1000 give 20. If Point is 2 and Value2 is not above 0, or
			' Point is neither value, VolumeOsc keeps the previous pass's value, initially 0.
			If Point = 1 Then
				VolumeOsc = Value1 - Value2
			ElseIf Point = 2 Then
				If Value2 > 0 Then
					VolumeOsc = (Value1 - Value2) / Value2 * 100
				End If
			End If

			If Not Me.IsNotNullResult AndAlso VolumeOsc <> Technical.NULL_VALUE Then
				Me.IsNotNullResult = True
			End If

			myField.SetValue(i, VolumeOsc)
			' The cursor is advanced in step with i, though values are read by index.
			Database.MoveNext()
		Next

		'------------------------------------------------------------------------
		If Result IsNot Nothing Then
			Result.Dispose()
		End If
		Dim RecordResult As New Recordset
		RecordResult.AddField(myField)
		If CalculateFields.ContainsKey(myField.Fieldname) Then
			CalculateFields(myField.Fieldname) = myField
		Else
			CalculateFields.Add(myField.Fieldname, myField)
		End If
		Result = RecordResult
		Return

ErrHandler:
		Err.Raise(1105, "Oscillator.VolumeOscillator.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class
