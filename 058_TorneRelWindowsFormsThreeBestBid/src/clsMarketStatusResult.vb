''' <summary>
''' Holds one market-status result: a success flag, a message, two string maps, a duration and
''' start/end timestamps.
''' </summary>
Public Class clsMarketStatusResult
    Public status As Boolean = False
    Public msg As String = ""
    Public data_market_status As Dictionary(Of String, String) = Nothing
    Public data_flag As Dictionary(Of String, String) = Nothing
    Public duration As Integer = 0
    Public start_timestamp As String = ""
    Public end_timestamp As String = ""

End Class
