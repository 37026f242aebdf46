' Provides helpers that share no state: one builds a timestamped key, one maps a price field name
' to a one-letter code, and one turns a date string into a single yyyyMMddHHmmss number.
Option Explicit On
Option Strict On

Imports System.Globalization
Module GlobalFunctions

    ''' <summary>
    ''' The timestamp has whole-second resolution, so two calls with the same prefix within one
    ''' second return equal keys.
    ''' </summary>
    Public Function GenerateKeyByPrefix(ByVal Prefix As String) As Object
        Return String.Format("{0}-{1}", Prefix, Date.Now.ToString("yyyyMMddHHmmss"))
    End Function

    ''' <summary>
    ''' The match is case-sensitive, and any name outside the four listed is returned unchanged.
    ''' </summary>
    Public Function GetStringShortSource(ByVal strTemp As String) As String
        Dim strResult As String

        strResult = strTemp
        If strTemp = "CLOSE" Then
            strResult = "C"
        ElseIf strTemp = "HIGH" Then
            strResult = "H"
        ElseIf strTemp = "LOW" Then
            strResult = "L"
        ElseIf strTemp = "OPEN" Then
            strResult = "O"
        End If
        Return strResult
    End Function
    ''' <summary>
    ''' The string is read by CDate under the current culture, rewritten in a fixed pattern, then
    ''' parsed as en-US, so the result does not depend on the input's layout.
    ''' </summary>
    Public Function GetDateValue(ByVal szDate As String) As Long
        Dim ovDate As Date
        Dim oUSCulture As IFormatProvider
        Dim shtTemp As Short
        Dim longTemp As Long

        Try
            'Use American culture
            oUSCulture = New System.Globalization.CultureInfo("en-US", False)
            szDate = Format$(CDate(szDate), "yyyy-MM-dd HH:mm:ss")
            If Not (Date.IsLeapYear(CInt(szDate.Substring(0, 4)))) Then
                ovDate = Date.Parse(szDate, oUSCulture, DateTimeStyles.NoCurrentDateDefault)
            Else
                ovDate = Date.Parse(szDate, oUSCulture, DateTimeStyles.NoCurrentDateDefault)
            End If
            shtTemp = CShort(ovDate.Hour)
            If shtTemp = 0 Then shtTemp = 12
            ' Each field is shifted into its own digit slot, e.g. 2021-03-05 14:07:09 gives
            ' 20210305140709.
            longTemp = longTemp + (ovDate.Year) * 10000000000

            longTemp = longTemp + (ovDate.Month) * 100000000
            longTemp = longTemp + (ovDate.Day) * 1000000
            longTemp = longTemp + (ovDate.Hour) * 10000
            longTemp = longTemp + (ovDate.Minute) * 100
            longTemp = longTemp + (ovDate.Second)
            GetDateValue = longTemp
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Module
