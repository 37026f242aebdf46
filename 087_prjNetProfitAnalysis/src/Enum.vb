''' <summary>The figure charted: the quarterly net profit.</summary>
Public Enum DisplayValue
    NetProfit
End Enum

''' <summary>How the years are compared: by the growth of each year's net profit over the year before.</summary>
Public Enum CompareBy
    Growth
End Enum
