' Holds four index-style chart indicators built on Technical: stochastic momentum, swing index,
' trade volume and RSI. Each constructor registers its name, symbol, parameters and line series,
' and each Calculate reads its Parameters, moves the shared Db cursor over price fields, writes
' values into Fields sized to the record count, places them in a new Recordset assigned to Result
' and returns the cursor to the first record. The stochastic momentum class builds on other
' Technical objects (HHV, LLV and moving averages). It gives each one Db, a period, a source field
' and a result name, calls Calculate, and reads its Result by that name. Errors raised after On
' Error are turned into error 1105.
Option Strict On

Public Class TechnicalSTOM
	Inherits Technical

	''' <summary>
	''' The same strings name both the line series and the result fields, so series and data share
	''' one name.
	''' </summary>
	Public Const STOM_K_STRING As String = "STOM.%K"
	Public Const STOM_D_STRING As String = "STOM.%D"

	Public Sub New()
		Name = "Stochastic Momentum"
		Symbol = "STOM"
		Group = GroupTypes.Index
		MAType = MATypes.Simple
		MAType2 = MATypes.Simple
		' Calculate reads these back by index, so the order of Add matters: 0 is %K periods, 1 is
		' %K smoothing, 2 is double smoothing and 3 is %D periods.
		Dim P As Parameter = New Parameter("%K Periods", 5.0F, 65500, 1.0F, 1.0F)
		Parameters.Add(P)
		P = New Parameter("%K Smoothing", 3.0F, 65500, 1.0F, 1.0F)
		Parameters.Add(P)
		P = New Parameter("%K Dbl Smoothing", 3.0F, 65500, 1.0F, 1.0F)
		Parameters.Add(P)
		P = New Parameter("%D Periods", 3.0F, 120, 1.0F, 1.0F)
		Parameters.Add(P)
		Dim S As LineSerie = New LineSerie(STOM_K_STRING, System.Drawing.Color.BurlyWood)
		LineSeries.Add(S)
		S = New LineSerie(STOM_D_STRING, System.Drawing.Color.Red)
		LineSeries.Add(S)
		LineSize = LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "The Stochastic Momentum Index, developed by William Blau, first appeared in the January 1993 issue of Stocks & Commodities magazine. This indicator plots the closeness relative to the midpoint of the recent high/low range."
	End Sub

	''' <summary>
	''' The result is 100 times the smoothed distance of the close from the high/low midpoint,
	''' divided by half the smoothed high/low range. Unsmoothed example: high 12, low 8 and close 11
	''' give a range of 4 and a distance of 1, so the value is 100 * 1 / 2 = 50.
	''' </summary>
	Public Overrides Sub Calculate()

		Dim HighestHigh, LowestLow As Field
		Dim HHLL, ClmH, PER_K, PER_D As Field
		Dim HHV_Impl As TechnicalHHV
		Dim LLV_Impl As TechnicalLLV
		Dim Db As Database = Me.Db
		Dim Rs As Recordset = Me.Rs
		Dim PeriodK As Single = Parameters(0).Value
		Dim SmtK As Single = Parameters(1).Value
		Dim SmtDouble As Single = Parameters(2).Value
		Dim PeriodD As Single = Parameters(3).Value
		Dim colName_STOM_K, colName_STOM_D As String
		Dim hm As Double
		Dim lc As Recordset = Nothing
		Dim lastpos As Integer

		ClmH = New Field
		HHLL = New Field
		PER_K = New Field
		PER_D = New Field
		HHV_Impl = New TechnicalHHV
		LLV_Impl = New TechnicalLLV

		colName_STOM_K = STOM_K_STRING
		colName_STOM_D = STOM_D_STRING

		' The default of 5 becomes 4. HHV and LLV receive this reduced value, and the final loop
		' at the %K step starts at record PeriodK + 1, which is record 5.
		PeriodK = PeriodK - 1 ' adjust period
		lastpos = Db.getRecordCount
		' Fields are sized to the record count, and every loop below addresses them from 1 to
		' lastpos.
		PER_K.initialize(lastpos, colName_STOM_K)

		' Errors raised before this line reach the caller unchanged; after it, they are replaced
		' by error 1105.
		On Error GoTo ErrorHandler

		' HHV and LLV work on the same Db, and their result names are fixed so the fields can be
		' fetched by name just below.
		HHV_Impl.Db = Db
		HHV_Impl.FieldNameResult = "HHV"
		HHV_Impl.Parameters(0).Value = PeriodK
		HHV_Impl.Calculate()

		LLV_Impl.Db = Db
		LLV_Impl.FieldNameResult = "LLV"
		LLV_Impl.Parameters(0).Value = PeriodK
		LLV_Impl.Calculate()

		'Get fields
		HighestHigh = HHV_Impl.Result.getField("HHV")
		LowestLow = LLV_Impl.Result.getField("LLV")

		HHLL.initialize(lastpos, "HHLL")
		'Initialize Highest minus Lowest spread
		Dim i As Integer
		Dim temp As Double
		For i = 1 To lastpos
			' A bar where either extreme is still NULL_VALUE gets no range value, so the early
			' bars of the window stay unset.
			If HighestHigh.getValue(i) <> Technical.NULL_VALUE And LowestLow.getValue(i) <> Technical.NULL_VALUE Then
				temp = HighestHigh.getValue(i) - LowestLow.getValue(i)
				HHLL.setValue(i, temp)
			End If
		Next i

		ClmH.initialize(lastpos, "CHHLL")

		' Initialize Close minus avg. Highest and Lowest
		For i = 1 To lastpos
			If HighestHigh.getValue(i) <> Technical.NULL_VALUE And LowestLow.getValue(i) <> Technical.NULL_VALUE Then
				' Using the example high 12, low 8, close 11: 11 - 0.5 * (12 + 8) = 1.
				temp = Rs.getValue("Close", i) - 0.5 * (HighestHigh.getValue(i) + LowestLow.getValue(i))
				ClmH.setValue(i, temp)
			End If
		Next i

		Dim TechImpl As Technical = Nothing
		' A smoothing period of 1 or less skips the pass and keeps the raw series. This pass
		' creates the averager through its own Select, with the same type mapping as
		' NewMovingAverage.
		If SmtK > 1 Then
			Select Case MAType
				Case MATypes.Simple
					TechImpl = New TechnicalSMAV
				Case MATypes.Exponential
					TechImpl = New TechnicalEMAV
				Case MATypes.TimeSeries
					TechImpl = New TechnicalTSMAV
				Case MATypes.Triangular
					TechImpl = New TechnicalTAMAV
				Case MATypes.Variable
					TechImpl = New TechnicalVMAV
				Case MATypes.Weighted
					TechImpl = New TechnicalWMAV
				Case MATypes.VIDYA
					TechImpl = New TechnicalVIDYA
				Case MATypes.Modified
					TechImpl = New TechnicalMMAV
			End Select
			' This object is reused by the later smoothing passes of the distance and the range,
			' and each pass swaps in a new source and period.
			TechImpl.Db = Me.Db
			' Smooth close minus midpoint values by SmtK to get smoothed version of CHHLL
			TechImpl.CustomFieldSource = ClmH
			TechImpl.Parameters(0).Value = SmtK
			TechImpl.FieldNameResult = "CHHLL"
			TechImpl.Calculate()
			lc = TechImpl.Result
			' ClmH now refers to the smoothed field rather than the raw one.
			ClmH = lc.getField("CHHLL")
		End If

		' This second pass smooths the already smoothed distance. With the defaults of 3 and 3,
		' two 3-period averages are applied in a row.
		If SmtDouble > 1 Then
			' Smooth smoothed version of CHHLL by SmtDouble
			Select Case MAType
				Case MATypes.Simple
				Case MATypes.Exponential
				Case MATypes.TimeSeries
				Case MATypes.Triangular
				Case MATypes.Variable
				Case MATypes.Weighted
				Case MATypes.VIDYA
				Case MATypes.Modified
			End Select
			' The object exists only if the first pass ran, so it is created here when SmtK was 1
			' or less.
			If TechImpl Is Nothing Then
				TechImpl = NewMovingAverage(MAType)
				TechImpl.Db = Me.Db
				TechImpl.FieldNameResult = "CHHLL"
			End If
			TechImpl.CustomFieldSource = ClmH
			TechImpl.Parameters(0).Value = SmtDouble
			' FieldNameResult is CHHLL, from the first pass or as set above, which is why the
			' result is looked up under that name.
			TechImpl.Calculate()
			lc = TechImpl.Result
			ClmH = lc.getField("CHHLL")
		End If

		' The range goes through the same sequence of passes as the distance, so numerator and
		' denominator are smoothed alike. The averager is reused, and its result name is reset to
		' HHLL for the lookup.
		If SmtK > 1 Then
			Select Case MAType
				Case MATypes.Simple
				Case MATypes.Exponential
				Case MATypes.TimeSeries
				Case MATypes.Triangular
				Case MATypes.Variable
				Case MATypes.Weighted
				Case MATypes.VIDYA
				Case MATypes.Modified
			End Select
			TechImpl.CustomFieldSource = HHLL
			TechImpl.Parameters(0).Value = SmtK
			TechImpl.FieldNameResult = "HHLL"
			TechImpl.Calculate()
			lc = TechImpl.Result
			HHLL = lc.getField("HHLL")
		End If

		' Reaching this block with SmtDouble > 1 means the object was already created in one of
		' the distance passes.
		If SmtDouble > 1 Then
			Select Case MAType
				Case MATypes.Simple
				Case MATypes.Exponential
				Case MATypes.TimeSeries
				Case MATypes.Triangular
				Case MATypes.Variable
				Case MATypes.Weighted
				Case MATypes.VIDYA
				Case MATypes.Modified
			End Select
			TechImpl.CustomFieldSource = HHLL
			TechImpl.Parameters(0).Value = SmtDouble
			TechImpl.FieldNameResult = "HHLL"
			TechImpl.Calculate()
			lc = TechImpl.Result
			HHLL = lc.getField("HHLL")
		End If

		' hm is half the range, so the ratio measures distance in half-ranges. Example: distance 1
		' and range 4 give hm 2 and a value of 50. A zero range writes 0 instead of dividing.
		For i = CInt(PeriodK + 1) To lastpos
			If HHLL.getValue(i) <> Technical.NULL_VALUE Then
				hm = 0.5 * HHLL.getValue(i)
				If hm <> 0 Then
					temp = 100.0# * (ClmH.getValue(i) / hm)
				Else
					temp = 0.0#
				End If
				PER_K.setValue(i, temp)
			End If
		Next i

		' %D is a moving average of %K using MAType2. A new object is created, so the type used
		' for %K smoothing does not carry over.
		If PeriodD > 1 Then
			Select Case MAType2
				Case MATypes.Simple
				Case MATypes.Exponential
				Case MATypes.TimeSeries
				Case MATypes.Triangular
				Case MATypes.Variable
				Case MATypes.Weighted
				Case MATypes.VIDYA
				Case MATypes.Modified
			End Select
			TechImpl = NewMovingAverage(MAType2)
			TechImpl.Db = Me.Db

			TechImpl.CustomFieldSource = PER_K
			TechImpl.Parameters(0).Value = PeriodD
			TechImpl.FieldNameResult = colName_STOM_D
			TechImpl.Calculate()
			lc = TechImpl.Result
			PER_D = lc.getField(colName_STOM_D)
		End If


		' Each Calculate moves the shared cursor back to the first record before it returns.
		Db.MoveFirst()

		' The result holds %K first and %D second, under the names fixed by the constants.
		Dim ResultRS As New Recordset
		ResultRS.addField(PER_K)
		ResultRS.addField(PER_D)
		Me.Result = ResultRS
		Exit Sub

ErrorHandler:
		' The fixed message replaces the original error's details.
		Err.Raise(1105, "Index.StochasticMomentumIndex.UnexpectedError", "An unexpected error has occured")
	End Sub

	''' <summary>
	''' Maps an averaging type to a new instance and returns Nothing for any value not listed.
	''' </summary>
	Private Function NewMovingAverage(ByVal kind As MATypes) As Technical
		Select Case kind
			Case MATypes.Simple
				Return New TechnicalSMAV
			Case MATypes.Exponential
				Return New TechnicalEMAV
			Case MATypes.TimeSeries
				Return New TechnicalTSMAV
			Case MATypes.Triangular
				Return New TechnicalTAMAV
			Case MATypes.Variable
				Return New TechnicalVMAV
			Case MATypes.Weighted
				Return New TechnicalWMAV
			Case MATypes.VIDYA
				Return New TechnicalVIDYA
			Case MATypes.Modified
				Return New TechnicalMMAV
		End Select
		Return Nothing
	End Function
End Class

Public Class TechnicalSWG
	Inherits Technical

	Public Const SWG_STRING As String = "SWG"

	Public Sub New()
		Name = "Swing Index"
		Symbol = SWG_STRING
		Group = GroupTypes.Index
		' Calculate reads this value as nPeriods and divides by it.
		Dim P As Parameter = New Parameter("Limit Move Value", 14.0F, 30000, 0.05F, 0.05F)
		Parameters.Add(P)
		Dim S As LineSerie = New LineSerie(SWG_STRING, System.Drawing.Color.BurlyWood)
		LineSeries.Add(S)
		LineSize = LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "The Swing Index (Wilder) is a popular indicator that shows comparative price strength within a single security by comparing the current open, high, low and close prices with previous prices."
	End Sub

	Public Overrides Sub Calculate()
		Dim Db As Database = Me.Db
		Dim RField_SWG As New Field
		Dim nRecords As Integer
		Dim nPeriods, R, SI As Double
		Dim O2, O1, H2, H1, L2, L1, C2, C1 As Double
		Dim r2 As Integer
		Dim s As String  'temporary string that contains this calculated row name
		Dim RS As New Recordset
		Dim Rs1 As Recordset = Me.Rs
		Dim StartLocation As Integer

		' The output field takes the symbol as its name unless the caller has set FieldNameResult.
		If FieldNameResult.Length = 0 Then
			s = SWG_STRING
		Else
			s = FieldNameResult
		End If

		' Set local variables
		nPeriods = Parameters(0).Value

		nRecords = Db.getRecordCount
		If nPeriods < 0 Then
			' Raised before On Error, so the caller sees code 1108 rather than 1105.
			Err.Raise(1108, "Index.SwingIndex", "Invalid LimitMoveValue")
		End If
		RField_SWG.initialize(nRecords, s)

		On Error GoTo ErrorHandler

		' Set Database pointer to Start of Record
		StartLocation = 2
		' Each bar is compared with the one before it, so work starts at record 2 and record 1
		' gets no value. MoveNext at the end of each pass keeps the cursor in step with r2.
		Db.setPosition(StartLocation)

		'Process Data
		For r2 = 2 To nRecords
			O1 = Rs1.getField("Open").getValue(Db.getPosition - 1)
			O2 = Rs1.getField("Open").getValue(Db.getPosition)
			H1 = Rs1.getField("High").getValue(Db.getPosition - 1)
			H2 = Rs1.getField("High").getValue(Db.getPosition)
			L1 = Rs1.getField("Low").getValue(Db.getPosition - 1)
			L2 = Rs1.getField("Low").getValue(Db.getPosition)
			C1 = Rs1.getField("Close").getValue(Db.getPosition - 1)
			C2 = Rs1.getField("Close").getValue(Db.getPosition)

			' R is the larger of the current high's and the current low's distance from the prior
			' close.
			R = maxVal(Math.Abs(H2 - C1), Math.Abs(L2 - C1))

			Dim HiSTC, LoSTC, HiSTL As Double
			HiSTC = Math.Abs(H2 - C1)
			LoSTC = Math.Abs(L2 - C1)
			HiSTL = H2 - L2
			' SI is built from whichever of the three spans is largest. Example: prior open 9,
			' prior close 10, high 13, low 9 give spans of 3, 1 and 4, so the third branch yields
			' 4 + 0.25 = 4.25.
			If HiSTC > LoSTC And HiSTC > HiSTL Then
				SI = (Math.Abs(H2 - C1) - 0.5 * Math.Abs(L2 - C1) + 0.25 * Math.Abs(C1 - O1))
			ElseIf LoSTC > HiSTC And LoSTC > HiSTL Then
				SI = (Math.Abs(L2 - C1) - 0.5 * Math.Abs(H2 - C1) + 0.25 * Math.Abs(C1 - O1))
			ElseIf HiSTL > HiSTC And HiSTL > LoSTC Then
				SI = (Math.Abs(H2 - L2) + 0.25 * Math.Abs(C1 - O1))
			End If

			Dim temp As Double
			' A prior bar whose close equals its open, a zero SI * R, or a zero limit gives 0.
			' Otherwise the operators run left to right: divide by SI, multiply by R, then divide
			' by the limit. Continuing the example with close 12, open 10 and limit 14: 50 * 3.25
			' / 4.25 * 3 / 14 ≈ 8.19.
			If C1 - O1 = 0.0# Or SI * R = 0.0# Or nPeriods = 0 Then temp = 0.0# Else temp = 50.0# * ((C2 - C1) + 0.5 * (C2 - O2) + 0.25 * (C1 - O1)) / SI * R / nPeriods
			RField_SWG.setValue(Db.getPosition, temp)
			Db.MoveNext()
		Next r2

		' Add field to recordset
		Db.MoveFirst()
		RS.addField(RField_SWG)
		Me.Result = RS
		Exit Sub

ErrorHandler:
		Err.Raise(1105, "Index.SwingIndex.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

Public Class TechnicalTV
	Inherits Technical

	Public Const TV_STRING As String = "TV"

	Public Sub New()
		Name = "Trade Volume"
		Symbol = TV_STRING
		Group = GroupTypes.Index
		' The close is the default source compared bar to bar; volume is fetched separately below.
		Source = SourceTypes.Close
		Dim P As Parameter = New Parameter("Minimum Tick Value", 0.1F, 99, 1.0F, 0.1F)
		Parameters.Add(P)
		Dim S As LineSerie = New LineSerie(TV_STRING, System.Drawing.Color.AliceBlue)
		LineSeries.Add(S)
		LineSize = LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "The Trade Volume index shows whether a security is being accumulated or distribute (similar to the Accumulation/Distribution index)."
	End Sub

	Public Overrides Sub Calculate()
		Dim s As String  'temporary string that contains this calculated row name

		If FieldNameResult.Length = 0 Then
			s = TV_STRING
		Else
			s = FieldNameResult
		End If

		Dim Db As Database = Me.Db
		Dim RField_TV As New Field
		Dim MinimumTickValue As Single
		Dim nRecords, j As Integer
		Dim Sign, Trade As Integer
		Dim diff, OBV As Double
		Dim RS As New Recordset
		Dim FieldSource As Field = Me.FieldSource

		Dim FieldVolume As Field = GetFieldSource(SourceTypes.Volume)
		Dim StartRecord, EndRecord As Integer

		' Set local variables
		MinimumTickValue = Parameters(0).Value

		nRecords = Db.getRecordCount
		If MinimumTickValue < 0 Then
			' Raised before On Error, so the caller sees code 1107.
			Err.Raise(1107, "Index.TradeVolumeIndex", "Invalid MinTickValue")
		End If
		RField_TV.initialize(nRecords, s)

		On Error GoTo ErrorHandler

		' Determine Start of Record based on # of missing values and # of Parameters
		StartRecord = GetStartRecord(FieldSource)
		' Each step takes the difference with the previous bar, so output starts one record after
		' the first valid source record.
		EndRecord = Convert.ToInt32(StartRecord + 1)

		' Set Database pointer to Start of Record
		Db.setPosition(EndRecord)

		'Process Data
		For j = EndRecord To nRecords
			'Set OBV directional reference point
			diff = (FieldSource.getValue(Db.getPosition)) - (FieldSource.getValue(Db.getPosition - 1))
			' A move beyond the tick value sets the direction. A move within plus or minus the
			' tick keeps the previous direction held in Trade, which starts at 0. Example with
			' tick 0.1: closes 10 then 10.05 keep Sign at 0, and closes 10.05 then 10.3 set Sign
			' to 1.
			If diff > MinimumTickValue Then ' If closing tick is greater than min tick value then sign = 1
				Sign = 1
			ElseIf diff < -(MinimumTickValue) Then ' If closing tick is less than min tick value then sign = -1
				Sign = -1
			End If
			If diff <= MinimumTickValue And diff >= -(MinimumTickValue) Then Sign = Trade ' if closing tick difference was inside tick value then same direction as yesterday
			'Set Trade Direction reference point for next loop
			Trade = Sign
			'Increment or Decrement OBV based on Directional indicator
			If Sign = 1 Then
				OBV = OBV + FieldVolume.getValue(Db.getPosition)
			ElseIf Sign = -1 Then
				OBV = OBV - FieldVolume.getValue(Db.getPosition)
			ElseIf Sign = 0 Then
				' While no move has exceeded the tick value yet, the total is set to that bar's
				' volume instead of accumulating.
				OBV = FieldVolume.getValue(Db.getPosition)
			End If
			' The running total is written at the cursor position, which advances together with j.
			RField_TV.setValue(Db.getPosition, OBV)
			Db.MoveNext()
		Next j

		' Add field to recordset
		Db.MoveFirst()
		RS.addField(RField_TV)
		Me.Result = RS
		Exit Sub

ErrorHandler:
		Err.Raise(1105, "Index.TradeVolumeIndex.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

Public Class TechnicalRSI
	Inherits Technical

	Public Const RSI_STRING As String = "RSI"

	Public Sub New()
		Name = "Relative Strength Index"
		Symbol = RSI_STRING
		Group = GroupTypes.Index
		Source = SourceTypes.Close
		Dim parm As Parameter = New Parameter("Periods", 14.0F, 65500, 1.0F, 1.0F)
		Parameters.Add(parm)
		Dim serie As LineSerie = New LineSerie(RSI_STRING, System.Drawing.Color.BurlyWood)
		LineSeries.Add(serie)
		LineSize = LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "The RSI (Wilder) is a popular indicator that shows comparative price strength within a single security."
	End Sub

	Public Overrides Sub Calculate()
		Dim AU, AD, gain, loss As Double
		Dim RSI As Field
		Dim av As Field = New Field
		Dim avd As Field = New Field
		Dim fieldName As String

		If FieldNameResult.Length = 0 Then
			fieldName = RSI_STRING
		Else
			fieldName = FieldNameResult
		End If

		Dim db As Database = Me.Db
		Dim PriceMGC1 As Field = FieldSource
		Dim Periods As Single = Parameters(0).Value
		Dim totalNumberRecords As Integer = db.getRecordCount
		Dim iLoc, iRecord As Integer
		Dim rs As New Recordset
		Dim result As Double

		' Periods must lie between 1 and the record count. This check runs before On Error, so
		' code 1101 reaches the caller.
		If Periods < 1 Or Periods > totalNumberRecords Then
			Err.Raise(1101, "Index.RelativeStrengthIndex", "Invalid Periods")
		End If

		RSI = New Field
		'Create fields
		RSI.initialize(totalNumberRecords, fieldName)
		av.initialize(totalNumberRecords, "AU")
		avd.initialize(totalNumberRecords, "AD")

		On Error GoTo ErrorHandler

		'Calculate Initial averages
		Dim startLoc As Integer = GetStartRecord(PriceMGC1)
		Dim startPosition As Integer = Convert.ToInt32(startLoc) + 1

		db.setPosition(startPosition)
		' The seed window sums gains and losses over Periods differences. After the loop,
		' MovePrevious puts the cursor on the last bar of the window. With 14 periods and a start
		' of 1, the differences fall at records 2 to 15 and the seed is written at record 15.
		For iLoc = 1 To CInt(Periods)
			gain = 0
			loss = 0
			If PriceMGC1.getValue(db.getPosition) > PriceMGC1.getValue(db.getPosition - 1) Then
				gain = PriceMGC1.getValue(db.getPosition) - PriceMGC1.getValue(db.getPosition - 1)
				AU += gain
			ElseIf PriceMGC1.getValue(db.getPosition) < PriceMGC1.getValue(db.getPosition - 1) Then
				loss = PriceMGC1.getValue(db.getPosition - 1) - PriceMGC1.getValue(db.getPosition)
				AD += loss
			End If
			db.MoveNext()
		Next iLoc
		db.MovePrevious()

		'Initialize average
		AU = AU / Periods
		av.setValue(db.getPosition, AU)
		AD = AD / Periods
		avd.setValue(db.getPosition, AD)
		' With no losses the ratio becomes 1 and the value 50. With no gains the ratio is 0 and
		' the value 0. Example: AU 1 and AD 0.5 give 100 - 100 / 3 ≈ 66.67.
		If AD = 0 Then AD = AU

		If AU <> 0 Then
			result = AU / AD
		Else
			result = 0#
		End If
		result = 100.0# - (100.0# / (1.0# + result))
		RSI.setValue(db.getPosition, result)

		'Calculate all days.
		startLoc = Convert.ToInt32((startLoc + Periods + 2))
		For iLoc = startLoc To totalNumberRecords + 1
			db.setPosition(Convert.ToInt32(iLoc - Periods))
			AU = 0
			AD = 0
			For iRecord = 1 To CInt(Periods)
				gain = 0
				loss = 0
				If PriceMGC1.getValue(db.getPosition) > PriceMGC1.getValue(db.getPosition - 1) Then
					gain = PriceMGC1.getValue(db.getPosition) - PriceMGC1.getValue(db.getPosition - 1)
					AU += gain
				ElseIf PriceMGC1.getValue(db.getPosition) < PriceMGC1.getValue(db.getPosition - 1) Then
					loss = PriceMGC1.getValue(db.getPosition - 1) - PriceMGC1.getValue(db.getPosition)
					AD += loss
				End If
				db.MoveNext()
			Next iRecord
			db.MovePrevious()
			' The sums from the inner loop are discarded here. gain and loss hold only the last
			' bar's move, because both are reset on every step. They are blended with the previous
			' average: 1 * 13 plus a gain of 0.5, divided by 14, is about 0.964.
			AU = ((av.getValue(db.getPosition - 1)) * (Periods - 1) + gain) / Periods
			AD = ((avd.getValue(db.getPosition - 1)) * (Periods - 1) + loss) / Periods
			av.setValue(db.getPosition, AU)
			avd.setValue(db.getPosition, AD)
			If AD = 0 Then AD = AU

			If AU <> 0 Then
				result = AU / AD
			Else
				result = 0.0#
			End If
			result = 100.0# - (100.0# / (1.0# + result))
			RSI.setValue(db.getPosition, result)
		Next iLoc

		'Add field to recordset
		db.MoveFirst()
		rs.addField(RSI)
		Me.Result = rs
		Exit Sub

ErrorHandler:
		' Any runtime error after the checks surfaces as code 1105 with this fixed text.
		Err.Raise(1105, "Index.RelativeStrenghIndex.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class
