' Converts date strings for the chart: it parses the "yyyy-MM-dd" and "yyyy-MM-dd HH:mm:ss" shapes
' with the invariant culture, then formats them for display, turns them into a Julian date through
' TS_OUTPUT, or returns a Date object after zero-padding the month and day. Output depends on the
' booBudistDate flag and on oGlobalCulture. Every method logs an exception through AddErrorToLog
' instead of throwing it. Each then returns a fallback: the input string, an empty string or a
' default Date.
Option Compare Text

Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports TorneRel.Libraries.Serialization.Graph
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.WebService
Imports System.Drawing.Imaging
Imports TorneRel.Libraries.Compression
Imports TorneRel.Libraries.StockGridView
Imports System.Globalization
Imports System.Drawing.Printing
Imports System.Web
Imports TorneRel.Libraries.Serialization
Imports System.Data.SqlClient

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region " Format Date "
    ''' <summary>
    ''' Returns "" for null or blank input. Otherwise the trimmed input is the fallback result
    ''' whenever conversion fails or strFormat is empty.
    ''' </summary>
    Public Function FormatDateForDateTimeServer(ByVal strTempDate As String, ByVal strFormat As String) As String
        Dim strRetDate As String = ""
        Dim dtmDate As Date = Nothing
        Dim strDispFormat As String = ""
        Dim arrSplit() As String = Nothing
        Dim strTempDateTime As String = ""
        Dim strTempTime As String = ""

        Try

            If (strTempDate Is Nothing) Then
                strTempDate = ""
            End If
            strTempDate = strTempDate.Trim

            If (strTempDate <> "") Then
                strRetDate = strTempDate
                If (booBudistDate = False) Then
                    ' CDate parses with the current culture, so a string it can't read throws, is
                    ' logged, and leaves the trimmed input as the result.
                    strRetDate = CDate(strTempDate).ToString(strFormat)
                Else
                    If (strFormat <> "") Then
                        ' The caller's strFormat becomes the display format. strFormat is then
                        ' replaced with a parse format guessed from the input's separators, and
                        ' stays the caller's own format when neither shape matches.
                        strDispFormat = strFormat
                        If (InStr(strTempDate, " ") > 0 AndAlso InStr(strTempDate, ":") > 0 AndAlso InStr(strTempDate, "-") > 0) Then
                            strFormat = "yyyy-MM-dd HH:mm:ss"
                        ElseIf (InStr(strTempDate, "-") > 0 AndAlso InStr(strTempDate, " ") <= 0) Then
                            strFormat = "yyyy-MM-dd"
                        End If

                        arrSplit = Split(strTempDate, " ")
                        strTempDateTime = arrSplit(0).Trim

                        ' When the parse format has a time part, only the first two
                        ' space-separated tokens are rejoined, so anything after a second space is
                        ' dropped before parsing.
                        If (InStr(strFormat, " ") > 0) Then
                            'Case have date and time in same cell
                            strTempDate = arrSplit(0).Trim
                            If (arrSplit.Length >= 2) Then
                                strTempTime = arrSplit(1).Trim
                                strTempDate = strTempDate + " " + strTempTime
                            End If
                        Else
                            strTempDate = arrSplit(0).Trim
                        End If

                        Dim booOK As Boolean = False
                        If (Date.TryParseExact(strTempDate, strFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtmDate) = True) Then
                            If (strDispFormat <> "") Then
                                ' The th-TH culture's default calendar is the Thai Buddhist one,
                                ' so the shown year is in the Buddhist era rather than the
                                ' Gregorian year.
                                strRetDate = dtmDate.ToString(strDispFormat, New System.Globalization.CultureInfo("th-TH"))
                            Else
                                strRetDate = dtmDate.ToString()
                            End If

                            booOK = True

                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            ' The log text carries the input and both formats so the failing value can be found.
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString() & ", " & _
              Reflection.MethodBase.GetCurrentMethod.ToString & " (Date Input: " & strTempDate & ", Format:" & strFormat & ", Display Format:" & strDispFormat & ")", ex)
        End Try

        Return strRetDate

    End Function

    ''' <summary>
    ''' Returns "" for blank or unparsable input, so callers must check for an empty result.
    ''' </summary>
    Public Function FormatDateToJulianDate(ByVal strTempDate As String) As String
        Dim strRetDate As String = ""
        Dim dtmDate As Date = Nothing
        Dim strFormat As String = "yyyy-MM-dd"

        Try

            If (strTempDate Is Nothing) Then
                strTempDate = ""
            End If
            strTempDate = strTempDate.Trim

            If (strTempDate <> "") Then

                ' A space plus a colon selects the date-and-time pattern. Anything else must match
                ' "yyyy-MM-dd" exactly or parsing fails.
                If (InStr(strTempDate, " ") > 0 AndAlso InStr(strTempDate, ":") > 0) Then
                    strFormat = "yyyy-MM-dd HH:mm:ss"
                End If

                If (Date.TryParseExact(strTempDate, strFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtmDate) = True) Then

                    strRetDate = CStr(TS_OUTPUT.ToJulianDate(dtmDate.Year, dtmDate.Month, dtmDate.Day, dtmDate.Hour, dtmDate.Minute, dtmDate.Second, 1))

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString() & ", " & _
              Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

        Return strRetDate

    End Function

    ''' <summary>
    ''' The caller's strFormat is used only as the display format when strDisplayFormat is empty.
    ''' The parse pattern is always chosen from the input itself.
    ''' </summary>
    Public Function GetCDate(ByVal strDate As String, Optional ByVal strFormat As String = "", Optional ByVal strDisplayFormat As String = "") As String

        Dim strRetDate As String = ""
        Dim dtmDate As Date = Nothing

        Try

            strRetDate = strDate
            If (strDisplayFormat = "" AndAlso strFormat <> "") Then
                strDisplayFormat = strFormat
            End If

            ' A dash and a colon mean date and time, and a dash alone means a date. Any other
            ' input is tried as a bare "HH:mm:ss" time.
            If (InStr(strDate, "-") > 0 AndAlso InStr(strDate, ":") > 0) Then
                strFormat = "yyyy-MM-dd HH:mm:ss"
            ElseIf (InStr(strDate, "-") > 0 AndAlso InStr(strDate, ":") <= 0) Then
                strFormat = "yyyy-MM-dd"
            Else
                strFormat = "HH:mm:ss"
            End If

            ' On a failed parse the input string is returned unchanged.
            If (Date.TryParseExact(strDate, strFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtmDate) = True) Then

                If (strDisplayFormat <> "") Then
                    strRetDate = dtmDate.ToString(strDisplayFormat, oGlobalCulture)
                Else
                    strRetDate = dtmDate.ToString()
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString() & ", " & _
              Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

        Return strRetDate

    End Function

    ''' <summary>
    ''' Pads the month and day first so single-digit parts match strFormat.
    ''' </summary>
    Public Function GetCDateObject(ByVal strDate As String, Optional ByVal strFormat As String = "yyyy-MM-dd") As Date

        Dim dtmDate As Date = Nothing

        Try

            strDate = CheckCorrectDate(strDate)

            ' The parse result is ignored. On failure dtmDate is left as the default Date value
            ' (midnight of year 1), which callers receive as if it were valid.
            If (Date.TryParseExact(strDate, strFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtmDate) = True) Then
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString() & ", " & _
              Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

        Return dtmDate

    End Function

    ''' <summary>
    ''' Zero-pads a one-character month or day in a dash-separated string, for example "12-3-4"
    ''' becomes "12-03-04". Input with fewer than three parts, or whose month and day already have
    ''' two or more characters, is returned as given.
    ''' </summary>
    Private Function CheckCorrectDate(ByVal strRet As String) As String

        Dim arrSplit() As String = Nothing

        Try

            If (InStr(strRet, "-") > 0) Then

                arrSplit = Split(strRet, "-", -1, CompareMethod.Binary)

                If (arrSplit IsNot Nothing) Then
                    If (arrSplit.Length >= 3) Then

                        ' An empty part also counts as too short, so "12--4" becomes "12-0-04".
                        If (arrSplit(2).Length <= 1 OrElse arrSplit(1).Length <= 1) Then

                            ' The string is rebuilt from the first three parts only, so any
                            ' further dash-separated text is lost. A time after the day keeps the
                            ' day part long, so "12-3-4 10:00" is not padded at all.
                            strRet = arrSplit(0)

                            If (arrSplit(1).Length <= 1) Then
                                strRet = strRet & "-0" & arrSplit(1)
                            Else
                                strRet = strRet & "-" & arrSplit(1)
                            End If

                            If (arrSplit(2).Length <= 1) Then
                                strRet = strRet & "-0" & arrSplit(2)
                            Else
                                strRet = strRet & "-" & arrSplit(2)
                            End If

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString() & ", " & _
                Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

        Return strRet

    End Function

#End Region

End Class
