''' <summary>
''' Members number from 0 in order; inserting or reordering renumbers later ones.
''' </summary>
Public Enum idx
    Blank
    Symbol
    Last
    FairValue
    FairBasis
    Basis
    Premium
    ImpliedRate
    VolChg
    FundRate
    DividendYield
    DaysDelivery
    ' Names used by wcFuturesAnalysis for the same columns
    Time = DaysDelivery
    VolumeSame = VolChg
End Enum
