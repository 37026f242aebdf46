' Stands in for: the server's Cmd 0127, the symbol data the program loads at start (069
' mdiPortal.CheckStartLoadingApplication; its parser is mdiPortal.InitialTempData). Reply: sections
' "NAME=value" joined by "|", in the order the parser needs them:
' MARKET_SYMBOL=the market indexes (kind M or X in indexes.txt) joined by ";"
' SET_SHARETYPE=type;name;warrant(Y/N), joined by "," (S stock, W warrant, V derivative warrant, DR depositary
'   receipt, L ETF)
' INDUSTRY_DATA / INDUSTRY_MAI_DATA=id,,name,name,prev close, joined by ";" (indexes.txt kind I)
' SECTOR_DATA=id::name::industry id:name:prev close, joined by ";" (kind S of SET; the industry
'   is the one its symbols belong to in symbols.txt)
' SYMBOL_SET=the symbols of symbols.txt joined by ";", each encoded symbol#name#industry id#sector
'   id#ceiling#floor#type#market (A = SET, S = mai)#SET50 (Y/N)#SET100 (Y/N)#board lot#secnum#
'   last#chg#%chg#prev close#IPO price; then the warrants of warrants.txt (type W, or V for DW) on
'   their underlying's market, and the DRs (type DR) and ETFs (L) of listed_others.txt with two
'   more fields: market code (none here) and ETF type (2L, 1R, 2R: the L&I ETFs; blank otherwise)
' SYMBOL_TFEX=the series of tfex_series.txt joined by ";", each series#series#instrument id (its
'   class)#ceiling#floor (30% off the prior settlement, as Cmd 038)#F or O (the class's last
'   letter)#underlying#prior settlement#open interest (tfex_book.txt)#instrument type id (the class
'   less "TX", e.g. SF single stock futures)#multiplier
' SYMBOL_TFEX_OPTION=the six-character series that options are listed on (Cmd 089), joined by ","
' SYMBOL_TFEX_COMBINATION_SERIES=combination#series1#series2 of tfex_combinations.txt, joined by ";"
' SYMBOL_FOREIGN_INDEX / _EXCHANGE / _COMMODITIES=symbol#name of foreign.txt's groups, joined by ";"
' SYMBOL_SET50FF, SYMBOL_SETHD, SYMBOL_SSET ...=the members of each index of index_members.txt but
'   SET50 and SET100 (flagged in SYMBOL_SET), joined by ";"
' As #0127 (a user holding CompressionMode) the reply is packed with CompressString under the key.
<Cmd("0127"), Cmd("#0127")>
Public Class Cmd0127
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstIndexes As List(Of String()) = DataStore.Rows("indexes.txt")
        Dim lstSymbols As List(Of String()) = DataStore.Rows("symbols.txt")
        Dim dictNames As Dictionary(Of String, String()) = Quotes.ByFirstField("names.txt")
        Dim dictMembers As Dictionary(Of String, String()) = Quotes.ByFirstField("index_members.txt")
        Dim dictQuotes As Dictionary(Of String, Market.Quote) = Market.Quotes().ToDictionary(Function(q) q.Symbol)
        ' Name;Kind;Market;No;Listed members;Prev close
        Dim fnIndustryId = Function(strMarket As String, strName As String) lstIndexes.Where(Function(x) x(1) = "I" AndAlso x(2) = strMarket AndAlso x(0) = strName).Select(Function(x) x(3)).FirstOrDefault()
        Dim fnSectorId = Function(strName As String) lstIndexes.Where(Function(x) x(1) = "S" AndAlso x(2) = "SET" AndAlso x(0) = strName).Select(Function(x) x(3)).FirstOrDefault()
        Dim fnIndustries = Function(strMarket As String) String.Join(";", lstIndexes.Where(Function(x) x(1) = "I" AndAlso x(2) = strMarket).Select(Function(x) String.Join(",", {x(3), "", x(0), x(0), x(5)})))
        Dim lstSectors As New List(Of String)
        For Each x As String() In lstIndexes.Where(Function(r) r(1) = "S" AndAlso r(2) = "SET")
            Dim strIndustry As String = lstSymbols.Where(Function(s) s(2) = "SET" AndAlso s(8) = x(0)).Select(Function(s) s(7)).FirstOrDefault()
            lstSectors.Add(String.Join(":", {x(3), "", x(0), "", fnIndustryId("SET", strIndustry), x(0), x(5)}))
        Next
        Dim fnMember = Function(strIndex As String, strSymbol As String) If(dictMembers.ContainsKey(strIndex) AndAlso dictMembers(strIndex)(1).Split(","c).Contains(strSymbol), "Y", "N")
        Dim lstSet As New List(Of String)
        ' Symbol;Secnum;Market;InstrumentType;BoardLot;Prev close;IPO price;Industry;Sector
        For Each s As String() In lstSymbols
            Dim q As Market.Quote = dictQuotes(s(0))
            Dim strName As String = If(dictNames.ContainsKey(s(0)), dictNames(s(0))(1), s(0)).Replace("#", Chr(7))
            ' The foreign board's symbols are in the SET's industries and sectors.
            Dim strMarket As String = If(s(2) = "mai", "mai", "SET")
            Dim strSector As String = If(strMarket = "SET", fnSectorId(s(8)), "")
            lstSet.Add(String.Join("#", {Encode(s(0)), strName, fnIndustryId(strMarket, s(7)), strSector, Market.Fmt(q.Ceiling), Market.Fmt(q.Floor),
                                         "S", s(3), fnMember("SET50", s(0)), fnMember("SET100", s(0)), s(4), s(1),
                                         Market.Fmt(q.Price), Market.Fmt(q.Chg), Market.Fmt(q.PChg), Market.Fmt(q.Prev), Market.Fmt(q.IPO)}))
        Next
        Dim dictUnderlyingMarket As Dictionary(Of String, String) = lstSymbols.ToDictionary(Function(s) s(0), Function(s) s(3))
        ' Symbol;Underlying;ShareType;Exercise;Ratio;ExpirationDays;Prev;Last;Volume;Value;BoardLot;AvgVal5;Secnum
        For Each w As String() In DataStore.Rows("warrants.txt")
            Dim dblPrev As Double = Market.Num(w(6)), dblLast As Double = Market.Num(w(7))
            Dim dblChg As Double = If(dblLast = 0, 0, dblLast - dblPrev)
            lstSet.Add(String.Join("#", {Encode(w(0)), w(0), "", "", Market.Fmt(RealtimeFeed.ToTick(dblPrev * 1.3, False)), Market.Fmt(RealtimeFeed.ToTick(dblPrev * 0.7, True)),
                                         If(w(2) = "DW", "V", w(2)), dictUnderlyingMarket(w(1)), "N", "N", w(10), w(12),
                                         Market.Fmt(If(dblLast = 0, dblPrev, dblLast)), Market.Fmt(dblChg), Market.Fmt(If(dblPrev = 0, 0, dblChg * 100 / dblPrev)), Market.Fmt(dblPrev), "0"}))
        Next
        ' Symbol;Secnum;Market;InstrumentType;BoardLot;Prev;Last;Volume;Value;ShareType;Name;ETF type
        For Each o As String() In DataStore.Rows("listed_others.txt")
            Dim dblPrev As Double = Market.Num(o(5)), dblLast As Double = Market.Num(o(6))
            lstSet.Add(String.Join("#", {Encode(o(0)), o(10).Replace("#", Chr(7)), "", "", Market.Fmt(RealtimeFeed.ToTick(dblPrev * 1.3, False)), Market.Fmt(RealtimeFeed.ToTick(dblPrev * 0.7, True)),
                                         o(9), o(3), "N", "N", o(4), o(1), Market.Fmt(dblLast), Market.Fmt(dblLast - dblPrev), Market.Fmt((dblLast - dblPrev) * 100 / dblPrev), Market.Fmt(dblPrev), "0", "", o(11)}))
        Next
        Dim dictBook As Dictionary(Of String, String()) = Quotes.ByFirstField("tfex_book.txt")
        Dim lstSeries As List(Of String()) = DataStore.Rows("tfex_series.txt")
        Dim lstTfex As New List(Of String)
        ' Series;ClassId;MarketId;Underlying;Multiplier;Prev settlement
        For Each t As String() In lstSeries
            Dim dblPrev As Double = Market.Num(t(5))
            lstTfex.Add(String.Join("#", {t(0), t(0), t(1), Market.Fmt(Math.Round(dblPrev * 1.3, 2)), Market.Fmt(Math.Round(dblPrev * 0.7, 2)), t(1).Substring(t(1).Length - 1),
                                          t(3), t(5), If(dictBook.ContainsKey(t(0)), dictBook(t(0))(5), "0"), t(1).Substring(2), t(4)}))
        Next
        Dim strOptionSeries As String = String.Join(",", lstSeries.Where(Function(t) t(1).EndsWith("O")).Select(Function(t) t(0).Substring(0, 6)).Distinct())
        Dim fnForeign = Function(strGroup As String) String.Join(";", DataStore.Rows("foreign.txt").Where(Function(f) f(0) = strGroup).Select(Function(f) f(1) & "#" & f(2)))
        Dim strReply As String = String.Join("|", New String() {
            "MARKET_SYMBOL=" & String.Join(";", lstIndexes.Where(Function(x) x(1) = "M" OrElse x(1) = "X").Select(Function(x) x(0))),
            "SET_SHARETYPE=S;Common stock;N,W;Warrant;Y,V;Derivative warrant;Y,DR;Depositary receipt;N,L;ETF;N",
            "INDUSTRY_DATA=" & fnIndustries("SET"),
            "INDUSTRY_MAI_DATA=" & fnIndustries("mai"),
            "SECTOR_DATA=" & String.Join(";", lstSectors),
            "SYMBOL_SET=" & String.Join(";", lstSet),
            "SYMBOL_TFEX=" & String.Join(";", lstTfex),
            "SYMBOL_TFEX_OPTION=" & strOptionSeries,
            "SYMBOL_FOREIGN_INDEX=" & fnForeign("INDEX"),
            "SYMBOL_FOREIGN_EXCHANGE=" & fnForeign("EXCHANGE"),
            "SYMBOL_FOREIGN_COMMODITIES=" & fnForeign("COMMOD"),
            "SYMBOL_TFEX_COMBINATION_SERIES=" & String.Join(";", DataStore.Rows("tfex_combinations.txt").Select(Function(c) String.Join("#", c)))}.Concat(
            dictMembers.Values.Where(Function(m) m(0) <> "SET50" AndAlso m(0) <> "SET100").Select(Function(m) "SYMBOL_" & m(0).ToUpperInvariant() & "=" & m(1).Replace(","c, ";"c))))
        If Not oRequest.Cmd.StartsWith("#") Then Return strReply
        Dim oCompress As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = strReply
        Return oCompress.Compressed
    End Function

End Class
