' Stands in for: the server's Cmd 0112, the special symbol groups that 063 wcTotalScan offers as
' favourites (Param: empty). Reply: "group;code|group;code", the rows of data/scan_groups.txt.
<Cmd("0112")>
Public Class Cmd0112
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return String.Join("|", DataStore.Rows("scan_groups.txt").Select(Function(r) r(0) & ";" & r(1)))
    End Function

End Class
