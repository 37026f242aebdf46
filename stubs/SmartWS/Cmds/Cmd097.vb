Imports System.Globalization

' Stands in for: the server's Cmd 097, the futures data that 041 wcFuturesAnalysis computes fair
' value, basis, premium and implied rate from. Param: one series or "S1;S2;...". Reply: one
' record a series, in the order asked, joined by "|": "symbol;last;prior settle;ceiling;floor;
' days to delivery;dividend yield;underlying value;volume;previous volume;fund rate;underlying".
' The series and its settlement come from data/tfex_series.txt (futures may move 30% from it), the
' last price (in the settlement's decimals) and today's volume from the day's trades
' (Quotes.TfexDay; the last price is the settlement before the first), the other terms from data/futures.txt, the underlying's value from
' DailyHistory (the SET50 index, or the stock's last close). An unknown
' series gets an empty record (only semicolons), or "" when it is the only one asked.
<Cmd("097")>
Public Class Cmd097
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrSymbols As String() = oRequest.Param.Split(";"c)
        Dim lstRecords As New List(Of String)
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.TfexDay()
        For Each strSymbol As String In arrSymbols
            ' Series;ClassId;MarketId;Underlying;Multiplier;Prev settlement
            Dim arrSeries As String() = DataStore.Rows("tfex_series.txt").Find(Function(a) String.Equals(a(0), strSymbol.Trim(), StringComparison.OrdinalIgnoreCase))
            Dim arrTerms As String() = DataStore.Rows("futures.txt").Find(Function(a) String.Equals(a(0), strSymbol.Trim(), StringComparison.OrdinalIgnoreCase))
            If arrSeries Is Nothing OrElse arrTerms Is Nothing Then
                If arrSymbols.Length = 1 Then Return ""
                lstRecords.Add(New String(";"c, 11))
                Continue For
            End If
            Dim dblSettle As Double = Double.Parse(arrSeries(5), CultureInfo.InvariantCulture)
            Dim intDays As Integer = Math.Max(0, CInt((Date.ParseExact(arrTerms(1), "yyyy-MM-dd", CultureInfo.InvariantCulture) - Date.Today).TotalDays))
            Dim q As DayQuote = dictDay(arrSeries(0))
            lstRecords.Add(String.Join(";", {arrSeries(0), Cmd047.LastPrice(arrSeries(5), q), arrSeries(5), Price(dblSettle * 1.3), Price(dblSettle * 0.7),
                CStr(intDays), arrTerms(2), Price(UnderlyingValue(arrSeries(3))), q.Volume.ToString("0", CultureInfo.InvariantCulture), arrTerms(5), arrTerms(3), arrSeries(3)}))
        Next
        Return String.Join("|", lstRecords)
    End Function

    ''' <summary>The last value of an index of indexes.txt or the last close of a stock; 0 if neither.</summary>
    Private Function UnderlyingValue(ByVal strUnderlying As String) As Double
        Dim arrIndex As String() = DataStore.Rows("indexes.txt").Find(Function(a) a(0) = strUnderlying AndAlso a(1) = "X")
        Dim arrValues As Double() = If(arrIndex IsNot Nothing, DailyHistory.IndexValues(arrIndex), DailyHistory.Closes(strUnderlying))
        If arrValues Is Nothing Then Return 0
        Return arrValues(arrValues.Length - 1)
    End Function

    Private Function Price(ByVal dbl As Double) As String
        Return Math.Round(dbl, 2).ToString("0.00", CultureInfo.InvariantCulture)
    End Function

End Class
