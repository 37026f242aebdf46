' Shared state and helpers for the price/fund advance control. frmMainAppRef holds the hosting
' control, and DetectErrorMsg reports errors through it. It must be assigned before errors occur,
' or every report is dropped. The other helpers coerce values to numbers, decompress text, order
' clsTimeItem entries by time and recognise YTD indicator names; failures are caught and routed to
' DetectErrorMsg.
Option Explicit On
Imports Newtonsoft.Json
Imports System.Text
Imports RestSharp

Module mdlFunctions
    Public frmMainAppRef As ucPriceFundAdvance = Nothing
    Public oListOfTFEXInterest As New List(Of String) From {}
    Public arrIsFundSymbols As List(Of String)
    Public dictProfiles As New Dictionary(Of String, clsProfile)

    Public Function ChkVal(ByVal Value As String) As String
        ' The numeric 0 is implicitly converted to the string "0", so "abc" gives "0" and "12.5"
        ' is returned unchanged.
        If Not IsNumeric(Value) Then Return 0
        Return Value
    End Function

    Public Function UnCompressData(ByVal Text As String, Optional strTempKeyAuth As String = "") As String
        Dim oReturnText As String = ""
        Try
            Dim oCompressString As Libraries.Compression.CompressString =
                New Libraries.Compression.CompressString(Encoding.GetEncoding("utf-8"))
            If strTempKeyAuth = "" Then
                oCompressString.Passphrase = strTempKeyAuth
            Else
                oCompressString.Passphrase = strTempKeyAuth
            End If

            ' Assigning Compressed and then reading UnCompressed performs the decompression; on
            ' any exception the error is reported and an empty string is returned.
            oCompressString.Compressed = Text
            oReturnText = oCompressString.UnCompressed
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return oReturnText
    End Function

    ''' <summary>
    ''' Comparison for List.Sort. It orders by EndTime parsed as Date, and ties fall back to a
    ''' string comparison of StartTime. If a time fails to parse, the exception is swallowed and the
    ''' default 0 is returned, so that pair is treated as equal.
    ''' </summary>
    Function Sort(x As clsTimeItem, y As clsTimeItem) As Integer
        Try
            Dim dt1 As Date = x.EndTime
            Dim dt2 As Date = y.EndTime

            Sort = dt1.CompareTo(dt2)
            If Sort = 0 Then
                Return x.StartTime.CompareTo(y.StartTime)
            End If
        Catch ex As Exception

        End Try
    End Function

#Region "Common Function for Debugging"
    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strReturn As String = ""
        Dim oST As Diagnostics.StackTrace = Nothing
        Try
            ' Passing True asks the stack trace to include file and line information where symbols
            ' are available.
            oST = New Diagnostics.StackTrace(oEx, True)
            strReturn = oST.ToString.Trim
        Catch ex As Exception
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Use this subroutine instead of putting msgbox
    ''' </summary>
    Public Sub DetectErrorMsg(ByVal strMethodName As String, Optional ByVal oEx As Exception = Nothing, Optional ByVal strErrorMsg As String = "")
        Try
            ' With no host reference set, the error is silently discarded.
            If frmMainAppRef IsNot Nothing Then
                If oEx IsNot Nothing Then
                    ' When an exception is given, its message and stack trace replace any
                    ' strErrorMsg passed in.
                    strErrorMsg = oEx.Message + ", " + GetErrorLineNumber(oEx)
                End If
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

    Public Function IsIndicator(strValueF As String) As Boolean
        Try
            ' Exact, case-sensitive match against a fixed set of YTD indicator names; any other
            ' text, such as "Beta" without "YTD", returns False.
            Select Case strValueF
                Case "Up Capture YTD", "Excess Return YTD", "Skewness YTD", "Standard Deviation YTD",
                     "Downside Deviation YTD", "R-Square YTD", "Beta YTD", "Down Capture YTD", "Pain Ratio YTD",
                     "Maximum Drawdown YTD", "Kurtosis YTD", "Value at Risk YTD", "Sharp Ratio YTD", "Sharp Ratio YTD",
                     "Sortino Ratio YTD", "Alpha YTD", "Information Ratio YTD", "Pain Index YTD", "Omega YTD"
                    Return True
            End Select
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return False
    End Function

End Module
