' Stands in for: the server's Cmd 0046, the TFEX instrument classes and markets with their current
' trading-session status, which 048, 050, 058, 059, 024 and 068 read into dictClassId and
' dictMarketId (the same maps that the real-time 3I message updates) and look up in their
' market-status wordings (P1, O1, I, P2, O2, PT, IN, PN, ON ...).
' Reply: "|"-separated rows "C;classId;status;name" and "M;marketId;status;name", in the order of
' data/tfex_classes.txt; each status is the session of the row's schedule in data/tfex_sessions.txt
' that holds the server's time of day.
<Cmd("0046")>
Public Class Cmd0046
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dblNow As Double = Date.Now.TimeOfDay.TotalMinutes
        Dim lstRows As New List(Of String)
        For Each arrClass As String() In DataStore.Rows("tfex_classes.txt")
            ' kind;id;schedule;name
            lstRows.Add(arrClass(0) & ";" & arrClass(1) & ";" & SessionStatus(arrClass(2), dblNow) & ";" & arrClass(3))
        Next
        Return String.Join("|", lstRows)
    End Function

    Public Shared Function SessionStatus(ByVal strSchedule As String, ByVal dblMinutes As Double) As String
        For Each arrSession As String() In DataStore.Rows("tfex_sessions.txt")
            ' schedule;from;to;status (from inclusive, to exclusive)
            If arrSession(0) = strSchedule AndAlso DataStore.Minutes(arrSession(1)) <= dblMinutes AndAlso dblMinutes < DataStore.Minutes(arrSession(2)) Then Return arrSession(3)
        Next
        Throw New InvalidOperationException("tfex_sessions.txt has no session of " & strSchedule & " at " & Date.Now.ToString("HH:mm"))
    End Function

End Class
