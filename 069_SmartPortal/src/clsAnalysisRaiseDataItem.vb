''' <summary>
''' Three plain field holders: a keyed message with payload, symbol and url; a symbol with page
''' text; and a form reference with a url.
''' </summary>
Public Class AnalysisRaiseDataItem
	Public key As String = ""
	Public message As String = ""
	Public data As Object = Nothing
	Public symbol As String = ""
	Public url As String = ""
End Class

Public Class AnalysisRaiseDataItemFromWeb
	Public symbol As String = ""
	Public page As String = ""
End Class

Public Class clsRequestViewPackageParamItem
	Public frm As frmStockAnalysisWebF = Nothing
	Public url As String = ""
End Class
