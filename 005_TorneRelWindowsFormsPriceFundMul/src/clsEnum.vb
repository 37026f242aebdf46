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
''' <summary>
''' The grid columns by the names the row model uses; same places as idx.
''' </summary>
Public Enum enumPriceFundCol As Integer
    Symbol = idx.Symbol
    Fund_Type = idx.FundType
    FullName = idx.FundTypeName
    Nav = idx.NAV
    Chg = idx.ChgPChg
    Return_1m = idx.Return1M
    Return_1y = idx.Return1Y
    Dividend = idx.Dividend
    RiskLevel = idx.RiskLevel
    TimeStamp = idx.Date
    NC = idx.FactSheet
End Enum
