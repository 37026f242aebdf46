''' <summary>
''' Grid column positions: Blank takes 0, then each column counts up from 1; enumPriceFundCol reuses
''' these values.
''' </summary>
Public Enum idx As Integer
    Blank = 0
    Symbol
    FundType
    FundTypeName
    NAV
    ChgPChg
    Return1M
    Return1Y
    Dividend
    RiskLevel
    [Date]
    FactSheet
End Enum
