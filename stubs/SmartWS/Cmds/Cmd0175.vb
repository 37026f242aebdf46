Imports System.Globalization

' Stands in for: the server's quarterly results of a symbol, read by the % net profit margin (008),
' net profit (087) and short financial (088) controls; the request is not in the tree, so 0175
' is this project's own code.
' Param: "SYMBOL|fromYear|toYear" (years AD). Reply: one row a year of the range that
' data/quarters.txt holds, oldest first, joined by "|": "year;as of;q1;q2;q3;q4", "as of" the
' filing date of the year's last quarter held, each quarter "net profit,revenue,company net
' profit,company revenue" in baht (the data's million baht). The data hold consolidated figures
' only, so the company-only pair is "N/A,N/A", as is all of a quarter the data lack.
<Cmd("0175")>
Public Class Cmd0175
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim lstRows As New List(Of String)
        For intYear As Integer = CInt(arrParam(1)) To CInt(arrParam(2))
            Dim arrQuarters As String() = {"N/A,N/A,N/A,N/A", "N/A,N/A,N/A,N/A", "N/A,N/A,N/A,N/A", "N/A,N/A,N/A,N/A"}
            Dim strAsOf As String = ""
            For Each arr As String() In DataStore.Rows("quarters.txt")
                ' Symbol;Year;Quarter;As of date;Net profit;Revenue
                If String.Equals(arr(0), arrParam(0).Trim(), StringComparison.OrdinalIgnoreCase) AndAlso CInt(arr(1)) = intYear Then
                    arrQuarters(CInt(arr(2)) - 1) = Baht(arr(4)) & "," & Baht(arr(5)) & ",N/A,N/A"
                    If String.CompareOrdinal(arr(3), strAsOf) > 0 Then strAsOf = arr(3)
                End If
            Next
            If strAsOf <> "" Then lstRows.Add(intYear & ";" & strAsOf & ";" & String.Join(";", arrQuarters))
        Next
        Return String.Join("|", lstRows)
    End Function

    Private Shared Function Baht(ByVal strMillion As String) As String
        Return (Double.Parse(strMillion, CultureInfo.InvariantCulture) * 1000000).ToString("0", CultureInfo.InvariantCulture)
    End Function

End Class
