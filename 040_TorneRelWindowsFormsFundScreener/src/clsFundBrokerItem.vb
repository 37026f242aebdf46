''' <summary>
''' Holds a broker item's id and English name. ToString shows the name trimmed.
''' </summary>
Public Class clsFundBrokerItem
    Public sPCID As String = ""
    Public sPCNameEn As String = ""
    Public Overrides Function ToString() As String
        Return Me.sPCNameEn.Trim
    End Function
End Class
