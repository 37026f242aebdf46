public Enum TickerStyle

	Ticker
	TickerExpand
	' Names used by the host (069 Ticker.vb, frmTickerProperties): one column or expanded for
	' TickerType; Waterfall (rows shift down) or Replace (the cursor moves on) for ModeDisplay
	[Single] = Ticker
	Expand = TickerExpand
	Waterfall = Ticker
	Replace = TickerExpand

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
	' Names used by the host (069 Ticker.vb, frmTickerProperties): "+/-" or "B/S"
	Number = Symbol
	Side_Minus_Plus = Symbol
	Text = Character
	Sell_Buy = Character

End Enum

Public Enum YesNo
	No
	Yes
End Enum
