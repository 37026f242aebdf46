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
        Return String.Join("|", DataStore.Rows("indexes.txt").Where(Function(a) a(1) = "I" AndAlso String.Equals(a(2), strMarket, StringComparison.OrdinalIgnoreCase)).
            Select(Function(a) a(0) & ";" & a(3) & ";" & Day(a)))
    End Function

    ''' <summary>
    ''' "prev;index;volume;value;time" of an indexes.txt row today: the level moves with the members'
    ''' trades (Quotes.IndexDay; the previous close before the first), with the volume and value of
    ''' the members' trades of trades.txt and the time of the last of them.
    ''' </summary>
    Public Shared Function Day(ByVal arrIndex As String()) As String
        Dim d As DayQuote = Quotes.IndexDay(DailyHistory.Members(arrIndex), Num(arrIndex(5)))
        Return String.Join(";", {Fmt(d.Prev), Fmt(If(d.Last = 0, d.Prev, d.Last)), Fmt(d.Volume, "0"), Fmt(d.Value, "0"), d.Time})
    End Function

End Class
