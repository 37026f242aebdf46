''' <summary>
''' Cleans numeric input and forwards errors to the main form held in frmMainAppRef. DetectErrorMsg
''' does nothing until that reference is assigned. It swallows any exception of its own, so error
''' reporting never throws back to its caller.
''' </summary>
Module mdlFunctions

    Public frmMainAppRef As wcPriceMultiPage = Nothing

    Public Function ChkVal(ByVal Value As String) As String
        ' Empty or non-numeric text becomes "0", because the integer 0 is converted back into the
        ' String Value. For example, "12.5" is returned unchanged and "abc" is returned as "0".
        If Value = "" OrElse IsNumeric(Value) = False Then
            Value = 0
        Else
            Value = CStr(Value)
        End If
        Return Value
    End Function

    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strErrorLineNumber As String = ""
        'Get the detail error line number
        '---------------------------------------------------------------------------------------------------
        Dim st As StackTrace = Nothing
        Try
            ' True requests file and line details, which appear only when debug symbols are
            ' available. If building the trace fails, an empty string is returned.
            st = New StackTrace(oEx, True)
            strErrorLineNumber = st.ToString.Trim()
        Catch ex As Exception
        End Try
        '---------------------------------------------------------------------------------------------------
        Return strErrorLineNumber
    End Function

    Public Sub DetectErrorMsg(ByVal strMethodName As String, Optional ByVal oEx As Exception = Nothing, Optional ByVal strErrorMsg As String = "")
        Try
            If (frmMainAppRef IsNot Nothing) Then
                If (oEx IsNot Nothing) Then
                    ' A supplied exception replaces any passed message with "message, stack
                    ' trace".
                    strErrorMsg = oEx.Message & ", " & GetErrorLineNumber(oEx)
                End If
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Module
