' Small string helpers for ticker input: they turn blank or non-numeric text into numeric
' defaults, drop empty items from semicolon-separated lists, test list membership, and pull sector
' codes out of pipe-delimited code,value pairs. Each function stands alone and no state is shared
' between them.
Imports System.Windows.Forms

Module mdlFunction

#Region "Function"

    ''' <summary>
    ''' Blank or non-numeric text is replaced by "0", and the string is converted to Double on
    ''' return, so "abc" gives 0 and "12.5" gives 12.5.
    ''' </summary>
    Function ChkVal(ByVal Value As String) As Double
        If Value = "" Or Not IsNumeric(Value) Then
            Value = 0
        Else
            Value = Value
        End If
        Return Value
    End Function

    Function CheckNullValue(ByVal strString As String) As String
        Dim strStringValue As String = ""
        Try
            ' Empty items are skipped and the trailing separator is removed, so "A;;B;" becomes
            ' "A;B", and ";;" becomes an empty string.
            Dim strArray As String() = Split(strString, ";")
            For pCount As Integer = 0 To strArray.Length - 1
                If strArray(pCount) <> "" Then
                    strStringValue = strStringValue & strArray(pCount) & ";"
                End If
            Next
            If strStringValue <> "" Then
                strStringValue = strStringValue.Substring(0, strStringValue.Length - 1)
            End If
        Catch ex As Exception
            Throw New Exception("clsTickers Function CheckNullValue " & ex.Message)
        End Try
        Return strStringValue
    End Function

    ''' <summary>
    ''' Works like ChkVal but defaults to "1" instead of 0 and returns the text unchanged, so ""
    ''' gives "1" and "100" stays "100".
    ''' </summary>
    Function CheckBoardLot(ByVal Value As String) As String
        'as user request
        If Value = "" Or Not IsNumeric(Value) Then
            Value = 1
        Else
            Value = Value
        End If
        Return Value
    End Function

    Function CheckInArrayList(ByRef Symbol As String, arrList As List(Of String)) As Boolean
        Return arrList.Contains(Symbol)
    End Function

    Function GetSectorName(ByVal Text As String) As String
        Dim strSymbol() As String
        Dim strSectorInfo As String = ""
        Try

            '00275,5|0001,9|0003,B|0002,D|4677,F
            If Text <> "" Then
                ' Only the part after each comma is kept, and its semicolon items are joined, so
                ' "00275,5|0001,9" yields "5;9". Any failure is rethrown with this function's name
                ' in front of the original message.
                strSymbol = Text.Split("|")
                For pCount As Byte = 0 To strSymbol.Length - 1
                    Dim strSectorCodeValue() As String = strSymbol(pCount).Split(",")
                    If strSectorCodeValue(1) <> "" Then
                        Dim strArray() As String = strSectorCodeValue(1).Split(";")
                        For pSubCount As Byte = 0 To strArray.Length - 1
                            strSectorInfo = strSectorInfo & strArray(pSubCount) & ";"
                        Next
                    End If
                Next
            End If
            If strSectorInfo <> "" Then
                strSectorInfo = Mid(strSectorInfo, 1, strSectorInfo.Length - 1)
            End If
            Return strSectorInfo
        Catch ex As Exception
            Throw New Exception("Mdl Function GetSectorName " & ex.Message)
        End Try
    End Function

#End Region

End Module
