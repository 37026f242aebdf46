''' <summary>
''' Holds a tax type code and its description. ToString shows the description.
''' </summary>
Public Class clsFundTaxAllowanceItem
    Public tax_type As String = ""
    Public tax_type_desc As String = ""
    Public Overrides Function ToString() As String
        Return Me.tax_type_desc
    End Function
End Class
