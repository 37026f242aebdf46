''' <summary>
''' One price bar: a date value, open, high, low and close prices, and volume, all stored as Double.
''' </summary>
Public Structure BarData
	Public jDate As Double
	Public OpenPrice As Double
	Public HighPrice As Double
	Public LowPrice As Double
	Public ClosePrice As Double
	Public Volume As Double
End Structure
