Imports System.Globalization
Imports System.Web.Script.Serialization

' Stands in for: the server's Cmd TRADE_LINE_0005, the trade-line order status wordings that 011
' wcNewsBCS builds its order notices from. Reply: JSON {"msg","data":[{"status_code","cmd",
' "description"}],"status","timestamp"} from data/tradeline_status.txt.
<Cmd("TRADE_LINE_0005")>
Public Class CmdTRADE_LINE_0005
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstData = DataStore.Rows("tradeline_status.txt").Select(Function(arr) New Dictionary(Of String, Object) From {{"status_code", arr(0)}, {"cmd", arr(1)}, {"description", arr(2)}}).ToList()
        Dim dictResult As New Dictionary(Of String, Object) From {{"msg", "success"}, {"data", lstData}, {"status", True},
                                                                  {"timestamp", Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)}}
        Return New JavaScriptSerializer().Serialize(dictResult)
    End Function

End Class
