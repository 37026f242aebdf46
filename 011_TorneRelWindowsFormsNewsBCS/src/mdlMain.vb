''' <summary>
''' Forwards logged errors to the main form, so frmMainApp must be assigned before AddErrorToLog is
''' called.
''' </summary>
Public Module mdlMain
    Public frmMainApp As wcNewsBCS = Nothing

    Public Sub AddErrorToLog(method_name As String, ex As Exception)
        frmMainApp.SendErrorMsgToMainApp(method_name, ex)
    End Sub
End Module
