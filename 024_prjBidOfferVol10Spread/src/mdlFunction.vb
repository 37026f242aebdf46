' Shared helpers that turn non-numeric text into "0", build a number format pattern from a value's
' decimal places, and pass error reports to frmMainAppRef. DetectErrorMsg depends on frmMainAppRef
' being assigned first; until then every report is silently discarded.
Imports TorneRel.Libraries.BroadcastMsg
Module mdlFunction
    Public bSupportOrderBookState As Boolean = False
    Public frmMainAppRef As wcBidOfferVol = Nothing
    Public Function ChkVal(ByVal Value As String) As String
        ' Empty or non-numeric input returns the string "0", so callers always get numeric text
        ' back.
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = 0
        Else
            Value = Value
        End If
        Return Value
    End Function
    Public Function InitialDecimal(ByVal strLast As String) As String
        Dim arrLast As String() = Nothing
        Dim bStatus As Boolean
        Dim strFormat As String = "#,##0"
        Try
            If strLast <> "" AndAlso IsNumeric(strLast) Then
                If InStr(strLast, ".", CompareMethod.Text) > 0 Then
                    arrLast = Split(strLast, ".")
                    If arrLast.Length >= 2 Then
                        ' Only two or more decimal digits build a custom pattern: "12.345" gives
                        ' "#,##0.000", while "12.5" or "12" fall through to the two-decimal
                        ' default.
                        If arrLast(1).Length >= 2 Then
                            bStatus = True
                            For count = 1 To arrLast(1).Length
                                If count = 1 Then strFormat &= "."
                                strFormat &= "0"
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            strFormat = "#,##0"
        End Try
        ' When no custom pattern was built, this replaces the catch block's value with two
        ' decimals.
        If Not bStatus Then strFormat = "#,##0.00"
        Return strFormat
    End Function
    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strLineNumber As String = ""
        Dim oStackTrace As System.Diagnostics.StackTrace = Nothing
        Try
            ' Passing True asks for file and line details, which appear only where debug symbols
            ' are available; on failure an empty string is returned.
            oStackTrace = New System.Diagnostics.StackTrace(oEx, True)
            strLineNumber = oStackTrace.ToString().Trim()
        Catch ex As Exception
        End Try
        Return strLineNumber
    End Function
    Public Sub DetectErrorMsg(ByVal strMethodName As String, Optional ByVal oEx As Exception = Nothing, Optional ByVal strErrorMsg As String = "")
        Try
            If frmMainAppRef IsNot Nothing Then
                If oEx IsNot Nothing Then
                    ' A supplied exception overrides any strErrorMsg text passed in.
                    strErrorMsg = oEx.Message & ", " & GetErrorLineNumber(oEx)
                End If

                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
