' Stands in for: the server's Cmd 0022, the TFEX instrument types that 069 mdiPortal.CreateTTfex
' lists as the branches of the TFEX part of the symbol tree (View > Symbol). Reply: the classes of
' data/tfex_classes.txt (kind C), "name,type id" joined by ";", the type id being the class less
' "TX" as Cmd 0127's SYMBOL_TFEX gives it to each series.
<Cmd("0022")>
Public Class Cmd0022
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return String.Join(";", DataStore.Rows("tfex_classes.txt").Where(Function(r) r(0) = "C").Select(Function(r) r(3) & "," & r(1).Substring(2)))
    End Function

End Class
