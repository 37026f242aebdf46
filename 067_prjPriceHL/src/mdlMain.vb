''' <summary>
''' Routes error reports to the main form held in frmMainAppRef. Nothing is sent until that
''' reference is set, and any failure while reporting is swallowed.
''' </summary>
Module mdlMain
    Public frmMainAppRef As wcPriceHL = Nothing

    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim lineNumber As String = ""
        Dim oTrace As System.Diagnostics.StackTrace = Nothing
        Try
            ' Passing True asks for file and line information. If building the trace fails, an
            ' empty string is returned.
            oTrace = New System.Diagnostics.StackTrace(oEx, True)
            lineNumber = oTrace.ToString().Trim()

        Catch ex As Exception

        End Try
        Return lineNumber
    End Function

    Public Sub DetectErrorMsg(ByVal strMethodName As String, Optional ByVal oEx As Exception = Nothing, Optional ByVal strErrorMsg As String = "")
        Try
            If frmMainAppRef IsNot Nothing Then
                If oEx IsNot Nothing Then
                    ' When an exception is supplied, its message plus stack trace replaces any
                    ' strErrorMsg the caller passed.
                    strErrorMsg = oEx.Message
                    strErrorMsg &= ", " & GetErrorLineNumber(oEx)
                End If

                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)
            End If

        Catch ex As Exception

        End Try
    End Sub
End Module
