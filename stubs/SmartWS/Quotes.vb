Imports System.Globalization

' Stands in for: the vendor's quote store, the day so far of each SET and mai symbol and each TFEX
' series, from which Cmds 004, 014, 019 and 038 and Market.Quotes answer. A day is summed from
' all of its trades in data/trades.txt (TFEX: data/tfex_trades.txt) on the previous close or
' settlement in symbols.txt (tfex_series.txt); volumes are in shares or contracts, values in baht
' of price.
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

    ''' <summary>The rows of a data file by their first field.</summary>
    Public Function ByFirstField(ByVal strFileName As String) As Dictionary(Of String, String())
        Return DataStore.Rows(strFileName).ToDictionary(Function(arr) arr(0))
    End Function

    ''' <summary>A symbol that a client sent, as the data files write it.</summary>
    Public Function Key(ByVal strSymbol As String) As String
        Return strSymbol.Trim().ToUpperInvariant()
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
