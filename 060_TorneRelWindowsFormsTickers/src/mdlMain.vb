''' <summary>
''' Holds a shared reference to the main ticker form and sends exceptions to it. DetectErrorMsg adds
''' the exception's stack trace text to its message and passes both to SendErrorMsgToMainApp. It
''' does nothing while the reference is Nothing and swallows any error raised while reporting.
''' </summary>
Module mdlMain

    Public frmMainAppRef As wcTickers = Nothing


#Region "Common Code"

    Public Function GetErrorLineNumber(oEx As Exception) As String
        Dim strLineNo As String = ""
        Dim st As StackTrace = Nothing
        Try
            st = New StackTrace(oEx, True)
            strLineNo = st.ToString().Trim()
        Catch ex As Exception

        End Try
        Return strLineNo
    End Function

    Public Sub DetectErrorMsg(strMethodName As String, oEx As Exception)
        Try
            If frmMainAppRef IsNot Nothing Then
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, oEx.Message & ", " & GetErrorLineNumber(oEx))
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Module
