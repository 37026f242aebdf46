''' <summary>
''' 047's part of the column dialog (048's frmCustomizeColumn.vb, linked in the .vbproj): its control.
''' </summary>
Partial Public Class frmCustomizeColumn
    Public RefMain As ucPriceFundAdvance
End Class
