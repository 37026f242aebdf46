''' <summary>
''' Helpers that the control and its row model call (written for this part, modelled on the module
''' of the same name in the other fund controls).
''' </summary>
Module mdlFunctions
    Public frmMainAppRef As ucPriceFundMultiPage = Nothing

    ''' <summary>
    ''' Non-numeric input, including an empty string or Nothing, gives "0".
    ''' </summary>
    Public Function ChkVal(ByVal Value As String) As String
        If Not IsNumeric(Value) Then Return "0"
        Return Value
    End Function

    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Try
            Return New Diagnostics.StackTrace(oEx, True).ToString.Trim
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Hands an error to the host through the control's SendErrorMsg event, instead of a message box.
    ''' </summary>
    Public Sub DetectErrorMsg(ByVal strMethodName As String, Optional ByVal oEx As Exception = Nothing, Optional ByVal strErrorMsg As String = "")
        Try
            If frmMainAppRef IsNot Nothing Then
                If oEx IsNot Nothing Then strErrorMsg = oEx.Message + ", " + GetErrorLineNumber(oEx)
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
