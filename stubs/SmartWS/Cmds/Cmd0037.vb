Imports System.Globalization

' Stands in for: the server's Cmd 0037, the XD ranking that 030 wcXDRanking shows: the stocks
' whose XD date is today or later (financials.txt) and whose five-day average traded value is at
' least Param million baht (blank = no minimum), highest dividend yield first.
' Reply: "|"-separated records "Symbol;Prev;Dividend;%Dividend;XD date;AvgVal5 (M฿)", the
' symbol plain.
<Cmd("0037")>
Public Class Cmd0037
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dblMinimum As Double = If(oRequest.Param.Trim() = "", 0, Double.Parse(oRequest.Param, NumberStyles.Number, CultureInfo.InvariantCulture)) * 1000000
        Dim lstRows As New List(Of String)
        For Each q As Market.Quote In Market.Quotes().Where(Function(x) x.XDDays >= 0 AndAlso x.Dividend > 0 AndAlso x.AvgVal5 >= dblMinimum).
                                                   OrderByDescending(Function(x) x.Dividend / x.Prev)
            lstRows.Add(q.Symbol & ";" & Fmt(q.Prev) & ";" & Fmt(q.Dividend) & ";" & Fmt(q.Dividend * 100 / q.Prev) & ";" &
                        Date.Today.AddDays(q.XDDays).ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & ";" & Fmt(q.AvgVal5 / 1000000, "#,##0.00"))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
