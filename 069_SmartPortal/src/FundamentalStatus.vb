''' <summary>
''' Fundamental Status (FeatureType.FundamentalStatus, opened from a module's Open-With menu with
''' the symbol): the price and fundamental card of the symbol, as StockInfo shows it, linked to
''' the SET symbol group and fed by LE.
''' </summary>
Public Class FundamentalStatus
    Inherits StockInfo
End Class
