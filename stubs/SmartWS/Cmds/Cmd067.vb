' Stands in for: the server's Cmd 067, the broker news services that 011 wcNewsBCS names its rows by.
' Reply: "|"-separated records "key;lang;name" from data/broker_services.txt.
<Cmd("067")>
Public Class Cmd067
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return String.Join("|", DataStore.Rows("broker_services.txt").Select(Function(arr) String.Join(";", arr)))
    End Function

End Class
