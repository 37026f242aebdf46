''' <summary>
''' Defines two enumerations: comparison types and statistic column identifiers.
''' </summary>
Public Enum enumCompType
    Market
    Sector
End Enum
Public Enum StatColumn
    ''' <summary>
    ''' Blank is first, so it has the default value zero.
    ''' </summary>
    Blank
    Symbol
    Beta
    Alpha
    CorrCoeff
    CoeffDeter
End Enum
