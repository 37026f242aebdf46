' Restyles a news HTML string to follow the settings held in MainDetailNews. SettingStyle swaps
' the body tag, font tags and inline style text it last emitted for newly formatted ones. It then
' stores the new tags, so the next call can find and replace them again. If MainDetailNews is
' Nothing, the string is left as it is, and any exception is swallowed.
Imports TorneRel.Libraries.Serialization

Public Class clsDetailNews
    Inherits SerializeProvider
    Public FontSize As Integer = 3
    Public FontName As String = "ms sans serif"
    Public BgColor As String = ColorTranslator.ToHtml(Color.White)
    Public FontColor As String = ColorTranslator.ToHtml(Color.Black)

    ''' <summary>
    ''' CurrentStyleName, CurrentBodyStyleName and CurrentStyleNameMulti must match the exact text
    ''' already in the HTML; if they drift, Replace finds nothing and the old style stays.
    ''' </summary>
    Public CurrentStyleName As String = "<font face='ms sans serif' size='3'>"
    Public CurrentStyleName2 As String = "<font face='courier new' size='3'>"
    Public CurrentStyleNameMulti As String = "font-size:10pt;"
    Public CurrentBodyStyleName As String = "<body >"

    Public Sub SettingStyle(ByRef strNews As String)
        Try

            Dim strFontTag As String = "<font face='{0}' size='{1}' color='{2}'>"
            Dim strBodyTag As String = "<body bgcolor='{0}' >"
            Dim strMultiLineTag As String = "font-size:10pt;color:{0};"
            If MainDetailNews IsNot Nothing Then
                strFontTag = String.Format(strFontTag, MainDetailNews.FontName, MainDetailNews.FontSize, MainDetailNews.FontColor)
                strBodyTag = String.Format(strBodyTag, MainDetailNews.BgColor)
                strMultiLineTag = String.Format(strMultiLineTag, MainDetailNews.FontColor)

                ' Each Replace is case-insensitive (vbTextCompare), so tag casing in the HTML does
                ' not matter.
                strNews = Replace(strNews, CurrentBodyStyleName, strBodyTag, , , vbTextCompare)
                strNews = Replace(strNews, CurrentStyleName2, strFontTag, , , vbTextCompare)
                strNews = Replace(strNews, CurrentStyleNameMulti, strMultiLineTag, , , vbTextCompare)
                strNews = Replace(strNews, CurrentStyleName, strFontTag, , , vbTextCompare)

                ' Remembered as the new search keys; CurrentStyleName2 is not updated.
                CurrentStyleName = strFontTag
                CurrentBodyStyleName = strBodyTag
                CurrentStyleNameMulti = strMultiLineTag

            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
