' A member that the standard-template windows and the restart call and that no file declared.

Partial Module mdlFunctions

    ''' <summary>
    ''' The user's changes go to the server before the window goes (or the program restarts): each
    ''' template that may be updated is sent as its save (TemplateList.UpdateTemplate), and the
    ''' list is kept locally.
    ''' </summary>
    Public Sub SaveUpdateToServer(ByVal bIsClose As Boolean)
        Try
            For Each oTemplate As Template In TemplateList.Templates.ToArray()
                If oTemplate.IsCanUpdate Then TemplateList.UpdateTemplate(oTemplate.Name)
            Next
            If bIsClose Then TemplateList.Save(MainConfig.LocalConfigTemplateFile)
        Catch ex As Exception
            AddErrorToLog("SaveUpdateToServer : " & ex.Message)
        End Try
    End Sub

End Module
