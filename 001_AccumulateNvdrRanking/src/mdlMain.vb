''' <summary>
''' Helpers and types that ucAccumulateNvdrRanking calls, modelled on the other parts' modules.
''' </summary>
Public Enum enumRankingMode
    ModeNetBuy = 1
    ModeNetSell = 2
End Enum
Public Enum enumModeType
    Previous = 1
    Between = 2
End Enum

Module mdlMain

    ''' <summary>
    ''' The control that reports errors; set by its constructor.
    ''' </summary>
    Public frmMainAppRef As ucAccumulateNvdrRanking = Nothing

    Public Sub DetectErrorMsg(ByVal strMethodName As String, ByVal oEx As Exception)
        Dim strErrorString As String = ""
        Try
            If oEx IsNot Nothing Then
                strErrorString = oEx.Message
            End If
            If frmMainAppRef IsNot Nothing Then
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, strErrorString & ", " & GetErrorLineNumber(oEx))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strLnNumber As String = ""
        Try
            If oEx IsNot Nothing Then
                strLnNumber = New Diagnostics.StackTrace(oEx, True).ToString.Trim
            End If
        Catch ex As Exception

        End Try
        Return strLnNumber
    End Function

    ''' <summary>
    ''' Non-numeric text, including Nothing and empty text, becomes "0".
    ''' </summary>
    Public Function ChkVal(ByVal Value As String) As String
        If Not IsNumeric(Value) Then
            Return "0"
        End If
        Return Value
    End Function

    ''' <summary>
    ''' A date such as "2024/03/15" or "2024-03-15" is shown as "15/03/2024"; other text as "".
    ''' </summary>
    Public Function ConvertShowDate(ByVal strDate As String) As String
        If Not IsDate(strDate) Then Return ""
        Return CDate(strDate).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function GetRankingModeName(ByVal eRankingMode As enumRankingMode) As String
        Select Case eRankingMode
            Case enumRankingMode.ModeNetSell : Return "Net Sell"
            Case Else : Return "Net Buy"
        End Select
    End Function

    Public Function GetModeTypeName(ByVal eModeType As enumModeType) As String
        Select Case eModeType
            Case enumModeType.Between : Return "Between"
            Case Else : Return "Previous"
        End Select
    End Function
End Module
