Imports System.Globalization
Imports TorneRel.Libraries.Compression

' Stands in for: the server's Cmd #003COMMA, the news headlines that 045 wcNewsBar lists.
' Param: topic|source|category|sector|start|end|newssource|wheredate|prevtype|prevnum|lang|
' multimedia|page|filtersymbol|count|exceptcategories|1|TRUE. Of these the source, the news sources
' ('a','b'), category and sector (each a comma list, empty = all), the language (L = Thai and English, E or T = that one), the filter
' symbol, the count, the excepted categories ('a','b') and, when wheredate is 1, the days from start
' to end (yyyy-MM-dd) select rows of data/news.txt; the page
' (from 1) picks which "count" of them come back.
' Reply: the records, newest first, joined by ",,", each "#"-separated:
'   0 sector, 1 headline, 2 "yyyy-MM-dd HH:mm:ss", 3 news id, 4 source, 5 categories, 6 symbol,
'   7 news id, 8 language, 9 "", 10 subtype, 11 "", 12 news id, 13 "", 14 ""
' then "|" and the number of records that the filters select over all pages; packed with CompressString, the passphrase being the
' caller's key (the client unpacks it with its KeyAuth).
<Cmd("#003COMMA")>
Public Class Cmd003COMMA
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strSource As String = arrParam(1), strCategory As String = arrParam(2), strSector As String = arrParam(3)
        Dim strNewsSource As String = arrParam(6).Replace("'", "")
        Dim strLang As String = arrParam(10), strSymbol As String = arrParam(13).Trim()
        Dim intCount As Integer = If(IsNumeric(arrParam(14)) AndAlso CInt(arrParam(14)) > 0, CInt(arrParam(14)), Integer.MaxValue)
        Dim intPage As Integer = If(IsNumeric(arrParam(12)) AndAlso CInt(arrParam(12)) > 1, CInt(arrParam(12)), 1)
        Dim bDates As Boolean = arrParam(7) = "1"
        Dim lstExcept As New List(Of String)(arrParam(15).Replace("'", "").Split(","c))
        Dim lstRecords As New List(Of String)
        For Each arr As String() In DataStore.Rows("news.txt")
            ' DaysAgo;Time;NewsID;Source;Categories;Sector;Symbol;Lang;SubType;Headline
            Dim arrCategories As String() = arr(4).Split(","c)
            If Not InList(strSource, arr(3)) OrElse Not InList(strNewsSource, arr(3)) OrElse Not InList(strSector, arr(5)) Then Continue For
            If strCategory <> "" AndAlso Not arrCategories.Any(Function(c) InList(strCategory, c)) Then Continue For
            If arrCategories.Any(Function(c) lstExcept.Contains(c)) Then Continue For
            If (strLang = "T" OrElse strLang = "E") AndAlso arr(7) <> strLang Then Continue For
            If strSymbol <> "" AndAlso Not String.Equals(strSymbol, arr(6), StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim strDay As String = Date.Today.AddDays(-CInt(arr(0))).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            If bDates AndAlso (String.CompareOrdinal(strDay, arrParam(4)) < 0 OrElse String.CompareOrdinal(strDay, arrParam(5)) > 0) Then Continue For
            Dim strDate As String = strDay & " " & arr(1)
            lstRecords.Insert(0, String.Join("#", arr(5), arr(9), strDate, arr(2), arr(3), arr(4), arr(6), arr(2), arr(7), "", arr(8), "", arr(2), "", ""))
        Next
        Dim lstPage As List(Of String) = lstRecords.Skip(CInt(Math.Min(CLng(intPage - 1) * intCount, Integer.MaxValue))).Take(intCount).ToList()
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = String.Join(",,", lstPage) & "|" & lstRecords.Count
        Return oCompress.Compressed
    End Function

    ''' <summary>Whether a comma list filter (empty = all) holds the value.</summary>
    Private Shared Function InList(ByVal strFilter As String, ByVal strValue As String) As Boolean
        Return strFilter.Trim() = "" OrElse strFilter.Split(","c).Contains(strValue)
    End Function

End Class
