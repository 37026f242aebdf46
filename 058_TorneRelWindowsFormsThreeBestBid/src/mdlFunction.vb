' Shared helpers that turn flag and market-status codes into descriptions through two module-level
' dictionaries, clean up numeric and date strings, and pass exception messages with stack traces
' to the main form. The dictionaries and frmMainAppRef are global state that callers must set
' first. Until then, lookups return the raw code and error reporting does nothing.
Imports System.Text

Module mdlFunction
    Public bSupportOrderBookState As Boolean = True
    Public dictFlagDesc As Dictionary(Of String, String) = Nothing
    Public dictMarketStatusSET As Dictionary(Of String, String) = Nothing
    Public bDisplayOrderBookState As Boolean = False
    Public frmMainAppRef As wcThreeBBO = Nothing

    ''' <summary>
    ''' Splits a comma-separated flag list and builds one "code = description" line for each
    ''' non-blank entry. For example, "A, B" with only A mapped to "Alpha" gives "A = Alpha" and "B
    ''' = B". Blank input or "n/a" in any case gives "". Codes are looked up as trimmed, without the
    ''' upper-casing GetFlagDesc uses.
    ''' </summary>
    Public Function InitialFlagDesc(ByVal strTempFlag As String) As String
        Dim strRet As String = ""
        Dim oStrBuilder As New StringBuilder
        Dim strArr() As String = Nothing
        Dim strDesc As String = ""

        If strTempFlag Is Nothing Then
            strTempFlag = ""
        End If
        strTempFlag = strTempFlag.Trim()

        If strTempFlag <> "" AndAlso strTempFlag.ToLower() <> "n/a" Then
            strArr = Split(strTempFlag, ",", , CompareMethod.Text)

            For idx As Integer = 0 To UBound(strArr)
                If strArr(idx).Trim() <> "" Then
                    strDesc = strArr(idx).Trim()

                    If Not dictFlagDesc Is Nothing Then
                        If dictFlagDesc.ContainsKey(strDesc) = True Then
                            strDesc = dictFlagDesc(strDesc)
                        End If
                    End If

                    oStrBuilder.Append(strArr(idx).Trim()).Append(" = ").Append(strDesc).Append(vbNewLine)
                End If
            Next
        End If

        ' The final Trim removes the newline left after the last line.
        strRet = oStrBuilder.ToString().Trim()

        Return strRet
    End Function

    ''' <summary>
    ''' Trims and upper-cases the code before the lookup, so " ab " is looked up as "AB". Unknown
    ''' codes, or a missing dictionary, return that normalized code itself.
    ''' </summary>
    Public Function GetMarketStatus(ByVal strCode As String) As String
        Dim strRet As String = ""

        If (strCode Is Nothing) Then
            strCode = ""
        End If
        strCode = strCode.Trim().ToUpper()

        If (Not dictMarketStatusSET Is Nothing AndAlso dictMarketStatusSET.ContainsKey(strCode) = True) Then
            strRet = dictMarketStatusSET(strCode)
        Else
            strRet = strCode

        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Works like GetMarketStatus but reads dictFlagDesc.
    ''' </summary>
    Public Function GetFlagDesc(ByVal strCode As String) As String
        Dim strRet As String = ""

        If (strCode Is Nothing) Then
            strCode = ""
        End If
        strCode = strCode.Trim().ToUpper()

        If (Not dictFlagDesc Is Nothing AndAlso dictFlagDesc.ContainsKey(strCode) = True) Then
            strRet = dictFlagDesc(strCode)
        Else
            strRet = strCode
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Returns "0" for empty, Nothing or non-numeric input and returns any other input unchanged.
    ''' Assigning the Integer 0 to the String parameter stores it as "0".
    ''' </summary>
    Public Function ChkVal(ByVal InputVal As String) As String
        If InputVal = "" OrElse Not IsNumeric(InputVal) Then
            InputVal = 0
        Else
            InputVal = InputVal
        End If
        Return InputVal
    End Function

    ''' <summary>
    ''' Expects day/month/year text and reorders it to year/month/day so IsDate reads it in a fixed
    ''' order, then outputs a two-digit "dd/MM/yy" form. If the reordered text is not a date, the
    ''' original input is returned. Empty input returns "", and input with fewer than two slashes
    ''' throws on the Split index.
    ''' </summary>
    Public Function NormalizeFormatDate(ByVal strInput As String) As String
        Dim strRet As String = strInput
        Dim dated As String = ""

        If strRet <> "" Then
            Dim strYear As String = Split(strRet, "/")(2)
            Dim strMonth As String = Split(strRet, "/")(1)
            Dim strDate As String = Split(strRet, "/")(0)

            strRet = strYear & "/" & strMonth & "/" & strDate

            If IsDate(strRet) Then
                dated = CDate(strRet).ToString("dd/MM/yy")
            Else
                dated = strInput
            End If
        End If

        Return dated
    End Function

    ''' <summary>
    ''' Returns the exception's stack trace text, with file and line details where available. Any
    ''' failure while building it gives "".
    ''' </summary>
    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strRet As String = ""
        Dim trace As StackTrace = Nothing

        Try
            trace = New StackTrace(oEx, True)
            strRet = trace.ToString().Trim()
        Catch ex As Exception

        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' When an exception is given, its message plus trace replaces strErrorMsg. Otherwise the
    ''' supplied message is sent as is. Errors raised while sending are swallowed.
    ''' </summary>
    Public Sub DetectErrorMsg(ByVal strMethodName As String, Optional ByVal oEx As Exception = Nothing, Optional ByVal strErrorMsg As String = "")
        Try
            If (frmMainAppRef Is Nothing) Then
                Exit Sub
            End If

            If (Not oEx Is Nothing) Then
                strErrorMsg = oEx.Message & ", " & GetErrorLineNumber(oEx)
            End If
            frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike DetectErrorMsg, it sends an empty message when oEx is Nothing and does not catch
    ''' errors from SendErrorMsgToMainApp, so those reach the caller.
    ''' </summary>
    Public Sub AddErrorToLog(ByVal strMethodName As String, ByVal oEx As Exception)
        Dim strErrorMsg As String = ""
        If (frmMainAppRef Is Nothing) Then
            Exit Sub
        End If

        If (Not oEx Is Nothing) Then
            strErrorMsg = oEx.Message & ", " & GetErrorLineNumber(oEx)
        End If
        frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)
    End Sub

End Module
