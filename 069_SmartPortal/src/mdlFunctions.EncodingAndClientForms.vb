' Shared helpers that the program's files call through mdlFunctions and that no file declared.

Partial Module mdlFunctions

    ''' <summary>The stack trace of an exception (with file and line where debug symbols exist), for the error log.</summary>
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strLnNumber As String = ""
        Try
            If oEx IsNot Nothing Then
                strLnNumber = New Diagnostics.StackTrace(oEx, True).ToString.Trim
            End If
        Catch ex As Exception
        End Try
        Return strLnNumber
    End Function

    ''' <summary>A "Y"/"N" setting of clsGeneralSetting as a Boolean.</summary>
    Public Function ConvertFlagOption(ByVal Flag As String) As Boolean
        Return String.Equals(Flag, "Y", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Symbol names joined by ";", each encoded as the boards decode the symbols they open with.</summary>
    Public Function EncodeSymbols(ByVal lstSymbols As IEnumerable(Of String)) As String
        Return String.Join(";", lstSymbols.Select(Function(s) oEncryptDecrypt.Encode(s)))
    End Function

    ''' <summary>The other value of a "Y"/"N" setting (the bar and full-screen toggles).</summary>
    Public Function ConvertFlagOptionToSrting(ByVal Flag As String) As String
        Return If(ConvertFlagOption(Flag), "N", "Y")
    End Function

    ''' <summary>Escapes the separators of the template and parameter strings (Decode reverses it).</summary>
    Public Function Encode(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("|", "&166").Replace(";", "&59").Replace(",", "&44").Replace(Chr(34), "&34").Replace("'", "&39").Replace(":", "&58").Replace("#", "&35")
    End Function

    Public Function Decode(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("&166", "|").Replace("&59", ";").Replace("&44", ",").Replace("&34", Chr(34)).Replace("&39", "'").Replace("&58", ":").Replace("&35", "#").Replace("&nbsp;", " ")
    End Function

    ''' <summary>
    ''' Opens a window of a feature in a template: a ModuleController with the position and size
    ''' (percentages of the MDI area), the initial value (symbol, URL or link) and the caption,
    ''' created through CreateNewForm and added to the template's windows.
    ''' </summary>
    Public Function CreateClientForm(ByVal oTemplate As Template, ByVal FeatureTypeId As FeatureType, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single, ByVal Builtin As Boolean, ByVal InitialValue As String, Optional ByVal doCompare As Boolean = False) As ModuleController
        Dim oController As ModuleController = Nothing
        Try
            If oTemplate Is Nothing Then Return Nothing
            oController = New ModuleController
            With oController
                .FeatureTypeId = FeatureTypeId
                .Left = Left
                .Top = Top
                .Width = Width
                .Height = Height
                .Builtin = Builtin
                .InitialValue = InitialValue
                .Caption = GetWindowCaption(FeatureTypeId)
                .ParentTemplate = oTemplate.Name
                .doCompare = doCompare
                .CreateNewForm()
            End With
            oTemplate.Windows.Add(oController)
            If oController.Form IsNot Nothing Then oController.Form.RefreshProperties()
            ' One opened by the user becomes the active window as a press makes it (Active), the one before inactive.
            If oController.Form IsNot Nothing AndAlso Not Builtin Then oController.Form.Active() Else oTemplate.CurrentForm = oController
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return oController
    End Function

    ''' <summary>Opens a web page of the program (help, news, company pages) in a browser window of the active template.</summary>
    Public Sub DetectOpenLinkUrl(ByVal Url As String)
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 3, 85, 92, False, Url, False)
    End Sub

    ''' <summary>A standard template is one of the built-in layouts that GetTemplateID names.</summary>
    Public Function IsStandardTemplate(ByVal TemplateName As String) As Boolean
        Return GetTemplateID(TemplateName) <> FeatureType.None
    End Function

    ''' <summary>
    ''' A page's rename box taken off its tool strip once the new name is in (the boards' TxtKeyDown).
    ''' The strip takes the focus first: Mono paints a focused tool-strip text box with its strip's
    ''' renderer, and one that has left its strip then fails (NullReferenceException) and ends the program.
    ''' </summary>
    Public Sub RemoveRenameBox(ByVal oStrip As ToolStrip, ByVal TextBoxName As ToolStripTextBox)
        oStrip.Focus()
        oStrip.Items.Remove(TextBoxName)
    End Sub

End Module
