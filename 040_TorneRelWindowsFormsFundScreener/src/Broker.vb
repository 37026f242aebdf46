''' <summary>
''' Holds a broker's ids and name. ToString shows the id trimmed and upper-cased.
''' </summary>
Public Class Broker
    Public unique_id As String = ""
    Public id As String = ""
    Public name As String = ""
    Public Overrides Function ToString() As String
        Return id.Trim.ToUpper
    End Function
End Class
