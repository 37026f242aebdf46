' Stands in for: the server's Cmd 0127, the symbol data the program loads at start (069
' mdiPortal.CheckStartLoadingApplication; its parser is mdiPortal.InitialTempData). Reply: sections
' "NAME=value" joined by "|", in the order the parser needs them:
' MARKET_SYMBOL=the market indexes (kind M or X in indexes.txt) joined by ";"
' SET_SHARETYPE=type;name;warrant(Y/N), joined by ","
' INDUSTRY_DATA / INDUSTRY_MAI_DATA=id,,name,name,prev close, joined by ";" (indexes.txt kind I)
' SECTOR_DATA=id::name::industry id:name:prev close, joined by ";" (kind S of SET; the industry
'   is the one its symbols belong to in symbols.txt)
' SYMBOL_SET=the symbols of symbols.txt joined by ";", each encoded symbol#name#industry id#sector
'   id#ceiling#floor#type#market (A = SET, S = mai)#SET50 (Y/N)#SET100 (Y/N)#board lot#secnum#
'   last#chg#%chg#prev close#IPO price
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
            Dim strSector As String = If(s(2) = "SET", fnSectorId(s(8)), "")
            lstSet.Add(String.Join("#", {Encode(s(0)), strName, fnIndustryId(s(2), s(7)), strSector, Market.Fmt(q.Ceiling), Market.Fmt(q.Floor),
                                         "S", s(3), fnMember("SET50", s(0)), fnMember("SET100", s(0)), s(4), s(1),
                                         Market.Fmt(q.Price), Market.Fmt(q.Chg), Market.Fmt(q.PChg), Market.Fmt(q.Prev), Market.Fmt(q.IPO)}))
        Next
        Dim strReply As String = String.Join("|", {
            "MARKET_SYMBOL=" & String.Join(";", lstIndexes.Where(Function(x) x(1) = "M" OrElse x(1) = "X").Select(Function(x) x(0))),
            "SET_SHARETYPE=S;Common stock;N",
            "INDUSTRY_DATA=" & fnIndustries("SET"),
            "INDUSTRY_MAI_DATA=" & fnIndustries("mai"),
            "SECTOR_DATA=" & String.Join(";", lstSectors),
            "SYMBOL_SET=" & String.Join(";", lstSet)})
        If Not oRequest.Cmd.StartsWith("#") Then Return strReply
        Dim oCompress As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = strReply
        Return oCompress.Compressed
    End Function

End Class
