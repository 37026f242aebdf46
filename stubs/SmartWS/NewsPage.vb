Imports System.Globalization
Imports System.Net

' Stands in for: the portal's news stories, /news/<yyyy>/<M>/<folder>/<news id>.html, that the
' news reader (069 frmReadNewsDetailBCS) fetches: the story of data/news.txt with that id (the
' file's name), its headline, date, symbol, source and text as a page; Nothing for an unknown id.
Public Module NewsPage

    Public Const StoryPath As String = "/news/"

    Public Function Content(ByVal strPath As String) As String
        Dim strID As String = IO.Path.GetFileNameWithoutExtension(strPath)
        For Each arr As String() In DataStore.Rows("news.txt")
            ' DaysAgo;Time;NewsID;Source;Categories;Sector;Symbol;Lang;SubType;Headline;Story
            If Not String.Equals(arr(2), strID, StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim strDate As String = Date.Today.AddDays(-CInt(arr(0))).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & " " & arr(1)
            Return String.Format("<html><head><title>{0}</title></head><body><h3>{0}</h3><p>{1} {2} [{3}]</p><p>{4}</p></body></html>",
                                 WebUtility.HtmlEncode(arr(9)), strDate, arr(6), arr(3), WebUtility.HtmlEncode(arr(10)))
        Next
        Return Nothing
    End Function

End Module
