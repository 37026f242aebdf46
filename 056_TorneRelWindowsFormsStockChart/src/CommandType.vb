''' <summary>
''' Lists the kinds of command, with Unknown declared first so it takes the value zero.
''' </summary>
Public Enum CommandType
	Unknown
	Symbol
	Indicator
	Period
	ChartType
	PrinceStyle
End Enum
