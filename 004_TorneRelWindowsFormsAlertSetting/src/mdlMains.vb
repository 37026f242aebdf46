''' <summary>
''' Defines popup placement and alert frequency values, and reports caught exceptions with their
''' stack trace to the control held in frmMainApp. Nothing is reported while that field is unset.
''' </summary>
Public Enum PopupStyle
    PopUpOutSide = 0
    PopUpInside = 1
    ' Other names of the callers: 069 frmAlertSetting, StockChart, mdiPortal
    Floating = PopUpOutSide
    Normal = PopUpOutSide
    Docking = PopUpInside
    Panel = PopUpInside
End Enum
Public Enum enumFrequency
    [Disable] = 0
    [Once] = 1
    [Continues] = 5
End Enum

Module mdlMains

    Public frmMainApp As AlertSettingsControl = Nothing

    Public Sub DetectErrorMsg(ByVal strMethodName As String, ByVal oEx As Exception)
        Dim strErrorString As String = ""
        Try
            If oEx IsNot Nothing Then
                strErrorString = oEx.Message
            End If
            If frmMainApp IsNot Nothing Then
                ' A null exception sends just ", ", since both parts are empty strings.
                frmMainApp.SendErrorMsgToMainApp(strMethodName, strErrorString & ", " & GetErrorLineNumber(oEx))
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String

        Dim strLnNumber As String = ""
        Dim trErrorLine As Diagnostics.StackTrace = Nothing
        Try
            If oEx IsNot Nothing Then
                ' Passing True asks for file and line details, which appear only when debug
                ' symbols are available.
                trErrorLine = New Diagnostics.StackTrace(oEx, True)
                strLnNumber = trErrorLine.ToString.Trim
            End If
        Catch ex As Exception

        End Try
        Return strLnNumber

    End Function
End Module
