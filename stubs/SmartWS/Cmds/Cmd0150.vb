' Stands in for: the server's Cmd 0150, the descriptions of the SET order-book states and status
' flags that 058 wcThreeBBO shows ("[ Open 1 ]"), from data/set_status.txt.
' Reply: JSON {"status":true,"msg":"success","data_market_status":{code:text,...},
' "data_flag":{code:text,...}}, as 058 clsMarketStatusResult reads it.
<Cmd("0150")>
Public Class Cmd0150
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstRows As List(Of String()) = DataStore.Rows("set_status.txt")
        Return "{""status"":true,""msg"":""success"",""data_market_status"":" & JsonObject(lstRows, "S") &
            ",""data_flag"":" & JsonObject(lstRows, "F") & "}"
    End Function

    Private Function JsonObject(ByVal lstRows As List(Of String()), ByVal strKind As String) As String
        Return "{" & String.Join(",", lstRows.Where(Function(r) r(0) = strKind).Select(Function(r) JsonText(r(1)) & ":" & JsonText(r(2)))) & "}"
    End Function

    Private Function JsonText(ByVal str As String) As String
        Return """" & str.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

End Class
