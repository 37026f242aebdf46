''' <summary>
''' Single-line indicators, each deriving one field from the chart's price records: OHLC average,
''' value/volume price, highest and lowest value over a window, high minus low, median price, price
''' rate of change and a scaled standard deviation. Each Calculate fills a Field sized to the
''' database's record count by 1-based record index and puts it in a Recordset assigned to Result.
''' Four of them read the named columns High, Low, Open, Close, Value and Volume straight from Rs;
''' the other four read FieldSource. On success the Db cursor, moved along with the loop, is reset
''' to the first record. The standard deviation borrows a moving average from another Technical, as
''' the band indicators do.
''' </summary>
Public Class TechnicalAVGOHLC
    Inherits Technical

    ' Constants
    Public Const AVG_STRING As String = "AVGOHLC"

    Public Sub New()
        Name = "Average Price"
        Symbol = "AVG"
        Group = GroupTypes.General

        Dim a As LineSerie

        a = New LineSerie(AVG_STRING, System.Drawing.Color.BurlyWood)
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True

        Description = "The Average OHLC Price is the average of the open + high + low + close of a bar. It can be used to smooth an indicator that normally takes just the closing price as input."
    End Sub

	' Average OHL Fields Price
	Public Overrides Sub Calculate()
		Dim AverageOHLCPriceField As New Field
		Dim TempDb As Database
		Dim TempRs As Recordset
		Dim NumberRecords As Integer
		Dim n As Integer

		' This local Result hides the inherited property, which is why the final assignment uses
		' Me.Result.
		Dim Result As New Recordset

		Dim AvgName As String = AVG_STRING

		' Get the source data from the current database/dataseries
		On Error GoTo UnexpectedError

		TempDb = Db
		TempRs = Rs

		NumberRecords = TempDb.getRecordCount()

		' Calculate the technical
		Dim AverageOHLCPrice As Double

		AverageOHLCPriceField.initialize(NumberRecords, AvgName)

        ' The cursor moves in step with n, but the values are read by index n and do not depend on
        ' the cursor.
        TempDb.MoveFirst()
        For n = 1 To NumberRecords
            ' Plain mean of the four prices. Open 10, High 12, Low 8 and Close 11 give 41/4 =
            ' 10.25.
            AverageOHLCPrice = (TempRs.getField("High").getValue(n) + TempRs.getField("Low").getValue(n) + TempRs.getField("Close").getValue(n) + TempRs.getField("Open").getValue(n)) / 4
            AverageOHLCPriceField.setValue(n, AverageOHLCPrice)
            TempDb.MoveNext()
        Next n
		TempDb.MoveFirst()

		' Create the recordset
		Result.addField(AverageOHLCPriceField)
		Me.Result = Result

		Return

UnexpectedError:
		Err.Raise(1105, "General.AvgOHLCPrice.UnexpectedError", "An unexpected error has occured")
	End Sub

End Class

Public Class TechnicalAVGPrice
	Inherits Technical

	' Constants
	Public Const AVG_STRING As String = "AVG"

    Public Sub New()
        Name = "Average Price"
        Symbol = AVG_STRING
        Group = GroupTypes.General

        Dim a As LineSerie

        a = New LineSerie(AVG_STRING, System.Drawing.Color.BurlyWood)
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True

        Description = "The Average Price is the average of the Value/Volume of a bar. It can be used to smooth an indicator that normally takes just the closing price as input."
    End Sub

	' Average Price
	Public Overrides Sub Calculate()
		Dim AveragePriceField As New Field
		Dim TempDb As Database
		Dim TempRs As Recordset
		Dim NumberRecords As Integer
		Dim n As Integer

		Dim Result As New Recordset

		Dim AvgName As String = AVG_STRING

		' Get the source data from the current database/dataseries
		On Error GoTo UnexpectedError

		TempDb = Db
		TempRs = Rs

		NumberRecords = TempDb.getRecordCount()

		' Calculate the technical
		Dim AveragePrice As Double

        AveragePriceField.initialize(NumberRecords, AvgName)

        TempDb.MoveFirst()
        For n = 1 To NumberRecords
            ' Value divided by Volume gives the bar's traded average price.
            AveragePrice = (TempRs.getField("Value").getValue(n) / TempRs.getField("Volume").getValue(n))

            ' Falls back to the high/low midpoint when the quotient is NaN or lies outside the
            ' bar. With Low 48 and High 52, a quotient of 50 is kept, while 60 becomes (48+52)/2 =
            ' 50.
            If Double.IsNaN(AveragePrice) OrElse AveragePrice < TempRs.getField("Low").getValue(n) OrElse AveragePrice > TempRs.getField("High").getValue(n) Then
                AveragePrice = (TempRs.getField("Low").getValue(n) + TempRs.getField("High").getValue(n)) / 2
            End If

            AveragePriceField.setValue(n, AveragePrice)
            TempDb.MoveNext()
        Next n
        TempDb.MoveFirst()

        ' Create the recordset
        Result.addField(AveragePriceField)
        Me.Result = Result

        Return

UnexpectedError:
        Err.Raise(1105, "General.AvgPrice.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

Public Class TechnicalHHV
	Inherits Technical

	' Constants
	Public Const HHV_STRING As String = "HHV"

    Public Sub New()
        Name = "High High Value"
        Symbol = HHV_STRING
        Group = GroupTypes.General
        ' The default source is the High column; Calculate reads whichever field FieldSource
        ' returns.
        Source = SourceTypes.High

        Dim a As LineSerie
        Dim p As Parameter

        ' min = 14, max = 65500, steps = 1 (undocumented)
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(p)

        a = New LineSerie(HHV_STRING, System.Drawing.Color.BurlyWood)
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "No detail."
    End Sub

	' Highest High Value
	Public Overrides Sub Calculate()
        Dim HhvField As New Field
        Dim TempFieldSource As Field
        Dim TempDb As Database
        Dim NumberRecords As Integer
        Dim i, n As Integer
        Dim HiValue As Double
        Dim NumberDays As Single
        Dim Result As New Recordset

        Dim HhvName As String

        ' Get the source data from the current database/dataseries
        On Error GoTo UnexpectedError

        ' A caller-supplied FieldNameResult renames the output; an empty one falls back to HHV.
        If FieldNameResult.Length = 0 Then
            HhvName = HHV_STRING
        Else
            HhvName = FieldNameResult
        End If

        TempDb = Db
        TempFieldSource = FieldSource
        NumberDays = Parameters(0).Value

        NumberRecords = TempDb.getRecordCount()

        HhvField.initialize(NumberRecords, HhvName)

        TempDb.MoveFirst()

        ' The first NumberDays records are never written and keep the value given by initialize.
        For i = NumberDays + 1 To NumberRecords
            HiValue = TempFieldSource.getValue(i)

            ' The window runs from i back to i-NumberDays inclusive, so it covers NumberDays+1
            ' values. With 14 periods and i = 15, it scans records 15 down to 1.
            For n = i To i - NumberDays Step -1
                If TempFieldSource.getValue(n) > HiValue Then
                    HiValue = TempFieldSource.getValue(n)
                End If
            Next n

            ' The maximum is written by index i; the cursor movement below does not affect which
            ' values are read.
            HhvField.setValue(i, HiValue)

            TempDb.MoveNext()
        Next i

        TempDb.MoveFirst()

        ' Create the recordset
        Result.addField(HhvField)
        Me.Result = Result

        Return

UnexpectedError:
        Err.Raise(1105, "General.HHV.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

Public Class TechnicalHML
	Inherits Technical

	' Constants
	Public Const HML_STRING As String = "HML"

    Public Sub New()
        Name = "High Minus Low"
        Symbol = HML_STRING
        Group = GroupTypes.General

        Dim a As LineSerie

        a = New LineSerie(HML_STRING, System.Drawing.Color.BurlyWood)
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "No detail."
    End Sub

	' High Minus Low
	Public Overrides Sub Calculate()
        Dim HmlField As New Field
        Dim NumberRecords As Integer
        Dim TempDb As Database
        Dim TempRs As Recordset
        Dim i As Integer
        Dim Value As Double
        Dim Result As New Recordset
        Dim HmlName As String

        ' Get the source data from the current database/dataseries
        On Error GoTo UnexpectedError

        ' An empty FieldNameResult gives the default name HML.
        If FieldNameResult.Length = 0 Then
            HmlName = HML_STRING
        Else
            HmlName = FieldNameResult
        End If

        TempDb = Db
        TempRs = Rs
        NumberRecords = TempDb.getRecordCount()

        ' Calculate the technical
        HmlField.initialize(NumberRecords, HmlName)

        TempDb.MoveFirst()

        For i = 1 To NumberRecords
            ' The range of a single bar. High 12 and Low 8 give 4.
            Value = TempRs.getField("High").getValue(i) - TempRs.getField("Low").getValue(i)
            HmlField.setValue(i, Value)
            TempDb.MoveNext()
        Next i

        TempDb.MoveFirst()

        ' Create the recordset
        Result.addField(HmlField)
        Me.Result = Result

        Return

UnexpectedError:
        Err.Raise(1105, "General.HighMinusLow.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

Public Class TechnicalLLV
	Inherits Technical

	' Constants
	Public Const LLV_STRING As String = "LLV"

    Public Sub New()
        Name = "Low Low Value"
        Symbol = LLV_STRING
        Group = GroupTypes.General
        ' The default source is the Low column, mirroring HHV.
        Source = SourceTypes.Low

        Dim a As LineSerie
        Dim p As Parameter

        ' min = 14, max = 65500, steps = 1 (undocumented)
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(p)

        a = New LineSerie(LLV_STRING, System.Drawing.Color.BurlyWood)
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "No detail."
    End Sub

	' Lowest Low Value
	Public Overrides Sub Calculate()
        Dim LlvField As New Field
        Dim TempFieldSource As Field
        Dim TempDb As Database
        Dim NumberRecords As Integer
        Dim i, n As Integer
        Dim LowValue As Double
        Dim NumberDays As Single
        Dim Result As New Recordset

        Dim LlvName As String

        ' Get the source data from the current database/dataseries
        On Error GoTo UnexpectedError

        ' An empty FieldNameResult gives the default name LLV.
        If FieldNameResult.Length = 0 Then
            LlvName = LLV_STRING
        Else
            LlvName = FieldNameResult
        End If

        TempDb = Db
        TempFieldSource = FieldSource
        NumberDays = Parameters(0).Value
        NumberRecords = TempDb.getRecordCount()

        LlvField.initialize(NumberRecords, LlvName)

        TempDb.MoveFirst()
        ' Same window as HHV: records before NumberDays+1 keep their initialized value.
        For i = NumberDays + 1 To NumberRecords
            LowValue = TempFieldSource.getValue(i)

            ' Scans the NumberDays+1 values from i back to i-NumberDays and keeps the smallest.
            For n = i To i - NumberDays Step -1
                If TempFieldSource.getValue(n) < LowValue Then
                    LowValue = TempFieldSource.getValue(n)
                End If
            Next n

            LlvField.setValue(i, LowValue)

            TempDb.MoveNext()
        Next i
        TempDb.MoveFirst()

        ' Create the recordset
        Result.addField(LlvField)
        Me.Result = Result

        Return

UnexpectedError:
        Err.Raise(1105, "General.LLV.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class

Public Class TechnicalMDP
	Inherits Technical

	' Constants
	Private Const MDP_STRING As String = "MDP"

    Public Sub New()
        Name = "Median Price"
        Symbol = MDP_STRING
        Group = GroupTypes.General

        Dim a As LineSerie

        a = New LineSerie(MDP_STRING, System.Drawing.Color.Beige)
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        Description = "A Median Price is simply an average of one period’s high and low values."
    End Sub

	' Median Price
	Public Overrides Sub Calculate()
		Dim MedianPriceField As New Field
		Dim TempRs As Recordset
		Dim TempDb As Database
		Dim MedianPrice As Double
		Dim NumberRecords As Integer
		Dim n As Integer
		Dim Result As New Recordset

		Dim MedianName As String = MDP_STRING

		' Get the source data from the current database/dataseries
		On Error GoTo UnexpectedError

		TempDb = Db
		TempRs = Rs

		NumberRecords = TempDb.getRecordCount()

		' Calculate the technical
        MedianPriceField.initialize(NumberRecords, MedianName)

        TempDb.MoveFirst()

        For n = 1 To NumberRecords
            ' High 12 and Low 8 give a median price of 10.
            MedianPrice = (TempRs.getField("High").getValue(n) + TempRs.getField("Low").getValue(n)) / 2
            MedianPriceField.setValue(n, MedianPrice)
            TempDb.MoveNext()
        Next n

        TempDb.MoveFirst()

        ' Create the recordset
        Result.addField(MedianPriceField)

		Me.Result = Result

		Return

UnexpectedError:
		Err.Raise(1105, "General.MedianPrice.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

Public Class TechnicalPROC
	Inherits Technical

	' Constants
	Private Const PROC_STRING As String = "PROC"

	Public Sub New()
		Name = "Price Rate Of Change"
		Symbol = PROC_STRING
        Group = GroupTypes.General
        Source = SourceTypes.Close

        Dim a As LineSerie
        Dim p As Parameter

        ' min = 12, max = 65500, steps = 1 (undocumented)
        p = New Parameter("Periods", 12, 65500, 1, 1)
        Parameters.Add(p)

        a = New LineSerie(PROC_STRING, System.Drawing.Color.CadetBlue)
		LineSeries.Add(a)

		LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Price ROC shows the difference between the current price and the price one or more periods in the past."
    End Sub

    ' Price Rate of Change
    Public Overrides Sub Calculate()
        Dim ProcField As New Field
        Dim NumberDays As Single
        Dim PreviousValue As Double
        Dim TempValue As Double
        Dim TempFieldSource As Field
        Dim TempDb As Database
        Dim StartRecord As Integer
        Dim NumberRecords As Integer
        Dim n As Integer
        Dim Result As New Recordset

        Dim ProcName As String = PROC_STRING

        ' Get the source data from the current database/dataseries
        On Error GoTo UnexpectedError

        TempDb = Db
        NumberDays = Parameters(0).Value

        TempFieldSource = FieldSource
        ' Calculation starts from the record that GetStartRecord returns for this source, not
        ' necessarily record 1.
        StartRecord = GetStartRecord(TempFieldSource)
        NumberRecords = TempDb.getRecordCount()

        ' Calculate the technical
        ProcField.initialize(NumberRecords, ProcName)

        ' Putting the cursor at the first computed record keeps getPosition() equal to n through
        ' the loop.
        TempDb.setPosition(StartRecord + NumberDays)

        For n = StartRecord + NumberDays To NumberRecords
            ' The reference price lies NumberDays records behind the current position.
            PreviousValue = TempFieldSource.getValue(TempDb.getPosition() - NumberDays)
            ' Percent change over the period: a current 110 against a reference 100 gives 10.
            ' Records before StartRecord+NumberDays are left as initialized.
            TempValue = ((TempFieldSource.getValue(TempDb.getPosition()) - PreviousValue) / PreviousValue) * 100

            ProcField.setValue(n, TempValue)
            TempDb.MoveNext()
        Next n

        TempDb.MoveFirst()

		' Create the recordset
		Result.addField(ProcField)
		Me.Result = Result

		Return

UnexpectedError:
		Err.Raise(1105, "General.PriceROC.UnexpectedError", "An unexpected error has occured")
	End Sub
End Class

Public Class TechnicalSTD
	Inherits Technical

	' Constants
	Private Const STD_STRING As String = "STD"

    Public Sub New()
        Name = "Standard deviation"
        Symbol = STD_STRING
        Group = GroupTypes.General
        ' The Simple default decides which averaging class Calculate uses for the mean.
        MAType = MATypes.Simple
        Source = SourceTypes.Close

        Dim a As LineSerie
        Dim p As Parameter

        ' min = 14, max = 65500, steps = 1 (undocumented)
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(p)

        p = New Parameter("Standard Deviations", 2, 100, 0.01, 0.01)
        Parameters.Add(p)

        a = New LineSerie(STD_STRING, System.Drawing.Color.BurlyWood)
        LineSeries.Add(a)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "Standard Deviation is a common statistical calculation that measures volatility. Other technical indicators are often calculated using standard deviations."
    End Sub

    ' Standard Deviation
    Public Overrides Sub Calculate()
        Dim TempRs As New Recordset
        Dim n, m As Integer
        Dim StandardDeviationField As New Field

        Dim TempFieldSource As Field
        Dim TempDb As Database

        Dim NumberDays As Single
        Dim NumberDevs As Single
        Dim StartRecord As Integer
        Dim NumberRecords As Integer

        Dim Mean As Double
        Dim StandDeviation As Double

        Dim StandDeviationName As String = STD_STRING

        ' Get the source data from the current database/dataseries
        TempDb = Db
        TempFieldSource = FieldSource
        NumberDays = Parameters(0).Value
        NumberDevs = Parameters(1).Value

        ' The deviation loop starts NumberDays records after GetStartRecord's record.
        StartRecord = GetStartRecord(TempFieldSource)

        ' Calculate the technical
        On Error GoTo UnexpectedError

        NumberRecords = TempDb.getRecordCount()
        ' Nothing on the path before the MAError handler checks the period or multiplier.
        StandardDeviationField.initialize(NumberRecords, StandDeviationName)

        ' Calculate the MA
        On Error GoTo MAError

        ' The same dispatch as in the envelope code: the mean goes into a scratch Temp field of
        ' TempRs.
        Select Case MAType
            Case MATypes.Simple
                Dim SMA = New TechnicalSMAV

                SMA.Db = Db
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
                ' VIDYA alone gets a second parameter, fixed at 0.65.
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

        ' Calculate the deviations
        On Error GoTo UnexpectedError

        ' Positions the cursor so that it equals n at the start of each pass.
        TempDb.setPosition(StartRecord + NumberDays)

        For n = StartRecord + NumberDays To NumberRecords
            StandDeviation = 0
            ' The mean is the moving-average value at the current record.
            Mean = TempRs.getValue("Temp", TempDb.getPosition())
            ' Steps back NumberDays times from the current record. Unlike the Bollinger code,
            ' NULL_VALUE entries are not skipped.
            For m = 1 To NumberDays
                StandDeviation = StandDeviation + (TempFieldSource.getValue(TempDb.getPosition()) - Mean) ^ 2
                TempDb.MovePrevious()
            Next m
            ' Moves the cursor forward by the NumberDays steps just walked back, returning it to
            ' the current record.
            TempDb.setPosition(TempDb.getPosition() + NumberDays)

            ' Population deviation times the multiplier. For values 4, 6, 8 and mean 6, the
            ' squares sum to 8, sqrt(8/3) is about 1.633, and with multiplier 2 this gives 3.266.
            StandDeviation = NumberDevs * Math.Sqrt(StandDeviation / NumberDays)
            ' Written at the cursor position, which equals n after the restore above.
            StandardDeviationField.setValue(TempDb.getPosition(), StandDeviation)

            TempDb.MoveNext()
        Next n

        ' Create the recordset
        TempRs.removeField("Temp")
        TempRs.addField(StandardDeviationField)

        TempDb.MoveFirst()
        Result = TempRs

        Return

MAError:
        ' Here a moving-average failure is reported as 1102, not the 1104 used by the band
        ' indicators.
        Err.Raise(1102, "General.StandardDeviation.MAError", "Error calculating moving average")
        Return

UnexpectedError:
        Err.Raise(1105, "General.StandardDeviation.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
