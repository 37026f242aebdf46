''' <summary>
''' Two independent string helpers: one turns numeric text into a grouped two-decimal string, or
''' "0.00" for empty or non-numeric input, and the other rewrites time text as HH:mm:ss with the
''' hour field forced to "00".
''' </summary>
Module mdlFunction
#Region "Function"

    Public Function ChkVal(ByVal Value As String) As String
        Try
            If Value = "" OrElse Not IsNumeric(Value) Then
                Value = "0.00"
            Else
                ' For example, "1234.5" becomes "1,234.50".
                Value = Format(CDbl(Value), "#,##0.00")
            End If
        Catch ex As Exception
        End Try
        Return Value
    End Function

#End Region


    Public Function CheckFormatTime(txt As String) As String
        If txt <> "" AndAlso IsDate(txt) Then
            txt = CDate(txt).ToString("HH:mm:ss")
        End If

        CheckFormatTime = txt

        Try
            If InStr(txt, "AM") > 1 Then CheckFormatTime = Trim(txt.Replace("AM", ""))
            If InStr(txt, "PM") > 1 Then CheckFormatTime = Trim(txt.Replace("PM", ""))

            Dim ss As String() = Split(CheckFormatTime, ":")
            ' For example, "14:05:30" becomes "00:05:30"; text with fewer than three colon parts
            ' throws, and the catch leaves the earlier result unchanged.
            If ss(0) <> "00" Then
                CheckFormatTime = Trim("00:" & ss(1) & ":" & ss(2))
            End If
        Catch ex As Exception

        End Try
    End Function

End Module
