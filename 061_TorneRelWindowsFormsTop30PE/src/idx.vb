''' <summary>
''' Eight named positions numbered 0 to 7, Blank first, PE last.
''' </summary>
Public Enum idx
    Blank
    Symbol
    Last
    Chg
    AccVol
    AccVal
    AvgVal5
    PE
End Enum
