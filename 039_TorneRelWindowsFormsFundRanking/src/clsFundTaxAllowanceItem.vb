''' <summary>
''' Holds a tax allowance type, its description and its symbols in a key-sorted dictionary; ToString
''' returns the type.
''' </summary>
Public Class clsFundTaxAllowanceItem
    Public tax_allowance_type As String = ""
    Public tax_allowance_desc As String = ""
    Public symbols As New SortedDictionary(Of String, String)
    Public Overrides Function ToString() As String
        Return tax_allowance_type
    End Function
End Class
