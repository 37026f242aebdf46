' The template saves that the template list, the main window and the import dialog send to the
' server through the main window (mdiPortal.ServerTemplateReplies.vb), and that no file declared; the list of the
' user's templates (dictTemplateInfoDetail) that they fill.

Partial Module mdlFunctions

    ''' <summary>
    ''' A saved template is written to its file (LocalTemplatePath\Name.xml, as the save names it)
    ''' and goes to the server (0034) when the user keeps templates there (SetTemplateByUpdateType
    ''' checks the synchronize setting, the upload permission and the server's list).
    ''' </summary>
    Public Sub SaveTemplateToServerNew(ByVal oTemplate As Template, ByVal HotKeyId As Integer, ByVal bIsReset As Boolean, ByVal bIsClose As Boolean, ByVal bIsSave As Boolean, ByVal nCount As Integer)
        If oTemplate Is Nothing Then Exit Sub
        oTemplate.Save(MainConfig.LocalTemplatePath & "\" & oTemplate.Name & ".xml")
        AddTemplateInfoDetail(oTemplate.Name)
        frmMainAppRef.SetTemplateByUpdateType(UpdateTemplateType.UpdateOfClose, oTemplate.Name)
    End Sub

    ''' <summary>Imported templates, each sent as a save; one not yet the user's gets its button on the template panel (as a save gives one), which the template dialog lists.</summary>
    Public Sub SaveTemplateToServerNewLists(ByVal Templates As List(Of SaveTemplateDataItem), ByVal bIsClose As Boolean)
        If Templates Is Nothing Then Exit Sub
        For Each oItem As SaveTemplateDataItem In Templates
            If Not dictTemplateInfoDetail.ContainsKey(oItem.template.Name) Then frmMainAppRef.Invoke(New Action(Sub() frmMainAppRef.AddNewLink(oItem.template.Name, 0, frmMainAppRef.PanelCustomize, False)))
            SaveTemplateToServerNew(oItem.template, oItem.hotkey_id, False, bIsClose, True, 1)
        Next
    End Sub

    ''' <summary>The user's templates at the start: each file LocalTemplatePath\Name.xml that a save wrote.</summary>
    Public Sub LoadTemplateInfoDetail()
        dictTemplateInfoDetail = New SortedDictionary(Of String, TemplateInfoDetailItem)
        If Not IO.Directory.Exists(MainConfig.LocalTemplatePath) Then Exit Sub
        For Each strFile As String In IO.Directory.GetFiles(MainConfig.LocalTemplatePath, "*.xml")
            AddTemplateInfoDetail(IO.Path.GetFileNameWithoutExtension(strFile))
        Next
    End Sub

    ''' <summary>A template the user saved is one of their own (customize), with the hot key that the template list keeps for it.</summary>
    Private Sub AddTemplateInfoDetail(ByVal strName As String)
        If dictTemplateInfoDetail.ContainsKey(strName) Then Exit Sub
        Dim oHotKey As HotKey = TemplateList.HotKeys.FirstOrDefault(Function(h) h.NameTemplate = strName)
        Dim intHotkey As Integer = If(oHotKey Is Nothing, 0, oHotKey.cb)
        dictTemplateInfoDetail(strName) = New TemplateInfoDetailItem With {.template_name = strName, .type = enumTemplateTypeId.customize_template,
            .hotkey_code = intHotkey, .hotkey = If(intHotkey > 0, GetHotKeysName(intHotkey), ""), .customizable = True, .is_standard = False}
    End Sub

End Module
