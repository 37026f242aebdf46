Imports TorneRel.Libraries.Compression

' Stands in for: the server's Cmd 0126, the settings of the user's group (069
' mdiPortal.GetWsGroupConfigAuthen; Param: user). Reply, packed with CompressString under the
' caller's key: records "name;value" (each encoded with 071) joined by "|", the user's rows of
' data/group_settings.txt; a user not named there belongs to no group, and the packed text is empty.
<Cmd("0126")>
Public Class Cmd0126
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = String.Join("|", DataStore.Rows("group_settings.txt").Where(Function(r) r(0) = oRequest.Param).Select(Function(r) Market.Encode(r(1)) & ";" & Market.Encode(r(2))))
        Return oCompress.Compressed
    End Function

End Class
