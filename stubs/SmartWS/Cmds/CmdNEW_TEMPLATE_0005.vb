Imports Newtonsoft.Json.Linq

' Stands in for: the template server's Cmd NEW_TEMPLATE_0005 (the template web service), the reset
' of a template to the server's standard one (069 TemplateCollection.ResetTemplateNew, the template
' bar's Reset item). Param: JSON {user_id, template_name, broker_id, type}. The user's own copy of
' the template kept with Cmd 0034 is dropped, so that NEW_TEMPLATE_0002 gives the standard one
' (data/Templates/<name>.xml) again. Reply: JSON {msg, status, timestamp}, status false with
' "Template data is not found !" when there is no standard template of that name (the program
' reads no reply).
<Cmd("NEW_TEMPLATE_0005")>
Public Class CmdNEW_TEMPLATE_0005
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oParam As JObject = JObject.Parse(oRequest.Param)
        Dim strName As String = CStr(oParam("template_name"))
        SyncLock Cmd0034.Templates
            Cmd0034.Templates.Remove(CmdNEW_TEMPLATE_0002.UserTemplate(CStr(oParam("user_id")), strName))
        End SyncLock
        Dim bStandard As Boolean = IO.File.Exists(CmdNEW_TEMPLATE_0002.StandardFile(strName))
        Return New JObject From {{"msg", If(bStandard, "", "Template data is not found !")}, {"status", bStandard},
            {"timestamp", Date.Now.ToString("yyyy-MM-dd HH:mm:ss")}}.ToString(Newtonsoft.Json.Formatting.None)
    End Function

End Class
