' Stands in for: the server's session stamp Cmds (069 mdiPortal.CheckStampSession): 0036 user (no
' web session: the stamp page gave it one), 0043 user|session|MAC (is this the user's current
' session?), 0122 and 0123 user|takeover (this session takes the user's over). Reply: OK, or
' TAKEOVER when another sign-in has taken the user's session since.
<Cmd("0036"), Cmd("0043"), Cmd("0122"), Cmd("0123")>
Public Class Cmd0036
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arr As String() = If(oRequest.Param, "").Split("|"c)
        Select Case oRequest.Cmd
            Case "0043"
                If arr.Length < 2 OrElse Not Sessions.Holds(arr(0), arr(1)) Then Return "TAKEOVER"
            Case "0122", "0123"
                If arr.Length > 1 Then Sessions.Take(arr(0), arr(1))
        End Select
        Return "OK"
    End Function

End Class
