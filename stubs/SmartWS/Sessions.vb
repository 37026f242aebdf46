' Stands in for: the vendor's record of each user's signed-in session. A user holds one session at
' a time: the latest that was opened (the stamp page) or taken over (Cmds 0122, 0123).
Public Module Sessions

    Private ReadOnly dictSessions As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Function NewSession(ByVal strUser As String) As String
        Dim strSession As String = Guid.NewGuid().ToString("N")
        Take(strUser, strSession)
        Return strSession
    End Function

    Public Sub Take(ByVal strUser As String, ByVal strSession As String)
        SyncLock dictSessions
            dictSessions(strUser) = strSession
        End SyncLock
    End Sub

    ''' <summary>True when the session is the user's current one; the first session a user shows becomes it.</summary>
    Public Function Holds(ByVal strUser As String, ByVal strSession As String) As Boolean
        SyncLock dictSessions
            If Not dictSessions.ContainsKey(strUser) Then dictSessions(strUser) = strSession
            Return dictSessions(strUser) = strSession
        End SyncLock
    End Function

End Module
