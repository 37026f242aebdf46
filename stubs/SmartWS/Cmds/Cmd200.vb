Imports System.Globalization

' Stands in for: the server's Cmd 200, the server's current date and time, which 011 wcNewsBCS
' (InitialBCS) reads and compares with CDate. Reply: "yyyy-MM-dd HH:mm:ss" of this machine's clock.
<Cmd("200")>
Public Class Cmd200
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Return Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

End Class
