' Stands in for: the server's Cmd 0018, the TFEX interest-rate and currency series, which the
' program (mdlFunctions GetTFEXInterestRateSymbol, ListOfTFEXInterest) hands to the windows that
' show those series' prices with four decimals (031 Trade Log, 018 Block Trade, 048, 056 ...).
' Reply: the series of data/tfex_series.txt in the currency market (TXC), each followed by ";".
<Cmd("0018")>
Public Class Cmd0018
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        ' Series;ClassId;MarketId;...
        Return String.Concat(DataStore.Rows("tfex_series.txt").Where(Function(a) a(2) = "TXC").Select(Function(a) a(0) & ";"))
    End Function

End Class
