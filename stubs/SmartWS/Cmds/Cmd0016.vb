' Stands in for: the server's Cmd 0016, the e-mail alert flag of a user, which 069 frmAlertSetting
' reads when it opens (Param "UserID|2"; the reply "Y" or "N" ticks its e-mail box). The flag is the
' one Cmd 0017 last saved for the user ("N" until then).
<Cmd("0016")>
Public Class Cmd0016
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return Cmd0017.EmailFlag(oRequest.Param.Split("|"c)(0))
    End Function

End Class
