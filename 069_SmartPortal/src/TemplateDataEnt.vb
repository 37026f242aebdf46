''' <summary>
''' Plain data holders for a template entry: a key, the nested template text, a value, favorite
''' lists, a deletion name and a URL.
''' </summary>
Public Class TemplateDataItem

    Property key As String = ""
    Property data As New TemplateDataDetail()
    Public value As String = ""

    Public favoriteStandard As New List(Of String)
    Public favoriteCustom As New List(Of String)
    Public deleteCustomTemplate As String = ""
    Public url As String = ""
End Class

Public Class TemplateDataDetail
    Public template As String = ""
End Class
