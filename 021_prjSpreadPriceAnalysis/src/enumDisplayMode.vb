''' <summary>How wcSpreadPriceAnalysis lays out its three spread panels.</summary>
Public Enum enumDisplayMode
    Horizontal = 0
    Vertical = 1
End Enum
