' Stands in for: the server's Cmd 0077, the past trading days that 019 wcRanking steps through
' (GetPrevProcess/GetNextProcess). Reply: an empty day first, today (019 sends it as "", so Cmd
' 012 ranks today's trades, and takes live lines only there), then the days of data/history.txt
' that follow another trading day (at most four calendar days before; the sparse month-ends are
' left out), latest first, as yyyy-MM-dd separated by ";".
<Cmd("0077")>
Public Class Cmd0077
    Inherits HistoryCmd
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstDays As List(Of Date) = TradingDays()
        Dim lstPast As New List(Of String) From {""}
        For i As Integer = 0 To lstDays.Count - 2
            If (lstDays(i) - lstDays(i + 1)).TotalDays > 4 Then Exit For
            lstPast.Add(DayText(lstDays(i)))
        Next
        Return String.Join(";", lstPast)
    End Function

End Class
