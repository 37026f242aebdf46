Imports System.Globalization

' Stands in for: the server's Cmd 058, the fundamental ranking that 062 wcTopRanking shows.
' Param "rankingType|sortType": 0 P/BV, 1 dividend yield (%), 2 EPS, 3 P/E, each from the current
' price and financials.txt (a symbol it holds nothing for, as the foreign board's, is left out);
' sort 0 highest first, 1 lowest first, where for lowest first the values of zero or below (which
' the client drops) come last.
' Reply: "yyyy-MM-dd#encodedSymbol;value,encodedSymbol;value,...", at most 30 items.
<Cmd("058")>
Public Class Cmd058
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intRanking As Integer = CInt(arrParam(0)), bAsc As Boolean = CInt(arrParam(1)) = 1
        Dim lstItems As New List(Of KeyValuePair(Of String, Double))
        Dim dictFinancials As Dictionary(Of String, String()) = Quotes.ByFirstField("financials.txt")
        For Each q As Market.Quote In Market.Quotes().Where(Function(x) dictFinancials.ContainsKey(x.Symbol))
            Dim dblValue As Double
            Select Case intRanking
                Case 0 : dblValue = q.Price / q.BookValue
                Case 1 : dblValue = q.Dividend * 100 / q.Price
                Case 2 : dblValue = q.EPS
                Case 3 : dblValue = q.Price / q.EPS
                Case Else : Throw New ArgumentException("no ranking type " & intRanking)
            End Select
            lstItems.Add(New KeyValuePair(Of String, Double)(q.Symbol, Math.Round(dblValue, 2)))
        Next
        Dim lstRanked As List(Of KeyValuePair(Of String, Double))
        If bAsc Then
            lstRanked = lstItems.OrderBy(Function(x) If(x.Value > 0, 0, 1)).ThenBy(Function(x) If(x.Value > 0, x.Value, -x.Value)).ToList()
        Else
            lstRanked = lstItems.OrderByDescending(Function(x) x.Value).ToList()
        End If
        Return Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "#" &
               String.Join(",", lstRanked.Take(30).Select(Function(x) Encode(x.Key) & ";" & Market.Fmt(x.Value)))
    End Function

End Class
