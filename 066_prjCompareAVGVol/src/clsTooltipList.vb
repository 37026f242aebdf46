''' <summary>
''' Enumerations for permission levels, change versus percent-change display, comparison layout and
''' grid column positions; NOT_ALLOW shares value 0 with Visable.
''' </summary>
Public Enum enumPermission
    Visable = 0
    Useable = 1
    Disable = 2
    ' Other name used by 069 CompareAvgVol
    NOT_ALLOW = Visable
End Enum

Public Enum enumChgPChgStyle
    Chg = 0
    PChg = 1
End Enum

Public Enum enumCompareAvgType
    Blank = 0
    Vertical = 1
    Horizontal = 2
End Enum
Public Enum idx
    Blank
    No
    Symbol
    AvgVol5
    TradeVol
    PCMPR
    Last
    Chg_PChg
    CurVol
End Enum
