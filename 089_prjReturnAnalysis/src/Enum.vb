''' <summary>The groups whose symbols' returns are graphed: the host's symbol lists, or a sector or industry by name.</summary>
Public Enum enumSymbolGroupType
    [SET]
    SET50
    SET100
    MAI
    SETHD
    SETNoDW
    DW
    SSET
    SETCLMV
    SETTHSI
    SETWB
    DR
    DRX
    ETF
    LI_ETF
    SET50FF
    SET100FF
    Sector
    Industry
End Enum

''' <summary>What a bar shows: the symbol's price return (Tickers) or its NVDR net buying (NVDR).</summary>
Public Enum enumGraphType
    Tickers
    NVDR
End Enum
