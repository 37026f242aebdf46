''' <summary>
''' Stock Analysis (FeatureType.StockAnalysisWeb): the web-view module of wcFundInfoF on the page
''' that the feature's DEFAULT_URL permission names, changing symbol with its linked windows
''' (GetSaveSymbol/ChangeSymbol).
''' </summary>
Public Class frmStockAnalysisWebF
    Inherits wcFundInfoF
End Class
