''' <summary>
''' Groups tax allowance items by string key under one display text; ToString returns text_display.
''' </summary>
Public Class clsFundHeaderTaxItem
    Public text_display As String = ""
    Public tax_symbol As New Dictionary(Of String, clsFundTaxAllowanceItem)
    Public Overrides Function ToString() As String
        Return text_display
    End Function
End Class
