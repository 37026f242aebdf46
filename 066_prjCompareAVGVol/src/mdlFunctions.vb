' Turns dates and numbers into display text, falling back to fixed text when input can't be
' parsed.
Imports TorneRel.Libraries.WebService
Imports System.Runtime.InteropServices.Marshal

Module mdlFunctions
    Public Function NormalizeFormatDate(ByVal strDate As String) As String
        If IsDate(strDate) Then
            Return (CDate(strDate).ToString("dd/MM/yy"))
        Else
            ' Any input that IsDate rejects is shown as this fixed label instead.
            Return ("Trading Day")
        End If
    End Function

    Public Function ChkVal(ByVal Value As String) As String

        ' Non-numeric text gives "0.00". "1234.5" gives "1,234.50".
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = "0.00"
        Else
            Value = Format(CDbl(Value), "#,##0.00")
        End If

        Return Value
    End Function

    Public Function ConvertToMillion(ByVal dblAvgVal5 As String) As String
        Dim strConvertValue As String = ""
        Try
            If dblAvgVal5 <> "" AndAlso CDbl(dblAvgVal5) >= 1 Then
                ' Multiplying by 1,000,000 and then dividing by 1,000 nets a factor of 1,000, so
                ' "2.5" becomes "2500". Values below 1 return an empty string. Unparseable text is
                ' rethrown with this function's name prefixed.
                strConvertValue = CDbl(dblAvgVal5) * 1000000
                strConvertValue = CDbl(strConvertValue) / 1000
            End If
        Catch ex As Exception
            Throw New Exception("mdlFunction Function ConvertToMillion " & ex.Message)
        End Try

        Return strConvertValue
    End Function
End Module
