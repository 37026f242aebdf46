' Computes rolling risk and performance statistics for a price series against a benchmark series
' read from a Recordset, and returns one text value per Close record in a Field. Calculate walks
' every record once. It turns Close and BenchmarkIdx into truncated fractional changes with
' CalculatePChg and appends them to parallel lists. For some indicator codes it also builds
' drawdown, gain-only, loss-only or difference lists. Once the record index reaches Period, the
' code named by NameIndicator goes to a helper that reads the last Period list entries ending at
' that index, and most helpers catch their own exceptions and return 0 or a partial value.
Imports System.Math

Public Class TechnicalTempFundIndicator
	''' <summary>
	''' Holds the latest value of each indicator. On each pass Calculate sets only the field for the
	''' requested code and appends it to the output list, so the other fields stay 0.
	''' </summary>
	Private Class Indicator
		Public sd As Decimal = 0
		Public sn As Decimal = 0
		Public dd As Decimal = 0
		Public rs As Decimal = 0
		Public beta As Decimal = 0
		Public alpha As Decimal = 0
		Public pain_index As Decimal = 0
		Public excess_reuturn As Decimal = 0
		Public sharp_ratio As Decimal = 0
		Public pain_ratio As Decimal = 0
		Public sortino_ratio As Decimal = 0
		Public maximumdrawdown As Decimal = 0
		Public kurtosis As Decimal = 0
		Public value_at_rick As Decimal = 0
		Public information_ratio As Decimal = 0
		Public omega As Decimal = 0
		Public up_capture As Decimal = 0
		Public down_capture As Decimal = 0
	End Class
	''' <summary>
	''' Scaling factors chosen by name. Mean multiplies the window average by the value, while
	''' StandardDeviation and SortinoRatio multiply by its square root. Those two match against
	''' ToString of the members, which gives the names "day", "week" and "month".
	''' </summary>
	Private Enum CasePeriod
		day = 245
		week = 52
		month = 12
	End Enum
	''' <summary>
	''' Returns a Field named strAlias and sized RecordCount. When Period is 1 or BenchmarkIdx has
	''' no records, nothing is computed and the Field comes back as constructed. A NameIndicator
	''' with no Case below adds nothing for records at or past Period, so the list ends up shorter
	''' than the record count. Of the helpers, only SharpRatio and PainRatio receive ChartPeriod.
	''' </summary>
	Public Function Calculate(ByVal db As Recordset, ByVal Start As Integer, ByVal RecordCount As Integer, ByVal Period As Integer, ByVal NameIndicator As String, ByVal strAlias As String, ByVal ChartPeriod As String) As Field
		Dim i As Integer = 0
		Dim Close_Price As Decimal = 0
		Dim PrevClose_Price As Decimal = 0
		Dim PrevClose_PriceBm As Decimal = 0
		Dim CloseBm As Decimal = 0
		Dim PChg As Decimal = 0
		Dim PChgBm As Decimal = 0
		Dim drawdown As Decimal = 0
		Dim pain_index As Decimal = 0
		Dim value As String = ""
		Dim NumberOfPeriod As Integer = 0
		Dim Mean_ As Decimal = 0 'rata-rata PChg
		Dim MeanBm_ As Decimal = 0 'rata-rata PChgBm
		Dim s As String = ""
		Dim medium_value As Decimal() = {1035.17D, 1048.15D, 1044.19D, 1127.24D, 1024.46D, 1033.84D, 1080.03D, 1091.96D, 1099.76D, 1087.82D,
			1125.86D, 1105.51D, 1138.27D, 1138.84D, 1214.95D, 1205.77D, 1210.48D, 1228.03D, 1236.78D, 1256.35D,
			1236.1D, 1200.15D, 1239.24D, 1266.4D, 1252.92D, 1261.81D, 1272.53D, 1258.78D, 1267.41D, 1274.99D,
			1282.68D, 1301.66D, 1278.63D, 1257.98D, 1266.02D, 1287.3D, 1299.69D, 1294.55D, 1280.4D, 1280.76D,
			1286.53D, 1309.95D, 1322.2D, 1320.69D, 1303.97D, 1320.98D, 1336.09D, 1345.11D, 1337.51D, 1342.85D,
			1352.37D, 1374.18D, 1411.01D, 1435.7D, 1438.66D, 1408.37D, 1418.77D, 1396.77D, 1382.56D, 1341.99D,
			1367.13D, 1376.18D, 1372.98D, 1370.82D, 1352.18D, 1356.43D, 1333.43D, 1325.88D, 1330.34D, 1329.76D,
			1339.03D, 1349.44D, 1374.13D, 1372.27D, 1373.22D, 1362.46D, 1365.81D, 1350.5D, 1342.37D, 1341.07D,
			1354.31D, 1347.86D, 1359.58D, 1358.29D, 1377D, 1357.04D, 1359.65D, 1340.92D, 1338.35D, 1315.74D,
			1328.53D, 1321.23D, 1330.81D, 1337.35D, 1333.22D, 1324.4D, 1322.01D, 1336.84D, 1346.69D, 1327.05D,
			1320.91D, 1330.11D, 1308.67D, 1296.79D, 1299.26D, 1317.11D, 1315.99D, 1322.55D, 1326.81D, 1323.31D,
			1310.66D, 1305.57D, 1315.88D, 1311.95D, 1293.8D, 1293.4D, 1290.89D, 1279.96D, 1272.34D, 1286.18D,
			1293.48D, 1284.4D, 1288.39D, 1275.16D, 1267.63D, 1264.01D, 1247.46D, 1244.94D, 1263.02D, 1257.34D,
			1237.04D, 1247.59D, 1237.54D, 1242.99D, 1250.15D, 1263.71D, 1274.83D, 1267.14D, 1273.43D, 1263.99D,
			1242.96D, 1233.68D, 1208.75D, 1210.67D, 1216.48D, 1213.61D, 1207.97D, 1208.95D, 1207.94D, 1201.64D,
			1194.95D, 1202.16D, 1221.33D, 1222.44D, 1264.32D, 1260.08D, 1285.88D, 1341.24D, 1345.34D, 1336.31D,
			1346.47D, 1351.06D, 1349.81D, 1364.59D, 1369.42D, 1389.34D, 1420.43D, 1401.63D, 1415.72D, 1433.56D,
			1437.78D, 1408.31D, 1420.87D, 1417.95D, 1438.32D, 1449.83D, 1478.92D, 1482.67D, 1476.13D, 1477.21D,
			1482.09D, 1483.89D, 1482.38D, 1401.78D, 1424.39D, 1416.02D, 1451.52D, 1486.31D, 1452.67D, 1461.95D,
			1449.35D, 1468.24D, 1506.65D, 1492.36D, 1513.78D, 1536.44D, 1536.49D, 1539.85D, 1547.31D, 1535.98D,
			1519.13D, 1510.13D, 1522.59D, 1515.72D, 1513.51D, 1497.88D, 1501.62D, 1512.83D, 1498.13D, 1468.51D,
			1466.98D, 1478.05D, 1486.25D, 1481.75D, 1482.98D, 1496.61D, 1516.43D, 1518.27D, 1516.94D, 1508.35D,
			1522.72D, 1523.11D, 1514.91D, 1511.03D, 1500.51D, 1478.14D, 1496.78D, 1500.92D, 1503.36D, 1543.4D,
			1534.11D, 1544.11D, 1543.76D, 1550.59D, 1573.05D}
		Dim medium_value2 As Decimal() = {8.011D, 7.641D, 7.564D, 7.757D, 7.564D, 7.988D, 8.231D, 8.456D, 8.123D, 8.165D,
			8.278D, 8.1D, 8.215D, 8.16D, 8.569D, 8.546D, 8.607D, 8.578D, 8.587D, 8.709D,
			8.525D, 8.58D, 8.729D, 8.63D, 8.433D, 8.577D, 8.573D, 8.534D, 8.66D, 8.725D,
			8.859D, 8.772D, 8.635D, 8.672D, 8.729D, 8.744D, 8.739D, 8.698D, 8.64D, 8.618D,
			8.801D, 8.788D, 8.885D, 8.84D, 8.627D, 8.649D, 8.796D, 8.781D, 8.743D, 8.801D,
			8.853D, 9.104D, 9.269D, 9.409D, 9.422D, 9.37D, 9.372D, 9.033D, 9.121D, 9D,
			9.169D, 9.224D, 9.212D, 9.23D, 9.288D, 9.317D, 9.232D, 9.274D, 9.239D, 9.213D,
			9.25D, 9.315D, 9.579D, 9.636D, 9.896D, 10.09D, 10.159D, 10.125D, 10.154D, 10.09D,
			10.14D, 9.995D, 10.074D, 10.203D, 10.36D, 10.264D, 10.256D, 10.11D, 10.283D, 10.185D,
			10.11D, 10.151D, 10.215D, 10.308D, 10.361D, 10.205D, 10.152D, 10.154D, 10.203D, 10.213D,
			10.328D, 10.332D, 10.272D, 10.241D, 10.357D, 10.495D, 10.56D, 10.559D, 10.507D, 10.535D,
			10.438D, 10.478D, 10.561D, 10.481D, 10.241D, 10.288D, 10.239D, 10.259D, 10.417D, 10.466D,
			10.461D, 10.39D, 10.345D, 10.251D, 10.258D, 10.253D, 10.153D, 10.127D, 10.312D, 10.277D,
			10.432D, 10.448D, 10.404D, 10.424D, 10.393D, 10.48D, 10.503D, 10.549D, 10.701D, 10.672D,
			10.564D, 10.591D, 10.601D, 10.711D, 10.741D, 10.713D, 10.623D, 10.646D, 10.443D, 10.546D,
			10.392D, 10.515D, 10.499D, 10.746D, 10.95D, 10.841D, 10.964D, 10.74D, 10.647D, 10.659D,
			10.738D, 10.861D, 10.839D, 10.905D, 10.928D, 10.969D, 11.041D, 11.131D, 11.047D, 11.084D,
			11.145D, 10.928D, 11.072D, 11.073D, 11.174D, 11.256D, 11.237D, 11.184D, 11.174D, 11.218D,
			11.284D, 11.293D, 11.243D, 11.211D, 11.201D, 11.305D, 11.224D, 11.213D, 11.279D, 11.367D,
			11.489D, 11.498D, 11.753D, 11.67D, 11.763D, 12.037D, 11.923D, 12.053D, 12D, 12.063D,
			11.972D, 12.01D, 12.129D, 12.314D, 12.338D, 12.28D, 12.382D, 12.272D, 12.005D, 12.022D,
			11.755D, 12.049D, 12.211D, 12.311D, 12.303D, 12.388D, 12.432D, 12.515D, 12.608D, 12.686D,
			12.691D, 12.703D, 12.752D, 12.621D, 12.663D, 12.349D, 12.111D, 12.192D, 12.144D, 12.201D,
			11.934D, 12.029D, 11.83D, 11.954D, 11.981D}
		' Serves only as the guard that skips the whole calculation for an empty benchmark; the
		' loop bound comes from the Close field.
		Dim recordcountPI As Integer = db.GetField("BenchmarkIdx").GetRecordCount
		Dim recordclose As Integer = db.GetField("Close").GetRecordCount
		' Its Items are replaced by listOfIND only when the loop finishes without an exception.
		Dim ret As New Field(strAlias, RecordCount)
		Dim x As New Indicator
		Dim listPChg As New List(Of Decimal)
		Dim listPChgBm As New List(Of Decimal)
		Dim listPainIndex As New List(Of Decimal)
		' Output values in record order. Decimal results become text when they are added.
		Dim listOfIND As New List(Of String)()
		' These four lists and listPchgInf are filled only for their own indicator codes, with one
		' entry per record, so index i lines up with listPChg.
		Dim listPchgInf As New List(Of Decimal)
		Dim listOfUp As New List(Of Decimal)
		Dim listOfDown As New List(Of Decimal)
		Dim listOfUpBm As New List(Of Decimal)
		Dim listOfDownBm As New List(Of Decimal)

		Try
			' A Period of 1 skips everything, which also keeps MeanSd away from its division by
			' Period − 1.
			If Period <> 1 AndAlso recordcountPI <> 0 Then
				' The helpers read the lists by record number i. Each pass adds exactly one
				' entry to listPChg and listPChgBm, and the loop starts at record 0 even when
				' Start is not 0, so list positions match i and the returned field has every record.
				' BenchmarkIdx is read at the same index as Close, so the two fields must line
				' up record for record.
				For i = 0 To db.GetField("Close").GetRecordCount - 1

					'PChg
					Close_Price = db.GetField("Close").GetValue(i)
					CloseBm = db.GetField("BenchmarkIdx").GetValue(i)
					' Decimal prices pass through Double in CalculatePChg and back, so changes
					' keep at most six decimals. On record 0 both previous prices are still 0, so
					' both first changes are 0.
					PChg = CalculatePChg(Close_Price, PrevClose_Price)
					listPChg.Add(PChg)
					PChgBm = CalculatePChg(CloseBm, PrevClose_PriceBm)
					listPChgBm.Add(PChgBm)
					'PainINdex
					If NameIndicator = "PI" OrElse NameIndicator = "MXD" OrElse NameIndicator = "PR" Then
						' Here drawdown is the running peak of Close since record 0, not a loss.
						' It starts at 0, so the first positive close becomes the peak.
						drawdown = Me.DrawDown(Close_Price, drawdown)
						' Relative distance below the peak: 0 at a new high and negative
						' otherwise. Example: peak 100 and close 90 give (90 − 100) / 100 = −0.1,
						' stored as −10 after the ×100 below. A first close of 0 or less leaves
						' the peak at 0, the division throws, and the Catch ends the whole loop.
						pain_index = Decimal.Divide((Close_Price - drawdown), drawdown)
						' Truncates toward zero at six decimals, so −0.1234567 becomes −0.123456.
						pain_index = Decimal.Divide(Decimal.Truncate(pain_index * 1000000), 1000000)
						listPainIndex.Add(pain_index * 100)
					Else
						If NameIndicator = "DCT" Then
							' Gains are stored as 0 rather than skipped, so listOfDown keeps one
							' entry per record and stays indexable by i.
							If PChg < 0 Then listOfDown.Add(PChg) Else listOfDown.Add(0)
							If PChgBm < 0 Then listOfDownBm.Add(PChgBm) Else listOfDownBm.Add(0)
						ElseIf NameIndicator = "UCAP" Then
							' Losses are stored as 0 for the same reason, keeping listOfUp aligned
							' with i.
							If PChg > 0 Then listOfUp.Add(PChg) Else listOfUp.Add(0)
							If PChgBm > 0 Then listOfUpBm.Add(PChgBm) Else listOfUpBm.Add(0)
						ElseIf NameIndicator = "INFOR" Then
							' Active change per record, fund minus benchmark. InformationRatio
							' takes its deviation from this list.
							listPchgInf.Add(PChg - PChgBm)
						End If
					End If

					' Record 0 always has change 0, and a full window needs Period changes after
					' it, so the first value comes at i = Period. Example: Period 20 gives markers
					' for records 0 to 19 and a first result over changes 1 to 20.
					If i >= Period Then
						' Plain window average with multiplier 1. SD, SKN, KTS and VAR reuse Mean_
						' as the centre of their deviations.
						Mean_ = Mean(Rolling(listPChg, i, Period), Period, "")
						MeanBm_ = Mean(Rolling(listPChgBm, i, Period), Period, "")
						Select Case NameIndicator
							Case "SD"
								' Only SD and SKN are rounded, to five decimals; the other codes
								' are stored unrounded.
								x.sd = Round(StandardDeviation(listPChg, Mean_, i, Period, ""), 5)
								listOfIND.Add(x.sd)
							Case "SKN"
								x.sn = Round(Skewness(listPChg, Mean_, i, Period, ""), 5)
								listOfIND.Add(x.sn)
							Case "ALPHA"
								x.alpha = Alpha(listPChg, listPChgBm, i, Period)
								listOfIND.Add(x.alpha)
							Case "DD"
								x.dd = DownsideDeviation(listPChg, i, Period)
								listOfIND.Add(x.dd)
							Case "RSQ"
								x.rs = RSquare(listPChg, listPChgBm, i, Period)
								listOfIND.Add(x.rs)
							Case "BETA"
								x.beta = Beta(listPChg, listPChgBm, i, Period)
								listOfIND.Add(x.beta)
							Case "PI"
								x.pain_index = PainIndex(listPainIndex, i, Period)
								listOfIND.Add(x.pain_index)
							Case "ER"
								x.excess_reuturn = ExcessReturn(listPChg, listPChgBm, i, Period, "")
								listOfIND.Add(x.excess_reuturn)
							Case "SHR"
								x.sharp_ratio = SharpRatio(listPChg, i, Period, ChartPeriod)
								listOfIND.Add(x.sharp_ratio)
							Case "PR"
								x.pain_ratio = PainRatio(listPChg, listPainIndex, i, Period, ChartPeriod)
								listOfIND.Add(x.pain_ratio)
							Case "STR"
								x.sortino_ratio = SortinoRatio(listPChg, i, Period, "")
								listOfIND.Add(x.sortino_ratio)
							Case "MXD"
								x.maximumdrawdown = MaximumDrawDown(listPainIndex, i, Period)
								listOfIND.Add(x.maximumdrawdown)
							Case "KTS"
								' Kurtosis takes Period before Record, unlike the other helpers,
								' and the arguments here follow that order.
								x.kurtosis = Kurtosis(listPChg, Mean_, Period, i)
								listOfIND.Add(x.kurtosis)
							Case "VAR"
								' The constant is the quantile input z for the expansion inside
								' ValueAtRick.
								x.value_at_rick = ValueAtRick(-1.64485D, listPChg, i, Period, Mean_)
								listOfIND.Add(x.value_at_rick)
							Case "INFOR"
								x.information_ratio = InformationRatio(listPChg, listPChgBm, listPchgInf, i, Period, "")
								listOfIND.Add(x.information_ratio)
							Case "OMG"
								x.omega = Omega(listPChg, i, Period)
								listOfIND.Add(x.omega)
							Case "UCAP"
								x.up_capture = UpCapture(listOfUp, listOfUpBm, i, Period)
								listOfIND.Add(x.up_capture)
							Case "DCT"
								x.down_capture = DownCapture(listOfDown, listOfDownBm, i, Period)
								listOfIND.Add(x.down_capture)
						End Select
					Else
						' Fixed marker text for records whose window is not yet full, so there is
						' still one output per record.
						listOfIND.Add("-900000000")
					End If


					' Updated last so that the next record's change is measured against this one.
					PrevClose_Price = Close_Price
					PrevClose_PriceBm = CloseBm
				Next
				' Reached only when no exception escaped the loop; otherwise the Field keeps the
				' contents it was created with.
				ret.Items = listOfIND
			End If
		Catch ex As Exception
			' The message stays in a local, so the caller is not told of a failure and gets the
			' Field either way.
			s = ex.Message
		End Try

		Return ret
	End Function
	''' <summary>
	''' Sums the Period entries ending at Record. Calculate calls it only with Record ≥ Period, so
	''' the first index is at least 1. An index out of range throws and returns the sum gathered so
	''' far.
	''' </summary>
	Private Function Rolling(ByVal ListOfPChg As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim temp_start As Integer = 0
		Dim SummaryRolling As Decimal = 0
		Try
			temp_start = Record - (Period - 1)
			For i As Integer = temp_start To Record
				SummaryRolling += ListOfPChg(i)
			Next
		Catch ex As Exception
		End Try
		Return SummaryRolling
	End Function
	''' <summary>
	''' Divides the window sum by Period, then multiplies by a factor chosen from Case_Peroid: 1 for
	''' an empty string, the CasePeriod value for day, week or month, and 0 for any other text.
	''' Example: sum 0.02 over Period 20 gives 0.001, or 0.245 with "day". A Period of 0 throws and
	''' returns 0.
	''' </summary>
	Private Function Mean(ByVal SummaryRolling As Decimal, ByVal Period As Integer, ByVal Case_Peroid As String) As Decimal
		Dim ret As Decimal = 0
		Dim NumberOfPeriod As Integer = 0
		Try
			Select Case Case_Peroid
				Case ""
					NumberOfPeriod = 1 'harian number of'a period adalah 1 dan ret_value =Summary_Of_Month/( Period*1)
				Case "day"
					NumberOfPeriod = CasePeriod.day
				Case "week"
					NumberOfPeriod = CasePeriod.week
				Case "month"
					NumberOfPeriod = CasePeriod.month
			End Select


			ret = SummaryRolling / Period
			ret = ret * NumberOfPeriod
		Catch ex As Exception
		End Try
		Return (ret)
	End Function
	''' <summary>
	''' Recomputes changes straight from the Close field instead of the lists. With Start 0 it reads
	''' records 0 through Period, and that end moves back to the Date record count minus Period when
	''' it reaches past it. The first change is 0 because prevclose starts at 0. The sum is divided
	''' by Period, and a zero sum or Period gives 0.
	''' </summary>
	Private Function CalculateMean(ByVal db As Recordset, ByVal Start As Integer, ByVal Period As Integer) As Decimal
		Dim ReturnVal As Decimal = 0
		Dim ClosePrice As Decimal = 0
		Dim prevclose As Decimal = 0
		Dim Pchg As Decimal = 0
		Dim SumOfPallPchg As Decimal = 0
		Dim TempStart As Integer = 0
		Try
			If Start <> 0 Then
				TempStart = Start - Period
			Else
				TempStart = Period
			End If

			If TempStart >= db.GetField("Date").GetRecordCount Then
				TempStart = db.GetField("Date").GetRecordCount - Period
			End If

			For i As Integer = Start To TempStart
				ClosePrice = db.GetField("Close").GetValue(i)
				Pchg = CalculatePChg(ClosePrice, prevclose)
				SumOfPallPchg += Pchg
				prevclose = ClosePrice
			Next

			If SumOfPallPchg <> 0 AndAlso Period <> 0 Then
				ReturnVal = SumOfPallPchg / Period
			End If
		Catch ex As Exception
		End Try
		Return ReturnVal
	End Function
	''' <summary>
	''' Fractional change from PrevPrice to ClosePrice, truncated toward zero at six decimals.
	''' Example: 100 to 105 gives 0.05, and 100 to 100.00001 gives 0.0000001, which truncates to 0.
	''' A previous price of 0 or an unchanged price returns 0, which is how record 0 gets 0.
	''' </summary>
	Public Function CalculatePChg(ByVal ClosePrice As Double, ByVal PrevPrice As Double) As Double
		Dim Pchg As Double = 0
		Dim Diff As Double = 0
		Try
			Diff = ClosePrice - PrevPrice

			If PrevPrice <> 0 AndAlso Diff <> 0 Then
				Pchg = CDbl(Diff / PrevPrice)

				Pchg = CDbl(Truncate(Pchg * 1000000) / 1000000)
			End If

		Catch ex As Exception
		End Try

		Return Pchg
	End Function
	''' <summary>
	''' Sample variance of the window: each squared deviation from Mean is divided by Period − 1 and
	''' summed. Mean must be the average of the same list and window for the result to be a
	''' variance. On an exception the function ends without a Return and yields 0.
	''' </summary>
	Private Function MeanSd(ByVal listOfPChg As List(Of Decimal), ByVal Mean As Decimal, ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim SumOfMeanPchg As Decimal = 0
		Dim TempStart As Integer = 0
		Dim Pchg As Decimal = 0
		Dim s As String = ""
		Try
			TempStart = Record - (Period - 1)
			For i As Integer = TempStart To Record
				Pchg = listOfPChg(i)
				SumOfMeanPchg += CDbl((Pchg - Mean) ^ 2) / (Period - 1)
			Next
			Return SumOfMeanPchg
		Catch ex As Exception
			s = ex.Message
		End Try

	End Function
	''' <summary>
	''' Square root of MeanSd, taken in Double. An empty Case_Period returns it unscaled. Day, week
	''' or month multiply it by the square root of the CasePeriod value, and any other text leaves
	''' 0. Example: variance 0.0001 gives 0.01, or 0.01 × √12 ≈ 0.0346 with "month".
	''' </summary>
	Private Function StandardDeviation(ByVal listPChg As List(Of Decimal), ByVal Mean As Decimal, ByVal Record As Integer, ByVal Period As Integer, ByVal Case_Period As String) As Decimal
		Dim ReturnVal As Decimal = 0
		Dim SumOfMeanPchg As Decimal = 0
		Dim sqrt As Decimal = 0
		Dim s As String = ""
		Try
			SumOfMeanPchg = MeanSd(listPChg, Mean, Record, Period)

			sqrt = Math.Sqrt(SumOfMeanPchg)

			Select Case Case_Period
				Case ""
					ReturnVal = sqrt
				Case CasePeriod.day.ToString
					ReturnVal = CDbl(sqrt) * Math.Sqrt(CasePeriod.day)
				Case CasePeriod.week.ToString
					ReturnVal = CDbl(sqrt) * Math.Sqrt(CasePeriod.week)
				Case CasePeriod.month.ToString
					ReturnVal = CDbl(sqrt) * Math.Sqrt(CasePeriod.month)
			End Select
		Catch ex As Exception
			s = ex.Message
		End Try

		Return ReturnVal
	End Function
	''' <summary>
	''' Sums the cubed standardized deviations over the window. The standard deviation is recomputed
	''' on every iteration from the same window, so it has the same value each time. A zero
	''' deviation throws on the first element and returns 0.
	''' </summary>
	Private Function MeanSkewness(ByVal listOfPChg As List(Of Decimal), ByVal Mean As Decimal, ByVal Record As Integer, ByVal Period As Integer) As Decimal

		Dim SumOfMeanSkw As Decimal = 0
		Dim tempStart As Integer = 0
		Dim Pchg As Decimal = 0
		Dim skw As Decimal = 0
		Dim sd As Decimal = 0
		Dim s As String = ""
		Try
			tempStart = Record - (Period - 1)
			For i As Integer = tempStart To Record
				Pchg = listOfPChg(i)
				skw = Pchg - Mean
				sd = StandardDeviation(listOfPChg, Mean, Record, Period, "")
				SumOfMeanSkw += CDbl(skw / sd) ^ 3
			Next
		Catch ex As Exception
			s = ex.Message
		End Try

		Return SumOfMeanSkw
	End Function
	''' <summary>
	''' Average of the cubed standardized deviations, with no small-sample correction. Example: the
	''' window −0.01, 0, 0.01 has cubes that cancel, giving 0.
	''' </summary>
	Private Function Skewness(ByVal listPChg As List(Of Decimal), ByVal Mean As Decimal, ByVal Record As Integer, ByVal Period As Integer, ByVal Case_Period As String) As Decimal
		Dim s As String = ""
		Dim ret_value As Decimal = 0
		Dim SummationOfMeanSkw As Decimal = 0
		Try
			SummationOfMeanSkw = MeanSkewness(listPChg, Mean, Record, Period)
			ret_value = SummationOfMeanSkw / Period
		Catch ex As Exception
			s = ex.Message
		End Try
		Return ret_value
	End Function
	''' <summary>
	''' Root mean square of the losses only: gains count as 0, the sum is divided by Period rather
	''' than Period − 1, and the result is scaled ×100. Example: 0.01, −0.02, 0.03, −0.01 give
	''' squares 0, 0.0004, 0, 0.0001, and √(0.0005 / 4) ≈ 0.01118 is returned as 1.118.
	''' </summary>
	Private Function DownsideDeviation(ByVal listOfPChg As List(Of Decimal), ByVal Record As Integer, ByVal Period As Decimal) As Decimal
		Dim Summary As Decimal = 0
		Dim Chg As Decimal = 0
		Dim Sqrt As Decimal = 0
		Dim temp_start As Integer = 0
		Try
			temp_start = (Record - (Period - 1))
			For i As Integer = temp_start To Record
				Chg = listOfPChg(i)
				If Chg > 0 Then Chg = 0
				Summary += Chg ^ 2
			Next

			Sqrt = CDbl(Math.Sqrt(CDbl(Summary / Period)))
		Catch ex As Exception
		End Try
		Return Sqrt * 100
	End Function
	''' <summary>
	''' Gathers the sums for the Pearson correlation of fund changes (Chg) against benchmark changes
	''' (Bm) over the window.
	''' </summary>
	Private Function RSquare(ByVal listOfPChg As List(Of Decimal), ByVal listOfPChgBm As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim SumOfY As Decimal = 0
		Dim SumOfY2 As Decimal = 0
		Dim SumOfX2 As Decimal = 0
		Dim SumOfX As Decimal = 0
		Dim SumOfXY As Decimal = 0
		Dim SumOfPChg As Decimal = 0
		Dim SumOfPChgBm As Decimal = 0
		Dim Chg As Decimal = 0
		Dim Bm As Decimal = 0
		Dim temp_start As Decimal = 0
		Dim Pembilang As Decimal = 0
		Dim Penyebut As Decimal = 0
		Dim R_Squared As Decimal = 0
		Try
			temp_start = (Record - (Period - 1))
			For i As Integer = CInt(temp_start) To Record
				Chg = listOfPChg(i)
				Bm = listOfPChgBm(i)

				SumOfPChg += Chg
				SumOfPChgBm += Bm

				SumOfY2 += (Chg ^ 2)
				SumOfX2 += (Bm ^ 2)
				SumOfXY += Chg * Bm
			Next

			' n·Σxy − Σx·Σy is the covariance numerator. The variance terms below use the same
			' n-scaled form, so n cancels in the ratio.
			SumOfXY = CDec(Period) * (SumOfXY)
			Pembilang = SumOfPChg * SumOfPChgBm

			Pembilang = SumOfXY - Pembilang

			' Each term is n times the sum of squares minus the square of the sum, which is 0 only
			' when that series is constant in the window.
			SumOfY = (Period * SumOfY2) - (SumOfPChg ^ 2)
			SumOfX = (Period * SumOfX2) - (SumOfPChgBm ^ 2)

			Penyebut = Math.Sqrt(SumOfY * SumOfX)

			' The ratio is the correlation coefficient, between -1 and 1, and its square is
			' returned times 100. A window with no variation in either series makes Penyebut 0, the
			' division throws, and 0 is returned.
			R_Squared = CDec((Pembilang / Penyebut) ^ 2)

		Catch ex As Exception
		End Try

		Return R_Squared * 100
	End Function
	''' <summary>
	''' Least-squares slope of fund changes on benchmark changes over the window, (nΣxy − ΣxΣy) /
	''' (nΣx² − (Σx)²) with x the benchmark. Example: when every fund change is twice the benchmark
	''' change the slope is 2, returned as 200. A benchmark that does not move in the window gives a
	''' zero denominator and 0.
	''' </summary>
	Private Function Beta(ByVal listOfPchg As List(Of Decimal), ByVal listOfPChgBm As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim SumOfX2 As Decimal = 0
		Dim SumOfXY As Decimal = 0
		Dim SumOfPChg As Decimal = 0
		Dim SumOfPChgBm As Decimal = 0
		Dim Chg As Decimal = 0
		Dim Bm As Decimal = 0
		Dim temp_start As Integer = 0
		Dim Pembilang As Decimal = 0
		Dim Penyebut As Decimal = 0
		Dim beta_value As Decimal = 0
		Dim s As String = ""
		Try
			temp_start = Record - (Period - 1)
			For i As Integer = temp_start To Record
				Chg = listOfPchg(i)
				Bm = listOfPChgBm(i)

				SumOfPChg += Chg
				SumOfPChgBm += Bm

				SumOfX2 += (Bm ^ 2)
				SumOfXY += Chg * Bm
			Next

			Pembilang = (Period * SumOfXY) - (SumOfPChg * SumOfPChgBm)

			Penyebut = (Period * SumOfX2) - (SumOfPChgBm ^ 2)

			beta_value = Pembilang / Penyebut

		Catch ex As Exception
			s = ex.Message
		End Try

		' Alpha divides this scaled value by 100 before use, so changing the scaling here
		' also changes Alpha.
		Return beta_value * 100
	End Function
	''' <summary>
	''' Intercept of the same regression, scaled ×100. Example: fund sum 0.05, benchmark sum 0.02,
	''' beta 2 and Period 10 give (0.05 − 0.04) / 10 = 0.001, returned as 0.1.
	''' </summary>
	Private Function Alpha(ByVal listOfPChg As List(Of Decimal), ByVal listOfPChgBm As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim temp_start As Integer = 0
		Dim ret_value As Decimal = 0
		Dim Chg As Decimal = 0
		Dim bm As Decimal = 0
		Dim SumOfPChg As Decimal = 0
		Dim SumOfPChgBm As Decimal = 0
		Dim betaValue As Decimal = 0
		Dim s As String = ""
		Try
			temp_start = Record - (Period - 1)

			For i As Integer = temp_start To Record
				Chg = listOfPChg(i)
				bm = listOfPChgBm(i)

				SumOfPChg += Chg
				SumOfPChgBm += bm
			Next
			betaValue = Beta(listOfPChg, listOfPChgBm, Record, Period) / 100

			' Both sums are divided by Period together, so this is the mean fund change minus beta
			' times the mean benchmark change.
			ret_value = (SumOfPChg - (betaValue * SumOfPChgBm)) / Period
		Catch ex As Exception
			s = ex.Message
		End Try
		Return ret_value * 100
	End Function
	''' <summary>
	''' Returns the larger of close and Max, so passing its result back in on the next record keeps
	''' a running peak.
	''' </summary>
	Private Function DrawDown(ByVal close As Decimal, ByVal Max As Decimal) As Decimal
		Dim ReturnVal As Decimal = 0

		Try
			If close > Max Then
				ReturnVal = close
			Else
				ReturnVal = Max
			End If
		Catch ex As Exception
		End Try

		Return ReturnVal

	End Function
	''' <summary>
	''' Average of the stored drawdown percentages over the window. With positive prices each stored
	''' value is at or below 0, so the result is too. Example: −10, 0, −5 with Period 3 give −5.
	''' </summary>
	Private Function PainIndex(ByVal lisrDD As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim ReturnVal As Decimal = 0
		Dim temp_start As Integer = 0
		Dim SumOfDD As Decimal = 0
		Try
			temp_start = Record - (Period - 1)
			For i As Integer = temp_start To Record
				SumOfDD += lisrDD(i)
			Next

			ReturnVal = SumOfDD / Period
		Catch ex As Exception
		End Try

		Return ReturnVal
	End Function
	''' <summary>
	''' Same running-maximum rule as DrawDown: returns whichever of the two values is larger.
	''' </summary>
	Private Function MaxPainIndex(ByVal close_price As Decimal, ByVal previous_max As Decimal) As Decimal
		Dim ret_val As Decimal = 0
		Try
			If close_price > previous_max Then
				ret_val = close_price
			Else
				ret_val = previous_max
			End If
		Catch ex As Exception

		End Try
		Return ret_val
	End Function
	''' <summary>
	''' Relative distance of close_price from the peak. A zero peak returns 0 instead of dividing.
	''' Example: 95 against 100 gives −0.05.
	''' </summary>
	Private Function DrawdownPainIndex(ByVal close_price As Decimal, ByVal max_pain_index As Decimal) As Decimal
		Dim ret_val As Decimal = 0
		Try
			If CDbl(max_pain_index) = 0 Then
				ret_val = 0
			Else
				ret_val = (close_price - max_pain_index) / max_pain_index
			End If
		Catch ex As Exception

		End Try
		Return ret_val
	End Function
	''' <summary>
	''' Window mean over the sample standard deviation. Both are unscaled because Mean and
	''' StandardDeviation receive an empty period string, so ChartPeriod does not enter the result.
	''' Example: mean 0.001 and deviation 0.01 give 0.1. A zero deviation throws and returns 0.
	''' </summary>
	Private Function SharpRatio(ByVal listOfPChg As List(Of Decimal), ByVal Record As Decimal, ByVal Period As Decimal, ByVal ChartPeriod As String) As Decimal
		Dim ret_value As Decimal = 0 'where will be filled sharp ratio
		Dim SummaryOfValue As Decimal = 0
		Dim Mean_ As Decimal = 0
		Dim Standard_Deviation As Decimal = 0
		Try
			'referring to trading technical analysis, sharp ratio has a number value for per duration/chat period (year (245(trading day, avarage), 52( avarage weekly 52 (per year)/week, or 12(trading monthly avarage) (per year)
			'is equal calculate mean / standard deviation (the period each duration) .
			'mean = sum of rolling pchg (per period of chart (day, week, or month)) / period(60 days for example )
			'standard deviation is a sqrt of mean of standard deviation
			'mean of standard deviation = ((pchg-mean)^2)/(period - 1)

			Mean_ = Mean(Rolling(listOfPChg, Record, Period), Period, "")
			SummaryOfValue = Mean(Rolling(listOfPChg, Record, Period), Period, "")

			Standard_Deviation = StandardDeviation(listOfPChg, Mean_, Record, Period, "")
			ret_value = Mean_ / Standard_Deviation

		Catch ex As Exception

		End Try

		Return ret_value
	End Function
	''' <summary>
	''' The window mean, scaled by Case_Period through Mean, is multiplied by 100 and divided by
	''' PainIndex of the stored drawdowns. Calculate passes ChartPeriod, so text other than empty,
	''' day, week or month makes the mean 0. Example with empty text: mean 0.001 gives 0.1, and a
	''' pain index of −2 gives −0.05. A window whose drawdowns are all 0 throws and returns 0.
	''' </summary>
	Private Function PainRatio(ByVal listOfPChg As List(Of Decimal), ByVal drawdown As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer, ByVal Case_Period As String) As Decimal
		Dim ret_value As Decimal = 0
		Dim Mean_ As Decimal = 0
		Dim Pain_Index As Decimal = 0
		Try
			'pain ratio  = mean /pain inddex
			'pain index = sumofdrawdown(period) / period
			Mean_ = Mean(Rolling(listOfPChg, Record, Period), Period, Case_Period)
			Pain_Index = PainIndex(drawdown, Record, Period)

			ret_value = (Mean_ * 100) / Pain_Index

		Catch ex As Exception

		End Try
		Return ret_value
	End Function
	''' <summary>
	''' With an empty Case_Period the result is the mean times 100 over DownsideDeviation, which is
	''' already ×100, so both are in percent. Example: mean 0.001 and downside deviation 1.118 give
	''' 0.1 / 1.118 ≈ 0.0894. For day, week or month the mean already carries the CasePeriod
	''' multiplier and is divided by the downside deviation times that value's square root. A window
	''' with no losses has zero downside deviation and returns 0.
	''' </summary>
	Private Function SortinoRatio(ByVal listOfPChg As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer, ByVal Case_Period As String) As Decimal
		'sortino ratio has a number value for per duration/chat period (year (245(trading day, avarage), 52( avarage weekly 52 (per year)/week, or 12(trading monthly avarage) (per year)
		'is equal calculate mean / downside deviation (the period each duration) 
		'mean = sum of rolling pchg (per period of chart (day, week, or month)) / period(60 days for example )
		'downside deviation is a sqrt of summary of min(pchg_per_period,0)^2) / period
		Dim ret_value As Decimal = 0
		Dim Mean_ As Decimal = 0
		Dim Downside_Deviation As Decimal = 0
		Try
			Downside_Deviation = DownsideDeviation(listOfPChg, Record, Period)
			Mean_ = Mean(Rolling(listOfPChg, Record, Period), Period, Case_Period)

			Select Case Case_Period
				Case ""
					ret_value = ((Mean_ * 100) / Downside_Deviation)
				Case CasePeriod.day.ToString
					ret_value = ((Mean_) / ((Downside_Deviation) * Math.Sqrt(CasePeriod.day)))
				Case CasePeriod.week.ToString
					ret_value = (Mean_ / ((Downside_Deviation) * Math.Sqrt(CasePeriod.week)))
				Case CasePeriod.month.ToString
					ret_value = (Mean_ / ((Downside_Deviation) * Math.Sqrt(CasePeriod.month)))
			End Select

		Catch ex As Exception

		End Try

		Return ret_value
	End Function
	''' <summary>
	''' Lowest stored drawdown in the window. The search starts from 0, so the result is never above
	''' 0. Example: −1, −5, −3 give −5.
	''' </summary>
	Private Function MaximumDrawDown(ByVal drawdown As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim DrawDown_ As Decimal = 0
		Dim temp_start As Integer = 0
		Dim MinimumDrawDown As Decimal = 0
		Try
			temp_start = Record - (Period - 1)

			For i As Integer = temp_start To Record
				DrawDown_ = drawdown(i)
				If DrawDown_ < MinimumDrawDown Then
					MinimumDrawDown = DrawDown_
				End If
			Next
		Catch ex As Exception

		End Try

		Return MinimumDrawDown
	End Function
	''' <summary>
	''' Average of the fourth powers of the standardized deviations, in raw form without subtracting
	''' 3. The deviation is recomputed on every iteration from the same window. A zero deviation
	''' throws and returns 0.
	''' </summary>
	Private Function Kurtosis(ByVal listOfPChg As List(Of Decimal), ByVal Mean As Decimal, ByVal Period As Integer, ByVal Record As Integer) As Decimal
		Dim Sd_ As Decimal = 0
		Dim pchg As Decimal = 0
		Dim temp_start As Integer = 0
		Dim SummaryOfValue As Decimal = 0
		Dim ret_value As Decimal = 0
		Try
			temp_start = Record - (Period - 1)
			For i As Integer = temp_start To Record
				Sd_ = StandardDeviation(listOfPChg, Mean, Record, Period, "")
				pchg = listOfPChg(i)
				SummaryOfValue += ((pchg - Mean) / Sd_) ^ 4
			Next
			ret_value = SummaryOfValue / Period
		Catch ex As Exception
		End Try

		Return ret_value
	End Function
	''' <summary>
	''' Computes skewness and raw kurtosis in one pass using the supplied deviation, and returns
	''' them under the keys "SKN" and "KTS". A zero sd throws before either key is added, which
	''' leaves the dictionary empty.
	''' </summary>
	Private Function calculateForValueAtRick(ByVal listOfPChg As List(Of Decimal), ByVal sd As Decimal, ByVal Mean As Decimal, ByVal Record As Integer, ByVal Period As Integer) As Dictionary(Of String, Decimal)
		Dim temp_start As Integer = 0
		Dim Pchg As Decimal = 0
		Dim Diff As Decimal = 0
		Dim listOfValueAndreturn As New Dictionary(Of String, Decimal)()
		Dim SummaryDiff As Decimal = 0
		Dim SkewnessVal As Decimal = 0
		Dim KurtosisVal As Decimal = 0
		Dim s As String = ""
		Try
			temp_start = Record - (Period - 1)
			For i As Integer = temp_start To Record
				Pchg = listOfPChg(i)
				Diff = Pchg - Mean
				SummaryDiff += (Diff / sd) ^ 3
				KurtosisVal += ((Pchg - Mean) / sd) ^ 4
			Next
			SkewnessVal = SummaryDiff / Period
			KurtosisVal = KurtosisVal / Period

			listOfValueAndreturn.Add("SKN", SkewnessVal)
			listOfValueAndreturn.Add("KTS", KurtosisVal)
		Catch ex As Exception
			s = ex.Message
		End Try

		Return listOfValueAndreturn
	End Function
	''' <summary>
	''' Adjusts the quantile input medium_value with the Cornish-Fisher expansion, using the window
	''' skewness S and kurtosis K. It then returns Mean + Z × deviation, scaled ×100.
	''' </summary>
	Private Function ValueAtRick(ByVal medium_value As Decimal, ByVal listOfPChg As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer, ByVal Mean As Decimal) As Decimal
		Dim deviation As Decimal = 0
		Dim value As Decimal = 0
		Dim FinalValue As Decimal = 0
		Dim ZValue As Decimal = 0
		Dim Value1 As Decimal = 0
		Dim Value2 As Decimal = 0
		Dim Value3 As Decimal = 0
		Dim calculationOFVaR As Dictionary(Of String, Decimal) = Nothing
		Dim SkewnessVal As Decimal = 0
		Dim KurtosisVal As Decimal = 0
		Try
			deviation = StandardDeviation(listOfPChg, Mean, Record, Period, "")
			calculationOFVaR = calculateForValueAtRick(listOfPChg, deviation, Mean, Record, Period)
			' An empty dictionary, from a zero deviation, makes this lookup throw, so FinalValue
			' stays 0 and 0 is returned.
			SkewnessVal = calculationOFVaR("SKN")
			KurtosisVal = calculationOFVaR("KTS")
			' Together with the next three lines this forms Z = z + (z² − 1)S/6 + (z³ − 3z)(K −
			' 3)/24 − (2z³ − 5z)S²/36. With S at 0 and K at 3 the correction terms vanish and Z
			' equals the input.
			Value1 = medium_value + ((((medium_value ^ 2) - 1) / 6) * SkewnessVal)
			Value2 = (((medium_value ^ 3) - (3 * medium_value)) / 24) * (KurtosisVal - 3)
			Value3 = ((2 * (medium_value ^ 3)) - (5 * medium_value)) / 36 * (SkewnessVal ^ 2)
			ZValue = Value1 + Value2 - Value3
			FinalValue = Mean + (ZValue * deviation)
		Catch ex As Exception
		End Try
		Return FinalValue * 100

	End Function
	''' <summary>
	''' Divides the excess return, already ×100, by the sample standard deviation of the per-record
	''' differences, also ×100, so both are in percent. Example: excess 0.05 and deviation 0.005
	''' give 0.05 / 0.5 = 0.1. listOfDiff must line up with the change lists, and Calculate fills it
	''' only for INFOR.
	''' </summary>
	Private Function InformationRatio(ByVal listOfPChg As List(Of Decimal), ByVal listOfPChgBm As List(Of Decimal), ByVal listOfDiff As List(Of Decimal), ByVal Record As Decimal, ByVal Period As Decimal, ByVal Case_Period As String) As Decimal
		Dim temp_start As Integer = 0
		Dim Chg As Decimal = 0
		Dim bm As Decimal = 0
		Dim MeanOfStandard As Decimal = 0
		Dim MeanPChg As Decimal = 0
		Dim MeanBm As Decimal = 0
		Dim Excess_ret As Decimal = 0
		Dim StandardDeviationOfdiff As Decimal = 0
		Dim ret_value As Decimal = 0
		Try

			MeanOfStandard = Mean(Rolling(listOfDiff, Record, Period), Period, "")

			Excess_ret = ExcessReturn(listOfPChg, listOfPChgBm, Record, Period, Case_Period)

			StandardDeviationOfdiff = StandardDeviation(listOfDiff, MeanOfStandard, Record, Period, Case_Period)

			ret_value = Excess_ret / (StandardDeviationOfdiff * 100)

		Catch ex As Exception
			Dim s As String = ex.Message
		End Try

		Return ret_value
	End Function
	''' <summary>
	''' Sum of gains over the absolute sum of losses in the window; zero changes count toward
	''' neither. Example: 0.02, −0.01, 0.03, −0.02 give 0.05 / 0.03 ≈ 1.6667. A window without
	''' losses divides by zero and returns 0.
	''' </summary>
	Public Function Omega(ByVal listOfPChg As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim ret_value As Decimal = 0
		Dim SumPosValue As Decimal = 0
		Dim SumNegValue As Decimal = 0
		Dim temp_start As Integer = 0
		Dim Chg As Decimal = 0
		Try
			temp_start = Record - (Period - 1)

			For i As Integer = temp_start To Record
				Chg = listOfPChg(i)
				If Chg > 0 Then
					SumPosValue += Chg
				End If

				If Chg < 0 Then SumNegValue += Chg
			Next

			ret_value = SumPosValue / Math.Abs(SumNegValue)
		Catch ex As Exception

		End Try
		Return ret_value
	End Function
	''' <summary>
	''' Compounds 1 + change across the window for fund and benchmark, then returns the fund product
	''' over the benchmark product. Example: fund 0.01, 0, 0.02 gives 1.0302, benchmark 0.01, 0,
	''' 0.01 gives 1.0201, and the ratio is about 1.0099.
	''' </summary>
	Private Function UpCapture(ByVal up As List(Of Decimal), ByVal upBm As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim temp_start As Integer = 0
		Dim GeoValue As Decimal = 1
		Dim GeoValueBm As Decimal = 1
		Dim Chg As Decimal = 0
		Dim ChgBm As Decimal = 0
		Dim ret_value As Decimal = 0
		Try
			'number of up capture. count from today by the period, then if pchg>0 get the pchg put to geo_ret and skip if less then 0
			' for example: period 2 =>
			'				record 1	= 1+0.1
			' 				record 2	= 1+0.2
			' 				record 3	= 1+0
			' 				record 4	= 1+(-0.1)
			' 				record 5	= 1+0.7
			' get index number of record = record 5 
			' result 	= record 1 + record 2 + record 0 + record 5 ((1+0.1)*(1+0.2)*(1+0)*(1+0.7)) ,compare compare amount value to their benchmark in period (11 = 1+0.1, 1.32 = 1+0.2*1.1, 1.32=1+0*1.32, 2.244 = 1+0.7*1.32)
			'				geo= 1*11*1.32*1.32*2.244 = 2.1809
			'         = record 1 + record 2 + record 5													((1+0.1)*(1+0.2)*(1+0.7)), compare compare amount value to their benchmark(11 = 1+0.1, 1.32 = 1*1.2*1.1, 1.716= 1*1.2*1.1+0.7*1.32
			'				geo= 1*1.716*11 = 1.8876 
			'to get the more value, i use the second formula				
			temp_start = Record - (Period) + 1

			' The loop runs to the end of the list rather than to Record. In Calculate these are
			' the same, because one entry is added per record before this call.
			For i As Integer = temp_start To up.Count - 1
				Chg = up(i)
				GeoValue *= (1 + Chg)
				' Truncating after each step keeps six decimals, so long windows can lose up to
				' 0.000001 per step.
				GeoValue = Truncate(GeoValue * 1000000) / 1000000
			Next

			For j As Integer = temp_start To upBm.Count - 1
				ChgBm = upBm(j)
				GeoValueBm *= (1 + ChgBm)
				GeoValueBm = Truncate(GeoValueBm * 1000000) / 1000000
			Next

			ret_value = GeoValue / GeoValueBm
		Catch ex As Exception

		End Try
		Return ret_value
	End Function
	''' <summary>
	''' Same compounding as UpCapture, applied to the loss-only lists where gains were stored as 0.
	''' Example: fund −0.01, 0, −0.02 gives 0.9702, benchmark −0.02, 0, −0.02 gives 0.9604, and the
	''' ratio is about 1.0102. A benchmark change of −1 makes its product 0, the division throws,
	''' and 0 is returned.
	''' </summary>
	Private Function DownCapture(ByVal down As List(Of Decimal), ByVal downBm As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer) As Decimal
		Dim temp_start As Integer = 0
		Dim GeoValue As Decimal = 1
		Dim GeoValueBm As Decimal = 1
		Dim Chg As Decimal = 0
		Dim ChgBm As Decimal = 0
		Dim ret_value As Decimal = 0
		Try
			'number of down capture. count from today by the period, then if pchg<0 get the pchg put to geo_ret and skip if less then 0
			' for example: period 2 =>
			'				record 1	= 1-0.1
			' 				record 2	= 1-0.2
			' 				record 3	= 1+0
			' 				record 4	= 1-0.1
			' 				record 5	= 1-0.7
			' get index number of record = record 5 => record 5 must be 0 and salah satu harus < 0
			' result 	= record 5 - record 4				((1-0.7)*(1-0.1)) ,compare compare amount value to their benchmark in period (0.9)
			'				geo= 0.27
			temp_start = Record - (Period) + 1

			' As in UpCapture, the end of the list equals Record when this is called from
			' Calculate.
			For i As Integer = temp_start To down.Count - 1
				Chg = down(i)
				GeoValue *= (1 + Chg)
				GeoValue = Truncate(GeoValue * 1000000) / 1000000

			Next

			For j As Integer = temp_start To downBm.Count - 1
				ChgBm = downBm(j)
				GeoValueBm *= (1 + ChgBm)
				GeoValueBm = Truncate(GeoValueBm * 1000000) / 1000000
			Next

			ret_value = GeoValue / GeoValueBm
		Catch ex As Exception

		End Try
		Return ret_value
	End Function
	''' <summary>
	''' Difference of the fund and benchmark window means, each scaled by Case_Period in Mean, times
	''' 100. Example: 0.0015 and 0.001 give 0.05.
	''' </summary>
	Private Function ExcessReturn(ByVal listPChg As List(Of Decimal), ByVal listPChgBm As List(Of Decimal), ByVal Record As Integer, ByVal Period As Integer, ByVal Case_Period As String) As Decimal
		Dim ret_value As Decimal = 0
		Dim MeanPChg As Decimal = 0
		Dim MeanBm As Decimal = 0
		Try
			'excess rover = mean of port's rolling pchg - mean of benchmark's pchg
			MeanPChg = Mean(Rolling(listPChg, Record, Period), Period, Case_Period)
			MeanBm = Mean(Rolling(listPChgBm, Record, Period), Period, Case_Period)

			ret_value = (MeanPChg - MeanBm) * 100
		Catch ex As Exception

		End Try
		Return ret_value
	End Function
End Class
