''' <summary>
''' Stock Analysis (FeatureType.StockAnalysisWeb): the web-view module of wcFundInfoF on the page
''' that the feature's DEFAULT_URL permission names, changing symbol with its linked windows
''' (GetSaveSymbol/ChangeSymbol).
''' </summary>
Public Class frmStockAnalysisWebF
    Inherits wcFundInfoF

    ''' <summary>The page takes a stock of the SET list, not a fund.</summary>
    Protected Overrides Function IsPageSymbol(ByVal strSymbol As String) As Boolean
        Return dicSET.ContainsKey(strSymbol)
    End Function
End Class
