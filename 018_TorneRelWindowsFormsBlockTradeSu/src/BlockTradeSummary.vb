''' <summary>
''' Two enums number deal and summary fields from zero, Blank first.
''' </summary>
Public Enum idxDeal
    Blank
    No
    Symbol
    Price
    Volume
    Value
    Time
    Active
End Enum

Public Enum idxSummary
    Blank
    Symbol
    Volume
    Value
End Enum
