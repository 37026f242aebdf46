''' <summary>
''' Error reporting that ucComparativeRelativeStrength calls, modelled on the other parts' modules.
''' </summary>
Module mdlMain

    ''' <summary>
    ''' The control that reports errors; set by its constructor.
    ''' </summary>
    Public frmMainRef As ucComparativeRelativeStrength = Nothing

    Public Sub AddErrorToLog(ByVal strMethodName As String, ByVal oEx As Exception)
        Try
            If frmMainRef IsNot Nothing AndAlso oEx IsNot Nothing Then
                frmMainRef.SendErrorMsgToMainApp(strMethodName, oEx)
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
End Module

''' <summary>
''' A period of the period combo; Name is the day count sent to the service.
''' </summary>
Public Class periodTime
    Public Property Index As Integer
    Public Property Name As String
    Public Sub New(ByVal intIndex As Integer, ByVal strName As String)
        Index = intIndex
        Name = strName
    End Sub
End Class

''' <summary>
''' A market or index of the market combo.
''' </summary>
Public Class marketType
    Public Property Index As Integer
    Public Property Name As String
    Public Sub New(ByVal intIndex As Integer, ByVal strName As String)
        Index = intIndex
        Name = strName
    End Sub
End Class
