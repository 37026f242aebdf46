' Shared helpers that format numbers as text, scale values, compute percentages and look up sector
' and industry numbers in mdlMain's dictionaries. Lookups trim and upper-case input first, and
' most helpers rethrow any error with their own name prefixed to the message.
Imports System.Windows.Forms
Imports System.Collections.Generic
Module mdlFunction
    ''' <summary>
    ''' Blank or non-numeric input becomes zero, so "abc" gives "0.00" while "1234.5" gives
    ''' "1,234.50", with group separators and two decimals.
    ''' </summary>
    Public Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = 0
        Else
            Value = Value
        End If

        Value = CDbl(Value).ToString("#,##0.00")

        Return Value
    End Function

    ''' <summary>
    ''' Returns the sector's No, or an empty string for an unknown name; keys match only if stored
    ''' in trimmed upper case.
    ''' </summary>
    Public Function GetSectorNoBySectorName(ByVal strSector As String) As String
        Try
            If strSector <> "" Then
                strSector = strSector.Trim.ToUpper
            End If

            If mdlMain.dictSector IsNot Nothing AndAlso mdlMain.dictSector.ContainsKey(strSector) Then
                Return mdlMain.dictSector(strSector).No
            End If

        Catch ex As Exception
            Throw New Exception("mdlFunction Function GetSectorNoBySectorName " & ex.Message)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Same lookup as the sector version, against dictIndustry.
    ''' </summary>
    Public Function GetIndustryNoByIndustryName(ByVal strIndustry As String) As String
        Try
            If strIndustry <> "" Then
                strIndustry = strIndustry.Trim.ToUpper
            End If

            If mdlMain.dictIndustry IsNot Nothing AndAlso mdlMain.dictIndustry.ContainsKey(strIndustry) Then
                Return mdlMain.dictIndustry(strIndustry).No
            End If

        Catch ex As Exception
            Throw New Exception("mdlFunction Function GetIndustryNoByIndustryName " & ex.Message)
        End Try

        Return ""
    End Function

    Public Function ConvertToMillion(ByVal strAvgVal5 As String) As String
        Dim strResult As String = ""

        Try
            ' Blank, non-numeric or under-1 values yield an empty string; "2.5" yields "2500".
            If strAvgVal5 <> "" AndAlso IsNumeric(strAvgVal5) AndAlso CDbl(strAvgVal5) >= 1 Then
                strResult = CStr(CDbl(strAvgVal5) * 1000)
            End If

        Catch ex As Exception
            Throw New Exception("mdlFunction Function ConvertToMillion " & ex.Message)
        End Try

        Return strResult
    End Function

    Public Function ChkSymbolInArrList(ByVal _Symbol As String, ByVal _arrList As List(Of String)) As Boolean
        Try
            ' The list must hold upper-case entries for a symbol to match.
            _Symbol = _Symbol.Trim.ToUpper

            If _arrList.Contains(_Symbol) Then
                Return True
            End If

        Catch ex As Exception
            Throw New Exception("Function ChkInArrList " & ex.Message)
        End Try

        Return False
    End Function

    Function CalPercentChg(ByVal dblChgCal As Double, ByVal dblPrevCal As Double)
        Dim strResult As String = "0.00"

        Try
            ' A zero previous value keeps "0.00"; otherwise the raw percentage becomes unformatted
            ' text, so 5 and 200 give "2.5".
            If dblPrevCal <> 0 Then
                strResult = dblChgCal / dblPrevCal * 100
            End If
        Catch ex As Exception
            Throw New Exception("Function CalPercentChg " & ex.Message)
        End Try

        Return strResult
    End Function

    Function CalPercentBuySell(ByVal dblBuySell As Double, ByVal dblAccVol As Double)
        Dim strResult As String = "0.00"

        Try
            If dblAccVol <> 0 Then
                ' Two decimals with grouping, so 250 of 1000 gives "25.00"; zero volume keeps
                ' "0.00".
                strResult = FormatNumber(dblBuySell / dblAccVol * 100, 2, TriState.True)
            End If
        Catch ex As Exception
            Throw New Exception("Function CalPercentChg " & ex.Message)
        End Try

        Return strResult
    End Function
End Module
