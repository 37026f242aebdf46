' Stands in for: the server's Cmd 049, the TFEX portfolio defaults that 046 wcPortfolioTFEX
' starts from. Reply: "vat;initialMargin;maintenanceMargin|from;to;commission#..." from
' data/tfex_commission.txt.
<Cmd("049")>
Public Class Cmd049
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strHead As String = ""
        Dim lstTiers As New List(Of String)
        For Each arr As String() In DataStore.Rows("tfex_commission.txt")
            If arr(0) = "V" Then strHead = arr(1) & ";" & arr(2) & ";" & arr(3)
            If arr(0) = "T" Then lstTiers.Add(arr(1) & ";" & arr(2) & ";" & arr(3))
        Next
        Return strHead & "|" & String.Join("#", lstTiers)
    End Function

End Class
