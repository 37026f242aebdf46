''' <summary>
''' Shared helpers: two read a code from mdlMain's sector and industry dictionaries by name, and the
''' others scale a value, reformat a date string and map a numeric type code to an index name. Each
''' wraps failures in a new Exception whose message begins with the module and function name. On
''' input that doesn't match, they return an empty string, zero or "ALL" instead of raising.
''' </summary>
Module mdlFunction
    Public Function GetSectorNoBySectorName(strSector As String) As String
        Dim strSectorNo As String = ""
        Try
            ' Only a non-empty name is trimmed and upper-cased, so keys must be stored in that
            ' form to be found; a miss returns "", while a Nothing name reaches ContainsKey, which
            ' throws.
            If strSector <> "" Then
                strSector = strSector.Trim.ToUpper
            End If
            If dictSector IsNot Nothing Then
                If dictSector.ContainsKey(strSector) Then
                    strSectorNo = dictSector.Item(strSector).No
                End If
            End If
        Catch ex As Exception
            Throw New Exception("mdlFunction Function GetSectorNoBySectorName " & ex.Message)
        End Try
        Return strSectorNo
    End Function

    Public Function ConvertToMillion(dblAvgVal5 As Double) As Double
        Try
            ' Net effect is multiplying by 1000, e.g. 2.5 returns 2500; any value below 1,
            ' including negatives, returns the Double default 0.
            If dblAvgVal5 >= 1 Then
                ConvertToMillion = (dblAvgVal5 * 1000000)
                ConvertToMillion = ConvertToMillion / 1000
            End If
        Catch ex As Exception
            Throw New Exception("mdlFunction Function ConvertToMillion " & ex.Message)
        End Try
    End Function

    Public Function GetIndustryNoByIndustryName(strIndustry As String) As String
        Dim strIndustryNo As String = ""
        Try
            If strIndustry <> "" Then
                strIndustry = strIndustry.Trim.ToUpper
            End If
            If dictIndustry IsNot Nothing Then
                If dictIndustry.ContainsKey(strIndustry) Then
                    strIndustryNo = dictIndustry.Item(strIndustry).No
                End If
            End If
        Catch ex As Exception
            Throw New Exception("mdlFunction Function GetIndustryNoByIndustryName " & ex.Message)
        End Try
        Return strIndustryNo
    End Function
    Public Function ConvertDate(strDate As String) As String
        ConvertDate = ""
        Try
            ' IsDate follows the current culture, and unparseable input returns ""; the output is
            ' day/month/two-digit year with the culture's date separator.
            If IsDate(strDate) Then
                ConvertDate = Format(CDate(strDate), "dd/MM/yy")
            End If
        Catch ex As Exception
            Throw New Exception("mdlFunction Function ConvertDate " & ex.Message)
        End Try
    End Function

    Public Function GetIndexBySymbolType(strSymbolType As String) As String
        GetIndexBySymbolType = "ALL"
        Try
            ' The string is converted to a number to compare with each Case, so "3" gives SET100,
            ' unlisted numbers keep "ALL", and non-numeric text throws an InvalidCastException
            ' that gets wrapped.
            Select Case strSymbolType
                Case 0
                    GetIndexBySymbolType = "ALL"
                Case 5
                    GetIndexBySymbolType = "INDUSTRY"
                Case 6
                    GetIndexBySymbolType = "MAI"
                Case 4
                    GetIndexBySymbolType = "SECTOR"
                Case 1
                    GetIndexBySymbolType = "SET"
                Case 3
                    GetIndexBySymbolType = "SET100"
                Case 2
                    GetIndexBySymbolType = "SET50"
            End Select
        Catch ex As Exception
            Throw New Exception("mdlFunction Function GetIndexBySymbolType " & ex.Message)
        End Try
    End Function
End Module
