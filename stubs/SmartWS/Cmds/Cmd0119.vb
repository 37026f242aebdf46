' Stands in for: the server's Cmd 0119, the log of the news stories that users open, which 069
' mdiPortal.OpenNewsDetail sends when the News permission TEXT_KEEP_LOG is "Y" (it reads no reply).
' Param: "NewsID|UserID|source|1". Reply: how many times the story has been opened since the server
' started, this one included.
<Cmd("0119")>
Public Class Cmd0119
    Implements ICmd

    Private Shared ReadOnly dictReads As New Dictionary(Of String, Integer)

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strNewsID As String = oRequest.Param.Split("|"c)(0)
        SyncLock dictReads
            Dim intReads As Integer = 0
            dictReads.TryGetValue(strNewsID, intReads)
            dictReads(strNewsID) = intReads + 1
            Return CStr(intReads + 1)
        End SyncLock
    End Function

End Class
