' Forwards error reports to the main application through the form held in frmMainAppRef.
' DetectErrorMsg does nothing until that reference is set.
Option Explicit On

Module mdlMain
    Public frmMainAppRef As wcCompareAVGVol = Nothing

    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strStack As String = ""
        Dim oStackTrace As StackTrace = Nothing
        Try
            oStackTrace = New System.Diagnostics.StackTrace(oEx, True)
            strStack = oStackTrace.ToString().Trim()
        Catch ex As Exception

        End Try
        Return strStack
    End Function

    Public Sub DetectErrorMsg(strMethodName As String, Optional ByVal oEx As Exception = Nothing, Optional ByVal strErrorMsg As String = "")
        Try
            If frmMainAppRef IsNot Nothing Then
                If oEx IsNot Nothing Then
                    ' A supplied exception replaces strErrorMsg with its message plus a stack
                    ' trace that includes file and line details where available. Both routines
                    ' swallow their own failures, so reporting never throws.
                    strErrorMsg = oEx.Message & ", " & GetErrorLineNumber(oEx)
                End If
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Module
