' Stands in for: the server's Cmd 1011, the list of services that 069 mdiPortal shows in its Services
' menu. Reply: "|"-separated "name;page" records from data/portal_services.txt.
<Cmd("1011")>
Public Class Cmd1011
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return String.Join("|", DataStore.Rows("portal_services.txt").Select(Function(arr) String.Join(";", arr)))
    End Function

End Class
