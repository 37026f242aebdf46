' Stands in for: the server's Cmd 075, the memo presets that 004 AlertSettingsControl offers for a
' rule. Reply: the presets of data/alert_memos.txt joined by ";".
<Cmd("075")>
Public Class Cmd075
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return String.Join(";", DataStore.Rows("alert_memos.txt").Select(Function(arr) arr(0)))
    End Function

End Class
