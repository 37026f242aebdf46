' Saving the templates' hot keys, which the hot-key dialog (frmHotkeySetting) calls and no file
' declared. The keys are in TemplateList.HotKeys (UpdateHotkey) and in dictTemplateInfoDetail; they
' are kept with the template list (Template.xml), which the next start reads back.

Partial Module mdlFunctions

    ''' <summary>A template's hot key (0 clears it) is saved with the template list.</summary>
    Public Sub SaveHotKeySetting(ByVal strTemplateName As String, ByVal intHotkey As Integer, ByVal bSave As Boolean)
        Try
            If bSave AndAlso TemplateList IsNot Nothing Then TemplateList.Save(MainConfig.LocalConfigTemplateFile)
        Catch ex As Exception
            AddErrorToLog("SaveHotKeySetting " & strTemplateName & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>After Reset, every template's hot key is saved with the template list.</summary>
    Public Sub SaveResetAllHotKeySetting(ByVal bSave As Boolean)
        SaveHotKeySetting("", 0, bSave)
    End Sub

End Module
