Imports Newtonsoft.Json.Linq

' Stands in for: the template server's Cmd NEW_TEMPLATE_0037 (the template web service), the
' user's chart templates of the graph toolbar (069 mdiPortal.SetChartTemplateToCombo; the toolbar's
' Add saves the graph with its template, Cmd 0034). Param: Base64 of the UTF-8 JSON {user_id}. The
' chart templates are the graph windows (FeatureTypeId Graph) of the user's templates kept with
' Cmd 0034, each named after its template ("name 2", ... for a template's further graphs). Reply:
' JSON {data: [{name, value}], status, start_timestamp, end_timestamp, msg}, value the window's
' XML packed as 056 mdlGlobal.UnCompressDataTemplateServer reads it.
<Cmd("NEW_TEMPLATE_0037")>
Public Class CmdNEW_TEMPLATE_0037
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strStart As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss")
        Dim strUser As String = CStr(JObject.Parse(Text.Encoding.UTF8.GetString(Convert.FromBase64String(oRequest.Param)))("user_id"))
        Dim arrKept As String()()
        SyncLock Cmd0034.Templates
            arrKept = Cmd0034.Templates.Where(Function(t) t(1) = Cmd0034.UserTemplateType AndAlso t(2).ToLower = strUser.ToLower).ToArray()
        End SyncLock
        Dim oData As New JArray
        For Each arrTemplate As String() In arrKept
            Dim strXml As String = CmdNEW_TEMPLATE_0002.Unpacked(arrTemplate)
            Dim lstGraphs = XDocument.Parse(strXml).Descendants("ModuleController").Where(Function(w) CStr(w.Element("FeatureTypeId")) = "Graph").ToList()
            For i As Integer = 0 To lstGraphs.Count - 1
                oData.Add(New JObject From {{"name", CmdNEW_TEMPLATE_0002.Decode(arrTemplate(3)) & If(i = 0, "", " " & (i + 1))},
                    {"value", CmdNEW_TEMPLATE_0002.Packed(lstGraphs(i).ToString())}})
            Next
        Next
        Return New JObject From {{"data", oData}, {"status", True}, {"start_timestamp", strStart}, {"end_timestamp", Date.Now.ToString("yyyy-MM-dd HH:mm:ss")}, {"msg", ""}}.ToString(Newtonsoft.Json.Formatting.None)
    End Function

End Class
