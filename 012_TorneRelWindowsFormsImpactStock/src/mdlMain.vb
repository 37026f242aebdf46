' Forwards error reports to the main form held in frmMainAppRef, adding stack-trace text when an
' exception is supplied.
Imports System.Reflection

Module mdlMain

    Public frmMainAppRef As wcImpactStock

    ''' <summary>
    ''' Returns an empty string if building the trace fails.
    ''' </summary>
    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strReturn As String = ""
        Dim trace As System.Diagnostics.StackTrace = Nothing

        Try
            trace = New System.Diagnostics.StackTrace(oEx, True)
            strReturn = trace.ToString().Trim()


        Catch ex As Exception

        End Try

        Return strReturn
    End Function

#Region "Detect Error Message"
    ''' <summary>
    ''' Does nothing until frmMainAppRef is set. A supplied exception replaces strErrorMsg. Any
    ''' failure while reporting is swallowed.
    ''' </summary>
    Public Sub DetectErrorMsg(ByVal strMethodName As String, Optional ByVal oEx As Exception = Nothing, Optional ByVal strErrorMsg As String = "")

        Try
            If Not frmMainAppRef Is Nothing Then

                If Not oEx Is Nothing Then
                    strErrorMsg = oEx.Message & ", " & GetErrorLineNumber(oEx)
                End If

                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorMsg)
            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region

End Module
