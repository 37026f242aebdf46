' Helpers that turn quote text into numbers and format patterns. ChkVal replaces empty or
' non-numeric text with "0" so callers can apply CDbl to the result, and InitialDecimal derives a
' number format pattern from the count of digits after the decimal point in a sample price.
Option Explicit On
Option Strict On

Module mdlMain

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Function nil แปลง Text ว่างเป็นเลข 0.00
    ''' </summary>
    ''' <param name="Value">String - รับค่าตัวแปร String</param>
    ''' <returns>String</returns>
    ''' -------------------------------------------------------------------------------------------
    ''' <remarks>Function nil แปลง Text ว่างเป็นเลข 0.00</remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function ChkVal(ByVal Value As String) As String

        ' Empty text yields "0" (not "0.00"), as does any non-numeric text; numeric text is
        ' returned unchanged, so "12.50" stays "12.50".
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = "0"
        Else
            Value = Value
        End If

        Return Value

    End Function

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Function เช็คทศนิยม
    ''' </summary>
    ''' <param name="strLast">String - รับค่าตัวแปร String</param>
    ''' <returns>String</returns>
    ''' -------------------------------------------------------------------------------------------
    ''' <remarks>Function เช็คทศนิยม</remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function InitialDecimal(ByVal strLast As String) As String

        '********************************************************************************
        ' Set Fixed Point Decimal
        '********************************************************************************
        Dim strDecimal As String = "#,##0"
        Dim blnSetFixedPointDecimal As Boolean
        Try
            ' Only numeric text containing a point can produce a fixed-point pattern; integer text
            ' such as "100" falls through to the two-decimal default.
            If strLast <> "" AndAlso IsNumeric(strLast) AndAlso InStr(strLast, ".", CompareMethod.Text) > 0 Then
                Dim strSplit() As String = Split(strLast, ".")
                If strSplit.Length() >= 2 Then

                    Dim MaxDecimal As Integer

                    ' One fraction digit is not enough: "12.5" leaves the flag false and ends as
                    ' "#,##0.00", while "12.345" adds three zeros to give "#,##0.000".
                    If strSplit(1).Length() >= 2 Then
                        blnSetFixedPointDecimal = True
                        MaxDecimal = strSplit(1).Length()
                        For intLoop As Integer = 1 To MaxDecimal
                            If intLoop = 1 Then
                                strDecimal = strDecimal & "."
                            End If
                            strDecimal = strDecimal & "0"
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' The catch resets to the integer pattern, but unless the flag was already set, the
            ' check below still replaces it with two decimals.
            strDecimal = "#,##0"
        End Try

        If blnSetFixedPointDecimal = False Then
            strDecimal = "#,##0.00"
        End If

        Return strDecimal

    End Function

End Module
