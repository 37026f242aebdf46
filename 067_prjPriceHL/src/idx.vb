''' <summary>
''' Names consecutive integers from 0 (Blank) to 9 (Time), so reordering members renumbers them.
''' </summary>
Public Enum idx
    Blank
    Symbol
    Prev
    Open
    High
    Low
    Last
    Chg
    PChg
    Time
End Enum
