''' <summary>The three boards of wcForeign; the value is the group name Cmd 0166 asks for.</summary>
Public Enum ForeignType
    Index = 0
    Exchange = 1
    Commod = 2
End Enum
