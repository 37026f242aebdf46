Namespace FundamantalRanking
    ''' <summary>
    ''' Error reporting that ucFundamantalRanking calls, modelled on the other parts' modules.
    ''' </summary>
    Module mdlMain

        ''' <summary>
        ''' The control that reports errors; set by its constructor.
        ''' </summary>
        Public frmMainRef As ucFundamantalRanking = Nothing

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
    ''' A ranking type of the ranking combo: its service value, its name and the periods it offers.
    ''' </summary>
    Public Class clsRankingType
        Public Property Name As String = ""
        Public Property Value As String = ""
        Public Property Peroids As New List(Of String)
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' One ranked stock of a reply; rowIndex is its grid row (2 for the first).
    ''' </summary>
    Public Class clsSymbol
        Public Property Symbol As String = ""
        Public Property FullNameSymbo As String = ""
        Public Property NetProfitFirst As Double
        Public Property NetProfitLast As Double
        Public Property Chg As Double
        Public Property PerChg As Double
        Public Property DateOf As String = ""
        Public Property rowIndex As Integer
    End Class
End Namespace
