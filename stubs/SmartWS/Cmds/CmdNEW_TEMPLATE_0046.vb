Imports Newtonsoft.Json.Linq

' Stands in for: the template server's Cmd NEW_TEMPLATE_0046 (the template web service), the data
' of a batch of the user's templates for the export dialog (069 frmExportFileF). Param: JSON
' {user_id, package, template_list: [{template_name, type}]}. Each template is found as
' NEW_TEMPLATE_0002 finds it (the user's kept one, else data/Templates/<name>.xml); one that is
' neither is left out. Reply: JSON {msg, data: [{template_name, dTemplate, bCustomizable}], status,
' timestamp}, dTemplate packed as 056 mdlGlobal.UnCompressDataTemplateServer reads it; status false
' with "Template data is not found !" when none is found.
<Cmd("NEW_TEMPLATE_0046")>
Public Class CmdNEW_TEMPLATE_0046
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oParam As JObject = JObject.Parse(oRequest.Param)
        Dim oData As New JArray
        For Each oItem As JObject In oParam("template_list")
            Dim bKept As Boolean
            Dim strTemplate As String = CmdNEW_TEMPLATE_0002.TemplateData(CStr(oParam("user_id")), CStr(oItem("template_name")), bKept)
            If strTemplate IsNot Nothing Then oData.Add(New JObject From {{"template_name", oItem("template_name")}, {"dTemplate", strTemplate}, {"bCustomizable", bKept}})
        Next
        Return New JObject From {{"msg", If(oData.Count = 0, "Template data is not found !", "")}, {"data", oData}, {"status", oData.Count > 0},
            {"timestamp", Date.Now.ToString("yyyy-MM-dd HH:mm:ss")}}.ToString(Newtonsoft.Json.Formatting.None)
    End Function

End Class
