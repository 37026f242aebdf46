''' <summary>
''' Name-value pair whose ToString returns PeriodName, which list controls display.
''' </summary>
Public Class clsPeriod
    Public PeriodName As String = ""
    Public PeriodValue As String = ""
    Overrides Function ToString() As String
        Return PeriodName
    End Function
End Class
