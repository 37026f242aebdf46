Imports System.Globalization
Imports System.Text.RegularExpressions
Imports TorneRel.Libraries.Compression

' Stands in for: the server's Cmd #1009, the stock scan of 063 wcTotalScan.
' Param: "symbolType|sector|industry|condition|selectedFields||fieldsIndex|TRUE|TRUE|symbols":
'   symbolType: 063 enumSymbolType (0 all, 1 SET, 6 mai, 4 the sector, 5 the industry, 14 and 15
'   the symbols given, ";"-separated, or a group of index_members.txt; other types name an index
'   of index_members.txt);
'   condition: "technical#fundamental#valuation#mixed#minmax", each section clauses joined by
'   " and " (mixed: " 'and' "), a clause "field op value" (op <>, <=, >=, <, >, =, or
'   "Between a and b", "Not Between a and b"), either side a number or a field, a field may carry
'   ":Day", ":Week" or ":Month"; a section with no clause holds for every symbol;
'   fieldsIndex: "symbol;,field;type,field:period;type,...", the columns of the reply.
' Fields (the Sql names of data/scan_fields.txt), from Market.Quotes and data/closes.txt:
'   last, chg, pchg, volume; eps, pe, pbv, dvyield (on the price); sma5, sma10, sma25, rsi14 (of the
'   daily closes and today's price; Week takes every fifth, Month every 21st from the latest).
'   A field a symbol has no value for (P/E without earnings) fails its clauses.
' Reply, packed with CompressString under the caller's key: "Prev dd/MM#row|row", the rows in
' symbol order, each the symbol (encoded with 071) and the fields' values, ";"-separated.
<Cmd("#1009")>
Public Class Cmd1009
    Implements ICmd

    Private Shared ReadOnly oInv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly arrOperators As String() = {"<>", "<=", ">=", "<", ">", "="}

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim arrSections As String() = arrParam(3).Split("#"c)
        Dim lstClauses As New List(Of String)
        For i As Integer = 0 To Math.Min(3, arrSections.Length - 1)
            Dim strJoin As String = If(i = 3, " 'and' ", " and ")
            For Each strClause As String In Clauses(arrSections(i), strJoin)
                If strClause.Trim() <> "" Then lstClauses.Add(strClause.Trim())
            Next
        Next
        Dim arrColumns As String() = arrParam(6).Split(","c).Skip(1).Select(Function(s) s.Split(";"c)(0).Trim()).ToArray()
        Dim lstRows As New List(Of String)
        For Each q As Market.Quote In Universe(arrParam(0), arrParam(1), arrParam(2), If(arrParam.Length > 9, arrParam(9), "")).OrderBy(Function(x) x.Symbol, StringComparer.Ordinal)
            If Not lstClauses.All(Function(c) Holds(c, q)) Then Continue For
            Dim lstCells As New List(Of String) From {Market.Encode(q.Symbol)}
            For Each strColumn As String In arrColumns
                Dim dbl As Double? = Value(strColumn, q)
                lstCells.Add(If(dbl.HasValue, Market.Fmt(dbl.Value, If(strColumn.StartsWith("volume"), "0", "0.00")), ""))
            Next
            lstRows.Add(String.Join(";", lstCells))
        Next
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = "Prev " & Market.TradingDay(1).ToString("dd/MM", oInv) & "#" & String.Join("|", lstRows)
        Return oCompress.Compressed
    End Function

    ''' <summary>The clauses of a section; "Between a and b" keeps its "and".</summary>
    Private Shared Function Clauses(ByVal strSection As String, ByVal strJoin As String) As List(Of String)
        Dim lst As New List(Of String)
        For Each strPart As String In strSection.Split({strJoin}, StringSplitOptions.None)
            If lst.Count > 0 AndAlso lst(lst.Count - 1).ToLower().Contains("between") AndAlso Not lst(lst.Count - 1).ToLower().Contains(" and ") Then
                lst(lst.Count - 1) &= " and " & strPart
            Else
                lst.Add(strPart)
            End If
        Next
        Return lst
    End Function

    ''' <summary>A clause that ends in ":period" (a technical one) takes its fields over that period.</summary>
    Private Shared Function Holds(ByVal strClause As String, ByVal q As Market.Quote) As Boolean
        Dim oPeriod As Match = Regex.Match(strClause, ":\s*([A-Za-z]+)\s*$")
        Dim strPeriod As String = ""
        If oPeriod.Success Then
            strPeriod = oPeriod.Groups(1).Value
            strClause = strClause.Substring(0, oPeriod.Index)
        End If
        Dim Operand = Function(str As String) FieldOrNumber(str, q, strPeriod)
        Dim intBetween As Integer = strClause.IndexOf("between", StringComparison.OrdinalIgnoreCase)
        If intBetween >= 0 Then
            Dim bNot As Boolean = strClause.Substring(0, intBetween).TrimEnd().ToLower().EndsWith("not")
            Dim strLeft As String = strClause.Substring(0, intBetween).TrimEnd()
            If bNot Then strLeft = strLeft.Substring(0, strLeft.Length - 3)
            Dim arrRange As String() = strClause.Substring(intBetween + 7).Split({" and ", " to "}, StringSplitOptions.None)
            Dim x As Double? = Operand(strLeft), a As Double? = Operand(arrRange(0)), b As Double? = Operand(arrRange(arrRange.Length - 1))
            If Not (x.HasValue AndAlso a.HasValue AndAlso b.HasValue) Then Return False
            Dim bIn As Boolean = x.Value >= Math.Min(a.Value, b.Value) AndAlso x.Value <= Math.Max(a.Value, b.Value)
            Return bIn <> bNot
        End If
        For Each strOp As String In arrOperators
            Dim intAt As Integer = strClause.IndexOf(strOp, StringComparison.Ordinal)
            If intAt < 0 Then Continue For
            Dim l As Double? = Operand(strClause.Substring(0, intAt)), r As Double? = Operand(strClause.Substring(intAt + strOp.Length))
            If Not (l.HasValue AndAlso r.HasValue) Then Return False
            Select Case strOp
                Case "<>" : Return l.Value <> r.Value
                Case "<=" : Return l.Value <= r.Value
                Case ">=" : Return l.Value >= r.Value
                Case "<" : Return l.Value < r.Value
                Case ">" : Return l.Value > r.Value
                Case Else : Return l.Value = r.Value
            End Select
        Next
        Return False
    End Function

    ''' <summary>A number, or a field (quotes dropped) with its own ":period" or the clause's.</summary>
    Private Shared Function FieldOrNumber(ByVal str As String, ByVal q As Market.Quote, ByVal strPeriod As String) As Double?
        str = str.Replace("'", "").Trim()
        Dim dbl As Double
        If Double.TryParse(str, NumberStyles.Float, oInv, dbl) Then Return dbl
        Return Value(If(str.Contains(":") OrElse strPeriod = "", str, str & ":" & strPeriod), q)
    End Function

    Private Shared Function Value(ByVal strField As String, ByVal q As Market.Quote) As Double?
        Dim arr As String() = strField.Trim().ToLower().Split(":"c)
        Dim intStep As Integer = 1
        If arr.Length > 1 AndAlso arr(1) = "week" Then intStep = 5
        If arr.Length > 1 AndAlso arr(1) = "month" Then intStep = 21
        Select Case arr(0)
            Case "last" : Return q.Price
            Case "chg" : Return q.Chg
            Case "pchg" : Return q.PChg
            Case "volume" : Return q.Volume
            Case "eps" : Return q.EPS
            Case "pe" : Return If(q.EPS > 0, q.Price / q.EPS, New Double?())
            Case "pbv" : Return If(q.BookValue > 0, q.Price / q.BookValue, New Double?())
            Case "dvyield" : Return If(q.Price > 0, q.Dividend * 100 / q.Price, New Double?())
            Case "sma5", "sma10", "sma25" : Return Sma(Series(q, intStep), CInt(arr(0).Substring(3)))
            Case "rsi14" : Return Rsi(Series(q, intStep), 14)
        End Select
        Return Nothing
    End Function

    ''' <summary>The closes and today's price, oldest first, every intStep-th from the latest.</summary>
    Private Shared Function Series(ByVal q As Market.Quote, ByVal intStep As Integer) As List(Of Double)
        Dim lstAll As New List(Of Double)(If(DailyHistory.Closes(q.Symbol), New Double() {}))
        lstAll.Add(q.Price)
        Dim lst As New List(Of Double)
        For i As Integer = lstAll.Count - 1 To 0 Step -intStep
            lst.Insert(0, lstAll(i))
        Next
        Return lst
    End Function

    Private Shared Function Sma(ByVal lst As List(Of Double), ByVal n As Integer) As Double?
        If lst.Count < n Then Return Nothing
        Return lst.Skip(lst.Count - n).Average()
    End Function

    Private Shared Function Rsi(ByVal lst As List(Of Double), ByVal n As Integer) As Double?
        If lst.Count <= n Then Return Nothing
        Dim dblUp As Double = 0, dblDown As Double = 0
        For i As Integer = lst.Count - n To lst.Count - 1
            Dim d As Double = lst(i) - lst(i - 1)
            If d > 0 Then dblUp += d Else dblDown -= d
        Next
        Return If(dblDown = 0, 100, 100 - 100 / (1 + dblUp / dblDown))
    End Function

    ''' <summary>The quotes of the symbols the scan covers.</summary>
    Private Shared Function Universe(ByVal strType As String, ByVal strSector As String, ByVal strIndustry As String, ByVal strSymbols As String) As IEnumerable(Of Market.Quote)
        Dim lstQuotes As List(Of Market.Quote) = Market.Quotes()
        Select Case strType.Trim()
            Case "0" : Return lstQuotes
            Case "1" : Return lstQuotes.Where(Function(q) q.Market = "SET")
            Case "6" : Return lstQuotes.Where(Function(q) q.Market = "mai")
            Case "4" : Return lstQuotes.Where(Function(q) String.Equals(q.Sector, strSector.Trim(), StringComparison.OrdinalIgnoreCase))
            Case "5" : Return lstQuotes.Where(Function(q) String.Equals(q.Industry, strIndustry.Trim(), StringComparison.OrdinalIgnoreCase))
        End Select
        Dim strGroup As String = If(strType.Trim() = "14" OrElse strType.Trim() = "15", strSymbols.Trim(),
                                    [Enum].GetName(GetType(ScanSymbolType), CInt(Val(strType))))
        Dim lstMembers As List(Of String) = Nothing
        For Each arr As String() In DataStore.Rows("index_members.txt")
            If String.Equals(arr(0), strGroup, StringComparison.OrdinalIgnoreCase) Then lstMembers = arr(1).Split(","c).ToList()
        Next
        If lstMembers Is Nothing Then lstMembers = If(strGroup, "").Split(";"c).Select(Function(s) s.Trim().ToUpper()).ToList()
        Return lstQuotes.Where(Function(q) lstMembers.Contains(q.Symbol))
    End Function

    ''' <summary>The index names of the client's symbol types (063's, and 055's for Cmd 0026).</summary>
    Friend Enum ScanSymbolType
        SET50 = 2
        SET100 = 3
        SETHD = 10
        sSET = 16
        SETCLMV = 17
        SETTHSI = 18
        SETWB = 19
        SET50FF = 20
        SET100FF = 21
    End Enum

End Class
