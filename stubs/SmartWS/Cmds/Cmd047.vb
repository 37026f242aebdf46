Imports System.Globalization

' Stands in for: the server's Cmd 047, the quotes of TFEX series that 046 wcPortfolioTFEX values
' positions with. Param: one series or "S1;S2;...". Reply: one record a series, in the order
' asked, joined by "|": "last;change;multiplier;ceiling;floor" from data/tfex_series.txt and the
' day's trades (Quotes.TfexDay), in the settlement's decimals; before its first trade the last
' price is the prior settlement (change 0); futures may move 30% from it, options have no limit ("$"). An unknown series gets an
' empty record.
<Cmd("047")>
Public Class Cmd047
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstRecords As New List(Of String)
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.TfexDay()
        For Each strSymbol As String In oRequest.Param.Split(";"c)
            ' Series;ClassId;MarketId;Underlying;Multiplier;Prev settlement
            Dim arr As String() = DataStore.Rows("tfex_series.txt").Find(Function(a) String.Equals(a(0), strSymbol.Trim(), StringComparison.OrdinalIgnoreCase))
            If arr Is Nothing Then
                lstRecords.Add("")
            Else
                Dim dblPrev As Double = Double.Parse(arr(5), CultureInfo.InvariantCulture)
                Dim bOption As Boolean = arr(1).EndsWith("O")
                ' The last price and change in the settlement's decimals, as the window shows them.
                Dim q As DayQuote = dictDay(arr(0))
                lstRecords.Add(LastPrice(arr(5), q) & ";" & InDecimalsOf(arr(5), q.Chg) & ";" & arr(4) & ";" &
                    If(bOption, "$", Price(dblPrev * 1.3)) & ";" & If(bOption, "$", Price(dblPrev * 0.7)))
            End If
        Next
        Return String.Join("|", lstRecords)
    End Function

    ''' <summary>The series' last price in its prior settlement's decimals; the settlement before its first trade.</summary>
    Friend Shared Function LastPrice(ByVal strSettlement As String, ByVal q As DayQuote) As String
        Return If(q.Last = 0, strSettlement, InDecimalsOf(strSettlement, q.Last))
    End Function

    ''' <summary>A value in as many decimals as the prior settlement has.</summary>
    Private Shared Function InDecimalsOf(ByVal strSettlement As String, ByVal dbl As Double) As String
        Return dbl.ToString("0." & New String("0"c, strSettlement.Length - strSettlement.IndexOf("."c) - 1), CultureInfo.InvariantCulture)
    End Function

    Private Function Price(ByVal dbl As Double) As String
        Return Math.Round(dbl, 2).ToString("0.00", CultureInfo.InvariantCulture)
    End Function

End Class
