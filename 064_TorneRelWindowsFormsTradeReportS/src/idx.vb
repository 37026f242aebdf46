''' <summary>
''' Numbers Symbol through TimeStamp from one to six, leaving zero to Blank.
''' </summary>
Public Enum idx
    Blank
    Symbol
    Transaction
    Volume
    Value
    AvgPrice
    TimeStamp
End Enum
