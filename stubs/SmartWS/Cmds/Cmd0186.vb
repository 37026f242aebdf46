' Stands in for: the server's Cmd 0186, the listed companies that have an investor-relations page
' for a customer (069 mdiPortal.GetListedIR; Param: the customer id). Reply: their symbols from
' data/ir_companies.txt, in its order, joined by "|"; a customer with none gets an empty reply.
<Cmd("0186")>
Public Class Cmd0186
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return String.Join("|", DataStore.Rows("ir_companies.txt").Where(Function(r) r(0) = oRequest.Param.Trim()).Select(Function(r) r(1)))
    End Function

End Class
