''' <summary>
''' Numbers column keys in order: blank is 0, Symbol 1, through ExpirationDate 12, so inserting or
''' reordering members shifts the later values.
''' </summary>
Public Enum WarrantColumn As Integer
    blank = 0

    Symbol
    Last
    Chg
    PChg
    PerDiscountPremium
    PerPremiumOnBS
    InOutMoney
    RemainDay

    AccVol
    AccVal
    AvgVal5

    ExpirationDate

End Enum
