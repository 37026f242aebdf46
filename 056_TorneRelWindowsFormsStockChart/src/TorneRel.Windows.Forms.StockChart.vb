' Defines six chart indicators as subclasses of Technical: rolling highest and lowest values,
' Wilder's RSI, Stochastic Momentum, Trade Volume and a two-stage momentum named ACC. Each
' constructor sets display metadata, a default source series, its parameters and its line series.
' Each Calculate reads Db, the source field and Parameters, fills a Field sized to the record
' count using 1-based positions, wraps it in a new Recordset and assigns Result. STOM and ACC
' build on other indicators by setting Db, parameters, CustomFieldSource and FieldNameResult on
' them, calling Calculate, and then fetching the output field from Result by that same name. Any
' error raised after a method's On Error line is re-raised as error 1105.
Imports TorneRel.Windows.Forms.StockChart.Technical
Imports TorneRel.Windows.Forms.StockChart.CustomTechnical

''' <summary>
''' Rolling maximum of the source series, which defaults to the High prices; STOM uses it to get the
''' top of its high/low range.
''' </summary>
Public Class clsTechnicalHHV
    Inherits Technical

    Public Const HHV_STRING As String = "HHV"

    Public Sub New()
        Name = "High High Value"
        Symbol = HHV_STRING
        Group = GroupTypes.General
        Source = SourceTypes.High

        '***
        'Parameters
        Dim myNewParameter As Parameter

        ' Calculate reads this as Parameters.Item(0), so it must stay the first parameter; STOM
        ' overwrites its Value before each call.
        myNewParameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(myNewParameter)

        '***
        'Line Series
        Dim myNewLineSerie As LineSerie

        myNewLineSerie = New LineSerie(HHV_STRING, Color.BurlyWood)
        LineSeries.Add(myNewLineSerie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "No detail."
    End Sub

    Public Overrides Sub Calculate()
        Dim myDb As Database
        Dim myFieldResult As New Field
        Dim myFieldSource As Field
        Dim i, pos As Integer
        Dim highest As Double
        Dim n As Integer
        Dim periods As Single
        Dim fieldResultName As String
        Dim rs As New Recordset

        On Error GoTo ErrorHandler

        'Recordset
        If CBool(FieldNameResult.Length = 0) Then
            ' With no FieldNameResult set, the output field takes the symbol as its name; callers
            ' that fetch the field by name must use whichever name applies.
            fieldResultName = HHV_STRING
        Else
            fieldResultName = FieldNameResult
        End If

        'Specific initializing
        myDb = Db
        myFieldSource = FieldSource
        periods = Parameters.Item(0).Value

        n = myDb.getRecordCount

        ' The result holds one slot per record, addressed by the same 1-based positions as the
        ' source; positions 1..periods are never written here.
        myFieldResult.initialize(n, fieldResultName)

        'Calculate
        myDb.MoveFirst()
        ' The window reaches back to pos - periods, so starting at periods + 1 keeps the lowest
        ' index read at 1. With periods = 3, pos = 4 scans positions 4, 3, 2 and 1, which is
        ' periods + 1 values.
        For pos = periods + 1 To n
            highest = myFieldSource.getValue(pos)

            ' Scanning from pos down to pos - periods inclusive takes the maximum over periods + 1
            ' values ending at the current bar.
            For i = pos To pos - periods Step -1
                If CBool(myFieldSource.getValue(i) > highest) Then
                    highest = myFieldSource.getValue(i)
                End If
            Next

            'Adding result
            myFieldResult.setValue(pos, highest)

            'Next loop
            myDb.MoveNext()
        Next

        ' The loop indexes by pos and not by the cursor, so its MoveNext calls only advance the
        ' cursor; it is rewound so later indicators sharing this Database start from the first
        ' record.
        myDb.MoveFirst()

        rs.addField(myFieldResult)

        Result = rs

        Exit Sub

ErrorHandler:
        ' Any failure inside Calculate, such as an out-of-range read, reaches the caller as error
        ' 1105, not as the original error.
        Err.Raise(1105, "General.HHV.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class

''' <summary>
''' Mirror of clsTechnicalHHV that keeps the minimum of each window and defaults to Low prices; it
''' has the same parameter order, the same window size and the same unwritten leading positions.
''' </summary>
Public Class clsTechnicalLLV
    Inherits Technical

    Public Const LLV_STRING As String = "LLV"

    Public Sub New()
        Name = "Low Low Value"
        Symbol = LLV_STRING
        Group = GroupTypes.General
        Source = SourceTypes.Low

        '***
        'Parameters
        Dim myNewParameter As Parameter

        myNewParameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(myNewParameter)

        '***
        'Line Series
        Dim myNewLineSerie As LineSerie

        myNewLineSerie = New LineSerie(LLV_STRING, Color.BurlyWood)
        LineSeries.Add(myNewLineSerie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "No detail."
    End Sub

    Public Overrides Sub Calculate()
        Dim myDb As Database
        Dim myFieldResult As New Field
        Dim myFieldSource As Field
        Dim i, pos As Integer
        Dim lowest As Double
        Dim n As Integer
        Dim periods As Single
        Dim fieldResultName As String
        Dim rs As New Recordset

        On Error GoTo ErrorHandler

        'Recordset
        If CBool(FieldNameResult.Length = 0) Then
            fieldResultName = LLV_STRING
        Else
            fieldResultName = FieldNameResult
        End If

        'Specific initializing
        myDb = Db
        myFieldSource = FieldSource
        periods = Parameters.Item(0).Value

        n = myDb.getRecordCount

        myFieldResult.initialize(n, fieldResultName)

        'Calculate
        myDb.MoveFirst()
        ' Same window as HHV: for pos from periods + 1, positions pos - periods through pos are
        ' compared, so the first result lands at periods + 1.
        For pos = periods + 1 To n
            lowest = myFieldSource.getValue(pos)

            For i = pos To pos - periods Step -1
                If CBool(myFieldSource.getValue(i) < lowest) Then
                    lowest = myFieldSource.getValue(i)
                End If
            Next

            'Adding result
            myFieldResult.setValue(pos, lowest)

            'Next loop
            myDb.MoveNext()
        Next

        myDb.MoveFirst()

        rs.addField(myFieldResult)

        Result = rs

        Exit Sub

ErrorHandler:
        Err.Raise(1105, "General.LLV.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class

''' <summary>
''' Relative Strength Index over Close prices, seeded with a simple average of gains and losses and
''' then updated one bar at a time from the previous averages.
''' </summary>
Public Class clsTechnicalRSI
    Inherits Technical

    Public Const RSI_STRING As String = "RSI"

    Public Sub New()
        Name = "Relative Strength Index"
        Symbol = RSI_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close

        '***
        'Parameters
        Dim myNewParameter As Parameter

        myNewParameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(myNewParameter)

        '***
        'Line Series
        Dim myNewLineSerie As LineSerie

        myNewLineSerie = New LineSerie(RSI_STRING, Color.BurlyWood)
        LineSeries.Add(myNewLineSerie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The RSI (Wilder) is a popular indicator that shows comparative price strength within a single security."
    End Sub

    ''' <summary>
    ''' auRs and adRs hold the running average gain and average loss per position; each update reads
    ''' the previous position's values, so positions must be filled in ascending order.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim myDb As Database
        Dim myFieldResult As New Field
        Dim auRs As New Field
        Dim adRs As New Field
        Dim myFieldSource As Field
        Dim i, n, numberPeriodsShifted, pos As Integer
        Dim au, ad, PriceChange, PriceChangeU, PriceChangeD, FalsePoint As Double
        Dim periods As Single
        Dim rs As Recordset
        Dim fieldResultName As String

        'Recordset
        If CBool(FieldNameResult.Length = 0) Then
            fieldResultName = RSI_STRING
        Else
            fieldResultName = FieldNameResult
        End If

        'Specific initializing
        myDb = Db
        myFieldSource = FieldSource
        periods = Parameters.Item(0).Value

        n = myDb.getRecordCount

        ' This check runs before On Error is set, so invalid periods reach the caller as error
        ' 1101 instead of being turned into 1105.
        If CBool(periods < 1) Or CBool(periods > n) Then
            Err.Raise(1101, "Index.RelativeStrengthIndex", "Invalid Periods")
        End If

        myFieldResult.initialize(n, fieldResultName)
        auRs.initialize(n, "AU")
        adRs.initialize(n, "AD")

        'Calculate
        On Error GoTo ErrorHandler

        'Calculate First RSI

        myDb.setPosition(2)
        ' The seed pass compares each bar from position 2 through periods + 1 with the bar before
        ' it, adding rises to the gain total and falls, as positive amounts, to the loss total.
        For i = 1 To periods

            PriceChange = 0
            FalsePoint = 0

            If CBool(myFieldSource.getValue(myDb.getPosition) > myFieldSource.getValue(myDb.getPosition - 1)) Then
                PriceChange = myFieldSource.getValue(myDb.getPosition) - myFieldSource.getValue(myDb.getPosition - 1)
                PriceChangeU = PriceChangeU + PriceChange
            ElseIf CBool(myFieldSource.getValue(myDb.getPosition) < myFieldSource.getValue(myDb.getPosition - 1)) Then

                FalsePoint = myFieldSource.getValue(myDb.getPosition - 1) - myFieldSource.getValue(myDb.getPosition)
                PriceChangeD = PriceChangeD + FalsePoint
            End If

            myDb.MoveNext()

        Next i

        ' After periods MoveNext calls from position 2, the cursor sits at periods + 2; stepping
        ' back puts it on periods + 1, the last bar used, where the seed values are stored.
        myDb.MovePrevious()

        PriceChangeU = PriceChangeU / periods
        auRs.setValue(myDb.getPosition, PriceChangeU)

        PriceChangeD = PriceChangeD / periods
        adRs.setValue(myDb.getPosition, PriceChangeD)

        ' With no losses, the loss average is made equal to the gain average, which gives a ratio
        ' of 1 and an RSI of 50 rather than a division by zero.
        If CBool(PriceChangeD = 0) Then
            PriceChangeD = PriceChangeU
        End If

        If CBool(PriceChangeU = 0) Then
            au = 0.0#
        Else
            au = PriceChangeU / PriceChangeD
        End If

        ' RSI = 100 - 100 / (1 + average gain / average loss). With a gain average of 2 and a loss
        ' average of 1 the ratio is 2 and the RSI is 100 - 100 / 3 = 66.67; a zero gain average
        ' gives 0.
        ad = 100 - 100 / (1 + au)

        myFieldResult.setValue(myDb.getPosition, ad)

        'Reize RSI

        numberPeriodsShifted = periods + 3

        ' Each pass ends with the cursor on pos - 1, so pos running from periods + 3 to n + 1
        ' writes positions periods + 2 through n. With periods = 14 the seed sits at 15 and this
        ' loop fills 16..n.
        For pos = numberPeriodsShifted To n + 1

            ' Starting at pos - periods and making periods MoveNext calls leaves the cursor at
            ' pos, which MovePrevious turns into pos - 1.
            myDb.setPosition(pos - periods)

            PriceChangeU = 0
            PriceChangeD = 0

            For i = 1 To periods

                PriceChange = 0
                FalsePoint = 0

                If CBool(myFieldSource.getValue(myDb.getPosition) > myFieldSource.getValue(myDb.getPosition - 1)) Then
                    PriceChange = myFieldSource.getValue(myDb.getPosition) - myFieldSource.getValue(myDb.getPosition - 1)
                    PriceChangeU = PriceChangeU + PriceChange

                ElseIf CBool(myFieldSource.getValue(myDb.getPosition) < myFieldSource.getValue(myDb.getPosition - 1)) Then
                    FalsePoint = myFieldSource.getValue(myDb.getPosition - 1) - myFieldSource.getValue(myDb.getPosition)
                    PriceChangeD = PriceChangeD + FalsePoint
                End If

                myDb.MoveNext()

            Next i

            myDb.MovePrevious()

            ' Wilder smoothing: previous average times (periods - 1) plus the current bar's
            ' change, divided by periods. The totals built in the inner loop are replaced here;
            ' only PriceChange and FalsePoint from its final step, the change at the cursor bar,
            ' are used.
            PriceChangeU = (auRs.getValue(myDb.getPosition - 1) * (periods - 1) + PriceChange) / periods
            PriceChangeD = (adRs.getValue(myDb.getPosition - 1) * (periods - 1) + FalsePoint) / periods

            ' These stored averages feed the next position's update through getPosition - 1.
            auRs.setValue(myDb.getPosition, PriceChangeU)
            adRs.setValue(myDb.getPosition, PriceChangeD)

            If CBool(PriceChangeD = 0) Then
                PriceChangeD = PriceChangeU
            End If

            If CBool(PriceChangeU = 0) Then
                au = 0.0#
            Else
                au = PriceChangeU / PriceChangeD
            End If

            ad = 100 - 100 / (1 + au)

            myFieldResult.setValue(myDb.getPosition, ad)

        Next pos

        'Remove unnecessary values
        For i = 0 To periods
            ' Positions 0 through periods have no full window behind them and are marked
            ' NULL_VALUE.
            myFieldResult.setValue(i, NULL_VALUE)
        Next

        myDb.MoveFirst()

        rs = New Recordset
        rs.addField(myFieldResult)

        Result = rs

        Exit Sub

ErrorHandler:
        Err.Raise(1105, "Index.RelativeStrenghIndex.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class

''' <summary>
''' Stochastic Momentum: the distance of the close from the midpoint of the recent high/low range,
''' both terms smoothed, expressed as a percentage of half the range, with a %D line smoothed from
''' %K.
''' </summary>
Public Class clsTechnicalSTOM
    Inherits Technical

    Public Const STOM_K_STRING As String = "STOM.%K"
    Public Const STOM_D_STRING As String = "STOM.%D"

    Public Sub New()
        Name = "Stochastic Momentum"
        Symbol = "STOM"
        Group = GroupTypes.Index
        MAType = MATypes.Simple
        MAType2 = MATypes.Simple

        '***
        'Parameters
        Dim myNewParameter As Parameter

        ' Calculate reads these by index, 0 to 3, as %K periods, first smoothing, second smoothing
        ' and %D periods, so their order matters.
        myNewParameter = New Parameter("%K Periods", 13, 65500, 1, 1)
        Parameters.Add(myNewParameter)
        myNewParameter = New Parameter("%K Smoothing", 25, 65500, 1, 1)
        Parameters.Add(myNewParameter)
        myNewParameter = New Parameter("%K Dbl Smoothing", 2, 65500, 1, 1)
        Parameters.Add(myNewParameter)
        myNewParameter = New Parameter("%D Periods", 9, 120, 1, 1)
        Parameters.Add(myNewParameter)

        '***
        'Line Series
        Dim myNewLineSerie As LineSerie

        myNewLineSerie = New LineSerie(STOM_K_STRING, Color.BurlyWood)
        LineSeries.Add(myNewLineSerie)

        myNewLineSerie = New LineSerie(STOM_D_STRING, Color.Red)
        LineSeries.Add(myNewLineSerie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Stochastic Momentum Index, developed by William Blau, first appeared in the January 1993 issue of Stocks & Commodities magazine. This indicator plots the closeness relative to the midpoint of the recent high/low range."
    End Sub

    Public Overrides Sub Calculate()
        Dim myDb As Database
        Dim CHLL As New Field
        Dim HL As New Field
        Dim myFieldResult As New Field
        Dim stom_d As New Field
        Dim kPeriods, kEMAOne, kEMATwo, dPeriods As Single
        Dim HLMean, k As Double
        Dim pos, n As Integer
        Dim resultRs As Recordset
        Dim tempRs As Recordset = Nothing
        Dim tempCalc As Technical
        Dim FastHH As Double
        Dim Rs2 As Recordset
        Dim stom_KName, stom_DName As String
        Dim t1 As New clsTechnicalHHV
        Dim t2 As New clsTechnicalLLV

        'Specific initializing
        myDb = Db
        Rs2 = Rs
        kPeriods = Parameters.Item(0).Value
        kEMAOne = Parameters.Item(1).Value
        kEMATwo = Parameters.Item(2).Value
        dPeriods = Parameters.Item(3).Value
        stom_KName = STOM_K_STRING
        stom_DName = STOM_D_STRING
        ' The decrement makes the HHV/LLV window span exactly the %K period count, since those
        ' indicators include one extra bar: a %K period of 13 becomes 12, giving windows of 13
        ' bars.
        kPeriods = kPeriods - 1
        n = myDb.getRecordCount

        myFieldResult.initialize(n, stom_KName)

        On Error GoTo ErrorHandler

        'Calculate Hhigh and Low First
        Dim llv As Field
        Dim hhv As Field

        ' The HHV and LLV instances get no CustomFieldSource, so they read the source set in their
        ' own constructors.
        t1.Db = myDb
        t1.FieldNameResult = "HHV"
        t1.Parameters.Item(0).Value = kPeriods
        t1.Calculate()

        t2.Db = myDb
        t2.FieldNameResult = "LLV"
        t2.Parameters.Item(0).Value = kPeriods
        t2.Calculate()

        ' The names fetched here must match the FieldNameResult values set just above.
        hhv = t1.Result.getField("HHV")
        llv = t2.Result.getField("LLV")

        HL.initialize(n, ("HHLL"))

        ' HL holds the full range, highest minus lowest; positions that HHV and LLV left unwritten
        ' are subtracted as they stand.
        For pos = 1 To n
            FastHH = hhv.getValue(pos) - llv.getValue(pos)
            HL.setValue(pos, FastHH)
        Next

        CHLL.initialize(n, ("CHHLL"))

        For pos = 1 To n
            ' CHLL holds the close minus the range midpoint and reads Close straight from Rs, not
            ' from this indicator's source setting.
            FastHH = Rs2.getValue("Close", pos) - 0.5 * (hhv.getValue(pos) + llv.getValue(pos))
            CHLL.setValue(pos, FastHH)
        Next

        ' Each smoothing step below only runs when its period exceeds 1, so a period of 1 leaves
        ' that series unsmoothed.
        tempCalc = Nothing

        ' This block creates the moving-average instance from MAType. The second smoothing
        ' pass creates its own from MAType and the %D pass from MAType2. The high-low passes
        ' reuse the latest instance.
        If CBool(kEMAOne > 1) Then
            Select Case MAType
            Case MATypes.Simple

                tempCalc = New TechnicalSMAV
            Case MATypes.Exponential
                tempCalc = New TechnicalEMAV
            Case MATypes.TimeSeries

                tempCalc = New TechnicalTSMAV
            Case MATypes.Triangular
                tempCalc = New TechnicalTAMAV
            Case MATypes.Variable
                tempCalc = New TechnicalVMAV
            Case MATypes.Weighted
                tempCalc = New TechnicalWMAV
            Case MATypes.VIDYA
                tempCalc = New TechnicalVIDYA
            Case MATypes.Modified
                tempCalc = New TechnicalMMAV
            End Select

            ' The first pass smooths CHLL and writes it back under the same name, so the second
            ' pass and the %K loop read the smoothed series.
            tempCalc.Db = Db
            tempCalc.CustomFieldSource = CHLL
            tempCalc.Parameters.Item(0).Value = kEMAOne
            tempCalc.FieldNameResult = "CHHLL"
            tempCalc.Calculate()
            tempRs = tempCalc.Result
            CHLL = tempRs.getField("CHHLL")
        End If

        ' A fresh instance is created here even when the first pass already made one, so this pass
        ' can run when kEMAOne is 1 or less.
        If CBool(kEMATwo > 1) Then
            Select Case MAType
            Case MATypes.Simple
                tempCalc = New TechnicalSMAV
            Case MATypes.Exponential
                tempCalc = New TechnicalEMAV
            Case MATypes.TimeSeries
                tempCalc = New TechnicalTSMAV
            Case MATypes.Triangular
                tempCalc = New TechnicalTAMAV
            Case MATypes.Variable
                tempCalc = New TechnicalVMAV
            Case MATypes.Weighted
                tempCalc = New TechnicalWMAV
            Case MATypes.VIDYA
                tempCalc = New TechnicalVIDYA
            Case MATypes.Modified
                tempCalc = New TechnicalMMAV
            End Select

            ' The getField below relies on the "CHHLL" result name.
            tempCalc.Db = Db
            tempCalc.FieldNameResult = "CHHLL"
            tempCalc.CustomFieldSource = CHLL
            tempCalc.Parameters.Item(0).Value = kEMATwo
            tempCalc.Calculate()
            tempRs = tempCalc.Result
            CHLL = tempRs.getField("CHHLL")
        End If

        'Calculate half high momentum

        If CBool(kEMAOne > 1) Then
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

            ' If kEMAOne exceeds 1, tempCalc was created in the first CHLL pass and already has Db
            ' set, so HL gets the same moving-average settings as CHLL.
            tempCalc.CustomFieldSource = HL
            tempCalc.Parameters.Item(0).Value = kEMAOne
            tempCalc.FieldNameResult = "HHLL"
            tempCalc.Calculate()
            tempRs = tempCalc.Result
            HL = tempRs.getField("HHLL")
        End If

        If CBool(kEMATwo > 1) Then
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

            ' Reached with kEMATwo above 1, which means the second CHLL pass has already created
            ' tempCalc, so it is never Nothing here as long as MAType matched one of the cases.
            tempCalc.CustomFieldSource = HL
            tempCalc.Parameters.Item(0).Value = kEMATwo
            tempCalc.FieldNameResult = "HHLL"
            tempCalc.Calculate()
            tempRs = tempCalc.Result
            HL = tempRs.getField("HHLL")
        End If

        'Calculate K
        For pos = kPeriods + 1 To n

            ' Positions where the smoothed range is NULL_VALUE are skipped and keep their initial
            ' value.
            If CBool(HL.getValue(pos) <> NULL_VALUE) Then

                HLMean = 0.5 * HL.getValue(pos)

                If CBool(HLMean <> 0) Then
                    ' With close 105, high 110 and low 90, the range is 20 and the distance is 105
                    ' - 100 = 5; half the range is 10, so %K = 100 * 5 / 10 = 50. A zero range
                    ' yields 0 instead of a division error.
                    k = 100 * (CHLL.getValue(pos) / HLMean)
                Else
                    k = 0
                End If


                myFieldResult.setValue(pos, k)
            End If
        Next

        'Calculate SMA of the K Fast 
        If CBool(dPeriods > 1) Then
            ' %D is a moving average of %K chosen by MAType2, named with the %D string so getField
            ' below finds it.
            Select Case MAType2
            Case MATypes.Simple
                tempCalc = New TechnicalSMAV
            Case MATypes.Exponential
                tempCalc = New TechnicalEMAV
            Case MATypes.TimeSeries
                tempCalc = New TechnicalTSMAV
            Case MATypes.Triangular
                tempCalc = New TechnicalTAMAV
            Case MATypes.Variable
                tempCalc = New TechnicalVMAV
            Case MATypes.Weighted
                tempCalc = New TechnicalWMAV
            Case MATypes.VIDYA
                tempCalc = New TechnicalVIDYA
            Case MATypes.Modified
                tempCalc = New TechnicalMMAV
            End Select

            tempCalc.Db = Db
            tempCalc.CustomFieldSource = myFieldResult
            tempCalc.Parameters.Item(0).Value = dPeriods
            tempCalc.FieldNameResult = stom_DName
            tempCalc.Calculate()
            tempRs = tempCalc.Result
            stom_d = tempRs.getField(stom_DName)
        Else
            ' With dPeriods of 1 or less, %D is a direct copy of %K.
            stom_d.initialize(n, stom_DName)
            For pos = 1 To n
                stom_d.setValue(pos, myFieldResult.getValue(pos))
            Next
        End If

        'Remove unnecessary values
        For pos = 0 To kPeriods
            ' kPeriods has already been decremented, so a %K period of 13 blanks positions 0
            ' through 12.
            myFieldResult.setValue(pos, NULL_VALUE)
        Next

        ' %D is blanked only up to dPeriods, counted from position 0 and not from the end of the
        ' %K blanking.
        For pos = 0 To dPeriods
            stom_d.setValue(pos, NULL_VALUE)
        Next

        myDb.MoveFirst()

        ' %K is added first and %D second, in the same order as the line series declared in the
        ' constructor.
        resultRs = New Recordset
        resultRs.addField(myFieldResult)
        resultRs.addField(stom_d)


        Result = resultRs
        Exit Sub

ErrorHandler:
        Err.Raise(1105, "Index.StochasticMomentumIndex.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Running volume total that adds volume on up-moves, subtracts it on down-moves, and holds the
''' last direction while price changes stay within the minimum tick band.
''' </summary>
Public Class clsTechnicalTV
    Inherits Technical

    Public Const TV_STRING As String = "TV"

    Public Sub New()
        Name = "Trade Volume"
        Symbol = TV_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close

        '***
        'Parameters
        Dim myNewParameter As Parameter

        ' Read as MinTickValue, the half-width of the band inside which a price change counts as
        ' no move.
        myNewParameter = New Parameter("Minimum Tick Value", 0.1, 99, 1, 0.1)
        Parameters.Add(myNewParameter)

        '***
        'Line Series
        Dim myNewLineSerie As LineSerie

        myNewLineSerie = New LineSerie(TV_STRING, Color.AliceBlue)
        LineSeries.Add(myNewLineSerie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Trade Volume index shows whether a security is being accumulated or distribute (similar to the Accumulation/Distribution index)."
    End Sub

    Public Overrides Sub Calculate()
        Dim myDb As Database
        Dim myFieldResult As New Field
        Dim myFieldSource, FieldVolume As Field
        Dim pos, n As Integer
        Dim NetChange As Double
        Dim MinTickValue As Single
        Dim fieldResultName As String
        Dim rs As Recordset

        Dim trend, prevTrend As Integer
        Dim TradeVolume As Double

        'Recordset
        If CBool(FieldNameResult.Length = 0) Then
            fieldResultName = TV_STRING
        Else
            fieldResultName = FieldNameResult
        End If

        'Specific initializing
        myDb = Db
        myFieldSource = FieldSource
        ' Volume is always fetched from the Volume source, whatever series is chosen as the price
        ' source.
        FieldVolume = GetFieldSource(SourceTypes.Volume)
        MinTickValue = Parameters.Item(0).Value

        n = myDb.getRecordCount

        ' Raised before On Error is set, so a negative tick value reaches the caller as error
        ' 1107.
        If CBool(MinTickValue < 0) Then
            Err.Raise(1107, "Index.TradeVolumeIndex", "Invalid MinTickValue")
        End If

        myFieldResult.initialize(n, fieldResultName)

        'Calculate
        On Error GoTo ErrorHandler

        ' The cursor starts at position 2 and moves once per pass, so getPosition equals pos
        ' throughout the loop.
        myDb.setPosition(2)

        For pos = 2 To n
            NetChange = myFieldSource.getValue(myDb.getPosition) - myFieldSource.getValue(myDb.getPosition - 1)

            ' With tick 1 and closes 100, 100.5, 103, 102: position 2 changes 0.5, inside the
            ' band, so the trend stays 0; position 3 changes 2.5, so the trend becomes 1; position
            ' 4 changes -1, which is not below -1, so the trend stays 1.
            If CBool(NetChange > MinTickValue) Then
                trend = 1
            Else
                If CBool(NetChange < -MinTickValue) Then
                    trend = -1
                End If
            End If

            ' A change inside the band, edges included, carries over the previous trend, so once
            ' the trend is up or down it never goes back to 0.
            If CBool((NetChange <= MinTickValue) And (NetChange >= -MinTickValue)) Then
                trend = prevTrend
            End If

            prevTrend = trend

            Select Case trend
                Case 1
                    TradeVolume = TradeVolume + FieldVolume.getValue(myDb.getPosition)
                Case -1
                    TradeVolume = TradeVolume - FieldVolume.getValue(myDb.getPosition)
                Case 0
                    ' While the trend is still 0, before the first move outside the band, the
                    ' total is reset to the current bar's volume instead of being added to.
                    TradeVolume = FieldVolume.getValue(myDb.getPosition)
            End Select

            ' Position 1 is never written, since it has no earlier bar to compare with.
            myFieldResult.setValue(myDb.getPosition, TradeVolume)

            myDb.MoveNext()
        Next

        myDb.MoveFirst()


        rs = New Recordset
        rs.addField(myFieldResult)

        Result = rs

        Exit Sub

ErrorHandler:
        Err.Raise(1105, "Index.TradeVolumeIndex.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class

''' <summary>
''' Applies the momentum indicator twice, first to the source and then to its own output, using two
''' period parameters.
''' </summary>
Public Class clsTechnicalACC
    Inherits Technical

    Public Const ACC_STRING As String = "ACC"

    Public Sub New()
        Name = "Accerelation"
        Symbol = ACC_STRING
        Group = GroupTypes.Oscillator
        Source = SourceTypes.Close


        '***
        'Parameters
        Dim myNewParameter As Parameter

        myNewParameter = New Parameter("Periods", 10, 65500, 1, 1)
        Parameters.Add(myNewParameter)

        ' Both parameters carry the same label; Calculate tells them apart only by index, with 0
        ' for the first pass and 1 for the second.
        myNewParameter = New Parameter("Periods", 10, 65500, 1, 1)
        Parameters.Add(myNewParameter)

        '***
        'Line Series
        Dim myNewLineSerie As LineSerie

        myNewLineSerie = New LineSerie(ACC_STRING, Color.BurlyWood)
        LineSeries.Add(myNewLineSerie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "No detail."
    End Sub

    Public Overrides Sub Calculate()
        Dim myDb As Database
        Dim myFieldResult As New Field
        Dim myField As New Field
        Dim mom1 As New clsTechnicalMOM
        Dim v1, v2 As Single
        Dim i, n As Integer
        Dim rs As Recordset
        Dim myFieldSource As Field
        Dim rs2 As New Recordset
        Dim accName As String

        If CBool(FieldNameResult.Length = 0) Then
            accName = ACC_STRING
        Else
            accName = FieldNameResult
        End If

        'Specific initializing
        myDb = Db
        v1 = Parameters.Item(0).Value
        v2 = Parameters.Item(1).Value
        myFieldSource = FieldSource

        n = myDb.getRecordCount

        myFieldResult.initialize(n, accName)

        'Calculate first
        On Error GoTo ErrorHandler

        'Moment of period1
        mom1.Db = myDb
        ' The first pass reads the indicator's own source and writes a field named accName, which
        ' the second pass looks up.
        mom1.CustomFieldSource = myFieldSource
        mom1.FieldNameResult = accName
        mom1.Parameters.Item(0).Value = v1
        mom1.Calculate()
        rs2 = mom1.Result


        'Moment of moments
        mom1.CustomFieldSource = rs2.getField(accName)
        ' The same instance is reused, keeping its Db; only its source, result name and period
        ' change, so the second pass takes the first pass's output field as input.
        mom1.FieldNameResult = accName
        mom1.Parameters.Item(0).Value = v2
        mom1.Calculate()
        rs2 = mom1.Result

        myFieldResult.setName(accName)
        ' The returned field replaces the one initialized above, so the output is the second
        ' momentum field under accName.
        myFieldResult = rs2.getField(accName)

        Dim maxV As Integer
        ' The larger of the two periods sets how many leading positions are blanked: with v1 = 10
        ' and v2 = 12, positions 0 through 12 become NULL_VALUE.
        If CBool(v1 > v2) Then
            maxV = v1
        Else
            maxV = v2
        End If

        For i = 0 To maxV
            myFieldResult.setValue(i, NULL_VALUE)
        Next

        rs = New Recordset

        rs.addField(myFieldResult)

        Result = rs

        Exit Sub

ErrorHandler:
        Err.Raise(1105, "Index.VariableAccumulateDistribution.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
