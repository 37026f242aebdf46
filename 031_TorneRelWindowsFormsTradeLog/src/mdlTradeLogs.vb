''' <summary>
''' Holds state and helpers shared across the trade log: the symbols whose figures clsSymbol shows
''' with four decimals, and the TFEX start and end data dates that clsSymbol joins to times for
''' windows past midnight. It also offers a seconds difference between two times, the stack trace
''' text of an exception and a number formatter.
''' </summary>
Module mdlTradeLogs
    Public oListOfInteratesRateCurrency As New List(Of String)

    ''' <summary>
    ''' Both start empty; clsSymbol skips its date-based comparison while either one is empty.
    ''' </summary>
    Public strStartDateDataTFEX As String = ""
    Public strEndDateDataTFEX As String = ""

    Public Function DiffDateTime(ByVal valueStart As String, ByVal valueEnd As String, oLogType As enumTradeLogType) As Double
        Dim d1 As Double = 0
        Dim oDeltaDateTime As TimeSpan

        Try
            ' For TFEX or DRx symbols, a time up to the session's end (END_TIME_TFEX or
            ' END_TIME_SET_DRX, after midnight) is placed on tomorrow and any later one on today.
            ' Example: 22:00 to 01:00 gives 10800 s, and 09:50 to 10:00 stays 600 s.
            If oLogType = enumTradeLogType.TradeLogTFEX OrElse frmMainAppRef.arrListOfSymbolDRx.Contains(frmMainAppRef.SymbolList) = True Then
                Dim dtSessionEnd As Date = CDate(If(oLogType = enumTradeLogType.TradeLogTFEX, frmMainAppRef.END_TIME_TFEX, frmMainAppRef.END_TIME_SET_DRX))
                valueStart = Now.AddDays(If(CDate(valueStart) <= dtSessionEnd, 1, 0)).ToString("yyyy-MM-dd") & " " & valueStart
                valueEnd = Now.AddDays(If(CDate(valueEnd) <= dtSessionEnd, 1, 0)).ToString("yyyy-MM-dd") & " " & valueEnd
            End If
            ' Positive when valueEnd is later and negative when it is earlier; unparsable text
            ' throws and is rewrapped below.
            oDeltaDateTime = CDate(valueEnd) - CDate(valueStart)
            d1 = oDeltaDateTime.TotalSeconds

        Catch ex As Exception
            Throw New Exception("Function DiffDateTime  : " & ex.Message)
        End Try
        Return d1
    End Function
    ''' <summary>
    ''' Returns the exception's stack trace text, with file and line details where available, or an
    ''' empty string if building it fails.
    ''' </summary>
    Public Function GetErrorLineNumber(ByVal oEx As System.Exception) As String
        Dim strErrLineNo As String = ""
        Try
            Dim st As StackTrace = New StackTrace(oEx, True)
            strErrLineNo = st.ToString.Trim
        Catch ex As Exception
            ' ignore
        End Try


        Return strErrLineNo
    End Function

    ''' <summary>
    ''' Empty or non-numeric input gives 0.00; anything else gets digit grouping and two decimals,
    ''' e.g. 1234.5 becomes 1,234.50.
    ''' </summary>
    Public Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = "0.00"
        Else
            Value = Format(CDbl(Value), "#,##0.00")
        End If
        Return Value
    End Function

End Module
