''' <summary>
''' Value helpers that wcCombinationSeries calls, the same as 024's mdlFunction.
''' </summary>
Module mdlFunction
    Public Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            ' Empty or non-numeric text becomes "0"; numeric text is returned as given, untrimmed.
            Value = 0
        End If
        Return Value
    End Function

    ''' <summary>
    ''' A number format with one zero per decimal of strLast when it has two or more ("12.345"
    ''' gives "#,##0.000"); anything else gives two decimals.
    ''' </summary>
    Public Function InitialDecimal(ByVal strLast As String) As String
        Dim strFormat As String = "#,##0.00"
        If strLast <> "" AndAlso IsNumeric(strLast) AndAlso InStr(strLast, ".") > 0 Then
            Dim strDecimals As String = Split(strLast, ".")(1)
            If strDecimals.Length >= 2 Then strFormat = "#,##0." & New String("0"c, strDecimals.Length)
        End If
        Return strFormat
    End Function
End Module
