Imports System.Web.Script.Serialization

' Stands in for: the server's Cmd 0128, the reminder of a package about to expire (069
' mdiPortal.GetWebServiceReCheckRemindUserExpired; Param: user|package|version). Reply: a JSON
' object with the fields of 069 RemindUserExpiredItem. The reminder is shown (display_notify) in
' the last 30 days of a package the user bought; a user who bought nothing has nothing to renew.
<Cmd("0128")>
Public Class Cmd0128
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strUser As String = Cmd109.User(oRequest)
        Dim oBought As Entitlements = Entitlements.OfUser(strUser)
        Dim intRemain As Integer = CInt(Math.Max(0, Math.Ceiling((oBought.Expiry - Date.Today).TotalDays)))
        Dim bDisplay As Boolean = oBought.Package <> "" AndAlso intRemain <= 30
        Return New JavaScriptSerializer().Serialize(New Dictionary(Of String, Object) From {
            {"display_notify", bDisplay}, {"user_id", strUser}, {"package", oBought.Package}, {"remain_day", intRemain},
            {"fullname", strUser}, {"dear", "Dear"}, {"notify_remain_day", New String() {"30", "7", "1"}},
            {"contents", New Object() {New Dictionary(Of String, Object) From {{"font_bold", True}, {"value", "Your " & oBought.Package & " package ends in " & intRemain & " days."}}}}})
    End Function

End Class
