Imports TorneRel.Libraries.Compression

' Stands in for: the server's Cmd 0126, the settings of the user's group (069
' mdiPortal.GetWsGroupConfigAuthen; Param: user). Reply, packed with CompressString under the
' caller's key: records "name;value" joined by "|", the user's rows of data/group_settings.txt
' (the client's Decode unescapes "&59"-style escapes, which these hold none of); a user not named
' there belongs to no group, and the packed text is empty.
<Cmd("0126")>
Public Class Cmd0126
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = String.Join("|", DataStore.Rows("group_settings.txt").Where(Function(r) r(0) = oRequest.Param).Select(Function(r) r(1) & ";" & r(2)))
        Return oCompress.Compressed
    End Function

End Class
