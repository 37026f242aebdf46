Option Strict On

''' <summary>
''' Fits a least-squares line to each window of Periods values, with x running 1 to n oldest
''' first, and returns four fields named SLOP, ITCP, FORC and SQAR.
''' </summary>
Public Class TechnicalLR
	Inherits Technical

	Public Const LR_STRING As String = "LR"

	Public Sub New()
		Name = "LinearRegression"
		Symbol = LR_STRING
		Group = GroupTypes.Linear
		Source = SourceTypes.Close
		Dim P As Parameter = New Parameter("Periods", 14.0F, 65500, 1.0F, 1.0F)
		Parameters.Add(P)
		Dim S As LineSerie = New LineSerie(LR_STRING, System.Drawing.Color.AliceBlue)
		LineSeries.Add(S)
		LineSize = LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "Linear regression is a common statistical method used to forecast values using least squares fit."
	End Sub

	Public Overrides Sub Calculate()
		Dim Db As Database = Me.Db
		Dim RField_SLOP As New Field
		Dim RField_ITCP As New Field
		Dim RField_FORC As New Field
		Dim RField_SQAR As New Field
		Dim Slope, Intercept, y_forecast As Double
		Dim i, j As Integer
		Dim nPeriods As Single
		Dim k As Integer
		Dim sx, sy, sx2, sy2, sxy As Double
		Dim nRecords As Integer
		Dim r, b As Integer
		Dim RS As New Recordset
		Dim Sqar As Double
		Dim FieldSource As Field = Me.FieldSource
		Dim StartRecord, EndRecord As Integer
		Dim str, str2, str3 As String  'temporary strings to contain calculated row names
		str2 = "SLOP"
		str3 = "ITCP"
		str = "FORC"
		Dim str4 As String = "SQAR"

		nPeriods = Parameters(0).Value

		' From here on any runtime error is replaced by error 1105, so the caller loses the
		' original number and message.
		On Error GoTo ErrorHandler
		nRecords = Db.getRecordCount
		RField_SLOP.initialize(nRecords, str2)
		RField_ITCP.initialize(nRecords, str3)
		RField_FORC.initialize(nRecords, str)
		RField_SQAR.initialize(nRecords, str4)
		StartRecord = GetStartRecord(FieldSource)
		' The first full window ends nPeriods - 1 records after StartRecord. With StartRecord
		' 1 and 14 periods, the first result lands on record 14.
		EndRecord = System.Convert.ToInt32(StartRecord + nPeriods - 1)
		Db.setPosition(StartRecord)
		For r = EndRecord To nRecords
			'Declare array of (N+1) length to read data values on
			Dim temp As Double
			Dim n As Integer = System.Convert.ToInt32(nPeriods)
			' Slots 1 to n hold the window oldest first, so slot j is x = j in the fit.
			Dim ArrayN(n + 1) As Double
			b = r
			' Read (N) periods of close values and store in Array slots (1) to (N)
			Db.setPosition(System.Convert.ToInt32(r - nPeriods + 1))
			' The window covers records r - n + 1 through r.
			For i = 1 To System.Convert.ToInt32(nPeriods)
				temp = FieldSource.getValue(Db.getPosition)
				ArrayN(i) = temp
				Db.MoveNext()
			Next
			' This puts the cursor back on r. The next iteration repositions it, so the
			' MoveNext at the end of the loop does not choose the window.
			Db.setPosition(b)
			' Reset running total variables
			sx = 0.0#
			sy = 0.0#
			sx2 = 0.0#
			sy2 = 0.0#
			sxy = 0.0#
			' Processing Loop for Array values.
			For j = 1 To n
				' The x sums depend only on n. For 14 periods sx = 105 and sx2 = 1015, so sx2
				' - sx*sx/k is 227.5.
				sx += j
				sy += ArrayN(j)
				sx2 += (j * j)
				sy2 += (ArrayN(j) * ArrayN(j))
				sxy += (ArrayN(j) * j)
			Next j
			k = n
			' With one period sx2 - sx*sx/k is 0, and Double division then gives NaN or
			' infinity rather than an error.
			Slope = (sxy - (sx * sy) / k) / (sx2 - (sx * sx) / k)
			' The x mean of 1 to k is (k + 1) / 2, so 7.5 for 14 periods, 3 for 5 and 4 for
			' 7.
			Intercept = ((1 / k) * sy) - (((k + 1) / 2) * Slope)
			' This evaluates the line at x = k, the newest bar. For 14 periods it is the
			' window mean plus 6.5 times the slope.
			y_forecast = (k * Slope) + Intercept
			' r-squared is Sxy squared over Sxx times Syy. A flat window, with all values
			' equal, makes Syy zero, so 0 is stored instead of dividing.
			If ((sx2 - (sx * sx) / k) * (sy2 - (sy * sy) / k)) = 0 Then
				Sqar = 0
			Else
				Sqar = (((sxy - (sx * sy) / k) * (sxy - (sx * sy) / k)) / ((sx2 - (sx * sx) / k) * (sy2 - (sy * sy) / k)))
			End If
			' Results are written only when at least nPeriods records lie at or before r.
			If r >= nPeriods Then
				RField_SLOP.setValue(r, Slope)
				RField_ITCP.setValue(r, Intercept)
				RField_FORC.setValue(r, y_forecast)
				RField_SQAR.setValue(r, Sqar)
			End If
			Db.MoveNext()
		Next
		RS.addField(RField_SLOP)
		RS.addField(RField_ITCP)
		RS.addField(RField_FORC)
		RS.addField(RField_SQAR)
		Db.MoveFirst()
		Me.Result = RS
		Exit Sub

ErrorHandler:
		Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' Uses the same windows and sums as TechnicalLR, but keeps only the line's value at the newest
''' bar. It is stored under FieldNameResult when that is set, otherwise under FORC.
''' </summary>
Public Class TechnicalFORC
	Inherits Technical

	Public Const FORC_STRING As String = "FORC"

	Public Sub New()
		Name = "LinearRegression Forecast"
		Symbol = FORC_STRING
		Group = GroupTypes.Linear
		Source = SourceTypes.Close
		Dim P As Parameter = New Parameter("Periods", 14.0F, 65500, 1.0F, 1.0F)
		Parameters.Add(P)
		Dim S As LineSerie = New LineSerie(FORC_STRING, System.Drawing.Color.AliceBlue)
		LineSeries.Add(S)
		LineSize = LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "Linear regression is a common statistical method used to forecast values using least squares fit."
	End Sub

	Public Overrides Sub Calculate()
		' Here the handler is set first, so errors while reading parameters also become 1105.
		On Error GoTo ErrorHandler
		Dim Db As Database = Me.Db
		Dim RField_FORC As New Field
		Dim RField_ITCP As New Field
		Dim RField_SLOP As New Field
		Dim RField_SQAR As New Field
		Dim Slope, Intercept, y_forecast As Double
		Dim i, j As Integer
		Dim nPeriods As Single
		Dim k As Integer
		Dim sx, sy, sx2, sy2, sxy As Double
		Dim nRecords As Integer
		Dim r, b As Integer
		Dim s As String  'temporary string that contains this calculated row name
		Dim RS As New Recordset
		Dim Sqar As Double
		Dim FieldSource As Field = Me.FieldSource
		Dim StartRecord, EndRecord As Integer

		nPeriods = Parameters(0).Value
		If FieldNameResult.Length = 0 Then
			s = FORC_STRING
		Else
			s = FieldNameResult
		End If

		nRecords = Db.getRecordCount

		RField_FORC.initialize(nRecords, s)

		' Determine Start of Record based on # of missing values and # of Parameters
		StartRecord = GetStartRecord(FieldSource)
		EndRecord = Convert.ToInt32(StartRecord + nPeriods - 1)

		' Set Database pointer to Start of Record
		Db.setPosition(StartRecord)


		For r = EndRecord To nRecords
			'Declare array of (N+1) length to read data values on
			Dim temp As Double
			Dim n As Integer = Convert.ToInt32(nPeriods)
			Dim ArrayN(n + 1) As Double
			b = r
			' Read (N) periods of close values and store in Array slots (1) to (N)
			Db.setPosition(Convert.ToInt32(r - nPeriods + 1))
			For i = 1 To Convert.ToInt32(nPeriods)
				temp = FieldSource.getValue(Db.getPosition)
				ArrayN(i) = temp
				Db.MoveNext()
			Next
			Db.setPosition(CInt(b))
			' Reset running total variables
			sx = 0.0#
			sy = 0.0#
			sx2 = 0.0#
			sy2 = 0.0#
			sxy = 0.0#

			' Processing Loop for Array values.
			For j = 1 To n
				sx += j
				sy += ArrayN(j)
				sx2 += (j * j)
				sy2 += (ArrayN(j) * ArrayN(j))
				sxy += (ArrayN(j) * j)
			Next j

			k = n

			Slope = (sxy - (sx * sy) / k) / (sx2 - (sx * sx) / k)
			Intercept = ((1.0# / k) * sy) - (((k + 1) / 2) * Slope)
			y_forecast = (k * Slope) + Intercept

			If ((sx2 - (sx * sx) / k) * (sy2 - (sy * sy) / k)) = 0 Then
				Sqar = 0
			Else
				Sqar = (((sxy - (sx * sy) / k) * (sxy - (sx * sy) / k)) / ((sx2 - (sx * sx) / k) * (sy2 - (sy * sy) / k)))
			End If

			If r >= nPeriods Then
				RField_FORC.setValue(r, y_forecast)
			End If

			Db.MoveNext()
		Next

		RS.addField(RField_FORC)
		Db.MoveFirst()
		Me.Result = RS
		Exit Sub

ErrorHandler:
		Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

''' <summary>
''' Uses the same fit as TechnicalLR, but only the intercept is stored.
''' </summary>
Public Class TechnicalITCP
	Inherits Technical

	Public Const ITCP_STRING As String = "ITCP"

	Public Sub New()
		Name = "LinearRegression Intercept"
		Symbol = ITCP_STRING
		Group = GroupTypes.Linear
		Source = SourceTypes.Close
		Dim P As Parameter = New Parameter("Periods", 14.0F, 65500, 1.0F, 1.0F)
		Parameters.Add(P)
		Dim S As LineSerie = New LineSerie(ITCP_STRING, System.Drawing.Color.AliceBlue)
		LineSeries.Add(S)
		LineSize = LineSizes.Thin
		CreateOnDefaultPanel = False
		Description = "Linear regression is a common statistical method used to forecast values using least squares fit."
	End Sub

	Public Overrides Sub Calculate()
		Dim Db As Database = Me.Db
		Dim RField_ITCP As New Field
		Dim RField_SLOP As New Field
		Dim RField_SQAR As New Field
		Dim RField_FORC As New Field
		Dim Slope, Intercept, y_forecast As Double
		Dim i, j As Integer
		Dim nPeriods As Single
		Dim k As Integer
		Dim sx, sy, sx2, sy2, sxy As Double
		Dim nRecords As Integer
		Dim r, c As Integer
		Dim s As String = ITCP_STRING 'temporary string that contains this calculated row name
		Dim RS As New Recordset
		Dim Sqar As Double
		Dim FieldSource As Field = Me.FieldSource
		Dim StartRecord, EndRecord As Integer

		' Set local variables
		nPeriods = Parameters(0).Value

		On Error GoTo ErrorHandler
		nRecords = Db.getRecordCount
		RField_ITCP.initialize(nRecords, s)


		' Determine Start of Record based on # of missing values and # of Parameters
		StartRecord = GetStartRecord(FieldSource)
		EndRecord = Convert.ToInt32(StartRecord + nPeriods - 1)

		' Each iteration repositions the cursor, so this starting position is not what the
		' loop reads from.
		Db.setPosition(EndRecord)


		For r = EndRecord To nRecords
			'Declare array of (N+1) length to read data values on
			Dim temp As Double
			Dim n As Integer = Convert.ToInt32(nPeriods)
			Dim ArrayN(n + 1) As Double
			c = r
			' Read (N) periods of close values and store in Array slots (1) to (N)
			Db.setPosition(Convert.ToInt32(r - nPeriods + 1))
			For i = 1 To Convert.ToInt32(nPeriods)
				temp = FieldSource.getValue(Db.getPosition)
				ArrayN(i) = temp
				Db.MoveNext()
			Next
			Db.setPosition(c)
			' Reset running total variables
			sx = 0.0#
			sy = 0.0#
			sx2 = 0.0#
			sy2 = 0.0#
			sxy = 0.0#

			' Processing Loop for Array values.
			For j = 1 To n
				sx += j
				sy += ArrayN(j)
				sx2 += (j * j)
				sy2 += (ArrayN(j) * ArrayN(j))
				sxy += (ArrayN(j) * j)
			Next j

			k = n
			Slope = (sxy - (sx * sy) / k) / (sx2 - (sx * sx) / k)
			Intercept = ((1.0# / k) * sy) - (((k + 1) / 2) * Slope)
			y_forecast = (k * Slope) + Intercept
			If ((sx2 - (sx * sx) / k) * (sy2 - (sy * sy) / k)) = 0 Then
				Sqar = 0
			Else
				Sqar = (((sxy - (sx * sy) / k) * (sxy - (sx * sy) / k)) / ((sx2 - (sx * sx) / k) * (sy2 - (sy * sy) / k)))
			End If
			If r >= nPeriods Then
				RField_ITCP.setValue(r, Intercept)
			End If
			Db.MoveNext()
		Next

		RS.addField(RField_ITCP)
		Db.MoveFirst()
		Me.Result = RS
		Exit Sub

ErrorHandler:
		Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class
