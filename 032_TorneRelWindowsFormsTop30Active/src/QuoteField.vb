''' <summary>
''' Numbers the quote columns from Blank at 0 through AVGVal5 at 12.
''' </summary>
Public Enum QuoteField
    Blank = 0
    Symbol = 1
    Last = 2
    Chg = 3
    PChg = 4
    PMkt = 5
    Open = 6
    High = 7
    Low = 8
    Prev = 9
    AccVol = 10
    AccVal = 11
    AVGVal5 = 12
End Enum
