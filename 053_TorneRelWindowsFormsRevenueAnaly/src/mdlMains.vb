''' <summary>
''' Error reporting of the control's classes: errors go to the control that frmMainApp names, which
''' raises SendErrorMsg to its host.
''' </summary>
Module mdlMains

    Public frmMainApp As wcRevenueAnalysis = Nothing

    Public Sub DetectErrorMsg(ByVal strMethodName As String, ByVal oEx As Exception, ByVal strMsg As String)
        Try
            If frmMainApp IsNot Nothing Then
                frmMainApp.SendErrorMsgToMainApp(strMethodName, If(oEx Is Nothing, "", oEx.Message) & If(strMsg = "", "", ", " & strMsg))
            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
