''' <summary>
''' Four simulation technicals that turn an underlying indicator into buy and sell signal fields,
''' each holding the closing price on the bars where a trade opens or closes. TechnicalSIMSSTO and
''' TechnicalSIMWILLR get their indicator from a cached child technical, and in PartialRecords mode
''' they recompute only the last bar. For that they keep their signal fields in CalculateFields and
''' their holding state in CalculateValues under "PrevBuyFlag" and "LastBuyFlag". TechnicalSIMWEMAV
''' and TechnicalSIMWSMAV rebuild every bar on each call from a WMA compared against an EMA or an
''' SMA. Each publishes a Result recordset with the buy field first and the sell field second.
''' </summary>
Public Class TechnicalSIMSSTO
	Inherits Technical

	''' <summary>
	''' These are the field names looked up in the STO result; Calculate renames those fields by
	''' prefixing Symbol, then reads them back under the new names.
	''' </summary>
	Public Const STO_K_STRING As String = "%K"
	Public Const STO_D_STRING As String = "%D"
	''' <summary>
	''' Besides naming the two output fields, these strings are the keys under which the fields are
	''' cached in CalculateFields between partial runs.
	''' </summary>
	Public Const BUY_STRING As String = "SIM_SSTO.Buy"
	Public Const SELL_STRING As String = "SIM_SSTO.Sell"

	Sub New()
		Dim PK As Parameter
		Dim LS As LineSerie

		Me.Name = "Simulate Slow Stochastics Oscillator"
		Me.Symbol = "SIM_SSTO"
		Me.Group = Technical.GroupTypes.Simulate
		Me.MAType = Technical.MATypes.Modified

		' Calculate copies these three parameters by position into parameters 0 to 2 of
		' TechnicalSTO, so their order here must match that technical's order.
		PK = New Parameter("%K Periods", 9, 65500, 1, 1)
		Me.Parameters.Add(PK)
		PK = New Parameter("%K Slowing", 3, 65500, 1, 1)
		Me.Parameters.Add(PK)
		PK = New Parameter("%D Periods", 3, 120, 1, 1)
		Me.Parameters.Add(PK)

		' Buy is added first and sell second, matching BuyFieldIndex 0, SellFieldIndex 1 and the
		' order Calculate adds the fields to ResultRs.
		LS = New LineSerie(Me.BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#002D00"))
		LS.DisplayType = LineSerie.LineSerieTypes.BuySignal

		Me.LineSeries.Add(LS)
		LS = New LineSerie(Me.SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#EE9FFF"))
		LS.DisplayType = LineSerie.LineSerieTypes.SellSignal

		Me.LineSeries.Add(LS)

		Me.LineSize = Technical.LineSizes.Thin
		Me.BuyFieldIndex = 0
		Me.SellFieldIndex = 1
		Me.Simulation = True
		Me.SupportAlert = True
		Me.SupportSimulation = True
		Me.CreateOnDefaultPanel = True
		Me.Description = "Simulate with SSTO indicator.BUY when %K>%D AndAlso SELLwhen %K<%D"
		Me.UsingPRSTFEX = True
	End Sub

	''' <summary>
	''' Produces a buy price when %K crosses up through %D while not holding, and a sell price when
	''' it crosses down while holding. The holding flag is carried between partial calls so that a
	''' new or updated last bar continues from the right state.
	''' </summary>
	Public Overrides Sub Calculate()
		Dim CurrentDb As Database = Me.Db
		Dim BuyFlag As Boolean
		Dim T As Technical = Nothing
		Dim BuySimField, SellSimField As Field
		Dim FieldK, FieldD As Field
		Dim ResultRs As Recordset
		Dim FIRST_CALCULATED_INDEX As Integer
		Dim BuystringField, SellstringField As String
		Dim Index, RecordCount As Integer
		Dim TmpTechnical As Technical
		Dim PriceRs As Recordset

		Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", Me.BUY_STRING, Me.getOptionalString())
		Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", Me.SELL_STRING, Me.getOptionalString())

		' An incremental run reuses the STO technical cached by an earlier call and lets it
		' recompute its own last bar against the current Db.
		If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("STO") AndAlso Me.CalculateTechnicals.Item("STO") IsNot Nothing Then
			T = Me.CalculateTechnicals.Item("STO")
			T.CalculateMode = Technical.CalculationModes.PartialRecords
			T.Db = Me.Db
			T.Calculate()
		Else
			' A full run, or a partial run with no cached STO yet, builds a fresh STO from this
			' technical's parameters and MA type. It then caches it under "STO", disposing any
			' technical it replaces.
			T = New TechnicalSTO
			TmpTechnical = T
			TmpTechnical.Db = CurrentDb
			TmpTechnical.Parameters(0).Value = Me.Parameters(0).Value
			TmpTechnical.Parameters(1).Value = Me.Parameters(1).Value
			TmpTechnical.Parameters(2).Value = Me.Parameters(2).Value
			TmpTechnical.MAType = Me.MAType
			TmpTechnical.Calculate()

			If Me.CalculateTechnicals.ContainsKey("STO") Then
				If Me.CalculateTechnicals.Item("STO") IsNot Nothing Then Me.CalculateTechnicals.Item("STO").Dispose()
				Me.CalculateTechnicals.Item("STO") = T
			Else
				Me.CalculateTechnicals.Add("STO", T)
			End If

			TmpTechnical = Nothing
		End If

		With T
			' The flag is only raised here, never cleared, so a true value left from an earlier
			' call stays true.
			If .IsNotNullResult = True Then
				Me.IsNotNullResult = True
			End If

			.Result.GetField(Me.STO_K_STRING).SetName(Me.Symbol & Me.STO_K_STRING)
			.Result.GetField(Me.STO_D_STRING).SetName(Me.Symbol & Me.STO_D_STRING)

			PriceRs = Me.Rs
			RecordCount = Me.Db.GetRecordCount()
			FieldK = .Result.GetField(Me.Symbol & Me.STO_K_STRING)
			FieldD = .Result.GetField(Me.Symbol & Me.STO_D_STRING)
			BuystringField = Me.BUY_STRING
			SellstringField = Me.SELL_STRING
			BuyFlag = False
			' The loop reads Index - 1, so a full run starts at 1 to keep the previous-bar lookup
			' in range.
			FIRST_CALCULATED_INDEX = 1

			' Flags are stored as -1 for holding and 0 for not holding. They are seeded only once,
			' so later calls keep the state saved by earlier ones.
			If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then Me.CalculateValues.Add("PrevBuyFlag", IIf(BuyFlag, -1, 0))
			If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then Me.CalculateValues.Add("LastBuyFlag", IIf(BuyFlag, -1, 0))

			' A partial run needs the cached field and restores the holding state that applied
			' before the last bar. Without the cached field, a new field is built but
			' FIRST_CALCULATED_INDEX stays 1, so all bars are scanned.
			If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(BuystringField) Then
				BuySimField = Me.CalculateFields.Item(BuystringField)

				' A new bar arrived: with 100 cached items and RecordCount 101, a NULL slot is
				' appended for index 100. The state after the old last bar (LastBuyFlag) becomes
				' the starting state and is also saved as PrevBuyFlag.
				If RecordCount <> BuySimField.Items.Count Then
					BuySimField.Items.Add(Me.NULL_VALUE)
					BuyFlag = IIf(Me.CalculateValues.Item("LastBuyFlag") = 0, False, True)
					Me.CalculateValues.Item("PrevBuyFlag") = Me.CalculateValues("LastBuyFlag")
				Else
					' Same bar count means the last bar was updated. Its old signal is cleared and
					' the state before that bar (PrevBuyFlag) is restored, so a signal is not
					' counted twice.
					BuyFlag = IIf(Me.CalculateValues.Item("PrevBuyFlag") = 0, False, True)
					BuySimField.Items(RecordCount - 1) = Me.NULL_VALUE
				End If

				' Only the last bar is evaluated; with RecordCount 101 the loop runs once, for
				' index 100.
				FIRST_CALCULATED_INDEX = RecordCount - 1
			Else
				BuySimField = New Field(BuystringField, RecordCount)
			End If

			If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(SellstringField) Then
				SellSimField = Me.CalculateFields.Item(SellstringField)

				If RecordCount <> SellSimField.Items.Count Then
					SellSimField.Items.Add(Me.NULL_VALUE)
				Else
					SellSimField.Items(RecordCount - 1) = Me.NULL_VALUE
				End If

				FIRST_CALCULATED_INDEX = RecordCount - 1
			Else
				SellSimField = New Field(SellstringField, RecordCount)
			End If

			' When Simulation is off, the loop is skipped and the signal fields are published as
			' they stand.
			If Me.Simulation = True Then
				For Index = FIRST_CALCULATED_INDEX To RecordCount - 1
					' The buy test needs %K below %D on the previous bar, and the sell test needs
					' it above. So on a given bar at most one of the two can fire, even though
					' both are checked.
					If BuyFlag = False AndAlso FieldK.GetValue(Index) >= FieldD.GetValue(Index) AndAlso FieldK.GetValue(Index - 1) < FieldD.GetValue(Index - 1) Then
						BuySimField.SetValue(Index, PriceRs.GetValue("Close", Index))
						BuyFlag = True
					End If

					If BuyFlag AndAlso FieldK.GetValue(Index) <= FieldD.GetValue(Index) AndAlso FieldK.GetValue(Index - 1) > FieldD.GetValue(Index - 1) Then
						SellSimField.SetValue(Index, PriceRs.GetValue("Close", Index))
						BuyFlag = False
					End If

					' PrevBuyFlag holds the state after the next-to-last bar and LastBuyFlag the
					' state after the last bar. These are the two states the partial path above
					' restores from.
					If Index <> (RecordCount - 1) Then
						If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
							Me.CalculateValues.Item("PrevBuyFlag") = IIf(BuyFlag, -1, 0)
						Else
							Me.CalculateValues.Add("PrevBuyFlag", IIf(BuyFlag, -1, 0))
						End If
					Else
						If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
							Me.CalculateValues.Item("LastBuyFlag") = IIf(BuyFlag, -1, 0)
						Else
							Me.CalculateValues.Add("LastBuyFlag", IIf(BuyFlag, -1, 0))
						End If
					End If

					' Advances the database cursor one record per processed bar, stopping once the
					' position reaches the record count.
					If CurrentDb.GetPosition < CurrentDb.GetRecordCount Then CurrentDb.MoveNext()
				Next
			End If

			' The previous result is disposed before being replaced. The cached signal fields are
			' carried in CalculateFields instead, so they survive for the next partial run.
			If Me.Result IsNot Nothing Then
				Me.Result.Dispose()
			End If

			ResultRs = New Recordset()
			ResultRs.AddField(BuySimField)
			ResultRs.AddField(SellSimField)
			' Stores the updated fields so the next PartialRecords call can append to them or
			' overwrite their last item.
			If Me.CalculateFields.ContainsKey(BuystringField) Then
				Me.CalculateFields.Item(BuystringField) = BuySimField
			Else
				Me.CalculateFields.Add(BuystringField, BuySimField)
			End If

			If Me.CalculateFields.ContainsKey(SellstringField) Then
				Me.CalculateFields.Item(SellstringField) = SellSimField
			Else
				Me.CalculateFields.Add(SellstringField, SellSimField)
			End If

			Me.Result = ResultRs
		End With

	End Sub
End Class

''' <summary>
''' Simulates trades from a weighted moving average compared with an exponential moving average,
''' both over the same source field, rebuilding all bars on each call.
''' </summary>
Public Class TechnicalSIMWEMAV
	Inherits Technical

	Public Const BUY_STRING As String = "SIM_WEMAV.Buy"
	Public Const SELL_STRING As String = "SIM_WEMAV.Sell"

	Sub New()
		Dim PK As Parameter
		Dim LS As LineSerie

		Me.Name = "Simulate Weight/Exponential Moving Average"
		Me.Symbol = "SIM_WEMAV"
		Me.Group = Technical.GroupTypes.Simulate
		Me.Source = Technical.SourceTypes.Close

		' Buy Periods feeds the WMA and Sell Periods feeds the EMA.
		PK = New Parameter("Buy Periods", 14, 65500, 1, 1)
		Me.Parameters.Add(PK)
		PK = New Parameter("Sell Periods", 14, 65500, 1, 1)
		Me.Parameters.Add(PK)

		LS = New LineSerie(Me.BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#00AE00"))
		LS.DisplayType = LineSerie.LineSerieTypes.BuySignal

		Me.LineSeries.Add(LS)
		LS = New LineSerie(Me.SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#C10000"))
		LS.DisplayType = LineSerie.LineSerieTypes.SellSignal

		Me.LineSeries.Add(LS)

		Me.LineSize = Technical.LineSizes.Thin
		Me.BuyFieldIndex = 0
		Me.SellFieldIndex = 1
		Me.Simulation = True
		Me.SupportBestCase = -1
		Me.SupportAlert = True
		Me.SupportSimulation = True
		Me.CreateOnDefaultPanel = True
		Me.Description = "The simulate of Weight/Exponential Moving Average. BUY when WMAVBuy > EMAVSell AndAlso SELLwhen WMAVBuy < EMAVSell"
		Me.UsingPRSTFEX = True
	End Sub

	Public Overrides Sub Calculate()
		Dim BuyFlag As Boolean
		Dim CurrentDb As Database
		' Both helper technicals are created per call and disposed at the end; nothing is cached
		' between calls.
		Dim EMAV As New TechnicalEMAV
		Dim FieldEMA, FieldWMA As Field
		Dim PriceRs As Recordset
		Dim RecordCount As Integer
		Dim Signal As Field
		Dim SignalSell As Field
		Dim SkipOneLoop As Boolean
		Dim SourceField As Field
		Dim STARTCALCINDEX As Integer
		Dim WMAV As New TechnicalWMAV

		CurrentDb = Me.Db
		RecordCount = Me.Db.GetRecordCount()
		PriceRs = Me.Rs
		' The signal fields are created fresh for every call, so all bars are evaluated in every
		' mode.
		Signal = New Field(Me.BUY_STRING, RecordCount)
		SignalSell = New Field(Me.SELL_STRING, RecordCount)
		Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", Me.BUY_STRING, Me.getOptionalString())
		Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", Me.SELL_STRING, Me.getOptionalString())
		SourceField = Me.FieldSource
		BuyFlag = False
		' SkipOneLoop is set and cleared together with BuyFlag and is always its opposite, so it
		' acts as a "not holding" flag.
		SkipOneLoop = True

		' The WMA reads the same source field as the EMA, so both series line up bar for bar with
		' RecordCount.
		With WMAV
			.Db = CurrentDb
			.CustomFieldSource = SourceField
			.Parameters(0).Value = Me.Parameters(0).Value
			.Calculate()
		End With

		With EMAV
			.Db = CurrentDb
			.CustomFieldSource = SourceField
			.Parameters(0).Value = Me.Parameters(1).Value
			.Calculate()
		End With

		FieldWMA = WMAV.Result.GetField("WMA")
		FieldEMA = EMAV.Result.GetField("EMA")
		STARTCALCINDEX = 0

		' All three branches yield the larger period minus 1; with 14 and 20, scanning starts at
		' index 19, where both averages have a full window.
		If Me.Parameters(0).Value > Me.Parameters(1).Value Then
			STARTCALCINDEX = Me.Parameters(0).Value - 1
		ElseIf Me.Parameters(0).Value < Me.Parameters(1).Value Then
			STARTCALCINDEX = Me.Parameters(1).Value - 1
		Else
			STARTCALCINDEX = Me.Parameters(0).Value - 1
		End If

		For I As Integer = STARTCALCINDEX To RecordCount - (1)
			' Bars where either average is NULL are skipped without changing the holding state.
			If FieldWMA.GetValue(I) <> Technical.NULL_VALUE AndAlso FieldEMA.GetValue(I) <> Technical.NULL_VALUE Then
				' The test is a level, not a crossing: if the WMA is already above the EMA at the
				' first scanned bar, a buy is recorded there.
				If FieldWMA.GetValue(I) > FieldEMA.GetValue(I) AndAlso SkipOneLoop = True Then
					Signal.SetValue(I, PriceRs.GetValue("Close", I))
					SkipOneLoop = False
					BuyFlag = True
				ElseIf FieldWMA.GetValue(I) < FieldEMA.GetValue(I) Then
					If BuyFlag = True Then
						SignalSell.SetValue(I, PriceRs.GetValue("Close", I))
						SkipOneLoop = True
						BuyFlag = False
					End If
				End If
			End If
		Next

		' Assign Calculate Result
		Me.IsNotNullResult = True

		If Me.Result IsNot Nothing Then
			Me.Result.Dispose()
		End If

		Dim ResultRs As New Recordset()
		ResultRs.AddField(Signal)
		ResultRs.AddField(SignalSell)
		Me.Result = ResultRs

		' The helpers are disposed only after the loop, because FieldWMA and FieldEMA belong to
		' their results.
		WMAV.Dispose()
		EMAV.Dispose()
	End Sub
End Class

''' <summary>
''' Simulates trades on Williams' %R crossing fixed levels, with the same cached-child and
''' partial-recalculation scheme as TechnicalSIMSSTO.
''' </summary>
Public Class TechnicalSIMWILLR
	Inherits Technical

	''' <summary>
	''' The loop reads the WILLR value from the child result under this field name.
	''' </summary>
	Public Const WILLR_STRING As String = "WILLR"
	Public Const WILLR_BUY_STRING As String = "SIM_WILLR.Buy"
	Public Const WILLR_SELL_STRING As String = "SIM_WILLR.Sell"

	Sub New()
		Dim PK As Parameter
		Dim LS As LineSerie

		Me.Name = "Simulate Williams' %R"
		Me.Symbol = "SIM_WILLR"
		Me.Group = Technical.GroupTypes.Simulate

		PK = New Parameter("Periods", 10, 65500, 1, 1)
		Me.Parameters.Add(PK)
		' %Buy and %Sell are the levels B and S compared against the WILLR value; the defaults are
		' -80 and -20.
		PK = New Parameter("%Buy", -80, 100, -100, 1)
		Me.Parameters.Add(PK)
		PK = New Parameter("%Sell", -20, 100, -100, 1)
		Me.Parameters.Add(PK)

		LS = New LineSerie(Me.WILLR_BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#98C9FA"))
		LS.DisplayType = LineSerie.LineSerieTypes.BuySignal

		Me.LineSeries.Add(LS)
		LS = New LineSerie(Me.WILLR_SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#93FF96"))
		LS.DisplayType = LineSerie.LineSerieTypes.SellSignal

		Me.LineSeries.Add(LS)

		Me.LineSize = Technical.LineSizes.Thin
		Me.BuyFieldIndex = 0
		Me.SellFieldIndex = 1
		Me.Simulation = True
		Me.SupportAlert = True
		Me.SupportSimulation = True
		Me.CreateOnDefaultPanel = True
		Me.Description = "Simulate with Williams’ %R indicator.BUY when WILLR <=BuyLevel AndAlso SELLwhen WILLR >=SellLevel"
		Me.UsingPRSTFEX = True
	End Sub

	Public Overrides Sub Calculate()
		' Any runtime error in this method is replaced by error 1105 with a generic message, so
		' the original error details are not passed on.
		On Error GoTo ErrHandling
		Dim BuyFlag As Boolean
		Dim B, S As Single

		Dim Index As Integer
		Dim RecordCount As Integer
		Dim BuySimField, SellSimField As Field
		Dim __Rs As Recordset
		Dim ResultRs As Recordset
		Dim FIRST_CALCULATED_INDEX As Integer
		Dim L_Period As Single
		Dim FieldWR As String
		Dim BuystringField, SellstringField As String
		Dim CurrentDb As Database

		If Me.FieldResult Is Nothing = True Then
			FieldWR = Me.WILLR_STRING
		Else
			FieldWR = Me.FieldResult.Fieldname
		End If

		CurrentDb = Me.Db
		__Rs = Me.Rs
		L_Period = Me.Parameters(0).Value
		B = Me.Parameters(1).Value
		S = Me.Parameters(2).Value
		RecordCount = CurrentDb.GetRecordCount()
		BuystringField = Me.WILLR_BUY_STRING
		SellstringField = Me.WILLR_SELL_STRING

		Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", Me.WILLR_BUY_STRING, Me.getOptionalString())
		Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", Me.WILLR_SELL_STRING, Me.getOptionalString())

		Dim Tw As Technical = Nothing
		Dim TmpTechnical As Technical

		' An incremental run reuses the cached "TWILLR" technical; otherwise a new one is built
		' from the Periods parameter and Source, then cached, disposing any technical it replaces.
		If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TWILLR") Then
			Tw = Me.CalculateTechnicals.Item("TWILLR")
			Tw.CalculateMode = Technical.CalculationModes.PartialRecords
			Tw.Db = Me.Db
			Tw.Calculate()
		Else
			Tw = New TechnicalWILLR
			TmpTechnical = Tw
			TmpTechnical.Db = Me.Db
			TmpTechnical.Source = Me.Source
			TmpTechnical.Parameters(0).Value = L_Period
			TmpTechnical.Calculate()

			If Me.CalculateTechnicals.ContainsKey("TWILLR") Then
				If Me.CalculateTechnicals.Item("TWILLR") IsNot Nothing Then Me.CalculateTechnicals.Item("TWILLR").Dispose()
				Me.CalculateTechnicals.Item("TWILLR") = Tw
			Else
				Me.CalculateTechnicals.Add("TWILLR", Tw)
			End If

			TmpTechnical = Nothing
		End If

		Dim WillrRs As Recordset = Tw.Result
		Dim Tmp As Double
		BuyFlag = False
		' No previous-bar lookup is made, so a full run starts at bar 0.
		FIRST_CALCULATED_INDEX = 0

		If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then Me.CalculateValues.Add("PrevBuyFlag", IIf(BuyFlag, -1, 0))
		If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then Me.CalculateValues.Add("LastBuyFlag", IIf(BuyFlag, -1, 0))

		' The partial restore follows TechnicalSIMSSTO: a grown record count continues from
		' LastBuyFlag, and an equal count restarts the last bar from PrevBuyFlag.
		If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(BuystringField) Then
			BuySimField = Me.CalculateFields.Item(BuystringField)

			If RecordCount <> BuySimField.Items.Count Then
				BuySimField.Items.Add(Me.NULL_VALUE)
				BuyFlag = IIf(Me.CalculateValues.Item("LastBuyFlag") = 0, False, True)
				Me.CalculateValues.Item("PrevBuyFlag") = Me.CalculateValues("LastBuyFlag")
			Else
				BuyFlag = IIf(Me.CalculateValues.Item("PrevBuyFlag") = 0, False, True)
				BuySimField.Items(RecordCount - 1) = Me.NULL_VALUE
			End If

			FIRST_CALCULATED_INDEX = RecordCount - 1
		Else
			BuySimField = New Field(BuystringField, RecordCount)
		End If

		If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(SellstringField) Then
			SellSimField = Me.CalculateFields.Item(SellstringField)

			If RecordCount <> SellSimField.Items.Count Then
				SellSimField.Items.Add(Me.NULL_VALUE)
			Else
				SellSimField.Items(RecordCount - 1) = Me.NULL_VALUE
			End If

			FIRST_CALCULATED_INDEX = RecordCount - 1
		Else
			SellSimField = New Field(SellstringField, RecordCount)
		End If

		' In a partial run with cached fields, this loop covers only the last bar.
		For Index = FIRST_CALCULATED_INDEX To RecordCount - (1)
			Tmp = WillrRs.GetValue(Me.WILLR_STRING, Index)

			If Tmp <> Technical.NULL_VALUE Then
				' With the defaults, a value of -85 (at or below -80) opens a position and a later
				' -15 (at or above -20) closes it. Repeated values past a level add nothing while
				' the state is unchanged.
				If Tmp <= B AndAlso BuyFlag = False Then
					BuyFlag = True
					BuySimField.SetValue(Index, __Rs.GetField("Close").GetValue(Index))
				ElseIf Tmp >= S Then
					If BuyFlag = True Then
						BuyFlag = False
						SellSimField.SetValue(Index, __Rs.GetField("Close").GetValue(Index))
					End If
				End If
			End If

			' The state after each earlier bar goes to PrevBuyFlag and the state after the final
			' bar to LastBuyFlag. This also happens on NULL bars, so the saved state stays
			' current.
			If Index <> (RecordCount - 1) Then
				If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
					Me.CalculateValues.Item("PrevBuyFlag") = IIf(BuyFlag, -1, 0)
				Else
					Me.CalculateValues.Add("PrevBuyFlag", IIf(BuyFlag, -1, 0))
				End If
			Else
				If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
					Me.CalculateValues.Item("LastBuyFlag") = IIf(BuyFlag, -1, 0)
				Else
					Me.CalculateValues.Add("LastBuyFlag", IIf(BuyFlag, -1, 0))
				End If
			End If

		Next
		' Assign Calculate Result
		Me.IsNotNullResult = True

		' The old result is disposed, but the signal fields live on in CalculateFields for the
		' next partial call.
		If Me.Result IsNot Nothing Then
			Me.Result.Dispose()
		End If

		ResultRs = New Recordset()
		ResultRs.AddField(BuySimField)
		ResultRs.AddField(SellSimField)
		If Me.CalculateFields.ContainsKey(BuystringField) Then
			Me.CalculateFields.Item(BuystringField) = BuySimField
		Else
			Me.CalculateFields.Add(BuystringField, BuySimField)
		End If

		If Me.CalculateFields.ContainsKey(SellstringField) Then
			Me.CalculateFields.Item(SellstringField) = SellSimField
		Else
			Me.CalculateFields.Add(SellstringField, SellSimField)
		End If

		Me.Result = ResultRs

		Return
' The Return just above keeps normal execution from falling into this handler.
ErrHandling:
		Err.Raise(1105, "Oscillator.WilliamsPctR.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' Same scheme as TechnicalSIMWEMAV, with a simple moving average in place of the EMA, drawn with a
''' thick line.
''' </summary>
Public Class TechnicalSIMWSMAV
	Inherits Technical

	Public Const BUY_STRING As String = "SIM_WSMAV.Buy"
	Public Const SELL_STRING As String = "SIM_WSMAV.Sell"

	Sub New()
		Dim PK As Parameter
		Dim LS As LineSerie

		Me.Name = "Simulate Weight/Simple Moving Average"
		Me.Symbol = "SIM_WSMAV"
		Me.Group = Technical.GroupTypes.Simulate
		Me.Source = Technical.SourceTypes.Close

		PK = New Parameter("Buy Periods", 14, 65500, 1, 1)
		Me.Parameters.Add(PK)
		PK = New Parameter("Sell Periods", 14, 65500, 1, 1)
		Me.Parameters.Add(PK)

		LS = New LineSerie(Me.BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#00AE00"))
		LS.DisplayType = LineSerie.LineSerieTypes.BuySignal

		Me.LineSeries.Add(LS)
		LS = New LineSerie(Me.SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#C10000"))
		LS.DisplayType = LineSerie.LineSerieTypes.SellSignal

		Me.LineSeries.Add(LS)

		Me.LineSize = Technical.LineSizes.Thick
		Me.BuyFieldIndex = 0
		Me.SellFieldIndex = 1
		Me.Simulation = True
		Me.SupportBestCase = -1
		Me.SupportAlert = True
		Me.SupportSimulation = True
		Me.CreateOnDefaultPanel = True
		Me.Description = "The simulate of Weight/Simple Moving Average. BUY when WMAVBuy > SMAVSell AndAlso SELLwhen WMAVBuy < SMAVSell"
		Me.UsingPRSTFEX = True
	End Sub

	Public Overrides Sub Calculate()
		Dim BuyFlag As Boolean
		Dim CurrentDb As Database
		Dim FieldSMA as Field
		Dim FieldWMA as Field
		Dim PriceRs As Recordset
		Dim RecordCount As Integer
		Dim Signal As Field
		Dim SignalSell As Field
		Dim SkipOneLoop As Boolean
		' The SMA takes the Sell Periods parameter, and the WMA takes the Buy Periods parameter.
		Dim SMAV As New TechnicalSMAV
		Dim SourceField As Field
		Dim STARTCALCINDEX As Integer
		Dim WMAV As New TechnicalWMAV

		CurrentDb = Me.Db
		RecordCount = Me.Db.GetRecordCount()
		PriceRs = Me.Rs
		Signal = New Field(Me.BUY_STRING, RecordCount)
		SignalSell = New Field(Me.SELL_STRING, RecordCount)
		Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", Me.BUY_STRING, Me.getOptionalString())
		Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", Me.SELL_STRING, Me.getOptionalString())
		SourceField = Me.FieldSource
		BuyFlag = False
		SkipOneLoop = True

		With WMAV
			.Db = CurrentDb
			.CustomFieldSource = SourceField
			.Parameters(0).Value = Me.Parameters(0).Value
			.Calculate()
		End With

		With SMAV
			.Db = CurrentDb
			.CustomFieldSource = SourceField
			.Parameters(0).Value = Me.Parameters(1).Value
			.Calculate()
		End With

		FieldWMA = WMAV.Result.GetField("WMA")
		FieldSMA = SMAV.Result.GetField("SMA")
		STARTCALCINDEX = 0

		' Scanning starts at the larger period minus 1; for example, 10 and 14 give index 13.
		If Me.Parameters(0).Value > Me.Parameters(1).Value Then
			STARTCALCINDEX = Me.Parameters(0).Value - 1
		ElseIf Me.Parameters(0).Value < Me.Parameters(1).Value Then
			STARTCALCINDEX = Me.Parameters(1).Value - 1
		Else
			STARTCALCINDEX = Me.Parameters(0).Value - 1
		End If

		For I As Integer = STARTCALCINDEX To RecordCount - (1)
			If FieldWMA.GetValue(I) <> Technical.NULL_VALUE AndAlso FieldSMA.GetValue(I) <> Technical.NULL_VALUE Then
				' As in the EMA variant, a buy fires on any bar where the WMA is above the SMA
				' while not holding, and a sell fires on any bar where it is below while holding.
				If FieldWMA.GetValue(I) > FieldSMA.GetValue(I) AndAlso SkipOneLoop = True Then
					Signal.SetValue(I, PriceRs.GetValue("Close", I))
					SkipOneLoop = False
					BuyFlag = True
				ElseIf FieldWMA.GetValue(I) < FieldSMA.GetValue(I) Then
					If BuyFlag = True Then
						SignalSell.SetValue(I, PriceRs.GetValue("Close", I))
						SkipOneLoop = True
						BuyFlag = False
					End If
				End If
			End If
		Next

		' Assign Calculate Result
		Me.IsNotNullResult = True

		If Me.Result IsNot Nothing Then
			Me.Result.Dispose()
		End If

		Dim ResultRs As New Recordset()
		ResultRs.AddField(Signal)
		ResultRs.AddField(SignalSell)
		Me.Result = ResultRs

		WMAV.Dispose()
		SMAV.Dispose()
	End Sub
End Class
