' Stands in for: the template server's Cmd 0096 (SmartWSTemplate/Service.asmx), the copy of a user's
' template list (Template.xml: the templates' hot keys) kept on the server for an exported template
' folder, which 069 frmImportFile reads to give the imported templates their hot keys.
' Param "UserID|folder|#Template.xml:1" (folder "yyyy_MM_dd_HHmm" style, from the export folder's
' name). The copy is the file data/TemplateBackups/<UserID>/<folder>/Template.xml when there is one.
' Reply "UserID#folder#Template.xml:1:<data>" with the data compressed as the program reads it
' (passphrase of 069 mdlFunctions.UnCompressDataTemplateServer); "" when the server keeps no copy.
<Cmd("0096")>
Public Class Cmd0096
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arr() As String = oRequest.Param.Split("|"c)
        Dim strFile As String = IO.Path.Combine(DataStore.Folder, "TemplateBackups", IO.Path.GetFileName(arr(0)), IO.Path.GetFileName(arr(1)), "Template.xml")
        If Not IO.File.Exists(strFile) Then Return ""
        Dim oCompress As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = "TEMPLATE_SERVER_PASSPHRASE", .UnCompressed = IO.File.ReadAllText(strFile)}
        Return arr(0) & "#" & arr(1) & "#Template.xml:1:" & oCompress.Compressed
    End Function

End Class
