Imports TorneRel.Libraries.Compression

' Stands in for: the server's Cmd #0129, the scanner's settings, fields and preset criteria that
' 063 wcTotalScan loads at start (Param: "user id|program version", which every user gets alike).
' Reply, packed with CompressString under the caller's key: records joined by "|", fields by ";":
' the records of data/scan_fields.txt as they stand (a group name's "group;full name" with its ";"
' written "&59", the client's escape), then one per preset of data/scan_criteria.txt,
' "@No;No#Name#Default#Conditions#SymbolType;;;" with "|" and ";" escaped as "&166" and "&59".
<Cmd("#0129")>
Public Class Cmd0129
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstRecords As New List(Of String)
        For Each arr As String() In DataStore.Rows("scan_fields.txt")
            If arr(0).StartsWith("INDICATOR_GROUP_NAME_") Then
                lstRecords.Add(arr(0) & ";" & String.Join("&59", arr.Skip(1)))
            Else
                lstRecords.Add(String.Join(";", arr))
            End If
        Next
        For Each arr As String() In DataStore.Rows("scan_criteria.txt")
            ' No;Name;Default;SymbolType;Conditions (the rest, ";"-separated)
            Dim strCriteria As String = String.Join("#", arr(0), arr(1), arr(2), String.Join(";", arr.Skip(4)), arr(3) & ";;;")
            lstRecords.Add("@" & arr(0) & ";" & strCriteria.Replace("|", "&166").Replace(";", "&59"))
        Next
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = String.Join("|", lstRecords)
        Return oCompress.Compressed
    End Function

End Class
