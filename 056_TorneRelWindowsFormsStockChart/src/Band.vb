' Builds price channels around a moving average for a chart: Bollinger bands, percentage envelopes
' and high/low bands. Each function validates its arguments, asks MovingAverage for a center line
' over the Database's rows, then derives upper and lower Field objects and returns them in a
' Recordset. Column names come from the constants below, with the period count put in place of
' "$". The functions move the shared Database cursor while working and leave it on the first row
' when they succeed. Failures inside a moving average call are reported as code 1104, and other
' runtime errors after validation as 1105.
Imports System.Math
Public Class Band
    ''' <summary>
    ''' Marker written into rows that have no band value, which are the first Periods - 1 rows of
    ''' the Bollinger and envelope output.
    ''' </summary>
    Private Const NULL_VALUE As Integer = -987654321
    ''' <summary>
    ''' Column header templates; "$" is replaced by the period count, so with Periods 20 the upper
    ''' Bollinger column is named BB.Top(20).
    ''' </summary>
    Private Const BB_TOP_STRING As String = "BB.Top($)"
    Private Const BB_BOTTOM_STRING As String = "BB.Btm($)"
    Private Const BB_MEDIAN_STRING As String = "BB.Avg($)"
    Private Const ENV_TOP_STRING As String = "ENV.Top($)"
    Private Const ENV_BOTTOM_STRING As String = "ENV.Btm($)"
    Private Const ENV_MEDIAN_STRING As String = "ENV.Avg($)"
    Private Const HL_TOP_STRING As String = "HL.Top($)"
    Private Const HL_BOTTOM_STRING As String = "HL.Btm($)"
    Private Const HL_MEDIAN_STRING As String = "HL.Avg($)"

    ''' <summary>
    ''' Returns the moving average under BB.Avg(n) plus upper and lower bands at plus and minus
    ''' StandardDeviations population standard deviations of Source over the trailing Periods rows.
    ''' MAType picks the averaging method, 1 to 8, as numbered in the Select Case below.
    ''' </summary>
    Public Function BollingerBands(ByVal Data As Database, ByVal Source As Field, _
    ByVal Periods As Integer, ByVal StandardDeviations As Integer, _
    ByVal MAType As Integer) As Recordset
        Dim MAR As New MovingAverage, Index As Integer, Index2 As Integer, Max As Integer
        Dim Recordset As New Recordset, TopBand As New Field, BtmBand As New Field
        Dim TopMAHeader As String = Replace(BB_TOP_STRING, "$", Periods)
        Dim BtmMAHeader As String = Replace(BB_BOTTOM_STRING, "$", Periods)
        Dim MAHeader As String = Replace(BB_MEDIAN_STRING, "$", Periods)
        Dim Sum As Double, Avg As Double, Dev As Double

        Max = Data.getRecordCount
        ' These checks run before any On Error handler is installed, so their codes 1100 to 1102
        ' reach the caller unchanged.
        If MAType < 1 Or MAType > 8 Then Err.Raise(1100, "Bands.BollingerBands", "Invalid Moving Average Type")
        If Periods < 1 Or Periods > Max Then Err.Raise(1101, "Bands.BollingerBands", "Invalid Periods")
        If StandardDeviations < 0 Or StandardDeviations > 100 Then Err.Raise(1102, "Bands.BollingerBands", "Invalid Standard Deviations")

        TopBand.initialize(Max, TopMAHeader)
        BtmBand.initialize(Max, BtmMAHeader)

        ' Any failure inside the moving average call jumps to MAError and is raised again as code
        ' 1104, so the caller does not see the original error.
        On Error GoTo MAError
        Select Case MAType
            Case 1 '// Simple Moving Average
                ' The Recordset returned here becomes the function's result, and the two band
                ' fields are appended to it at the end.
                Recordset = MAR.SimpleMovingAverage(Data, Source, Periods, , MAHeader, True) '// Get Moving Average
            Case 2 '// Exponential Moving Average
                Recordset = MAR.ExponentialMovingAverage(Data, Source, Periods, , MAHeader, True)
            Case 3 '// Time Series Moving Average
                Recordset = MAR.TimeSeriesMovingAverage(Data, Source, Periods, , MAHeader, True)
            Case 5 '// Triangular Moving Average
                Recordset = MAR.TriangularMovingAverage(Data, Source, Periods, , MAHeader, True)
            Case 4 '// Variable Moving Average
                Recordset = MAR.VariableMovingAverage(Data, Source, Periods, , MAHeader, True)
            Case 6 '// Weighted Moving Average
                Recordset = MAR.WeightedMovingAverage(Data, Source, Periods, , MAHeader, True)
            Case 7 '// VIDYA
                Recordset = MAR.VIDYA(Data, Source, Periods, 0.65, , MAHeader, True)
            Case 8 '// Modified Moving Average
                Recordset = MAR.ModifiedMovingAverage(Data, Source, Periods, , MAHeader, , True)
        End Select

        On Error GoTo UnexpectedError

        ' Rows 1 to Periods - 1 have no full window, so they are marked NULL_VALUE; with Periods 1
        ' the loop runs zero times. The cursor steps down in step with the loop and ends on row 1.
        Index = Periods
        Data.setPosition(Index)
        For Index2 = Index - 1 To 1 Step -1
            TopBand.setValue(Index2, NULL_VALUE)
            BtmBand.setValue(Index2, NULL_VALUE)

            Data.MovePrevious()
        Next

        ' For each row from Periods to the last, this sums the squared distances of Source from
        ' that row's average over rows Index, Index - 1 and so on, Periods values in all.
        Data.setPosition(Index)
        For Index = Index To Max
            Sum = 0
            Avg = Recordset.getValue(MAHeader, Data.getPosition)
            For Index2 = 1 To Periods
                Sum = Sum + Pow(Source.getValue(Data.getPosition) - Avg, 2)
                ' After the last value of a window the cursor would step once more; when Index
                ' equals Periods that step would reach row 0 and raise BOF, so it is skipped at
                ' row 1. The next setPosition resets the cursor anyway.
                If Data.getPosition > 1 Then Data.MovePrevious()
            Next

            Data.setPosition(Index)
            ' This is the population form, dividing by Periods and not Periods - 1. Example:
            ' window values 1, 2, 3 with average 2 give Sum 2, so with 2 deviations Dev = 2 *
            ' Sqrt(2 / 3), about 1.63.
            Dev = StandardDeviations * Sqrt(Sum / Periods)
            ' A Double compared with Nothing is compared with 0, so a row whose average is exactly
            ' zero keeps the value set by Field.initialize.
            If Recordset.getValue(MAHeader, Index) <> Nothing Then
                TopBand.setValue(Index, Recordset.getValue(MAHeader, Index) + Dev)
                BtmBand.setValue(Index, Recordset.getValue(MAHeader, Index) - Dev)
            End If

            ' On the last row this moves to Max + 1, which Database.setPosition accepts as the
            ' position past the end.
            Data.MoveNext()
        Next

        ' The result then holds three columns: the average under MAHeader, then the top band, then
        ' the bottom band.
        Recordset.addField(TopBand)
        Recordset.addField(BtmBand)

        Data.MoveFirst()
        BollingerBands = Recordset
        MAR = Nothing

        Exit Function

MAError:
        Err.Raise(1104, "Bands.BollingerBands.MAError", "Error calculating moving average")
        Exit Function
UnexpectedError:
        Err.Raise(1105, "Bands.BollingerBands.UnexpectedError", "An unexpected error has occured")
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the moving average under ENV.Avg(n) with bands offset above and below it by the
    ''' fraction Shift of its value. Shift is multiplied in directly, so 0.05 means 5 percent: an
    ''' average of 40 gives 42 and 38.
    ''' </summary>
    Public Function MovingAverageEnvelope(ByVal Data As Database, ByVal Source As Field, _
    ByVal Periods As Integer, ByVal MAType As Integer, ByVal Shift As Double) As Recordset
        Dim MAR As New MovingAverage, Index As Integer, Max As Integer
        Dim Recordset As New Recordset, TopEnv As New Field, BtmEnv As New Field, MA As New Field
        Dim TopMAHeader As String = Replace(ENV_TOP_STRING, "$", Periods)
        Dim BtmMAHeader As String = Replace(ENV_BOTTOM_STRING, "$", Periods)
        Dim MAHeader As String = Replace(ENV_MEDIAN_STRING, "$", Periods)
        Dim Value As Double

        Max = Data.getRecordCount
        If MAType < 1 Or MAType > 8 Then Err.Raise(1100, "Bands.MovingAverageEnvelope", "Invalid Moving Average Type")
        If Periods < 1 Or Periods > Max Then Err.Raise(1101, "Bands.MovingAverageEnvelope", "Invalid Periods")
        If Shift < 0 Or Shift > 100 Then Err.Raise(1102, "Bands.MovingAverageEnvelope", "Invalid Shift")

        TopEnv.initialize(Max, TopMAHeader)
        MA.initialize(Max, MAHeader)
        BtmEnv.initialize(Max, BtmMAHeader)

        On Error GoTo MAError
        Select Case MAType
            Case 1 '// Simple Moving Average
                ' The average is computed under the temporary column "Temp" and copied into MA
                ' below, so the published column carries the ENV name and Temp can be removed.
                Recordset = MAR.SimpleMovingAverage(Data, Source, Periods, , "Temp", True) '// Get Moving Average
            Case 2 '// Exponential Moving Average
                Recordset = MAR.ExponentialMovingAverage(Data, Source, Periods, , "Temp", True)
            Case 3 '// Time Series Moving Average
                Recordset = MAR.TimeSeriesMovingAverage(Data, Source, Periods, , "Temp", True)
            Case 5 '// Triangular Moving Average
                Recordset = MAR.TriangularMovingAverage(Data, Source, Periods, , "Temp", True)
            Case 4 '// Variable Moving Average
                Recordset = MAR.VariableMovingAverage(Data, Source, Periods, , "Temp", True)
            Case 6 '// Weighted Moving Average
                Recordset = MAR.WeightedMovingAverage(Data, Source, Periods, , "Temp", True)
            Case 7 '// VIDYA
                Recordset = MAR.VIDYA(Data, Source, Periods, 0.65, , "Temp", True)
            Case 8 '// Modified Moving Average
                Recordset = MAR.ModifiedMovingAverage(Data, Source, Periods, , "Temp", , True)
        End Select

        On Error GoTo UnexpectedError

        ' Walks every row from 1 to Max with the cursor, copying the average and deriving both
        ' envelopes from it.
        Data.MoveFirst()
        For Index = 1 To Max
            Value = Recordset.getValue("Temp", Data.getPosition)
            MA.setValue(Data.getPosition, Value)
            TopEnv.setValue(Data.getPosition, Value + Value * Shift)
            BtmEnv.setValue(Data.getPosition, Value - Value * Shift)
            Data.MoveNext()
        Next

        ' Indexes 0 to Periods - 1 are then overwritten with NULL_VALUE, replacing whatever was
        ' derived there; index 0 lies before the first data row but inside the Field array.
        For Index = 0 To Periods - 1
            MA.setValue(Index, NULL_VALUE)
            TopEnv.setValue(Index, NULL_VALUE)
            BtmEnv.setValue(Index, NULL_VALUE)
        Next

        Recordset.addField(MA)
        Recordset.addField(TopEnv)
        Recordset.addField(BtmEnv)
        ' Removing Temp leaves three columns in the order average, top, bottom.
        Recordset.removeField("Temp")

        Data.MoveFirst()
        MovingAverageEnvelope = Recordset
        MAR = Nothing

        Exit Function
MAError:
        Err.Raise(1104, "Bands.MovingAverageEnvelope.MAError", "Error calculating moving average")
        Exit Function
UnexpectedError:
        Err.Raise(1105, "Bands.MovingAverageEnvelope.UnexpectedError", "An unexpected error has occured")
        Exit Function
    End Function

    ''' <summary>
    ''' Builds three VIDYA lines, each with factor 0.8: over the highs and over the lows for Periods
    ''' rows, and over the closes for half as many rows. They are returned as top, middle and bottom
    ''' columns. Periods must be from 6 up to the row count.
    ''' </summary>
    Public Function HighLowBands(ByVal Data As Database, ByVal HighPrice As Field, _
    ByVal LowPrice As Field, ByVal ClosePrice As Field, ByVal Periods As Integer) As Recordset
        Dim MAR As New MovingAverage, Recordset As New Recordset
        Dim TopMA As Recordset, BtmMA As Recordset, MA As Recordset
        Dim TopMAHeader As String = Replace(HL_TOP_STRING, "$", Periods)
        Dim BtmMAHeader As String = Replace(HL_BOTTOM_STRING, "$", Periods)
        Dim MAHeader As String = Replace(HL_MEDIAN_STRING, "$", Periods)

        ' This check runs before the handlers below are installed, so the caller receives 1102
        ' directly.
        If Periods < 6 Or Periods > Data.getRecordCount Then Err.Raise(1102, "Bands.HighLowBands", "Invalid Periods")

        On Error GoTo MAError
        TopMA = MAR.VIDYA(Data, HighPrice, Periods, 0.8, , TopMAHeader, True)
        ' The middle line uses half the period, so 20 rows gives a 10-row average; Periods / 2 is
        ' a floating-point division.
        MA = MAR.VIDYA(Data, ClosePrice, Periods / 2, 0.8, , MAHeader, True)
        BtmMA = MAR.VIDYA(Data, LowPrice, Periods, 0.8, , BtmMAHeader, True)

        On Error GoTo UnexpectedError
        ' Only the named column is taken from each VIDYA result and placed in a new Recordset.
        Recordset.addField(TopMA.getField(TopMAHeader))
        Recordset.addField(MA.getField(MAHeader))
        Recordset.addField(BtmMA.getField(BtmMAHeader))

        Data.MoveFirst()
        HighLowBands = Recordset

        Exit Function

MAError:
        Err.Raise(1104, "Bands.HighLowBands.MAError", "Error calculating moving average")
        Exit Function
UnexpectedError:
        Err.Raise(1105, "Bands.HighLowBands.UnexpectedError", "An unexpected error has occured")
        Exit Function
    End Function

End Class
