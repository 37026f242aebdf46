Imports System.Globalization
Imports System.Web.Script.Serialization
Imports TorneRel.Libraries.Compression

' Stands in for: the server's Cmd TRADE_LINE_0009, which records that a user accepted the trade-line
' order terms (006 ucTradeLineOrder.SaveUserAcceptTermsAndConditions). Param: "userId|appVersion".
' The acceptance is kept in memory (Accepted). Reply: JSON {"msg","data","status","timestamp"},
' data being "userId|appVersion", packed with CompressString under the caller's key (the user id);
' a param without a user id answers status false.
<Cmd("TRADE_LINE_0009")>
Public Class CmdTRADE_LINE_0009
    Implements ICmd

    ''' <summary>The application version each user accepted the terms with.</summary>
    Public Shared ReadOnly Accepted As New Concurrent.ConcurrentDictionary(Of String, String)

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim bStatus As Boolean = arrParam(0).Trim() <> "" AndAlso arrParam.Length > 1
        If bStatus Then Accepted(arrParam(0)) = arrParam(1)
        Dim dictResult As New Dictionary(Of String, Object) From {{"msg", If(bStatus, "success", "no user")}, {"data", oRequest.Param}, {"status", bStatus},
                                                                  {"timestamp", Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)}}
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = oRequest.Key}
        oCompress.UnCompressed = New JavaScriptSerializer().Serialize(dictResult)
        Return oCompress.Compressed
    End Function

End Class
