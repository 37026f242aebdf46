' The template saves that the template list, the main window and the import dialog send to the
' server through the main window (mdiPortal.26.vb), and that no file declared.

Partial Module mdlFunctions

    ''' <summary>
    ''' A saved template is written to its file (LocalTemplatePath\Name.xml, as the save names it)
    ''' and goes to the server (0034) when the user keeps templates there (SetTemplateByUpdateType
    ''' checks the synchronize setting, the upload permission and the server's list).
    ''' </summary>
    Public Sub SaveTemplateToServerNew(ByVal oTemplate As Template, ByVal HotKeyId As Integer, ByVal bIsReset As Boolean, ByVal bIsClose As Boolean, ByVal bIsSave As Boolean, ByVal nCount As Integer)
        If oTemplate Is Nothing Then Exit Sub
        oTemplate.Save(MainConfig.LocalTemplatePath & "\" & oTemplate.Name & ".xml")
        frmMainAppRef.SetTemplateByUpdateType(UpdateTemplateType.UpdateOfClose, oTemplate.Name)
    End Sub

    ''' <summary>Imported templates, each sent as a save.</summary>
    Public Sub SaveTemplateToServerNewLists(ByVal Templates As List(Of SaveTemplateDataItem), ByVal bIsClose As Boolean)
        If Templates Is Nothing Then Exit Sub
        For Each oItem As SaveTemplateDataItem In Templates
            SaveTemplateToServerNew(oItem.template, oItem.hotkey_id, False, bIsClose, True, 1)
        Next
    End Sub

End Module
