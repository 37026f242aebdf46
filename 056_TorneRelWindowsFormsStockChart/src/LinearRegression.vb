' Computes a rolling least-squares line over a window of Periods consecutive rows of a source
' field. For each window end it stores the forecast (the fitted value at the window's last point),
' the intercept, the slope and r squared. Every method moves the shared Data cursor window by
' window and rebuilds its sums from x positions 1 to Periods and the window's values. It writes
' results into new Fields indexed by the window's ending row. Regression returns all four fields
' in one Recordset, while each of the other methods returns one and marks indexes 0 to Periods-1
' with NULL_VALUE.
Option Explicit On

Imports System
Imports TorneRel.Libraries.Database.DataCaching

Public Class LinearRegression
    'constant
    Private Const NULL_VALUE As Integer = -987654321
    ''' <summary>
    ''' Field name templates: the "$" is replaced by the period count, so a Periods of 14 yields
    ''' names such as "FORC(14)".
    ''' </summary>
    Public Const FORC_STRING As String = "FORC($)"
    Public Const ITCP_STRING As String = "ITCP($)"
    Public Const SLOP_STRING As String = "SLOP($)"
    Public Const SQAR_STRING As String = "SQAR($)"

    ''' <summary>
    ''' Returns the forecast, intercept, slope and r squared fields in that order, each sized to the
    ''' record count. Unlike the single-output methods, it leaves indexes below Periods as
    ''' initialize set them.
    ''' </summary>
    Public Function Regression(ByVal Data As TorneRel.Libraries.Database.DataCaching.Database, _
                               ByVal Source As TorneRel.Libraries.Database.DataCaching.Field, _
                               ByVal Periods As Integer) As TorneRel.Libraries.Database.DataCaching.Recordset

        Dim RForc As Field = New Field
        Dim RItcp As Field = New Field
        Dim RSlop As Field = New Field
        Dim RSqar As Field = New Field
        Dim forc, itcp As Double
        Dim i, j As Integer
        Dim sumxy, sumx, sumx2, sumy, sumy2, sumxsumy, slopSum As Double
        Dim Period, RowCount As Integer
        Dim SumRegression As Recordset = New Recordset
        Dim sqar As Double
        Dim denom As Double
        Dim ITCP_NAME, SLOP_NAME, FORC_NAME, SQAR_NAME As String

        SLOP_NAME = Replace(SLOP_STRING, "$", Periods)
        ITCP_NAME = Replace(ITCP_STRING, "$", Periods)
        FORC_NAME = Replace(FORC_STRING, "$", Periods)
        SQAR_NAME = Replace(SQAR_STRING, "$", Periods)

        ' Any failure below, such as a bad cursor position or array index, jumps to ParseError and
        ' surfaces as error 1105.
        On Error GoTo ParseError

        RowCount = Data.getRecordCount()
        RForc.initialize(RowCount, FORC_NAME)
        RItcp.initialize(RowCount, ITCP_NAME)
        RSlop.initialize(RowCount, SLOP_NAME)
        RSqar.initialize(RowCount, SQAR_NAME)

        Data.MoveFirst()

        ' Each pass handles the window ending at row Period, covering positions Period-Periods+1
        ' to Period. The first window therefore starts at position 1 and the last ends at
        ' RowCount. If RowCount is below Periods the body never runs.
        For Period = Periods To RowCount
            Dim ValueArray() As Double
            Dim ValueHolder As Double
            Dim xaxis As Integer = Periods
            ' Sized one past Periods, but only indexes 1 to Periods are filled, matching x values
            ' 1 to Periods.
            ReDim ValueArray(xaxis + 1)

            ' Remembers the window's last row so the cursor can be put back there after the values
            ' are read.
            j = Period
            Data.setPosition(Period - Periods + 1)
            For i = 1 To Periods
                ValueHolder = Source.getValue(Data.getPosition)
                ValueArray(i) = ValueHolder
                Data.MoveNext()
            Next i

            Data.setPosition(j)
            sumx = 0
            sumy = 0
            sumx2 = 0
            sumy2 = 0
            sumxsumy = 0
            ' x is the position within the window (1 to n), not the row number, so slope and
            ' intercept are relative to the window's own start.
            For i = 1 To xaxis
                sumx += i
                sumy += ValueArray(i)
                sumx2 += i * i
                sumy2 += ValueArray(i) * ValueArray(i)
                sumxsumy += ValueArray(i) * i
            Next i
            i = xaxis
            ' These lines turn the raw sums into centered ones: sumxy becomes Sxy, sumx becomes
            ' Sxx and sumy becomes Syy. For the values 2, 4, 9 with n = 3, the sums are Σx=6,
            ' Σy=15, Σx²=14, Σy²=101 and Σxy=37, giving Sxy=7, Sxx=2 and Syy=26.
            sumxy = sumxsumy - sumx * sumy / i
            sumx = sumx2 - sumx * sumx / i
            sumy = sumy2 - sumy * sumy / i
            ' Slope is Sxy/Sxx, 7/2 = 3.5 in the example. With Periods of 1, both are 0, so the
            ' Double division gives NaN rather than raising an error.
            slopSum = sumxy / sumx
            ' sumy now holds a centered sum, so the mean of y is taken from sumxsumy and sumxy.
            itcp = (sumxsumy - sumxy) * 2 / (i * (i + 1)) - (i + 1) / 2 * slopSum
            ' The fitted line evaluated at x = n, the window's last point: 3·3.5 − 2 = 8.5 in the
            ' example.
            forc = (i * slopSum) + itcp

            ' r squared is Sxy² / (Sxx·Syy), which is 49/52 ≈ 0.94 in the example. A zero product,
            ' from a flat window or a one-row window, yields 0 instead of a division.
            denom = sumx * sumy
            If (denom <> 0) Then
                sqar = (sumxy * sumxy) / (denom)
            Else
                sqar = 0
            End If

            If Period >= Periods Then
                RForc.setValue(Period, forc)
                RItcp.setValue(Period, itcp)
                RSlop.setValue(Period, slopSum)
                RSqar.setValue(Period, sqar)
            End If
            Data.MoveNext()

        Next

        ' The order of addField calls fixes the field order in the returned Recordset.
        SumRegression.addField(RForc)
        SumRegression.addField(RItcp)
        SumRegression.addField(RSlop)
        SumRegression.addField(RSqar)

        ' Rewinds the shared cursor so the caller finds it at the first record.
        Data.MoveFirst()
        ' Returning here keeps the normal path from falling through into the error handler below.
        Return SumRegression


ParseError:
        ' Replaces whatever error occurred with a fixed number and message, so the caller never
        ' sees the original cause.
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Function

    ''' <summary>
    ''' Runs the same rolling computation as Regression but returns a Recordset holding only the
    ''' forecast field.
    ''' </summary>
    Public Function RegressionFORC(ByVal Data As TorneRel.Libraries.Database.DataCaching.Database, _
                                ByVal Source As TorneRel.Libraries.Database.DataCaching.Field, _
                                ByVal Periods As Integer) As TorneRel.Libraries.Database.DataCaching.Recordset

        Dim RForc As Field = New Field
        Dim RItcp As Field = New Field
        Dim RSlop As Field = New Field
        Dim RSqar As Field = New Field
        Dim forc, itcp As Double
        Dim i, j As Integer
        Dim sumxy, sumx, sumx2, sumy, sumy2, sumxsumy, slopSum As Double
        Dim Period, RowCount As Integer
        Dim SumRegression As Recordset = New Recordset
        Dim sqar As Double
        Dim denom As Double
        Dim FORC_NAME As String

        ' As in Regression, any runtime failure is rethrown as error 1105.
        On Error GoTo ParseError

        FORC_NAME = Replace(FORC_STRING, "$", Periods)

        RowCount = Data.getRecordCount()
        RForc.initialize(RowCount, FORC_NAME)

        Data.MoveFirst()

        For Period = Periods To RowCount
            Dim ValueArray() As Double
            Dim ValueHolder As Double
            Dim xaxis As Integer = Periods
            ReDim ValueArray(xaxis + 1)

            j = Period
            ' The window is read forward from its first row, and the loop's MoveNext calls advance
            ' the cursor one row per value.
            Data.setPosition(Period - Periods + 1)
            For i = 1 To Periods
                ValueHolder = Source.getValue(Data.getPosition)
                ValueArray(i) = ValueHolder
                Data.MoveNext()
            Next i

            Data.setPosition(j)
            sumx = 0
            sumy = 0
            sumx2 = 0
            sumy2 = 0
            sumxsumy = 0
            For i = 1 To xaxis
                sumx += i
                sumy += ValueArray(i)
                sumx2 += i * i
                sumy2 += ValueArray(i) * ValueArray(i)
                sumxsumy += ValueArray(i) * i
            Next i
            i = xaxis
            sumxy = sumxsumy - sumx * sumy / i
            sumx = sumx2 - sumx * sumx / i
            sumy = sumy2 - sumy * sumy / i
            slopSum = sumxy / sumx
            itcp = (sumxsumy - sumxy) * 2 / (i * (i + 1)) - (i + 1) / 2 * slopSum
            ' The forecast for the window ending at row Period is the fitted value at its last
            ' point, not a projection beyond it.
            forc = (i * slopSum) + itcp

            denom = sumx * sumy
            If (denom <> 0) Then
                sqar = (sumxy * sumxy) / (denom)
            Else
                sqar = 0
            End If

            If Period >= Periods Then
                RForc.setValue(Period, forc)
            End If
            Data.MoveNext()

        Next

        ' Slots 0 to Periods-1 have no complete window behind them, so they receive NULL_VALUE
        ' instead of a computed value.
        For Period = 0 To Periods - 1
            RForc.setValue(Period, NULL_VALUE)
        Next

        SumRegression.addField(RForc)

        ' Rewinds the shared cursor before returning.
        Data.MoveFirst()
        Return SumRegression


ParseError:
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Function

    ''' <summary>
    ''' Runs the same rolling computation but returns only the intercept field, with NULL_VALUE
    ''' below index Periods.
    ''' </summary>
    Public Function RegressionITCP(ByVal Data As TorneRel.Libraries.Database.DataCaching.Database, _
                                ByVal Source As TorneRel.Libraries.Database.DataCaching.Field, _
                                ByVal Periods As Integer) As TorneRel.Libraries.Database.DataCaching.Recordset

        Dim RForc As Field = New Field
        Dim RItcp As Field = New Field
        Dim RSlop As Field = New Field
        Dim RSqar As Field = New Field
        Dim forc, itcp As Double
        Dim i, j As Integer
        Dim sumxy, sumx, sumx2, sumy, sumy2, sumxsumy, slopSum As Double
        Dim Period, RowCount As Integer
        Dim SumRegression As Recordset = New Recordset
        Dim sqar As Double
        Dim denom As Double
        Dim ITCP_NAME As String
        ITCP_NAME = Replace(ITCP_STRING, "$", Periods)

        On Error GoTo ParseError

        RowCount = Data.getRecordCount()
        RItcp.initialize(RowCount, ITCP_NAME)

        Data.MoveFirst()

        For Period = Periods To RowCount
            Dim ValueArray() As Double
            Dim ValueHolder As Double
            Dim xaxis As Integer = Periods
            ReDim ValueArray(xaxis + 1)

            j = Period
            Data.setPosition(Period - Periods + 1)
            For i = 1 To Periods
                ValueHolder = Source.getValue(Data.getPosition)
                ValueArray(i) = ValueHolder
                Data.MoveNext()
            Next i

            Data.setPosition(j)
            sumx = 0
            sumy = 0
            sumx2 = 0
            sumy2 = 0
            sumxsumy = 0
            For i = 1 To xaxis
                sumx += i
                sumy += ValueArray(i)
                sumx2 += i * i
                sumy2 += ValueArray(i) * ValueArray(i)
                sumxsumy += ValueArray(i) * i
            Next i
            i = xaxis
            sumxy = sumxsumy - sumx * sumy / i
            sumx = sumx2 - sumx * sumx / i
            sumy = sumy2 - sumy * sumy / i
            slopSum = sumxy / sumx
            ' The intercept is mean y minus the slope times mean x, (n+1)/2, so it is measured
            ' against x positions 1 to n within the window.
            itcp = (sumxsumy - sumxy) * 2 / (i * (i + 1)) - (i + 1) / 2 * slopSum
            forc = (i * slopSum) + itcp

            denom = sumx * sumy
            If (denom <> 0) Then
                sqar = (sumxy * sumxy) / (denom)
            Else
                sqar = 0
            End If

            If Period >= Periods Then
                RItcp.setValue(Period, itcp)
            End If
            Data.MoveNext()

        Next

        ' Leading slots without a full window are marked with the sentinel.
        For Period = 0 To Periods - 1
            RItcp.setValue(Period, NULL_VALUE)
        Next

        SumRegression.addField(RItcp)

        Data.MoveFirst()
        Return SumRegression


ParseError:
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Function

    ''' <summary>
    ''' Runs the same rolling computation but returns only the slope field, Sxy divided by Sxx for
    ''' each window, with NULL_VALUE below index Periods.
    ''' </summary>
    Public Function RegressionSLOP(ByVal Data As TorneRel.Libraries.Database.DataCaching.Database, _
                                ByVal Source As TorneRel.Libraries.Database.DataCaching.Field, _
                                ByVal Periods As Integer) As TorneRel.Libraries.Database.DataCaching.Recordset

        Dim RForc As Field = New Field
        Dim RItcp As Field = New Field
        Dim RSlop As Field = New Field
        Dim RSqar As Field = New Field
        Dim forc, itcp As Double
        Dim i, j As Integer
        Dim sumxy, sumx, sumx2, sumy, sumy2, sumxsumy, slopSum As Double
        Dim Period, RowCount As Integer
        Dim SumRegression As Recordset = New Recordset
        Dim sqar As Double
        Dim denom As Double
        Dim SLOP_NAME As String
        SLOP_NAME = Replace(SLOP_STRING, "$", Periods)

        On Error GoTo ParseError

        RowCount = Data.getRecordCount()
        RSlop.initialize(RowCount, SLOP_NAME)

        Data.MoveFirst()

        For Period = Periods To RowCount
            Dim ValueArray() As Double
            Dim ValueHolder As Double
            Dim xaxis As Integer = Periods
            ReDim ValueArray(xaxis + 1)

            j = Period
            Data.setPosition(Period - Periods + 1)
            For i = 1 To Periods
                ValueHolder = Source.getValue(Data.getPosition)
                ValueArray(i) = ValueHolder
                Data.MoveNext()
            Next i

            Data.setPosition(j)
            sumx = 0
            sumy = 0
            sumx2 = 0
            sumy2 = 0
            sumxsumy = 0
            For i = 1 To xaxis
                sumx += i
                sumy += ValueArray(i)
                sumx2 += i * i
                sumy2 += ValueArray(i) * ValueArray(i)
                sumxsumy += ValueArray(i) * i
            Next i
            i = xaxis
            sumxy = sumxsumy - sumx * sumy / i
            sumx = sumx2 - sumx * sumx / i
            sumy = sumy2 - sumy * sumy / i
            ' The slope is expressed per row, since x advances by 1 for each row of the window.
            slopSum = sumxy / sumx
            itcp = 1 / i * sumy - CInt(i / 2) * slopSum
            forc = (i * slopSum) + itcp

            denom = sumx * sumy
            If (denom <> 0) Then
                sqar = (sumxy * sumxy) / (denom)
            Else
                sqar = 0
            End If

            If Period >= Periods Then
                RSlop.setValue(Period, slopSum)
            End If
            Data.MoveNext()

        Next

        ' Leading slots without a full window are marked with the sentinel.
        For Period = 0 To Periods - 1
            RSlop.setValue(Period, NULL_VALUE)
        Next

        SumRegression.addField(RSlop)

        Data.MoveFirst()
        Return SumRegression


ParseError:
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Function

    ''' <summary>
    ''' Runs the same rolling computation but returns only the r squared field, with NULL_VALUE
    ''' below index Periods.
    ''' </summary>
    Public Function RegressionSQAR(ByVal Data As TorneRel.Libraries.Database.DataCaching.Database, _
                                 ByVal Source As TorneRel.Libraries.Database.DataCaching.Field, _
                                 ByVal Periods As Integer) As TorneRel.Libraries.Database.DataCaching.Recordset

        Dim RForc As Field = New Field
        Dim RItcp As Field = New Field
        Dim RSlop As Field = New Field
        Dim RSqar As Field = New Field
        Dim forc, itcp As Double
        Dim i, j As Integer
        Dim sumxy, sumx, sumx2, sumy, sumy2, sumxsumy, slopSum As Double
        Dim Period, RowCount As Integer
        Dim SumRegression As Recordset = New Recordset
        Dim sqar As Double
        Dim denom As Double
        Dim SQAR_NAME As String
        SQAR_NAME = Replace(SQAR_STRING, "$", Periods)

        On Error GoTo ParseError

        RowCount = Data.getRecordCount()
        RSqar.initialize(RowCount, SQAR_NAME)

        Data.MoveFirst()

        For Period = Periods To RowCount
            Dim ValueArray() As Double
            Dim ValueHolder As Double
            Dim xaxis As Integer = Periods
            ReDim ValueArray(xaxis + 1)

            j = Period
            Data.setPosition(Period - Periods + 1)
            For i = 1 To Periods
                ValueHolder = Source.getValue(Data.getPosition)
                ValueArray(i) = ValueHolder
                Data.MoveNext()
            Next i

            Data.setPosition(j)
            sumx = 0
            sumy = 0
            sumx2 = 0
            sumy2 = 0
            sumxsumy = 0
            For i = 1 To xaxis
                sumx += i
                sumy += ValueArray(i)
                sumx2 += i * i
                sumy2 += ValueArray(i) * ValueArray(i)
                sumxsumy += ValueArray(i) * i
            Next i
            i = xaxis
            sumxy = sumxsumy - sumx * sumy / i
            sumx = sumx2 - sumx * sumx / i
            sumy = sumy2 - sumy * sumy / i
            slopSum = sumxy / sumx
            itcp = 1 / i * sumy - CInt(i / 2) * slopSum
            forc = (i * slopSum) + itcp

            ' The result lies between 0 and 1 for a non-zero denominator. A window whose values
            ' are all equal makes Syy zero and falls to the 0 branch.
            denom = sumx * sumy
            If (denom <> 0) Then
                sqar = (sumxy * sumxy) / (denom)
            Else
                sqar = 0
            End If

            If Period >= Periods Then
                RSqar.setValue(Period, sqar)
            End If
            Data.MoveNext()

        Next

        ' Leading slots without a full window are marked with the sentinel.
        For Period = 0 To Periods - 1
            RSqar.setValue(Period, NULL_VALUE)
        Next

        SumRegression.addField(RSqar)

        ' Rewinds the shared cursor before returning.
        Data.MoveFirst()
        Return SumRegression


ParseError:
        ' Any failure in this method is reported as the same generic error 1105.
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Function

End Class
