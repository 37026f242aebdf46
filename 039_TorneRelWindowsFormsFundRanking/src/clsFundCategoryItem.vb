' Describes a fund category: an id, two descriptions, an asset, and its funds keyed by string.
' ToString returns DescEn.
Imports TorneRel.Windows.Forms.StockChart

Public Class clsFundCategoryItem
    Public CatId As String = ""
    Public DescTh As String = ""
    Public DescEn As String = ""
    Public Asset As String = ""
    Public Symbols As New Dictionary(Of String, SymbolFundItem)
    Public Overrides Function ToString() As String
        Return DescEn
    End Function
End Class
