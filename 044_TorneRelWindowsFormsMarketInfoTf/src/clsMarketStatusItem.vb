''' <summary>
''' Class ของ MarketStatusItem
''' </summary>
Public Class clsMarketStatusItem
    ''' <summary>
    '''     สถานะ
    ''' </summary>
    ''' <remarks>สถานะ</remarks>
    Public market_status As String = ""
    ''' <summary>
    '''     เวลา
    ''' </summary>
    Public timestamp As String = ""
End Class
