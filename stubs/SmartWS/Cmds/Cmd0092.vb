' Stands in for: the server's Cmd 0092, the texts that explain the scanner's fields in 063's
' condition dialog (Param: empty). Reply: "name;text|name;text", the rows of data/scan_info.txt.
<Cmd("0092")>
Public Class Cmd0092
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return String.Join("|", DataStore.Rows("scan_info.txt").Select(Function(r) r(0) & ";" & String.Join(";", r.Skip(1))))
    End Function

End Class
