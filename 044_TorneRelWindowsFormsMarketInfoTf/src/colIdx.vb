''' <summary>
''' Names seven consecutive integer values, from None at 0 to TimeStamp at 6.
''' </summary>
Public Enum colIdx
    None
    Symbol
    Vol
    OpenInt
    Deals
    Status
    TimeStamp
End Enum
