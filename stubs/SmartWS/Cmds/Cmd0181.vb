' Stands in for: the server's F-score and G-score of a symbol, which 092
' F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis asks for. Computed from data/quarters.txt (net
' profit, revenue) and data/statements.txt (balance sheet and cash flow).
' Request: "SYMBOL|months": the quarters of the last "months" months (3 a quarter) that have the
' same quarter a year before, at most the four latest.
' Reply: one row a quarter, oldest first, joined by "|": "year/quarter;F1..F9;G1..G8", each 1 or 0.
' F-score (against the same quarter a year before): F1 ROA > 0, F2 operating cash flow > 0,
' F3 ROA up, F4 cash flow > net profit, F5 long-term debt / assets down, F6 current ratio up,
' F7 no new shares, F8 gross margin up, F9 asset turnover up.
' G-score (against the median of all symbols in the quarter): G1 ROA above, G2 cash flow / assets
' above, G3 cash flow > net profit, G4 variance of ROA over the last four quarters below, G5
' variance of revenue growth over the last four quarters below, G6 R&D / assets, G7 capex /
' assets, G8 advertising / assets above. An unknown symbol gets an empty reply.
<Cmd("0181")>
Public Class Cmd0181
    Inherits HistoryCmd
    Implements ICmd

    ''' <summary>One quarter of a symbol: net profit, revenue, then statements.txt's fields from total assets on.</summary>
    Private Class Quarter
        Public Key As Integer
        Public NetProfit, Revenue, Assets, CurrentAssets, CurrentLiabilities, LongTermDebt, Shares, GrossProfit, CashFlow, Capex, RnD, Advertising As Double
        Public Function Roa() As Double
            Return NetProfit / Assets
        End Function
    End Class

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strSymbol As String = arrParam(0).Trim().ToUpperInvariant()
        Dim intQuarters As Integer = Math.Min(4, CInt(arrParam(1)) \ 3)
        Dim dictAll As Dictionary(Of String, List(Of Quarter)) = Statements()
        If Not dictAll.ContainsKey(strSymbol) OrElse intQuarters < 1 Then Return ""
        Dim lst As List(Of Quarter) = dictAll(strSymbol)
        Dim lstRows As New List(Of String)
        For i As Integer = Math.Max(4, lst.Count - intQuarters) To lst.Count - 1
            Dim q As Quarter = lst(i), p As Quarter = lst(i - 4)
            Dim arrF As Boolean() = {q.Roa() > 0, q.CashFlow > 0, q.Roa() > p.Roa(), q.CashFlow > q.NetProfit,
                                     q.LongTermDebt / q.Assets < p.LongTermDebt / p.Assets,
                                     q.CurrentAssets / q.CurrentLiabilities > p.CurrentAssets / p.CurrentLiabilities, q.Shares <= p.Shares,
                                     q.GrossProfit / q.Revenue > p.GrossProfit / p.Revenue, q.Revenue / q.Assets > p.Revenue / p.Assets}
            Dim intKey As Integer = q.Key
            Dim lstPeers As List(Of List(Of Quarter)) = dictAll.Values.Where(Function(l) l.FindIndex(Function(x) x.Key = intKey) >= 4).ToList()
            Dim fnMedian = Function(fn As Func(Of List(Of Quarter), Integer, Double)) Median(lstPeers.Select(Function(l) fn(l, l.FindIndex(Function(x) x.Key = intKey))))
            Dim fnRoa As Func(Of List(Of Quarter), Integer, Double) = Function(l, j) l(j).Roa()
            Dim fnCash As Func(Of List(Of Quarter), Integer, Double) = Function(l, j) l(j).CashFlow / l(j).Assets
            Dim fnRoaVar As Func(Of List(Of Quarter), Integer, Double) = Function(l, j) Variance(Enumerable.Range(j - 3, 4).Select(Function(k) l(k).Roa()))
            Dim fnGrowthVar As Func(Of List(Of Quarter), Integer, Double) = Function(l, j) Variance(Enumerable.Range(j - 3, 4).Select(Function(k) l(k).Revenue / l(k - 1).Revenue - 1))
            Dim fnRnD As Func(Of List(Of Quarter), Integer, Double) = Function(l, j) l(j).RnD / l(j).Assets
            Dim fnCapex As Func(Of List(Of Quarter), Integer, Double) = Function(l, j) l(j).Capex / l(j).Assets
            Dim fnAds As Func(Of List(Of Quarter), Integer, Double) = Function(l, j) l(j).Advertising / l(j).Assets
            Dim arrG As Boolean() = {fnRoa(lst, i) > fnMedian(fnRoa), fnCash(lst, i) > fnMedian(fnCash), q.CashFlow > q.NetProfit,
                                     fnRoaVar(lst, i) < fnMedian(fnRoaVar), fnGrowthVar(lst, i) < fnMedian(fnGrowthVar),
                                     fnRnD(lst, i) > fnMedian(fnRnD), fnCapex(lst, i) > fnMedian(fnCapex), fnAds(lst, i) > fnMedian(fnAds)}
            lstRows.Add(q.Key \ 10 & "/" & q.Key Mod 10 & ";" & String.Join(";", arrF.Concat(arrG).Select(Function(b) If(b, "1", "0"))))
        Next
        Return String.Join("|", lstRows)
    End Function

    ''' <summary>Each symbol's quarters (year * 10 + quarter), oldest first.</summary>
    Private Shared Function Statements() As Dictionary(Of String, List(Of Quarter))
        Dim dict As New Dictionary(Of String, List(Of Quarter))
        For Each arr As String() In DataStore.Rows("statements.txt")
            Dim intKey As Integer = CInt(arr(1)) * 10 + CInt(arr(2))
            Dim arrQuarter As String() = DataStore.Rows("quarters.txt").First(Function(r) r(0) = arr(0) AndAlso CInt(r(1)) * 10 + CInt(r(2)) = intKey)
            Dim f As Double() = arr.Skip(3).Select(Function(s) Num(s)).ToArray()
            If Not dict.ContainsKey(arr(0)) Then dict(arr(0)) = New List(Of Quarter)
            dict(arr(0)).Add(New Quarter With {.Key = intKey, .NetProfit = Num(arrQuarter(4)), .Revenue = Num(arrQuarter(5)), .Assets = f(0),
                .CurrentAssets = f(1), .CurrentLiabilities = f(2), .LongTermDebt = f(3), .Shares = f(4), .GrossProfit = f(5), .CashFlow = f(6),
                .Capex = f(7), .RnD = f(8), .Advertising = f(9)})
        Next
        For Each lst As List(Of Quarter) In dict.Values
            lst.Sort(Function(a, b) a.Key.CompareTo(b.Key))
        Next
        Return dict
    End Function

    Private Shared Function Median(ByVal values As IEnumerable(Of Double)) As Double
        Dim arr As Double() = values.OrderBy(Function(v) v).ToArray()
        Return If(arr.Length Mod 2 = 1, arr(arr.Length \ 2), (arr(arr.Length \ 2 - 1) + arr(arr.Length \ 2)) / 2)
    End Function

    Private Shared Function Variance(ByVal values As IEnumerable(Of Double)) As Double
        Dim dblMean As Double = values.Average()
        Return values.Average(Function(v) (v - dblMean) * (v - dblMean))
    End Function

End Class
