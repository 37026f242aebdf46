''' <summary>
''' Columns of the summary grid above the trade list (Period AVG Price, No. Trade, Buy, Sell), from
''' column 1; the buy/sell bar uses the first two for its buy and sell halves.
''' </summary>
Public Enum Grid_Col
    txtPeriodAVGPrice = 1
    txtNoTrade = 2
    txtBuy = 3
    txtSell = 4
End Enum
