Imports System.Globalization

' Stands in for: the rates table of the portal's Bank Rate pages (data/pages/html5/STP/BankRate/Rates.asp,
' its {rates}): the rates of data/rates.txt of the page's type, a bank a row and a term a column (in
' the file's order, "-" where a bank quotes none), and a last row with each term's average over the
' banks that quote it. Cells are padded to one width, so that the page's text reads as a table too.
Public Module BankRates

    Public Function Table(ByVal strType As String) As String
        Dim lstRates As List(Of String()) = DataStore.Rows("rates.txt").FindAll(Function(r) r(0) = strType)
        Dim lstTerms As List(Of String) = lstRates.Select(Function(r) r(2)).Distinct().ToList()
        Dim fnRate As Func(Of String(), Double) = Function(r) Double.Parse(r(3), CultureInfo.InvariantCulture)
        Dim sb As New Text.StringBuilder(Row("th", "Bank", lstTerms))
        For Each strBank As String In lstRates.Select(Function(r) r(1)).Distinct()
            sb.Append(Row("td", strBank, lstTerms.Select(Function(t)
                                                              Dim arr As String() = lstRates.Find(Function(r) r(1) = strBank AndAlso r(2) = t)
                                                              Return If(arr Is Nothing, "-", fnRate(arr).ToString("0.00", CultureInfo.InvariantCulture))
                                                          End Function)))
        Next
        Return sb.Append(Row("td", "Average", lstTerms.Select(Function(t) lstRates.Where(Function(r) r(2) = t).Average(fnRate).ToString("0.00", CultureInfo.InvariantCulture)))).ToString()
    End Function

    Private Function Row(ByVal strCell As String, ByVal strFirst As String, ByVal lstCells As IEnumerable(Of String)) As String
        Return "<tr>" & String.Concat({strFirst}.Concat(lstCells).Select(Function(s) "<" & strCell & ">" & s.PadRight(10) & "</" & strCell & ">")) & "</tr>" & vbLf
    End Function

End Module
