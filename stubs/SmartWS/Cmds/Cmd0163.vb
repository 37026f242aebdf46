' Stands in for: the server's industry index board of one market, which 078
' prjIndustryIndex.wcIndustryIndex loads before the real-time IV/IVV (SET) and IM/IVM (mai)
' messages update it. No request code for it is in the tree; 0163 is this stand-in's.
' Param: the market, "SET" or "mai". Reply: "|"-separated rows, one per industry (kind I) of that
' market in data/indexes.txt, in its order: name;no;prev;index;volume;value;time, "no" being the
' industry's number in the broadcast fields. Day(...) works out an index's day for 0164 and 0165 too.
<Cmd("0163")>
Public Class Cmd0163
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strMarket As String = If(oRequest.Param, "").Trim()
        Dim lstQuotes As List(Of Market.Quote) = Market.Quotes()
        Return String.Join("|", DataStore.Rows("indexes.txt").Where(Function(a) a(1) = "I" AndAlso String.Equals(a(2), strMarket, StringComparison.OrdinalIgnoreCase)).
            Select(Function(a) a(0) & ";" & a(3) & ";" & Day(a, lstQuotes)))
    End Function

    ''' <summary>
    ''' "prev;index;volume;value;time" of an indexes.txt row today: the level is the previous close
    ''' moved as the members' summed price (last, or previous close before a trade) against their
    ''' summed previous closes; volume and value are summed over the members' trades of trades.txt,
    ''' the time is the last of those trades. An index that indices.txt holds takes its previous
    ''' close, level and time from there, as Cmd 0161 does.
    ''' </summary>
    Public Shared Function Day(ByVal arrIndex As String(), ByVal lstQuotes As List(Of Market.Quote)) As String
        Dim setMembers As New HashSet(Of String)(DailyHistory.Members(arrIndex))
        Dim lstMembers As List(Of Market.Quote) = lstQuotes.Where(Function(q) setMembers.Contains(q.Symbol)).ToList()
        Dim dblPrev As Double = Num(arrIndex(5)), dblSumPrev As Double = lstMembers.Sum(Function(q) q.Prev)
        Dim dblIndex As Double = If(dblSumPrev = 0, dblPrev, dblPrev * lstMembers.Sum(Function(q) q.Price) / dblSumPrev)
        Dim strTime As String = DataStore.Rows("trades.txt").Where(Function(t) setMembers.Contains(t(1))).Select(Function(t) t(0)).DefaultIfEmpty("").Max()
        ' Symbol;Prev;Open;High;Low;Last;Time
        Dim arrLevel As String() = DataStore.Rows("indices.txt").Find(Function(a) a(0) = Quotes.Key(arrIndex(0)))
        If arrLevel IsNot Nothing Then dblPrev = Num(arrLevel(1)) : dblIndex = Num(arrLevel(5)) : strTime = arrLevel(6)
        Return String.Join(";", {Fmt(dblPrev), Fmt(dblIndex), Fmt(lstMembers.Sum(Function(q) q.Volume), "0"), Fmt(lstMembers.Sum(Function(q) q.Value), "0"), strTime})
    End Function

End Class
