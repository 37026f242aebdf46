Imports System.Globalization

' Stands in for: the server's Cmd 0089, the quarterly revenue that 053 wcRevenueAnalysis charts.
' Param: "SYMBOL|fromYear|toYear" (years AD). Reply: one row a year of the range that
' data/quarters.txt holds, oldest first, joined by "|": "year;q1;q2;q3;q4", each quarter
' "consolidated,company-only" in thousand baht (the data's million baht; 053 divides by 1,000 and
' labels its chart "M Baht"); the data hold the consolidated
' revenue only, so company-only is "N/A", as is a quarter the data lack.
<Cmd("0089")>
Public Class Cmd0089
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intFrom As Integer = CInt(arrParam(1))
        Dim intTo As Integer = CInt(arrParam(2))
        Dim lstRows As New List(Of String)
        For intYear As Integer = intFrom To intTo
            Dim arrQuarters As String() = {"N/A,N/A", "N/A,N/A", "N/A,N/A", "N/A,N/A"}
            Dim bAny As Boolean = False
            For Each arr As String() In DataStore.Rows("quarters.txt")
                ' Symbol;Year;Quarter;As of date;Net profit;Revenue
                If String.Equals(arr(0), arrParam(0).Trim(), StringComparison.OrdinalIgnoreCase) AndAlso CInt(arr(1)) = intYear Then
                    arrQuarters(CInt(arr(2)) - 1) = (Double.Parse(arr(5), CultureInfo.InvariantCulture) * 1000).ToString("0", CultureInfo.InvariantCulture) & ",N/A"
                    bAny = True
                End If
            Next
            If bAny Then lstRows.Add(intYear & ";" & String.Join(";", arrQuarters))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
