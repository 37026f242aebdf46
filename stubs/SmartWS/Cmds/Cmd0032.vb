' Stands in for: the server's Cmd 0032, the templates kept there (Cmd 0034) that 069 lists in the
' template dialog's User, Broker, Special and System tabs (mdiPortal.GetTemplateServer).
' Param "CustomerID|UserID|limit". Reply "permissions#templates": the permissions are
' "UserID;Name;limit" entries joined by "|", one for each of the distribution rights
' (SM_DISTRIBUTE_BROKER_TEMPLATE, SM_DISTRIBUTE_SPECIAL_TEMPLATE, SM_DISTRIBUTE_SYSTEM_TEMPLATE)
' that the user bought; the templates, joined by "|", are the user's own (type 4) and every
' user's of the other types, each
' "TypeID;TemplateID;Name;Value;Desc;Hotkey;TimeStamp;UserID;CustomerID" as 0034 got them.
<Cmd("0032")>
Public Class Cmd0032
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam() As String = oRequest.Param.Split("|"c)
        Dim strUser As String = If(arrParam.Length > 1, arrParam(1), oRequest.Key)
        Dim lstRights As New List(Of String)
        For Each strRight As String In {"SM_DISTRIBUTE_BROKER_TEMPLATE", "SM_DISTRIBUTE_SPECIAL_TEMPLATE", "SM_DISTRIBUTE_SYSTEM_TEMPLATE"}
            If oRequest.UserEntitlements.Features.Contains(strRight) Then lstRights.Add(strUser & ";" & strRight & ";" & arrParam.Last)
        Next
        Dim lstTemplates As New List(Of String)
        SyncLock Cmd0034.Templates
            For Each t As String() In Cmd0034.Templates
                If t(1) = Cmd0034.UserTemplateType AndAlso t(2).ToLower <> strUser.ToLower Then Continue For
                lstTemplates.Add(String.Join(";", t(1), Cmd0034.Templates.IndexOf(t) + 1, t(3), t(4), t(5), t(6), t(7), t(2), t(0)))
            Next
        End SyncLock
        Return String.Join("|", lstRights) & "#" & String.Join("|", lstTemplates)
    End Function

End Class
