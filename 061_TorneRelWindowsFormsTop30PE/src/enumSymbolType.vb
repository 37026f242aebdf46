''' <summary>
''' Seven symbol-type choices numbered 0 to 6, with TypeAll as 0.
''' </summary>
Public Enum enumSymbolType
    TypeAll
    TypeSet
    TypeSet50
    TypeSet100
    TypeSector
    TypeIndustry
    TypeMai
End Enum
