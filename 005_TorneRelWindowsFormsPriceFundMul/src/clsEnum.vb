Public Enum enumChgPChg As Integer
    Chg = 0
    PChg = 1
End Enum
Public Enum enumAccVolPoVol As Integer
    POVol = 0
    AccVol = 1
End Enum
Public Enum enumPoAvg As Integer
    AVG = 0
    PO = 1
End Enum
''' <summary>
''' Same values as enumPoAvg, so casting between them keeps AVG and PO.
''' </summary>
Public Enum colStyle
    AVG = 0
    PO = 1
End Enum
Public Enum TradeType
    BID = 0
    OFF = 1
End Enum
