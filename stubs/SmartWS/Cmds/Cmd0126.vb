Imports TorneRel.Libraries.Compression

' Stands in for: the server's Cmd 0126, the settings of the user's group (069
' mdiPortal.GetWsGroupConfigAuthen; Param: user). Reply, packed with CompressString under the
' caller's key: records "name;value" (each encoded with 071) joined by "|". The stand-in's users
' belong to no group, so the packed text is empty.
<Cmd("0126")>
Public Class Cmd0126
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = ""
        Return oCompress.Compressed
    End Function

End Class
