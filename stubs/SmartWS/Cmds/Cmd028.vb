Imports System.Globalization

' Stands in for: the server's Cmd 028, the trading days that 066 wcCompareAVGVol pages through.
' Reply: today and the four trading days before it, newest first, "yyyy-MM-dd" separated by "|".
<Cmd("028")>
Public Class Cmd028
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return String.Join("|", Enumerable.Range(0, 5).Select(Function(n) Market.TradingDay(n).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)))
    End Function

End Class
