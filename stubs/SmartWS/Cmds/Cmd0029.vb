' Stands in for: the server's Cmd 0029, the snapshot of the symbols an Excel RTD link asks the
' program's local daemon for (069 clsIpdamons). Param: "symbol;symbol;...|True" (True: the field
' layout is wanted too). Reply: "layout##snapshot"; the layout (only when asked) is the ten groups
' of data/rtd_layout.txt joined by "|", each its field names joined by ";"; the snapshot is one
' record a requested symbol the data know, joined by "|": "SYMBOL#NAME=value;NAME=value...", a
' SET or mai stock's or a TFEX series' day (Quotes.SetDay, TfexDay) or an index of indices.txt
' (SET, SET50, SET100, MAI), its level moved by its members' trades (Quotes.Indices). Figures are written with thousands separators, as the daemon writes
' its live lines; a stock's ACCVAL in K฿, as the daemon passes on the LE lines' AccValue.
<Cmd("0029")>
Public Class Cmd0029
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strLayout As String = ""
        If arrParam.Length > 1 AndAlso arrParam(1).Trim().Equals("True", StringComparison.OrdinalIgnoreCase) Then
            strLayout = String.Join("|", DataStore.Rows("rtd_layout.txt").Select(Function(r) String.Join(";", r.Skip(1))))
        End If
        Dim dictSet As Dictionary(Of String, DayQuote) = Quotes.SetDay(), dictTfex As Dictionary(Of String, DayQuote) = Quotes.TfexDay()
        Dim dictIndices As Dictionary(Of String, String()) = Quotes.Indices()
        Dim lst As New List(Of String)
        For Each strSymbol As String In arrParam(0).Split(";"c).Select(Function(s) Quotes.Key(s)).Distinct()
            Dim q As DayQuote = Nothing
            If dictSet.TryGetValue(strSymbol, q) Then
                lst.Add(Record(strSymbol, "LAST", Price(q.Last), "CHG", Price(q.Chg), "%CHG", Price(q.PChg), "OPEN", Price(q.Open), "HIGH", Price(q.High), "LOW", Price(q.Low),
                               "CLOSE", Price(q.Prev), "ACCVOL", Vol(q.Volume), "ACCVAL", Vol(q.Value / 1000), "BUYVOL", Vol(q.BuyVolume), "SELLVOL", Vol(q.SellVolume),
                               "TIMESTAMP", q.Time, "SECNUM", q.Fields(1), "BOARDLOT", q.Fields(4)))
            ElseIf dictTfex.TryGetValue(strSymbol, q) Then
                lst.Add(Record(strSymbol, "LAST", Price(q.Last), "CHG", Price(q.Chg), "%CHG", Price(q.PChg), "OPEN", Price(q.Open), "HIGH", Price(q.High), "LOW", Price(q.Low),
                               "PRIORSETTLE", Price(q.Prev), "ACCVOL", Vol(q.Volume), "ACCVAL", Vol(q.Value), "BUYVOL", Vol(q.BuyVolume), "SELLVOL", Vol(q.SellVolume),
                               "TIMESTAMP", q.Time, "MULTIPLIER", q.Fields(4)))
            ElseIf {"SET", "SET50", "SET100", "MAI"}.Contains(strSymbol) AndAlso dictIndices.ContainsKey(strSymbol) Then
                ' Symbol;Prev;Open;High;Low;Last;Time
                Dim arr As String() = dictIndices(strSymbol)
                Dim dblPrev As Double = Market.Num(arr(1)), dblLast As Double = Market.Num(arr(5))
                lst.Add(Record(strSymbol, "INDEX", Price(dblLast), "CHG", Price(dblLast - dblPrev), "%CHG", Price((dblLast - dblPrev) * 100 / dblPrev), "TIMESTAMP", arr(6)))
            End If
        Next
        Return strLayout & "##" & String.Join("|", lst)
    End Function

    ''' <summary>"SYMBOL#NAME=value;NAME=value..." of name and value pairs.</summary>
    Private Shared Function Record(ByVal strSymbol As String, ByVal ParamArray arrPairs As String()) As String
        Return strSymbol & "#" & String.Join(";", Enumerable.Range(0, arrPairs.Length \ 2).Select(Function(i) arrPairs(2 * i) & "=" & arrPairs(2 * i + 1)))
    End Function

    Private Shared Function Price(ByVal dbl As Double) As String
        Return Market.Fmt(dbl, "#,##0.00")
    End Function

    Private Shared Function Vol(ByVal dbl As Double) As String
        Return Market.Fmt(dbl, "#,##0")
    End Function

End Class
