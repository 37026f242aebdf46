' Builds derived price and volume series for stock charting from per-bar fields. The series are
' rolling highest highs and lowest lows, high-minus-low ranges, median, typical and weighted
' prices, rate-of-change and standard deviation bands. Each builder sizes a new Field to the
' Database record count, fills it bar by bar, wraps it in a Recordset and rewinds the Database
' cursor with MoveFirst before returning. VolumeROC, PriceROC and StandardDeviation index their
' reads through the Database cursor position, so they move it with setPosition, MoveNext and
' MovePrevious. The other builders index by loop counter and only step the cursor alongside.
' MaxValue, MinValue and CorrelationAnalysis read Fields directly and return a single result.
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.Database.DataCaching
Public Class General
	''' <summary>
	''' Sentinel written to the leading bars of the period-based series, which have too little
	''' history for a value.
	''' </summary>
	Private Const NULL_VALUE As Integer = -987654321
	Public Const MDP_STRING As String = "MDP"
	Public Const PROC_STRING As String = "PROC($)"
	Public Const STD_STRING As String = "STD($1,$2)"
	Public Const TYP_STRING As String = "TYP"
	Public Const VROC_STRING As String = "VROC($)"
	Public Const WC_STRING As String = "WC"
	''' <summary>
	''' Takes the largest High over bars i-Periods through i, a window of Periods+1 values; with
	''' Periods=3 at bar 4 it compares bars 4, 3, 2 and 1. Bars 1 to Periods are left as
	''' initialized.
	''' </summary>
	Public Function HHV(ByVal Data As Database, ByVal High As Field, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
		Dim i As Integer
		Dim j As Integer
		Dim v As Double
		Dim w As Integer
		Dim r As New Recordset
		Dim f As New Field
		On Error GoTo L0
		If AliasStr = "" Then AliasStr = "HHV"
		w = Data.getRecordCount
		f.initialize(w, AliasStr)
		Data.MoveFirst()
		For i = Periods + 1 To w
			v = High.getValue(i)
			' Steps backward from the current bar, so the window always includes bar i itself.
			For j = i To i - Periods Step -1
				If High.getValue(j) > v Then v = High.getValue(j)
			Next
			f.setValue(i, v)
			Data.MoveNext()
		Next
		Data.MoveFirst()
		r.addField(f)
		Return r
L0:
		Err.Raise(1105, "General.HHV.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Mirrors HHV with the comparison reversed: the smallest Low over bars i-Periods through i;
	''' bars 1 to Periods are left as initialized.
	''' </summary>
	Public Function LLV(ByVal Data As Database, ByVal Low As Field, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
		Dim i As Integer
		Dim j As Integer
		Dim v As Double
		Dim w As Integer
		Dim r As New Recordset
		Dim f As New Field
		On Error GoTo L0
		If AliasStr = "" Then AliasStr = "LLV"
		w = Data.getRecordCount
		f.initialize(w, AliasStr)
		Data.MoveFirst()
		For i = Periods + 1 To w
			v = Low.getValue(i)
			For j = i To i - Periods Step -1
				If Low.getValue(j) < v Then v = Low.getValue(j)
			Next
			f.setValue(i, v)
			Data.MoveNext()
		Next
		Data.MoveFirst()
		r.addField(f)
		Return r
L0:
		Err.Raise(1105, "General.LLV.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Per-bar range read by field name from the OHLCV recordset; High=12 and Low=6 gives 6. The
	''' recordset must expose fields named exactly "High" and "Low".
	''' </summary>
	Public Function HighMinusLow(ByVal Data As Database, ByVal OHLCV As Recordset, Optional ByVal AliasStr As String = "") As Recordset
		Dim i As Integer
		Dim w As Integer    : Dim v As Double
		Dim r As New Recordset
		Dim f As New Field
		On Error GoTo L0
		If AliasStr = "" Then AliasStr = "HighMinusLow"
		w = Data.getRecordCount
		f.initialize(w, AliasStr)
		Data.MoveFirst()
		For i = 1 To w
			v = OHLCV.getField("High").getValue(i) - OHLCV.getField("Low").getValue(i)
			f.setValue(i, v)
			Data.MoveNext()
		Next
		Data.MoveFirst()
		r.addField(f)
		Return r
L0:
		Err.Raise(1105, "General.HighMinusLow.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' (High+Low)/2 for each bar; High=12 and Low=6 gives 9. The default label comes from
	''' MDP_STRING.
	''' </summary>
	Public Function MedianPrice(ByVal Data As Database, ByVal OHLCV As Recordset, Optional ByVal AliasStr As String = "") As Recordset
		Dim i As Integer
		Dim w As Integer    : Dim v As Double
		Dim r As New Recordset
		Dim f As New Field
		Dim ss As String = MDP_STRING
		On Error GoTo L0
		If AliasStr = "" Then AliasStr = ss
		w = Data.getRecordCount
		f.initialize(w, AliasStr)
		Data.MoveFirst()
		For i = 1 To w
			v = (OHLCV.getField("High").getValue(i) + OHLCV.getField("Low").getValue(i)) / 2
			f.setValue(i, v)
			Data.MoveNext()
		Next
		Data.MoveFirst()
		r.addField(f)
		Return r
L0:
		Err.Raise(1105, "General.MedianPrice.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Averages High, Low and Close equally; High=12, Low=6 and Close=11 gives 29/3, about 9.67.
	''' </summary>
	Public Function TypicalPrice(ByVal Data As Database, ByVal OHLCV As Recordset, Optional ByVal AliasStr As String = "") As Recordset
		Dim i As Integer
		Dim w As Integer    : Dim v As Double
		Dim r As New Recordset
		Dim f As New Field
		Dim ss As String = TYP_STRING
		On Error GoTo L0
		If AliasStr = "" Then AliasStr = ss
		w = Data.getRecordCount
		f.initialize(w, AliasStr)
		Data.MoveFirst()
		For i = 1 To w
			v = (OHLCV.getField("High").getValue(i) + OHLCV.getField("Low").getValue(i) + OHLCV.getField("Close").getValue(i)) / 3
			f.setValue(i, v)
			Data.MoveNext()
		Next
		Data.MoveFirst()
		r.addField(f)
		Return r
L0:
		Err.Raise(1105, "General.TypicalPrice.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Counts Close twice in a four-part average; High=12, Low=6 and Close=11 gives (12+6+22)/4=10.
	''' </summary>
	Public Function WeightedClose(ByVal Data As Database, ByVal OHLCV As Recordset, Optional ByVal AliasStr As String = "") As Recordset
		Dim i As Integer
		Dim w As Integer    : Dim v As Double
		Dim r As New Recordset
		Dim f As New Field
		Dim ss As String = WC_STRING
		On Error GoTo L0
		If AliasStr = "" Then AliasStr = ss
		w = Data.getRecordCount
		f.initialize(w, AliasStr)
		Data.MoveFirst()
		For i = 1 To w
			v = (OHLCV.getField("High").getValue(i) + OHLCV.getField("Low").getValue(i) + OHLCV.getField("Close").getValue(i) * 2) / 4
			f.setValue(i, v)
			Data.MoveNext()
		Next
		Data.MoveFirst()
		r.addField(f)
		Return r
L0:
		Err.Raise(1105, "General.WeightedClose.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Percent change of volume against the bar Periods earlier. With Periods=5 at bar 6, volume
	''' 100 at bar 1 and 200 at bar 6 gives 100.
	''' </summary>
	Public Function VolumeROC(ByVal Data As Database, ByVal Volume As Field, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
		Dim i As Integer
		Dim w As Integer
		Dim v As Double
		Dim m As Double
		Dim r As New Recordset
		Dim f As New Field
		Dim p As Integer
		' Substitutes the period into the label, so Periods=14 produces "VROC(14)".
		Dim ss As String = Replace(VROC_STRING, "$", Periods)
		On Error GoTo L0
		If AliasStr = "" Then AliasStr = ss
		w = Data.getRecordCount
		f.initialize(w, AliasStr)
		p = Periods + 1
		Data.setPosition(p)
		For i = p To w
			' Jumps the cursor back Periods bars to read the base volume, then forward again so
			' the following MoveNext stays aligned with i.
			Data.setPosition(Data.getPosition - Periods)
			v = Volume.getValue(Data.getPosition)
			Data.setPosition(Data.getPosition + Periods)
			' When the base volume is zero no new value is computed, and m keeps the value from
			' the previous bar, or 0 on the first.
			If v <> 0 Then m = (Volume.getValue(Data.getPosition) - v) / v * 100
			f.setValue(i, m)
			Data.MoveNext()
		Next
		' Overwrites bars 0 through Periods with NULL_VALUE after the main loop.
		For i = 0 To Periods
			f.setValue(i, NULL_VALUE)
		Next
		Data.MoveFirst()
		r.addField(f)
		Return r
L0:
		Err.Raise(1105, "General.VolumeROC.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Same percent-change pattern as VolumeROC applied to any source field. The base value is read
	''' by offsetting the cursor position instead of moving the cursor.
	''' </summary>
	Public Function PriceROC(ByVal Data As Database, ByVal Source As Field, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
		Dim i As Integer
		Dim v As Double
		Dim m As Double
		Dim w As Integer
		Dim r As New Recordset
		Dim f As New Field
		Dim p As Integer
		Dim ss As String = Replace(PROC_STRING, "$", Periods)
		On Error GoTo L0
		If AliasStr = "" Then AliasStr = ss
		w = Data.getRecordCount
		f.initialize(w, AliasStr)
		p = Periods + 1
		Data.setPosition(p)
		For i = p To w
			v = Source.getValue(Data.getPosition - Periods)
			m = (Source.getValue(Data.getPosition) - v) / v * 100
			f.setValue(i, m)
			Data.MoveNext()
		Next
		For i = 0 To Periods
			f.setValue(i, NULL_VALUE)
		Next
		Data.MoveFirst()
		r.addField(f)
		Return r
L0:
		Err.Raise(1105, "General.PriceROC.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Sums the products of the absolute bar-to-bar changes of both fields from bar 2 on, divides
	''' by w-2 and returns 1 minus that figure. With w=4 and products 1, 2 and 3, d=6/2=3 and the
	''' result is -2.
	''' </summary>
	Public Function CorrelationAnalysis(ByVal Source1 As Field, ByVal Source2 As Field) As Double
		On Error GoTo L0
		Dim i As Integer
		Dim d As Double
		Dim d1 As Double
		Dim d2 As Double
		Dim r As Double
		Dim w As Integer = Source1.getRecordCount
		For i = 2 To w
			d1 = Math.Abs(Source1.getValue(i) - Source1.getValue(i - 1))
			d2 = Math.Abs(Source2.getValue(i) - Source2.getValue(i - 1))
			d += d1 * d2
		Next
		d /= w - 2
		r = 1 - d
		Return r
L0:
		Err.Raise(1105, "General.CorrelationAnalysis.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Builds a deviation band: a moving average chosen by MAType is computed into a temporary
	''' "Temp" field, then each bar gets StandardDeviations times the root mean square of the last
	''' Periods source values around that bar's average.
	''' </summary>
	Public Function StandardDeviation(ByVal Data As Database, _
	ByVal Source As Field, ByVal Periods As Integer, ByVal StandardDeviations As Integer, _
	ByVal MAType As Integer, Optional ByVal AliasStr As String = "") As Recordset
		Dim i, j, w As Integer
		Dim d As Double
		Dim s As Double
		Dim m As New MovingAverage
		Dim r As New Recordset
		Dim f As New Field
		Dim p As Integer
		' "$1" is replaced before "$2", so Periods=20 and StandardDeviations=2 give "STD(20,2)".
		Dim ss As String = Replace(STD_STRING, "$1", Periods)
		ss = Replace(ss, "$2", StandardDeviations)
		On Error GoTo L1
		w = Data.getRecordCount
		If AliasStr = "" Then AliasStr = ss
		f.initialize(w, AliasStr)
		' Errors raised while computing the moving average go to L0 and are reported as MA errors.
		' The handler switches back to L1 afterwards.
		On Error GoTo L0
		' MAType codes map to averaging methods; 4 and 5 are listed out of order but each code
		' selects exactly one method.
		Select Case MAType
			Case 1
				r = m.SimpleMovingAverage(Data, Source, Periods, 0, "Temp", True)
			Case 2
				r = m.ExponentialMovingAverage(Data, Source, Periods, 0, "Temp", True)
			Case 3
				r = m.TimeSeriesMovingAverage(Data, Source, Periods, 0, "Temp", True)
			Case 5
				r = m.TriangularMovingAverage(Data, Source, Periods, 0, "Temp", True)
			Case 4
				r = m.VariableMovingAverage(Data, Source, Periods, 0, "Temp", True)
			Case 6
				r = m.WeightedMovingAverage(Data, Source, Periods, 0, "Temp", True)
			Case 7
				r = m.VIDYA(Data, Source, Periods, 0.65, 0, "Temp", True)
			Case 8
				r = m.ModifiedMovingAverage(Data, Source, Periods, 0, "Temp", 0, True)
		End Select
		On Error GoTo L1
		p = Periods + 1
		Data.setPosition(p)
		For i = p To w
			d = 0
			s = r.getValue("Temp", Data.getPosition)
			' Walks backward Periods bars from the current one, comparing each source value with
			' the average at the starting bar. With Periods=2, values 10 and 12 and average 11,
			' d=1+1=2.
			For j = 1 To Periods
				d += Math.Pow(Source.getValue(Data.getPosition) - s, 2)
				Data.MovePrevious()
			Next
			' Restores the cursor to the bar where the walk began, so the result is stored there
			' and MoveNext advances correctly.
			Data.setPosition(Data.getPosition + Periods)
			' Continuing the example, sqrt(2/2)=1, and with StandardDeviations=2 the stored value
			' is 2.
			s = StandardDeviations * Math.Sqrt(d / Periods)
			f.setValue(Data.getPosition, s)
			Data.MoveNext()
		Next
		For i = 0 To Periods
			f.setValue(i, NULL_VALUE)
		Next
		' The temporary average is removed so the returned recordset holds only the deviation
		' field.
		r.removeField("Temp")
		r.addField(f)
		Data.MoveFirst()
		m = Nothing
		Return r
L0:
		Err.Raise(1102, "General.StandardDeviation.MAError", "Error calculating moving average")
L1:
		Err.Raise(1105, "General.StandardDeviation.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Returns the highest value in StartPeriod..EndPeriod together with the bar it occurs on. The
	''' strict comparison keeps the earliest bar when values tie, and a range of one bar returns
	''' that bar.
	''' </summary>
	Public Function MaxValue(ByVal Source As Field, ByVal StartPeriod As Integer, ByVal EndPeriod As Integer) As Note
		Dim i As Integer
		Dim v As Double
		Dim p As Integer
		Dim r As New Note
		On Error GoTo L0
		' A reversed range raises 1010 here, which the On Error handler turns into the generic
		' 1105 error.
		If StartPeriod > EndPeriod Then Err.Raise(1010, "MaxValue", "Invalid period")
		v = Source.getValue(StartPeriod)
		p = StartPeriod
		For i = StartPeriod To EndPeriod
			If Source.getValue(i) > v Then
				v = Source.getValue(i)
				p = i
			End If
		Next
		r.setPeriod(p)
		r.setValue(v)
		Return r
L0:
		Err.Raise(1105, "General.MaxValue.UnexpectedError", "An unexpected error has occured")
	End Function
	''' <summary>
	''' Counterpart of MaxValue: the lowest value and its earliest bar within the inclusive range,
	''' with the same error handling for a reversed range.
	''' </summary>
	Public Function MinValue(ByVal Source As Field, ByVal StartPeriod As Integer, ByVal EndPeriod As Integer) As Note
		Dim i As Integer
		Dim v As Double
		Dim p As Integer
		Dim r As New Note
		On Error GoTo L0
		If StartPeriod > EndPeriod Then Err.Raise(1010, "MinValue", "Invalid period")
		v = Source.getValue(StartPeriod)
		p = StartPeriod
		For i = StartPeriod To EndPeriod
			If Source.getValue(i) < v Then
				v = Source.getValue(i)
				p = i
			End If
		Next
		r.setPeriod(p)
		r.setValue(v)
		Return r
L0:
		Err.Raise(1105, "General.MinValue.UnexpectedError", "An unexpected error has occured")
	End Function
End Class
