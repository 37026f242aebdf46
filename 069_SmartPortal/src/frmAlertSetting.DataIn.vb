' The alert window's queue drain (tmDataIn) hands each real-time line to the alert control.

Partial Public Class frmAlertSetting

    Private Sub DataInProcess(ByVal strRet As String)
        If String.IsNullOrEmpty(strRet) Then Exit Sub
        If Me.InvokeRequired Then
            Me.Invoke(New DataInProcessHandler(AddressOf DataInProcess), strRet)
        Else
            wcAlertSetting.DataIn(strRet)
        End If
    End Sub

End Class
