Imports TorneRel.Libraries.Serialization

' Members of the settings dialog that its other parts call and that none declared: the theme
' list, Apply, and its thread-safe control updates.

Partial Public Class frmDialogSetting

    Private Delegate Sub UpdateCheckBoxValueHandler(ByVal CheckBoxObject As CheckBox, ByVal Value As String)
    Private Delegate Sub UpdateObjectCheckBoxValueHandler(ByRef ObjectUpdate As Object, ByVal Value As Boolean)

    ''' <summary>
    ''' The Theme node lists the standard themes (MainConfig.ThemeStandard, "|"-separated) and the
    ''' themes saved in the theme folder; a theme not yet on disk is downloaded when chosen.
    ''' </summary>
    Private Sub CreateListThemeItem()
        ListTheme = New Dictionary(Of String, clsColorSetting)
        Dim lstName As New List(Of String)
        If MainConfig.ThemeStandard IsNot Nothing Then lstName.AddRange(MainConfig.ThemeStandard.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries))
        If MainConfig.LocalConfigTheme IsNot Nothing AndAlso IO.Directory.Exists(MainConfig.LocalConfigTheme) Then
            For Each strFile As String In IO.Directory.GetFiles(MainConfig.LocalConfigTheme, "*.xml")
                If Not lstName.Contains(IO.Path.GetFileNameWithoutExtension(strFile)) Then lstName.Add(IO.Path.GetFileNameWithoutExtension(strFile))
            Next
        End If
        For Each strName As String In lstName
            Dim strFile As String = MainConfig.LocalConfigTheme & "\" & strName & ".xml"
            ListTheme(strName) = If(IO.File.Exists(strFile), CType(SerializeProvider.Load(strFile, GetType(clsColorSetting)), clsColorSetting), Nothing)
            NodeTheme.Nodes.Add(strName, strName)
        Next
    End Sub

    ''' <summary>
    ''' Apply: the edited general, font and connection settings and the theme shown become the
    ''' program's, are saved to their files and take effect on the open windows.
    ''' </summary>
    Private Sub DoApply()
        Try
            ReadConnectionControls()
            If ObjGeneral IsNot Nothing Then MainGeneral = ObjGeneral.Clone
            If ObjFont IsNot Nothing Then MainFont = ObjFont.Clone
            If ObjConnection IsNot Nothing Then MainConnection = ObjConnection.Clone
            If TypeOf PropertyGridColor.SelectedObject Is clsColorSetting Then MainColor = CType(PropertyGridColor.SelectedObject, clsColorSetting)
            MainGeneral.Save(MainConfig.LocalConfigGeneralFile)
            MainFont.Save(MainConfig.LocalConfigFontFile)
            MainColor.Save(MainConfig.LocalConfigColorFile)
            If MainConnection IsNot Nothing Then MainConnection.Save(MainConfig.LocalConfigConnectionFile)
            mdiPortal.SetColorOption()
            mdiPortal.SetFontConfig()
            mdiPortal.SetGeneralConfig()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlText(ByVal oitem As Control, ByVal strRet As String)
        If oitem.InvokeRequired Then oitem.Invoke(New Action(Sub() oitem.Text = strRet)) Else oitem.Text = strRet
    End Sub

    Private Sub SetControlVisible(ByVal oitem As Control, ByVal bRet As Boolean)
        If oitem.InvokeRequired Then oitem.Invoke(New Action(Sub() oitem.Visible = bRet)) Else oitem.Visible = bRet
    End Sub

    Private Sub SetControlForeColor(ByVal oitem As Control, ByVal oColor As Color)
        If oitem.InvokeRequired Then oitem.Invoke(New Action(Sub() oitem.ForeColor = oColor)) Else oitem.ForeColor = oColor
    End Sub

End Class
