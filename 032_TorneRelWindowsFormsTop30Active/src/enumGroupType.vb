''' <summary>
''' Numbers four board groupings 0 to 3: the main board with or without DW, MAI, and Foreign.
''' </summary>
Public Enum enumGroupType
    MainboardIncludeDW = 0
    MainboardExcludeDW = 1
    MAI = 2
    Foreign = 3
End Enum
