''' <summary>The filters of one saved news tab (069 News.vb keeps them in wcNews.dictTempTabPages).</summary>
Public Class clsTabPageData
    Public Property TabName As String = ""
    Public Property MultimediaType As Integer
    Public Property Prevnum As String = ""
    Public Property WhereDate As Integer
    Public Property PrevDateType As String = ""
    Public Property StartDate As String = ""
    Public Property EndDate As String = ""
End Class
