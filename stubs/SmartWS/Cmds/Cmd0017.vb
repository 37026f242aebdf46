' Stands in for: the server's Cmd 0017, which saves the e-mail alert flag of a user when 069
' frmAlertSetting applies its e-mail settings (Param "UserID|Y" or "UserID|N"). Reply: "Y" once saved.
<Cmd("0017")>
Public Class Cmd0017
    Implements ICmd

    Private Shared ReadOnly dictEmailFlags As New Dictionary(Of String, String)

    Public Shared Function EmailFlag(ByVal strUserID As String) As String
        SyncLock dictEmailFlags
            Dim strFlag As String = "N"
            dictEmailFlags.TryGetValue(strUserID, strFlag)
            Return If(strFlag, "N")
        End SyncLock
    End Function

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arr() As String = oRequest.Param.Split("|"c)
        SyncLock dictEmailFlags
            dictEmailFlags(arr(0)) = If(arr.Length > 1 AndAlso arr(1) = "Y", "Y", "N")
        End SyncLock
        Return "Y"
    End Function

End Class
