''' <summary>
''' Groups categories by string key under one display text; ToString returns text_display.
''' </summary>
Public Class clsFundHeaderCategoryItem
    Public text_display As String = ""
    Public cate_symbol As New Dictionary(Of String, clsFundCategoryItem)
    Public Overrides Function ToString() As String
        Return text_display
    End Function
End Class
