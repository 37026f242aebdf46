''' <summary>
''' Five Friend values, Mode0 through Mode4, pinned explicitly to integers 0 to 4.
''' </summary>
Friend Enum EnumResolution
    Mode0 = 0
    Mode1 = 1
    Mode2 = 2
    Mode3 = 3
    Mode4 = 4
End Enum
