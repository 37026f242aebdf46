' The market figures that the ranking Cmds compute from the data files: each SET and mai symbol's
' day (Quotes.SetDay: trades.txt, the whole day that the real-time port replays), its five-day
' averages from daily.txt and its per-share figures from financials.txt.
Public Module Market

    Public Class Quote
        Public Symbol, Market, InstrumentType, Industry, Sector As String
        Public BoardLot, Prev, IPO, Open, High, Low, Last, Volume, Value, BuyVolume, SellVolume As Double
        Public AvgVol5, AvgVal5, EPS, BookValue, Dividend As Double
        ''' <summary>Time of the last trade, "" before the first.</summary>
        Public Time As String = ""
        ''' <summary>Calendar days from today to the XD date; -1 when none is announced.</summary>
        Public XDDays As Integer = -1

        ''' <summary>The last price, or the previous close before the first trade.</summary>
        Public ReadOnly Property Price As Double
            Get
                Return If(Last = 0, Prev, Last)
            End Get
        End Property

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

        Public ReadOnly Property Ceiling As Double
            Get
                Return RealtimeFeed.ToTick(Prev * 1.3, False)
            End Get
        End Property

        Public ReadOnly Property Floor As Double
            Get
                Return RealtimeFeed.ToTick(Prev * 0.7, True)
            End Get
        End Property
    End Class

    ''' <summary>Every symbol of symbols.txt, in its order, with the day and the history filled.</summary>
    Public Function Quotes() As List(Of Quote)
        Dim lst As New List(Of Quote)
        Dim dict As New Dictionary(Of String, Quote)
        For Each arr As String() In DataStore.Rows("symbols.txt")
            ' Symbol;Secnum;Market;InstrumentType;BoardLot;Prev close;IPO price;Industry;Sector
            Dim q As New Quote With {.Symbol = arr(0), .Market = arr(2), .InstrumentType = arr(3), .BoardLot = Num(arr(4)),
                                     .Prev = Num(arr(5)), .IPO = Num(arr(6)), .Industry = arr(7), .Sector = arr(8)}
            lst.Add(q)
            dict.Add(q.Symbol, q)
        Next
        For Each d As DayQuote In SetDay().Values
            With dict(d.Symbol)
                .Open = d.Open : .High = d.High : .Low = d.Low : .Last = d.Last : .Volume = d.Volume : .Value = d.Value
                .BuyVolume = d.BuyVolume : .SellVolume = d.SellVolume : .Time = d.Time
            End With
        Next
        For Each arr As String() In DataStore.Rows("daily.txt")
            ' DaysBack;Symbol;Close;Volume;Value
            If CInt(arr(0)) > 5 Then Continue For
            dict(arr(1)).AvgVol5 += Num(arr(3)) / 5
            dict(arr(1)).AvgVal5 += Num(arr(4)) / 5
        Next
        For Each arr As String() In DataStore.Rows("financials.txt")
            ' Symbol;EPS;Book value per share;Dividend per share;XD days
            With dict(arr(0))
                .EPS = Num(arr(1))
                .BookValue = Num(arr(2))
                .Dividend = Num(arr(3))
                If arr(4) <> "" Then .XDDays = CInt(arr(4))
            End With
        Next
        Return lst
    End Function

    ''' <summary>
    ''' The points a price change of a symbol moves its market's index by: the SET or MAI index of
    ''' indices.txt weighs its market's symbols (symbols.txt) by prev close times listed shares
    ''' (set_book.txt). 0 for a symbol of neither market (the foreign board).
    ''' </summary>
    Public Function Impact(ByVal strSymbol As String, ByVal dblChg As Double) As Double
        Dim lstSymbols As List(Of String()) = DataStore.Rows("symbols.txt")
        Dim strMarket As String = lstSymbols.First(Function(s) s(0) = strSymbol)(2)
        If strMarket <> "SET" AndAlso strMarket <> "mai" Then Return 0
        Dim dictBook As Dictionary(Of String, String()) = SmartWS.Quotes.ByFirstField("set_book.txt")
        Dim dblMarketCap As Double = lstSymbols.Where(Function(s) s(2) = strMarket).Sum(Function(s) Num(s(5)) * Num(dictBook(s(0))(1)))
        Return dblChg * Num(dictBook(strSymbol)(1)) * Num(SmartWS.Quotes.ByFirstField("indices.txt")(strMarket.ToUpperInvariant())(1)) / dblMarketCap
    End Function

    ''' <summary>The trading day n weekdays before today (0 = today).</summary>
    Public Function TradingDay(ByVal intDaysBack As Integer) As Date
        Dim dtm As Date = Date.Today
        While intDaysBack > 0 OrElse dtm.DayOfWeek = DayOfWeek.Saturday OrElse dtm.DayOfWeek = DayOfWeek.Sunday
            If dtm.DayOfWeek <> DayOfWeek.Saturday AndAlso dtm.DayOfWeek <> DayOfWeek.Sunday Then intDaysBack -= 1
            dtm = dtm.AddDays(-1)
        End While
        Return dtm
    End Function

    Public Function Num(ByVal str As String) As Double
        Return RealtimeFeed.Num(str)
    End Function

    Public Function Fmt(ByVal dbl As Double, Optional ByVal strFormat As String = "0.00") As String
        Return RealtimeFeed.Fmt(dbl, strFormat)
    End Function

    ''' <summary>A symbol as the clients' EncryptCharacter.Decode reads it back.</summary>
    Public Function Encode(ByVal strSymbol As String) As String
        Return New TorneRel.Libraries.EncryptCharacter.EncryptCharacter().Encode(strSymbol)
    End Function

End Module
