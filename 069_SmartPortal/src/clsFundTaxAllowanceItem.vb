' Pairs a tax allowance type and description with fund items in a SortedDictionary, so enumeration
' runs in key order. ToString returns the description.
Imports TorneRel.Windows.Forms.StockChart

Public Class clsFundTaxAllowanceItem

    Public tax_allowance_type As String = ""
    Public tax_allowance_desc As String = ""
    Public symbols As New SortedDictionary(Of String, SymbolFundItem)

    Public Overrides Function ToString() As String
        Return tax_allowance_desc
    End Function

End Class
