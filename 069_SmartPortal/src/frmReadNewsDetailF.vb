''' <summary>
''' The news reader used when the News permission sets a banner link (TEXT_SHOW_NEWS_BANNER):
''' frmReadNewsDetailBCS's reader, given the article's symbol and column ids as well.
''' </summary>
Public Class frmReadNewsDetailF
    Inherits frmReadNewsDetailBCS

    Public Overloads Sub LoadNewsID(ByVal NewsID As String, ByVal bCanReadNews As Boolean, ByVal strSymbol As String, ByVal strColumnId As String, ByVal strColumnTypeId As String, ByVal strColumnFile As String)
        _strNewsId = NewsID
        _bCanRead = bCanReadNews
        LoadNewsID(NewsID, bCanReadNews)
    End Sub
End Class
