Imports Newtonsoft.Json.Linq
Imports TorneRel.Libraries.Compression

' Stands in for: the template server's Cmd NEW_TEMPLATE_0002 (the template web service), the data
' of a template that 069 opens (mdiPortal.GetTemplateDataInfoByName). Param: JSON {template_name,
' type, user_id, package, version}. The template is the user's own kept with Cmd 0034 (its value
' unpacked with the key of the config page and decoded as the program encodes it), else the file
' data/Templates/<name>.xml. Reply: JSON {msg, data: {bCustomizable, dTemplate, Type}, status,
' timestamp}, dTemplate packed as 056 mdlGlobal.UnCompressDataTemplateServer reads it; status false
' with "Template data is not found !" when there is neither.
<Cmd("NEW_TEMPLATE_0002")>
Public Class CmdNEW_TEMPLATE_0002
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oParam As JObject = JObject.Parse(oRequest.Param)
        Dim bKept As Boolean
        Dim strTemplate As String = TemplateData(CStr(oParam("user_id")), CStr(oParam("template_name")), bKept)
        Dim oReply As New JObject From {{"msg", If(strTemplate Is Nothing, "Template data is not found !", "")}, {"status", strTemplate IsNot Nothing}, {"timestamp", Date.Now.ToString("yyyy-MM-dd HH:mm:ss")}}
        If strTemplate IsNot Nothing Then
            oReply("data") = New JObject From {{"bCustomizable", bKept}, {"Type", oParam("type")}, {"dTemplate", strTemplate}}
        End If
        Return oReply.ToString(Newtonsoft.Json.Formatting.None)
    End Function

    ''' <summary>
    ''' The template of the user (kept with Cmd 0034, bKept True) or the file of the data, packed as
    ''' the program unpacks dTemplate; Nothing when there is neither.
    ''' </summary>
    Public Shared Function TemplateData(ByVal strUser As String, ByVal strName As String, ByRef bKept As Boolean) As String
        Dim strTemplate As String = Nothing
        Dim arrKept() As String
        SyncLock Cmd0034.Templates
            arrKept = UserTemplate(strUser, strName)
        End SyncLock
        bKept = arrKept IsNot Nothing
        If bKept Then
            strTemplate = Unpacked(arrKept)
        ElseIf IO.File.Exists(StandardFile(strName)) Then
            strTemplate = IO.File.ReadAllText(StandardFile(strName))
        End If
        If strTemplate Is Nothing Then Return Nothing
        Return Packed(strTemplate)
    End Function

    ''' <summary>The user's own template of that name kept with Cmd 0034, or Nothing (the caller holds Cmd0034.Templates).</summary>
    Public Shared Function UserTemplate(ByVal strUser As String, ByVal strName As String) As String()
        Return Cmd0034.Find({"", Cmd0034.UserTemplateType, strUser, Encode(strName)})
    End Function

    ''' <summary>The file of the standard template of that name, data/Templates/<name>.xml.</summary>
    Public Shared Function StandardFile(ByVal strName As String) As String
        Return IO.Path.Combine(DataStore.Folder, "Templates", IO.Path.GetFileName(strName) & ".xml")
    End Function

    ''' <summary>A kept template's XML: its value unpacked with the key of the config page and decoded as the program encodes it.</summary>
    Public Shared Function Unpacked(ByVal arrKept As String()) As String
        Return Decode(New CompressString(Text.Encoding.UTF8) With {.Passphrase = ConfigPage.KeyAuth, .Compressed = arrKept(4)}.UnCompressed)
    End Function

    ''' <summary>Template XML packed as 056 mdlGlobal.UnCompressDataTemplateServer unpacks it.</summary>
    Public Shared Function Packed(ByVal strXml As String) As String
        Return New CompressString(Text.Encoding.UTF8) With {.Passphrase = "<TEMPLATE_PASSPHRASE>", .UnCompressed = strXml}.Compressed
    End Function

    ''' <summary>The program's encoding of the fields of a template entry (mdlFunctions.Encode/Decode).</summary>
    Private Shared ReadOnly arrPlain As String() = {"|", ";", ",", """", "'", ":", "#"}
    Private Shared ReadOnly arrCoded As String() = {"&166", "&59", "&44", "&34", "&39", "&58", "&35"}

    Private Shared Function Encode(ByVal strValue As String) As String
        For i As Integer = 0 To arrPlain.Length - 1
            strValue = strValue.Replace(arrPlain(i), arrCoded(i))
        Next
        Return strValue
    End Function

    Public Shared Function Decode(ByVal strValue As String) As String
        For i As Integer = 0 To arrPlain.Length - 1
            strValue = strValue.Replace(arrCoded(i), arrPlain(i))
        Next
        Return strValue.Replace("&nbsp;", " ")
    End Function

End Class
