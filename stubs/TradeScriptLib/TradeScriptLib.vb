' Stand-in for the TradeScriptLib COM scripting library (the trading-script output and backtest
' engine that 035 TechnicalIC/TechnicalEC and 056 StockChart call), which can't be had here.
' It keeps the price records that the chart hands it and computes real Julian dates, but it
' evaluates no script: GetScriptOutput and Backtest return an empty result, which the callers
' read as "no output". No licence key is checked or accepted.

''' <summary>
''' The price records (Julian date, open, high, low, close, volume) that both engines are fed.
''' </summary>
Public MustInherit Class ScriptRecords

    Public Property License As String

    Protected ReadOnly Records As New List(Of Double())

    Public Sub ClearRecords()
        Records.Clear()
    End Sub

    Public Sub AppendRecord(ByVal JulianDate As Double, ByVal OpenPrice As Double, ByVal HighPrice As Double, ByVal LowPrice As Double, ByVal ClosePrice As Double, ByVal Volume As Long)
        Records.Add(New Double() {JulianDate, OpenPrice, HighPrice, LowPrice, ClosePrice, Volume})
    End Sub

    ''' <summary>
    ''' Replaces the record with the same Julian date; a date not held yet is appended.
    ''' </summary>
    Public Sub EditRecord(ByVal JulianDate As Double, ByVal OpenPrice As Double, ByVal HighPrice As Double, ByVal LowPrice As Double, ByVal ClosePrice As Double, ByVal Volume As Long)
        Dim index As Integer = Records.FindLastIndex(Function(r) r(0) = JulianDate)
        If index < 0 Then
            AppendRecord(JulianDate, OpenPrice, HighPrice, LowPrice, ClosePrice, Volume)
        Else
            Records(index) = New Double() {JulianDate, OpenPrice, HighPrice, LowPrice, ClosePrice, Volume}
        End If
    End Sub

    ''' <summary>
    ''' The Julian date (days since noon of 1 January 4713 BC) of a date and time. Calendar 1, the
    ''' only value the callers pass, reads the date as Gregorian; any other as Julian calendar.
    ''' </summary>
    Public Function ToJulianDate(ByVal Year As Integer, ByVal Month As Integer, ByVal Day As Integer, ByVal Hour As Integer, ByVal Minute As Integer, ByVal Second As Integer, ByVal Calendar As Integer) As Double
        If Month <= 2 Then
            Year -= 1
            Month += 12
        End If
        Dim century As Integer = Year \ 100
        Dim correction As Integer = If(Calendar = 1, 2 - century + century \ 4, 0)
        Return Math.Floor(365.25 * (Year + 4716)) + Math.Floor(30.6001 * (Month + 1)) + Day + correction - 1524.5 +
            (Hour * 3600 + Minute * 60 + Second) / 86400.0
    End Function

End Class

''' <summary>
''' Runs an indicator script over the records: "header line" CRLF "one line per record".
''' </summary>
Public Class ScriptOutput
    Inherits ScriptRecords

    Public Function GetScriptOutput(ByVal Script As String) As String
        Return ""
    End Function

End Class

''' <summary>
''' Backtests buy and sell rules over the records: a report, then "Trade Log:" and its lines.
''' </summary>
Public Class Backtest
    Inherits ScriptRecords

    Public Function Backtest(ByVal BuyScript As String, ByVal SellScript As String, ByVal ExitLongScript As String, ByVal ExitShortScript As String, ByVal Slippage As Double) As String
        Return ""
    End Function

End Class
