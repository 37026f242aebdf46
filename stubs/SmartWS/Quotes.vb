Imports System.Globalization

' Stands in for: the vendor's quote store, the day so far of each SET and mai symbol and each TFEX
' series, from which Cmds 004, 014, 019 and 038 and Market.Quotes answer. A day is summed from
' all of its trades in data/trades.txt (TFEX: data/tfex_trades.txt) on the previous close or
' settlement in symbols.txt (tfex_series.txt); volumes are in shares or contracts, values in baht
' of price. An index's day moves with its members' trades (IndexDay).
Public Class DayQuote
    Public Symbol As String
    ''' <summary>The symbol's row in symbols.txt or tfex_series.txt.</summary>
    Public Fields As String()
    Public Prev, Open, High, Low, Last, Volume, Value As Double
    ''' <summary>Volume of the buyer-initiated (B) and seller-initiated trades.</summary>
    Public BuyVolume, SellVolume As Double
    ''' <summary>Time of the last trade, "" before the first.</summary>
    Public Time As String = ""

    Public ReadOnly Property Chg As Double
        Get
            Return If(Last = 0, 0, Last - Prev)
        End Get
    End Property

    Public ReadOnly Property PChg As Double
        Get
            Return If(Prev = 0, 0, Chg * 100 / Prev)
        End Get
    End Property
End Class

Public Module Quotes

    Public Function SetDay() As Dictionary(Of String, DayQuote)
        Return Summed("symbols.txt", 5, "trades.txt")
    End Function

    Public Function TfexDay() As Dictionary(Of String, DayQuote)
        Return Summed("tfex_series.txt", 5, "tfex_trades.txt")
    End Function

    ''' <summary>
    ''' The day of the SET instruments beside the shares, with no trades in the data: the DRs and
    ''' ETFs of listed_others.txt and the warrants of warrants.txt, each with its row laid out as
    ''' symbols.txt's (Symbol;Secnum;Market;InstrumentType;BoardLot;Prev close).
    ''' </summary>
    Public Function OtherSetDay() As Dictionary(Of String, DayQuote)
        Dim dict As New Dictionary(Of String, DayQuote)
        Dim dictMarket As Dictionary(Of String, String()) = ByFirstField("symbols.txt")
        ' Symbol;Secnum;Market;InstrumentType;BoardLot;Prev;Last;Volume;Value;ShareType;Name
        For Each arr As String() In DataStore.Rows("listed_others.txt")
            dict(arr(0)) = New DayQuote With {.Symbol = arr(0), .Fields = arr, .Prev = Num(arr(5)), .Last = Num(arr(6)), .Volume = Num(arr(7)), .Value = Num(arr(8))}
        Next
        ' Symbol;Underlying;ShareType;Exercise;Ratio;ExpirationDays;Prev;Last;Volume;Value;BoardLot;AvgVal5;Secnum
        For Each arr As String() In DataStore.Rows("warrants.txt")
            Dim arrUnderlying As String() = dictMarket(arr(1))
            dict(arr(0)) = New DayQuote With {.Symbol = arr(0), .Fields = {arr(0), arr(12), arrUnderlying(2), arrUnderlying(3), arr(10), arr(6)},
                                              .Prev = Num(arr(6)), .Last = Num(arr(7)), .Volume = Num(arr(8)), .Value = Num(arr(9))}
        Next
        Return dict
    End Function

    ''' <summary>
    ''' The day so far of an index of the given members on its previous close: after each of the
    ''' members' trades (trades.txt, in time order) the level is the previous close moved as the
    ''' members' summed price (last, or previous close before a trade) against their summed previous
    ''' closes (symbols.txt). Open is the first such level, High and Low the day's extremes, Last the
    ''' latest (0 before the first trade), with the members' volume, value and last trade time.
    ''' </summary>
    Public Function IndexDay(ByVal lstMembers As IEnumerable(Of String), ByVal dblPrev As Double) As DayQuote
        Dim setMembers As New HashSet(Of String)(lstMembers)
        Dim dictPrice As Dictionary(Of String, Double) = DataStore.Rows("symbols.txt").Where(Function(s) setMembers.Contains(s(0))).ToDictionary(Function(s) s(0), Function(s) Num(s(5)))
        Dim dblSumPrev As Double = dictPrice.Values.Sum()
        Dim d As New DayQuote With {.Prev = dblPrev}
        ' Time;Symbol;Price;Volume;Side
        For Each arrTrade As String() In DataStore.Rows("trades.txt").Where(Function(t) setMembers.Contains(t(1))).OrderBy(Function(t) DataStore.Minutes(t(0)))
            dictPrice(arrTrade(1)) = Num(arrTrade(2))
            Dim dblLevel As Double = If(dblSumPrev = 0, dblPrev, dblPrev * dictPrice.Values.Sum() / dblSumPrev)
            If d.Volume = 0 Then d.Open = dblLevel : d.High = dblLevel : d.Low = dblLevel
            d.High = Math.Max(d.High, dblLevel)
            d.Low = Math.Min(d.Low, dblLevel)
            d.Last = dblLevel
            d.Volume += Num(arrTrade(3))
            d.Value += Num(arrTrade(3)) * Num(arrTrade(2))
            d.Time = arrTrade(0)
        Next
        Return d
    End Function

    ''' <summary>The members of an index: the SET or MAI market's symbols (symbols.txt), or those index_members.txt lists (its name in any case, sSET as SSET); none for another name.</summary>
    Public Function IndexMembers(ByVal strKey As String) As List(Of String)
        If strKey = "SET" OrElse strKey = "MAI" Then Return DataStore.Rows("symbols.txt").Where(Function(s) Key(s(2)) = strKey).Select(Function(s) s(0)).ToList()
        Dim arrList As String() = DataStore.Rows("index_members.txt").Find(Function(a) Key(a(0)) = strKey)
        If arrList IsNot Nothing Then Return arrList(1).Split(","c).ToList()
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' indices.txt's rows by symbol (Symbol;Prev;Open;High;Low;Last;Time), those of an index with
    ''' members (SET, MAI and those of index_members.txt) worked out from the members' trades so far on the file's
    ''' Prev (IndexDay): before the first trade the level is the previous close, with no open, high,
    ''' low or time.
    ''' </summary>
    Public Function Indices() As Dictionary(Of String, String())
        Dim dict As Dictionary(Of String, String()) = ByFirstField("indices.txt")
        For Each strKey As String In dict.Keys.ToList()
            Dim lstMembers As List(Of String) = IndexMembers(strKey)
            If lstMembers.Count = 0 Then Continue For
            Dim d As DayQuote = IndexDay(lstMembers, Num(dict(strKey)(1)))
            dict(strKey) = {strKey, dict(strKey)(1), Fmt(d.Open), Fmt(d.High), Fmt(d.Low), Fmt(If(d.Last = 0, d.Prev, d.Last)), d.Time}
        Next
        Return dict
    End Function

    ''' <summary>The rows of a data file by their first field.</summary>
    Public Function ByFirstField(ByVal strFileName As String) As Dictionary(Of String, String())
        Return DataStore.Rows(strFileName).ToDictionary(Function(arr) arr(0))
    End Function

    ''' <summary>A symbol that a client sent, as the data files write it (SETESG, the program's name for the SETTHSI index, mdlMain.strSETTHSIUseName, as SETTHSI).</summary>
    Public Function Key(ByVal strSymbol As String) As String
        Dim strKey As String = strSymbol.Trim().ToUpperInvariant()
        Return If(strKey = "SETESG", "SETTHSI", strKey)
    End Function

    Private Function Summed(ByVal strListFile As String, ByVal intPrevField As Integer, ByVal strTradesFile As String) As Dictionary(Of String, DayQuote)
        Dim dict As New Dictionary(Of String, DayQuote)
        For Each arr As String() In DataStore.Rows(strListFile)
            dict(arr(0)) = New DayQuote With {.Symbol = arr(0), .Fields = arr, .Prev = Num(arr(intPrevField))}
        Next
        ' Time;Symbol;Price;Volume;Side
        For Each arrTrade As String() In DataStore.Rows(strTradesFile).OrderBy(Function(t) DataStore.Minutes(t(0)))
            Dim q As DayQuote = dict(arrTrade(1))
            Dim dblPrice As Double = Num(arrTrade(2)), dblVolume As Double = Num(arrTrade(3))
            If q.Volume = 0 Then q.Open = dblPrice : q.High = dblPrice : q.Low = dblPrice
            q.High = Math.Max(q.High, dblPrice)
            q.Low = Math.Min(q.Low, dblPrice)
            q.Last = dblPrice
            q.Volume += dblVolume
            q.Value += dblVolume * dblPrice
            If arrTrade(4) = "B" Then q.BuyVolume += dblVolume Else q.SellVolume += dblVolume
            q.Time = arrTrade(0)
        Next
        Return dict
    End Function

End Module
