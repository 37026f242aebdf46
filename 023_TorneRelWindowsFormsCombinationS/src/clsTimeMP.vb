''' <summary>
''' One MP session from SetMPTime: the wording shown in place of a zero price from StartTime to
''' EndTime (both ends included, time of day only).
''' </summary>
Public Class clsTimeMP
    Public Property StartTime As String
    Public Property EndTime As String
    Public Property Wording As String
End Class
