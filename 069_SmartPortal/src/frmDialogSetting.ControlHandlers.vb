' Handlers of the settings dialog's controls that no part of the dialog declared: the general
' check boxes, the connection page, the font and size choices, the restore buttons and the theme
' buttons. Each edit goes to the dialog's working copies; Apply (DoApply) saves them.

Partial Public Class frmDialogSetting

    Private strBrowseImageFile As String = ""

    ''' <summary>A general check box writes its "Y"/"N" to the working copy of General.xml.</summary>
    Private Sub CheckBoxGeneral_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_All_NewsBar.CheckedChanged, CheckBox_AutoComplete.CheckedChanged, CheckBox_BCS_NewsBar.CheckedChanged, CheckBox_BannerBar.CheckedChanged, CheckBox_DisplayVolume.CheckedChanged, CheckBox_FlashRealtime.CheckedChanged, CheckBox_IRInfo.CheckedChanged, CheckBox_QuickBar.CheckedChanged, CheckBox_StatusBar.CheckedChanged, CheckBox_Tooltip.CheckedChanged, cbHotkey.CheckedChanged, cbStartLastVersion.CheckedChanged, cbExcludeDW.CheckedChanged, cbuseSmartbrowser.CheckedChanged
        If Not bLoaded OrElse ObjGeneral Is Nothing Then Exit Sub
        Dim strValue As String = ConvertFlagOption2(CType(sender, CheckBox).Checked)
        If sender Is CheckBox_All_NewsBar Then ObjGeneral.AllNewsBar = strValue
        If sender Is CheckBox_AutoComplete Then ObjGeneral.AutoComplete = strValue
        If sender Is CheckBox_BCS_NewsBar Then ObjGeneral.BCSBar = strValue
        If sender Is CheckBox_BannerBar Then ObjGeneral.BannerBar = strValue
        If sender Is CheckBox_DisplayVolume Then ObjGeneral.DisplayVolume = strValue
        If sender Is CheckBox_FlashRealtime Then ObjGeneral.DisplayFlashRealTime = strValue
        If sender Is CheckBox_IRInfo Then ObjGeneral.DisplayIRInfo = strValue
        If sender Is CheckBox_QuickBar Then ObjGeneral.QuickBar = strValue
        If sender Is CheckBox_StatusBar Then ObjGeneral.StatusBar = strValue
        If sender Is CheckBox_Tooltip Then ObjGeneral.Tooltip = strValue
        If sender Is cbHotkey Then ObjGeneral.HotKey = strValue
        If sender Is cbStartLastVersion Then ObjGeneral.AutoRun = strValue
        If sender Is cbExcludeDW Then ObjGeneral.ExcludeDW = strValue
        If sender Is cbuseSmartbrowser Then ObjGeneral.openWithSmartBrowser = strValue
        bGeneralChanged = True
        Button2.Enabled = True
    End Sub

    ''' <summary>The bypass boxes, the domain and the user-name choices of the connection page.</summary>
    Private Sub ConnectionOption_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbBpRealtime.CheckedChanged, cbBpWebService.CheckedChanged, tbDomain.TextChanged, rb_bc_1.CheckedChanged, rb_bc_2.CheckedChanged, rb_ws_1.CheckedChanged, rb_ws_2.CheckedChanged
        If bLoaded Then
            bConnectionChanged = True
            Button2.Enabled = True
        End If
    End Sub

    ''' <summary>Apply reads the connection page into the working copy of Connection.xml.</summary>
    Private Sub ReadConnectionControls()
        If ObjConnection Is Nothing Then Exit Sub
        With ObjConnection
            .Firewall = ConvertFlagOption2(RadioButton_UsingFirewall.Checked)
            .Authentication = ConvertFlagOption2(CheckBox_Authentication.Checked)
            .ProxyType = ComboBox_ProxyType.Text
            .ProxyAddress = TextBox_ProxyAddress.Text
            .ProxyPort = TextBox_ProxyPort.Text
            .ProxyUsername = TextBox_ProxyUsername.Text
            .ProxyPassword = TextBox_ProxyPassword.Text
            .ProxyUsernameOptional = tbDomain.Text
            .ByPassWebService = ConvertFlagOption2(cbBpWebService.Checked)
            .ByPassRealtime = ConvertFlagOption2(cbBpRealtime.Checked)
            .WebServiceDomain = If(rb_ws_1.Checked, clsConnectionSetting.DomainAuthenTypes.username, clsConnectionSetting.DomainAuthenTypes.username_optional)
            .RealtimeDomain = If(rb_bc_1.Checked, clsConnectionSetting.DomainAuthenTypes.username, clsConnectionSetting.DomainAuthenTypes.username_optional)
        End With
    End Sub

    ''' <summary>The font goes to all open templates or to the current one only.</summary>
    Private Sub rb_font_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_font_all.CheckedChanged, rb_font_current.CheckedChanged
        If ObjFont Is Nothing Then Exit Sub
        ObjFont.doChangeAllTemplate = rb_font_all.Checked
        If bLoaded Then
            bFontChanged = True
            Button2.Enabled = True
        End If
    End Sub

    Private Sub ButtonRestoreFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonRestoreFont.Click
        ObjFont = New clsFontSetting With {.doChangeAllTemplate = rb_restore_all.Checked}
        PropertyGridFont.SelectedObject = ObjFont
        bFontChanged = True
        Button2.Enabled = True
    End Sub

    Private Sub ButtonRestoreColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonRestoreColor.Click
        PropertyGridColor.SelectedObject = New clsColorSetting
        bColorChanged = True
        Button2.Enabled = True
    End Sub

    ''' <summary>Size Control (Normal, Large) of the menu bar, tool bar and task bar is kept in the theme shown.</summary>
    Private Sub cbSizeControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSizeControl.SelectedIndexChanged
        If Not bLoaded OrElse Not TypeOf PropertyGridColor.SelectedObject Is clsColorSetting Then Exit Sub
        CType(PropertyGridColor.SelectedObject, clsColorSetting).SizeControl = cbSizeControl.SelectedIndex
        bColorChanged = True
        Button2.Enabled = True
    End Sub

    Private Sub chkAlwaysUseDefault_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlwaysUseDefault.CheckedChanged
        If bLoaded Then Button2.Enabled = True
    End Sub

    ''' <summary>Use Theme: the theme shown becomes the program's colours.</summary>
    Private Sub BtUseTheme_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtUseTheme.Click, BtUseTheme2.Click
        DoApply()
        Button2.Enabled = False
    End Sub

    ''' <summary>New Theme From..: a copy of the theme shown under a new name.</summary>
    Private Sub BtNewTheme_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtNewTheme.Click
        Dim oSource As clsColorSetting = TryCast(PropertyGridColor.SelectedObject, clsColorSetting)
        If oSource Is Nothing Then oSource = MainColor
        Dim strName As String = InputBox("Theme name", "New Theme").Trim
        If strName = "" OrElse ListTheme.ContainsKey(strName) Then Exit Sub
        ListTheme(strName) = oSource.Clone
        ListTheme(strName).NameOfTheme = strName
        NodeTheme.Nodes.Add(strName, strName)
        SelectGroupBoxTheme(strName)
    End Sub

    ''' <summary>Delete: a theme of the user's own (not a standard one) and its file.</summary>
    Private Sub BtDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtDelete.Click
        If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Parent IsNot NodeTheme Then Exit Sub
        Dim strName As String = TreeView1.SelectedNode.Text
        If MainConfig.ThemeStandard IsNot Nothing AndAlso MainConfig.ThemeStandard.Split("|"c).Contains(strName) Then Exit Sub
        ListTheme.Remove(strName)
        NodeTheme.Nodes.RemoveByKey(strName)
        If IO.File.Exists(MainConfig.LocalConfigTheme & "\" & strName & ".xml") Then IO.File.Delete(MainConfig.LocalConfigTheme & "\" & strName & ".xml")
        HideAllPanel()
        GroupBoxTheme.Visible = True
    End Sub

    ''' <summary>Browse: a picture for the theme shown, previewed until Save.</summary>
    Private Sub BtBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtBrowse.Click
        If fdlg Is Nothing Then fdlg = New OpenFileDialog With {.Filter = "Images|*.jpg;*.jpeg;*.png;*.bmp;*.gif"}
        If fdlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        strBrowseImageFile = fdlg.FileName
        PanelImgSample.BackgroundImage = Image.FromFile(strBrowseImageFile)
        PanelImgSample.BackgroundImageLayout = ImageLayout.Stretch
    End Sub

    ''' <summary>Save: the browsed picture is copied to the theme pictures and named in the theme.</summary>
    Private Sub BtSaveImg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtSaveImg.Click
        Dim oTheme As clsColorSetting = TryCast(PropertyGridColor.SelectedObject, clsColorSetting)
        If oTheme Is Nothing OrElse strBrowseImageFile = "" Then Exit Sub
        Dim strImage As String = oTheme.NameOfTheme & IO.Path.GetExtension(strBrowseImageFile)
        IO.File.Copy(strBrowseImageFile, MainConfig.LocalConfigPicTheme & "\" & strImage, True)
        oTheme.ImageName = strImage
        bColorChanged = True
        Button2.Enabled = True
    End Sub

End Class
