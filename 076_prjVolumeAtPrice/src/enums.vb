''' <summary>The market of the symbol shown.</summary>
Public Enum enumType
    eSET
    eTFEX
End Enum

''' <summary>What a permission parameter allows: the whole feature, none of it, or a limited part.</summary>
Public Enum enumPermission
    eShow
    eHide
    eLimit
End Enum

''' <summary>Whether the buy and sell columns are shown.</summary>
Public Enum enumDisplayBuySell
    eTrue
    eFalse
End Enum

''' <summary>
''' The settings of one market (the host's permission parameters): the between-dates mode
''' (Permission), grouping of prices (GroupPricePermission), the buy/sell columns, how many days
''' back may be shown, and the wording of the buy/sell columns ("1": Bid/Offer, else Buy/Sell).
''' </summary>
Public Class clsActiveSetting
    Public Permission As enumPermission = enumPermission.eShow
    Public GroupPricePermission As enumPermission = enumPermission.eShow
    Public DisplayBuySell As enumDisplayBuySell = enumDisplayBuySell.eTrue
    Public HistoricalDay As Integer = 30
    Public WordingType As String = ""
End Class
