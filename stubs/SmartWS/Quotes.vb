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
