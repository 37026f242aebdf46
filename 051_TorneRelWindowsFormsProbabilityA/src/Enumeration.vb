''' <summary>
''' Enumerations naming data columns, with NONE at zero, plus three population scopes.
''' </summary>
Public Enum Col
    NONE
    SYMBOL
    PE
    PBV
    ADVANCES
    NOCHG
    DECLINES
    PCHGUP
    PCHGDOWN
    ROP
    AVGVAL5
    AVGVOL
    TRADEVOL
    PCMPR
End Enum

Public Enum enumPopType
    MARKET
    INDUSTRY
    SECTOR
End Enum
