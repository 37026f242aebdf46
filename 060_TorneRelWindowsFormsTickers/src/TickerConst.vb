public Enum TickerStyle

	Ticker
	TickerExpand

End Enum

Public Enum SelectedTicker

	TickerSET
	TickerAFET
	TickerTFEX

End Enum

Public Enum FilType

	All
	Filter
	Symbol
	Board
	Portfolio

End Enum

''' <summary>
''' Members take values 0 to 12 in declared order; reordering renumbers them.
''' </summary>
Public Enum idx
	Blank
	Arrow
	Symbol
	Side
	Vol
	Val
	Last
	Chg
	PChg
	Time
	Prev
	Ceiling
	Floor
End Enum

Public Enum BSStyle

	Symbol
	Character

End Enum

Public Enum YesNo
	No
	Yes
End Enum
