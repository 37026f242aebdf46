''' <summary>
''' A page of the control's DictPage, which the control only empties; it holds nothing yet.
''' </summary>
Public Class clsPage
End Class
