' Stands in for: the vendor's order books and day statistics. The levels of a symbol's book are
' worked out from its resting orders in data/orderbook.txt and the trades that the feed has sent; the day's open, high, low, last and
' volumes from its trades (data/trades.txt for SET, data/tfex_trades.txt for TFEX).
Public Module OrderBook

    Public Class Level
        Public Price As Double
        Public Volume As Double
    End Class

    Public Class DayStats
        Public Open, High, Low, Last, Volume, Value, BuyVolume, SellVolume, BuyValue, SellValue As Double
        Public Deals As Integer
        Public Time As String = ""

        ''' <summary>A trade of the day at strTime: the volume at the price, worth dblValue, B buyer- or S seller-initiated.</summary>
        Public Sub Add(ByVal dblPrice As Double, ByVal dblVolume As Double, ByVal dblValue As Double, ByVal strSide As String, ByVal strTime As String)
            If Deals = 0 Then Open = dblPrice : High = dblPrice : Low = dblPrice
            High = Math.Max(High, dblPrice)
            Low = Math.Min(Low, dblPrice)
            Last = dblPrice
            Volume += dblVolume
            Value += dblValue
            If strSide = "B" Then
                BuyVolume += dblVolume : BuyValue += dblValue
            Else
                SellVolume += dblVolume : SellValue += dblValue
            End If
            Deals += 1
            Time = strTime
        End Sub
    End Class

    ''' <summary>
    ''' The price levels of one side ("B" bids, "S" offers), orders at one price added up, best
    ''' first, as the trades that the feed has sent have left them (each took its volume from the
    ''' side it hit, Take); always intCount levels, the missing ones at price and volume 0.
    ''' </summary>
    Public Function Levels(ByVal strSymbol As String, ByVal strSide As String, ByVal intCount As Integer) As List(Of Level)
        Dim lst As List(Of Level) = DataStore.Rows("orderbook.txt").
            Where(Function(r) r(0) = strSymbol AndAlso r(1) = strSide).
            GroupBy(Function(r) RealtimeFeed.Num(r(2))).
            Select(Function(g) New Level With {.Price = g.Key, .Volume = g.Sum(Function(r) RealtimeFeed.Num(r(3)))}).ToList()
        lst = If(strSide = "B", lst.OrderByDescending(Function(l) l.Price), lst.OrderBy(Function(l) l.Price)).ToList()
        ' Time;Symbol;Price;Volume;Side: a buyer-initiated trade (B) hits the offers, a seller-initiated one the bids.
        For Each t As String() In DataStore.Rows("trades.txt").Concat(DataStore.Rows("tfex_trades.txt")).Where(Function(r) r(1) = strSymbol AndAlso r(4) <> strSide).OrderBy(Function(r) DataStore.Minutes(r(0)))
            Take(lst, strSide, RealtimeFeed.Num(t(2)), RealtimeFeed.Num(t(3)))
        Next
        lst = lst.Take(intCount).ToList()
        While lst.Count < intCount
            lst.Add(New Level())
        End While
        Return lst
    End Function

    ''' <summary>
    ''' A trade's volume taken from the levels it reached (offers at or below its price, bids at or
    ''' above), best first; False when it reached none.
    ''' </summary>
    Public Function Take(ByVal lstLevels As List(Of Level), ByVal strSide As String, ByVal dblPrice As Double, ByVal dblVolume As Double) As Boolean
        Dim bTaken As Boolean = False
        While dblVolume > 0 AndAlso lstLevels.Count > 0 AndAlso If(strSide = "S", lstLevels(0).Price <= dblPrice, lstLevels(0).Price >= dblPrice)
            Dim dblTaken As Double = Math.Min(dblVolume, lstLevels(0).Volume)
            lstLevels(0).Volume -= dblTaken
            dblVolume -= dblTaken
            bTaken = True
            If lstLevels(0).Volume <= 0 Then lstLevels.RemoveAt(0)
        End While
        Return bTaken
    End Function

    ''' <summary>The day of a symbol from the trades file (trades.txt or tfex_trades.txt).</summary>
    Public Function Day(ByVal strTradesFile As String, ByVal strSymbol As String) As DayStats
        Dim d As New DayStats
        For Each t As String() In DataStore.Rows(strTradesFile).Where(Function(r) r(1) = strSymbol).OrderBy(Function(r) DataStore.Minutes(r(0)))
            Dim dblPrice As Double = RealtimeFeed.Num(t(2)), dblVolume As Double = RealtimeFeed.Num(t(3))
            d.Add(dblPrice, dblVolume, dblPrice * dblVolume, t(4), t(0))
        Next
        Return d
    End Function

    ''' <summary>The row of a data file whose first field is strKey; Nothing when there is none.</summary>
    Public Function Row(ByVal strFileName As String, ByVal strKey As String) As String()
        Return DataStore.Rows(strFileName).FirstOrDefault(Function(r) r(0) = strKey)
    End Function

    ''' <summary>The session status of a TFEX class (tfex_classes.txt) at the server's time of day.</summary>
    Public Function ClassStatus(ByVal strClassId As String) As String
        Dim arrClass As String() = DataStore.Rows("tfex_classes.txt").First(Function(r) r(0) = "C" AndAlso r(1) = strClassId)
        Return Cmd0046.SessionStatus(arrClass(2), Date.Now.TimeOfDay.TotalMinutes)
    End Function

    ''' <summary>
    ''' The last trading day of a TFEX futures series named underlying, month code, two-digit year
    ''' ("S50Z26"): the last weekday of the contract month.
    ''' </summary>
    Public Function Expiry(ByVal strSeries As String) As Date
        Dim strMonthYear As String = strSeries.Substring(strSeries.Length - 3)
        Dim dtm As Date = New Date(2000 + CInt(strMonthYear.Substring(1)), "FGHJKMNQUVXZ".IndexOf(strMonthYear(0)) + 1, 1).AddMonths(1).AddDays(-1)
        While dtm.DayOfWeek = DayOfWeek.Saturday OrElse dtm.DayOfWeek = DayOfWeek.Sunday
            dtm = dtm.AddDays(-1)
        End While
        Return dtm
    End Function

End Module
