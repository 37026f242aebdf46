' Stands in for: the server's Cmd 1000, the probe that 069 mdiPortal.CheckingConfigProxy sends to
' learn whether the web service can be reached without a proxy. Any reply will do: "OK".
<Cmd("1000")>
Public Class Cmd1000
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return "OK"
    End Function

End Class
