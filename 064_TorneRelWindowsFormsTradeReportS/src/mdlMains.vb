''' <summary>
''' Column names and percentage widths for two grid layouts; each names array pairs index-for-index
''' with its widths, and each widths array sums to 100.
''' </summary>
Module mdlMains
    Public arrColNamesMain() As String = {"Symbol", "Transaction", "Volume", "Value(M฿)", "Avg Price"}
    Public arrColWidthMain() As Double = {24, 16, 22, 22, 16} ' In %
    Public arrColNamesItem() As String = {"Symbol", "Transaction", "Volume", "Value(M฿)", "Avg Price", "TimeStamp"}
    Public arrColWidthItem() As Double = {18, 14, 15, 18, 13, 22} ' In %
End Module
