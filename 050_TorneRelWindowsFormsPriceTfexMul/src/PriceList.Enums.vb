''' <summary>
''' Three enums name two-way choices, and a fourth lists price columns in order.
''' </summary>
Public Enum ChgPChg
    Chg
    PChg
End Enum
Public Enum SettlePrior
    Settle
    Prior
End Enum
Public Enum OIntPO
    OInt
    PO
End Enum
Public Enum PriceColumn
    ''' <summary>
    ''' Members take implicit values from zero, so ChgPChg is 3 and Time is 12.
    ''' </summary>
    Blank
    Symbol
    Last
    ChgPChg '3
    BidVol
    Bid '5
    Ask
    AskVol
    AccVol
    AccVal
    OIntPO '10
    SettlePrior
    Time '12
End Enum
