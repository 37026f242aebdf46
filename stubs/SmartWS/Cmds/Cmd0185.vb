' Stands in for: the server's daily closes of the symbols of a group, which 057 wcTechnicalAnalysis
' computes its indicator columns from. Request: the group name (SET, mai, SET50, SET100 or a sector
' or industry name). Computed from closes.txt (the last 120 weekdays) and daily.txt (the value
' traded on the day before today). Reply: one record per member, "|"-separated:
' "symbol;previous day's value (baht);close,close,..." oldest first. An unknown group gets an
' empty reply.
<Cmd("0185")>
Public Class Cmd0185
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lst As New List(Of String)
        For Each strSymbol As String In Members(If(oRequest.Param, ""))
            Dim arrCloses As Double() = DailyHistory.Closes(strSymbol)
            If arrCloses Is Nothing Then Continue For
            Dim arrDay1 As String() = DataStore.Rows("daily.txt").Find(Function(r) r(0) = "1" AndAlso r(1) = strSymbol)
            lst.Add(strSymbol & ";" & If(arrDay1 Is Nothing, "0", arrDay1(4)) & ";" & String.Join(",", arrCloses.Select(Function(c) Fmt(c))))
        Next
        Return String.Join("|", lst)
    End Function

End Class
