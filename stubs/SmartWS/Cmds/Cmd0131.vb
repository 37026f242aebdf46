Imports TorneRel.Libraries.Compression

' Stands in for: the server's Cmd #0131, the scanner fields renamed since a date, with which
' 063 wcTotalScan brings saved conditions up to date. Param: the date, yyyy-MM-dd.
' Reply, packed with CompressString under the caller's key: "old;old|new;new", the renames of
' data/scan_renames.txt made on or after the date, in the file's order (empty when none).
<Cmd("#0131")>
Public Class Cmd0131
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstRows As List(Of String()) = DataStore.Rows("scan_renames.txt").Where(Function(r) String.CompareOrdinal(r(0), oRequest.Param.Trim()) >= 0).ToList()
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = If(lstRows.Count = 0, "", String.Join(";", lstRows.Select(Function(r) r(1))) & "|" & String.Join(";", lstRows.Select(Function(r) r(2))))
        Return oCompress.Compressed
    End Function

End Class
