Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's top-ranking Cmds that 019 wcRanking reads, computed from the day's
' row of data/history.txt and the day before:
'   012  "board|code|0|day|ExcludeDW[|True|ExcludeW]": board M = SET (instrument type A), S = mai
'        (S), F = the foreign board; code 1/2 gainers, 3/4 losers, 5/6 volume, 7/8 value (the even
'        codes for F), 9/10 gainers/losers with a 5-day average value of at least 10 million baht,
'        11/12 swing (high - low; 12 with that filter); day "" = the last day, or yyyy-MM-dd.
'   0111 derivative warrants, 0154 DRs, 0155 ETFs: "n[|true...]", n = 1 volume, 2 value, 3 gainers,
'        4 losers, over the symbols of that market in symbols.txt (market DW, DR or ETF).
'   015  "1" impact gainers, "2" impact losers of the SET: impact is the change in points of an index
'        that is the sum of its members' closes (as in Cmd 0125), so a stock's impact is its change.
' Reply: rows "|"-separated, then "#" and the ";"-list of foreign-board symbols (none here).
' 012/0111/0154/0155 row: Symbol (encoded with 071 EncryptCharacter);Last;Chg;%Chg;%Mkt;Open;High;
' Low;Prev;Volume (board lots);Value (thousand baht);Ceiling;Floor;BoardLot.
' 015 row: Symbol;Impact;Last;Chg;Prev;Open;High;Low;%Mkt;Volume;Value;Ceiling;Floor;BoardLot.
<Cmd("012"), Cmd("0111"), Cmd("0154"), Cmd("0155"), Cmd("015")>
Public Class Cmd012
    Inherits HistoryCmd
    Implements ICmd

    Private Class Quote
        Public Symbol As String
        Public Last, Prev, Open, High, Low, Volume, Value, AvgValue5, BoardLot As Double
    End Class

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim dictSymbols As Dictionary(Of String, String()) = Symbols()
        Dim strDay As String = ""
        Dim strMarket As String, strInstrument As String = ""
        Dim strKind As String
        Dim bFiltered As Boolean = False
        Select Case oRequest.Cmd
            Case "012"
                strDay = arrParam(3)
                Select Case arrParam(0)
                    Case "M" : strMarket = "SET" : strInstrument = "A"
                    Case "S" : strMarket = "mai" : strInstrument = "S"
                    Case "F" : strMarket = "FOREIGN"
                    Case Else : Throw New ArgumentException("unknown board " & arrParam(0))
                End Select
                Select Case CInt(arrParam(1))
                    Case 1, 2, 9 : strKind = "gainer"
                    Case 3, 4, 10 : strKind = "loser"
                    Case 5, 6 : strKind = "volume"
                    Case 7, 8 : strKind = "value"
                    Case 11, 12 : strKind = "swing"
                    Case Else : Throw New ArgumentException("unknown code " & arrParam(1))
                End Select
                bFiltered = {"9", "10", "12"}.Contains(arrParam(1))
            Case "015"
                strMarket = "SET" : strInstrument = "A"
                strKind = If(arrParam(0) = "1", "impact gainer", If(arrParam(0) = "2", "impact loser", Nothing))
                If strKind Is Nothing Then Throw New ArgumentException("unknown impact " & arrParam(0))
            Case Else
                strMarket = If(oRequest.Cmd = "0111", "DW", If(oRequest.Cmd = "0154", "DR", "ETF"))
                Dim arrKinds As String() = {"volume", "value", "gainer", "loser"}
                Dim intKind As Integer = CInt(arrParam(0))
                If intKind < 1 OrElse intKind > 4 Then Throw New ArgumentException("unknown ranking " & arrParam(0))
                strKind = arrKinds(intKind - 1)
                bFiltered = arrParam.Length > 1 AndAlso arrParam(1).ToLowerInvariant() = "true"
        End Select

        Dim dtDay As Date = If(strDay = "", TradingDays().First(), ParseDate(strDay))
        Dim lstQuotes As New List(Of Quote)
        Dim dictDaily As Dictionary(Of String, List(Of String())) = Daily()
        For Each arrSymbol As String() In dictSymbols.Values
            If Not String.Equals(arrSymbol(2), strMarket, StringComparison.OrdinalIgnoreCase) Then Continue For
            If strInstrument <> "" AndAlso arrSymbol(3) <> strInstrument Then Continue For
            Dim lstRows As List(Of String()) = dictDaily(arrSymbol(0))
            Dim intDay As Integer = lstRows.FindIndex(Function(r) ParseDate(r(0)) = dtDay)
            If intDay < 1 Then Continue For
            Dim arrRow As String() = lstRows(intDay)
            Dim oQuote As New Quote With {.Symbol = arrSymbol(0), .BoardLot = Num(arrSymbol(4)), .Prev = Num(lstRows(intDay - 1)(5)),
                .Open = Num(arrRow(2)), .High = Num(arrRow(3)), .Low = Num(arrRow(4)), .Last = Num(arrRow(5)), .Volume = Num(arrRow(6)), .Value = Num(arrRow(7)),
                .AvgValue5 = lstRows.Take(intDay + 1).Skip(Math.Max(0, intDay - 4)).Average(Function(r) Num(r(7)))}
            If bFiltered AndAlso oQuote.AvgValue5 < 10000000 Then Continue For
            lstQuotes.Add(oQuote)
        Next

        Dim dblTotalValue As Double = lstQuotes.Sum(Function(q) q.Value)
        Dim lstRanked As IEnumerable(Of Quote)
        Select Case strKind
            Case "gainer", "impact gainer" : lstRanked = lstQuotes.Where(Function(q) q.Last > q.Prev).OrderByDescending(Function(q) If(strKind = "gainer", (q.Last - q.Prev) / q.Prev, q.Last - q.Prev))
            Case "loser", "impact loser" : lstRanked = lstQuotes.Where(Function(q) q.Last < q.Prev).OrderBy(Function(q) If(strKind = "loser", (q.Last - q.Prev) / q.Prev, q.Last - q.Prev))
            Case "volume" : lstRanked = lstQuotes.OrderByDescending(Function(q) q.Volume)
            Case "value" : lstRanked = lstQuotes.OrderByDescending(Function(q) q.Value)
            Case Else : lstRanked = lstQuotes.OrderByDescending(Function(q) q.High - q.Low)
        End Select

        Dim oEncrypt As New EncryptCharacter()
        Dim lstRows2 As New List(Of String)
        For Each q As Quote In lstRanked
            Dim strCommon As String = String.Join(";", Fmt(q.Open), Fmt(q.High), Fmt(q.Low))
            Dim strTail As String = String.Join(";", Fmt(q.Volume / q.BoardLot, "0"), Fmt(q.Value / 1000, "0.00"), Fmt(q.Prev * 1.3), Fmt(q.Prev * 0.7), Fmt(q.BoardLot, "0"))
            Dim strPMkt As String = Fmt(If(dblTotalValue = 0, 0, q.Value * 100 / dblTotalValue))
            If strKind.StartsWith("impact") Then
                lstRows2.Add(String.Join(";", oEncrypt.Encode(q.Symbol), Fmt(q.Last - q.Prev), Fmt(q.Last), Fmt(q.Last - q.Prev), Fmt(q.Prev), strCommon, strPMkt, strTail))
            Else
                lstRows2.Add(String.Join(";", oEncrypt.Encode(q.Symbol), Fmt(q.Last), Fmt(q.Last - q.Prev), Fmt((q.Last - q.Prev) * 100 / q.Prev), strPMkt, strCommon, Fmt(q.Prev), strTail))
            End If
        Next
        Return String.Join("|", lstRows2) & "#"
    End Function

End Class
