' Backs the settings dialog's page switching, theme handling, proxy and general options, and
' Apply, Save and Close buttons. Clicking a tree node hides every group box and shows one page; a
' theme node loads that theme on first use through the web service client ws_theme.
' LoadBinaryTheme fills the theme into ListTheme, and SelectGroupBoxTheme binds it to the colour
' grid and preview panel. Edit handlers act only once bLoaded is set: they raise change flags,
' write "Y"/"N" into ObjGeneral or ObjConnection, and enable Apply (Button2). DoApply and
' SaveListThemes then act on that state.
Imports System.IO
Imports TorneRel.Libraries.Serialization

Partial Public Class frmDialogSetting
    Inherits MasterForm

    ''' <summary>
    ''' Copies each general option from ObjGeneral onto its check box through UpdateCheckBoxValue,
    ''' so only an exact "Y" ticks a box. All the calls share one Try, so an exception from one call
    ''' skips the boxes after it. Each call also enables Apply. Setting Checked raises
    ''' CheckedChanged only when the value actually changes.
    ''' </summary>
    Private Sub UpdateGeneral()
        Try
            UpdateCheckBoxValue(CheckBox_Flash, ObjGeneral.Flash)
            UpdateCheckBoxValue(CheckBox_AutoComplete, ObjGeneral.AutoComplete)
            UpdateCheckBoxValue(CheckBox_All_NewsBar, ObjGeneral.AllNewsBar)
            UpdateCheckBoxValue(CheckBox_Tooltip, ObjGeneral.Tooltip)
            UpdateCheckBoxValue(CheckBox_DisplayVolume, ObjGeneral.DisplayVolume)
            UpdateCheckBoxValue(CheckBox_BannerBar, ObjGeneral.BannerBar)
            UpdateCheckBoxValue(CheckBox_QuickBar, ObjGeneral.QuickBar)
            UpdateCheckBoxValue(CheckBox_StatusBar, ObjGeneral.StatusBar)
            UpdateCheckBoxValue(cbHotkey, ObjGeneral.HotKey)
            UpdateCheckBoxValue(CheckBox_BCS_NewsBar, ObjGeneral.BCSBar)
            UpdateCheckBoxValue(CheckBox_IRInfo, ObjGeneral.DisplayIRInfo)
            UpdateCheckBoxValue(CheckBox_FlashRealtime, ObjGeneral.DisplayFlashRealTime)
            UpdateCheckBoxValue(cbStartLastVersion, ObjGeneral.AutoRun)
            UpdateCheckBoxValue(cbExcludeDW, ObjGeneral.ExcludeDW)
            UpdateCheckBoxValue(cbuseSmartbrowser, ObjGeneral.openWithSmartBrowser)


        Catch ex As Exception
            ' Logs the declaring type, the method signature, the message and the line found by
            ' GetErrorLineNumber, comma-separated. The other handlers here log in the same format.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Try

            ' Every page is hidden first, so exactly one group box ends up visible for a menu
            ' node.
            HideAllPanel()
            ' Matches on the node's display text against the localized menu captions, so a theme
            ' whose name equals a menu caption would open that menu page instead.
            Select Case e.Node.Text
                Case My.Resources.resSettingMenu.TEXT_SETTING_GENERAL
                    GroupBoxGeneral.Visible = True
                Case My.Resources.resSettingMenu.TEXT_SETTING_CONNECTION
                    GroupBoxConnection.Visible = True
                Case My.Resources.resSettingMenu.TEXT_SETTING_COLORS
                    GroupBoxColors.Visible = True
                Case My.Resources.resSettingMenu.TEXT_SETTING_FONT
                    GroupBoxFont.Visible = True
                Case My.Resources.resSettingMenu.TEXT_SETTING_DEFAULT
                    GroupBoxDefault.Visible = True
                Case My.Resources.resSettingMenu.TEXT_SETTING_THEME
                    GroupBoxTheme.Visible = True
                ' Any other text is treated as a theme name. A key present with a Nothing value
                ' means the theme has not been fetched yet, so it is downloaded once and cached in
                ' ListTheme; later clicks reuse the cached object.
                Case Else
                    If ListTheme IsNot Nothing AndAlso ListTheme.ContainsKey(e.Node.Text) Then
                        If ListTheme(e.Node.Text) Is Nothing Then
                            ' LoadBinaryTheme already stores the theme in ListTheme, and
                            ' SelectGroupBoxTheme binds the grid again from that entry.
                            PropertyGridColor.SelectedObject = LoadBinaryTheme(e.Node.Text)
                            SelectGroupBoxTheme(e.Node.Text)
                        Else
                            SelectGroupBoxTheme(e.Node.Text)
                        End If
                    End If

            End Select

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows the colour page for theme Name and binds the grid to the ListTheme instance itself, so
    ''' grid edits change that object in place. It then loads the preview image from the theme
    ''' picture folder, or the built-in background when the file is missing. It sets the image
    ''' buttons, selects the tree node keyed by Name and restores the size combo index.
    ''' </summary>
    Private Sub SelectGroupBoxTheme(ByVal Name As String)
        Try
            PropertyGridColor.SelectedObject = ListTheme(Name)
            HideAllPanel()
            GroupBoxColors.Text = ListTheme(Name).NameOfTheme
            GroupBoxColors.Visible = True

            Dim IsFileExists As Boolean

            ' The image is looked up under ImageName in LocalConfigPicTheme; this check decides
            ' between the file and the bundled resource.
            IsFileExists = My.Computer.FileSystem.FileExists(MainConfig.LocalConfigPicTheme & "/" & ListTheme(Name).ImageName)
            ' The previous preview is kept and disposed only after the new one is assigned, so the
            ' panel never shows a disposed image.
            Dim oldImg As Image = PanelImgSample.BackgroundImage
            If IsFileExists Then
                'check nho hon 10 pix la dang default
                Dim listNameTheme As New List(Of String)
                ' ThemeStandard is a "|"-separated list of built-in theme names. Only those themes
                ' take the width check and the re-download below.
                listNameTheme.AddRange(MainConfig.ThemeStandard.Split("|"c))
                If listNameTheme.Contains(Name) Then
                    Dim widthPic As Integer
                    ' Bitmap.FromFile locks the file while the image lives, so the Using releases
                    ' it right after its width is read.
                    Using bmpCheck As Image = Bitmap.FromFile(MainConfig.LocalConfigPicTheme & "/" & ListTheme(Name).ImageName)
                        widthPic = bmpCheck.Size.Width
                    End Using
                    ' With a local picture wider than 10 pixels, a fresh picture is fetched from
                    ' the web service and written under a new numbered file name.
                    If widthPic > 10 Then ' neu fai 10 pixel thi ko can download o day 
                        ' Creates the client lazily with the configured proxy and URL.
                        ' LoadBinaryTheme does the same, and both share the one field.
                        If ws_theme Is Nothing Then
                            ws_theme = New TorneRel.Libraries.WebService.wsRef.Service
                            ws_theme.Proxy = MainConfig.Myproxy
                            ws_theme.Url = MainConfig.WebService
                        End If
                        Dim nameTheme As String = Name
                        Dim binary As Byte() = ws_theme.GetPictureThemeBinaryFile(nameTheme)
                        Dim i As Integer = 1
                        Dim imgFileName As String
                        ' Finds the first free name, starting at 1. For example, with Blue_1.jpg
                        ' and Blue_2.jpg present, tries 1 and 2 fail and the loop stops at
                        ' Blue_3.jpg. Existing files are never overwritten.
                        Do
                            imgFileName = nameTheme & "_" & i & ".jpg"
                            IsFileExists = My.Computer.FileSystem.FileExists(MainConfig.LocalConfigPicTheme & "/" & imgFileName)
                            i = i + 1
                        Loop Until Not IsFileExists
                        ' ImageName is repointed before the write, so the load below opens the
                        ' newly written file.
                        ListTheme(Name).ImageName = imgFileName
                        Using outStream As FileStream = New FileStream(MainConfig.LocalConfigPicTheme & "\" & imgFileName, FileMode.Create, FileAccess.ReadWrite)
                            outStream.Write(binary, 0, binary.Length)
                        End Using
                    End If
                End If
                ' FromFile keeps this file locked for as long as it is the panel background, until
                ' the next selection disposes it.
                PanelImgSample.BackgroundImage = Bitmap.FromFile(MainConfig.LocalConfigPicTheme & "/" & ListTheme(Name).ImageName)
                PanelImgSample.BackgroundImageLayout = ImageLayout.Stretch
            Else
                PanelImgSample.BackgroundImage = My.Resources.efin_smartportal_bg
            End If
            If oldImg IsNot Nothing Then oldImg.Dispose()
            ' The theme named exactly "default" has its browse and save-image buttons disabled;
            ' every other theme has them enabled.
            If Name = "default" Then
                BtBrowse.Enabled = False
                BtSaveImg.Enabled = False
            Else
                BtBrowse.Enabled = True
                BtSaveImg.Enabled = True
            End If
            ' Nodes(Name) looks up a child by key, so the theme nodes must be keyed by theme name.
            TreeView1.SelectedNode = NodeTheme.Nodes(Name)
            ' SizeControl is used directly as the combo index, so it must fall within
            ' cbSizeControl's item range.
            Dim _index As Integer = ListTheme(Name).SizeControl
            cbSizeControl.SelectedIndex = _index
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Downloads theme NameTheme's XML to LocalConfigTheme\NameTheme.xml and its picture to the
    ''' next free NameTheme_N.jpg. It then deserializes the XML into ListTheme(NameTheme) and fills
    ''' NameOfTheme and ImageName. Files are written before the dictionary entry is set, so the
    ''' entry is only replaced after both downloads succeed.
    ''' </summary>
    Private Function LoadBinaryTheme(ByVal NameTheme As String) As clsColorSetting
        Try
            If ws_theme Is Nothing Then
                ws_theme = New TorneRel.Libraries.WebService.wsRef.Service
                ws_theme.Proxy = MainConfig.Myproxy
                ws_theme.Url = MainConfig.WebService
            End If
            Dim binary As Byte() = ws_theme.GetThemeBinaryFile(NameTheme)
            ' FileMode.Create truncates any earlier copy, so the XML always mirrors the latest
            ' download.
            Using outStream As FileStream = New FileStream(MainConfig.LocalConfigTheme & "\" & NameTheme & ".xml", FileMode.Create, FileAccess.ReadWrite)
                outStream.Write(binary, 0, binary.Length)
            End Using

            'lay anh ve theo ten  xong 
            ' thi 
            'strhinh nameTheme & "_" & tangdan cai, tangdan k trung
            ' neu k trung la duoc
            Dim binaryImg As Byte() = ws_theme.GetPictureThemeBinaryFile(NameTheme)
            Dim IsFileExists As Boolean
            Dim i As Integer = 1
            Dim imgFileName As String
            ' Same numbering as in SelectGroupBoxTheme: it counts up from 1 until a name is free,
            ' so older pictures of the theme stay on disk.
            Do
                imgFileName = NameTheme & "_" & i & ".jpg"
                IsFileExists = My.Computer.FileSystem.FileExists(MainConfig.LocalConfigPicTheme & "/" & imgFileName)
                i = i + 1
            Loop Until Not IsFileExists
            Using outStreamImg As FileStream = New FileStream(MainConfig.LocalConfigPicTheme & "\" & imgFileName, FileMode.Create, FileAccess.ReadWrite)
                outStreamImg.Write(binaryImg, 0, binaryImg.Length)
            End Using
            ' Reads back the file just written, and SaveListThemes later writes the theme to this
            ' same path.
            ListTheme(NameTheme) = SerializeProvider.Load(MainConfig.LocalConfigTheme & "\" & NameTheme & ".xml", GetType(clsColorSetting))
            ' Both fields are set after loading, so the displayed name and picture follow this
            ' download.
            ListTheme(NameTheme).NameOfTheme = NameTheme
            ListTheme(NameTheme).ImageName = imgFileName

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        ' Returned outside the Try, so after a logged failure the entry is returned as it stood,
        ' possibly still Nothing.
        Return ListTheme(NameTheme)
    End Function

    ''' <summary>
    ''' Shared, lazily created web service client for theme XML and pictures, carrying the
    ''' configured proxy and URL.
    ''' </summary>
    Private WithEvents ws_theme As TorneRel.Libraries.WebService.wsRef.Service

    ''' <summary>
    ''' Hides all six page group boxes; callers then make one visible.
    ''' </summary>
    Private Sub HideAllPanel()
        GroupBoxGeneral.Visible = False
        GroupBoxConnection.Visible = False
        GroupBoxColors.Visible = False
        GroupBoxFont.Visible = False
        GroupBoxDefault.Visible = False
        GroupBoxTheme.Visible = False
    End Sub

    ''' <summary>
    ''' Close without applying: clears the working settings objects, then closes the form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            CloseObject()
            Me.Close()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Save: shows the green status text, applies the settings, writes every loaded theme, then
    ''' closes. Themes are saved after DoApply and before the form goes away.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        SetControlForeColor(lblInitializingSettings, Color.ForestGreen) '22/05/2015
        SetControlText(lblInitializingSettings, "Saving settings, Please wait...") '22/05/2015
        SetControlVisible(lblInitializingSettings, True) '22/05/2015
        DoApply()
        SaveListThemes()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Drops the dialog's working copies of the general and connection settings.
    ''' </summary>
    Private Sub CloseObject()
        ObjGeneral = Nothing
        ObjConnection = Nothing
    End Sub

    ''' <summary>
    ''' A System.Timers.Timer handler runs on a pool thread by default, so the label is hidden
    ''' through SetControlVisible. The timer is stopped first so it fires only once per start.
    ''' Errors are ignored here without a log entry.
    ''' </summary>
    Private Sub tmVisibleInitializingSetting_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        Try
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing
            SetControlVisible(lblInitializingSettings, False)  '22/05/2015
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Calls BackGroundProcess on each open form in every window of every template. It then
    ''' restarts the symbol background worker of the alert, compare-graph and favourites forms that
    ''' exist, skipping any that are Nothing.
    ''' </summary>
    Private Sub SetNewSymbolInDropDownList()
        Try
            For Each Template As Template In TemplateList.Templates
                For Each moduleController As ModuleController In Template.Windows
                    If moduleController.Form IsNot Nothing Then
                        moduleController.Form.BackGroundProcess()
                    End If
                Next
            Next
            If frmAlert IsNot Nothing Then
                frmAlert.InitializeSymbolBgWorker()
            End If
            If mdiPortal.frmCompareGraph IsNot Nothing Then
                mdiPortal.frmCompareGraph.InitializeSymbolBgWorker()
            End If
            If frmTotalScanManageFavorite IsNot Nothing Then
                frmTotalScanManageFavorite.InitializeSymbolBgWorker()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Saves only themes that were loaded (non-Nothing), each to LocalConfigTheme\key.xml. One Try
    ''' wraps the loop, so a failed save also skips the remaining themes.
    ''' </summary>
    Private Sub SaveListThemes()
        Try
            If ListTheme IsNot Nothing Then
                For Each keys In ListTheme.Keys
                    If ListTheme(keys) IsNot Nothing Then
                        ListTheme(keys).Filename = MainConfig.LocalConfigTheme & "\" & keys & ".xml"
                        ListTheme(keys).Save()
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Wired to both firewall radio buttons. The proxy group is usable only when the firewall
    ''' option is chosen, and the bLoaded guard keeps the initial form fill from marking the
    ''' connection as changed.
    ''' </summary>
    Private Sub RadioButton_NotUsingFirewall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton_NotUsingFirewall.CheckedChanged, RadioButton_UsingFirewall.CheckedChanged
        Try
            If bLoaded Then
                bConnectionChanged = True
                GroupBox_Proxy.Enabled = Not (RadioButton_NotUsingFirewall.Checked)
                Button2.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only flags the connection as changed and enables Apply, and only after loading is done.
    ''' </summary>
    Private Sub RadioButton_NotUsingProxy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If bLoaded Then
                bConnectionChanged = True
                Button2.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the user name and password boxes enabled only while authentication is ticked.
    ''' </summary>
    Private Sub RadioButton_UsingProxy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If bLoaded Then
                bConnectionChanged = True
                TextBox_ProxyUsername.Enabled = CheckBox_Authentication.Checked
                TextBox_ProxyPassword.Enabled = CheckBox_Authentication.Checked
                Button2.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Besides the enable state, writes "Y" or "N" into ObjConnection.Authentication. The write is
    ''' skipped when ObjConnection has been cleared.
    ''' </summary>
    Private Sub CheckBox_Authentication_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Authentication.CheckedChanged
        Try
            If bLoaded Then
                bConnectionChanged = True
                TextBox_ProxyUsername.Enabled = CheckBox_Authentication.Checked
                TextBox_ProxyPassword.Enabled = CheckBox_Authentication.Checked

                If ObjConnection IsNot Nothing Then
                    UpdateObjectCheckBoxValue(ObjConnection.Authentication, CheckBox_Authentication.Checked)
                End If

                Button2.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only the exact string "Y" ticks the box; "N", lower-case "y", an empty string or Nothing all
    ''' clear it. It also enables Apply, so loading values this way makes Apply clickable.
    ''' </summary>
    Private Sub UpdateCheckBoxValueProcess(ByVal CheckBoxObject As CheckBox, ByVal Value As String)
        Try
            If Value = "Y" Then
                CheckBoxObject.Checked = True
            Else
                CheckBoxObject.Checked = False
            End If
            Button2.Enabled = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' When called off the UI thread, marshals the update with a blocking Invoke; otherwise it
    ''' updates directly.
    ''' </summary>
    Private Sub UpdateCheckBoxValue(ByVal CheckBoxObject As CheckBox, ByVal Value As String)
        Try
            If Me.InvokeRequired Then
                Dim _UpdateCheckBoxValueHandler As New UpdateCheckBoxValueHandler(AddressOf UpdateCheckBoxValueProcess)
                Me.Invoke(_UpdateCheckBoxValueHandler, New Object() {CheckBoxObject, Value})
            Else
                UpdateCheckBoxValueProcess(CheckBoxObject, Value)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Writes the check state as "Y" or "N" into the passed property. On the direct path VB copies
    ''' the ByRef value back into the property when the call returns.
    ''' </summary>
    Private Sub UpdateObjectCheckBoxValue(ByRef ObjectUpdate As Object, ByVal Value As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim _UpdateObjectCheckBoxValueHandler As New UpdateObjectCheckBoxValueHandler(AddressOf UpdateObjectCheckBoxValueProcess)
                Me.Invoke(_UpdateObjectCheckBoxValueHandler, New Object() {ObjectUpdate, Value})
            Else
                UpdateObjectCheckBoxValueProcess(ObjectUpdate, Value)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A ticked box becomes "Y" and a clear one "N", the same strings UpdateCheckBoxValueProcess
    ''' reads back.
    ''' </summary>
    Private Sub UpdateObjectCheckBoxValueProcess(ByRef ObjectUpdate As Object, ByVal Value As Boolean)
        If Value Then
            ObjectUpdate = "Y"
        Else
            ObjectUpdate = "N"
        End If

        Button2.Enabled = True
    End Sub

    ''' <summary>
    ''' Apply: shows the blue status text, then runs DoApply.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            SetControlForeColor(lblInitializingSettings, Color.MediumBlue) '22/05/2015
            SetControlText(lblInitializingSettings, "Applying settings, Please wait...") '22/05/2015
            SetControlVisible(lblInitializingSettings, True) '22/05/2015
            DoApply()
            ' Apply stays disabled until the next edit enables it again. Exceptions here are
            ' logged and shown to the user.
            Button2.Enabled = False
        Catch ex As Exception
            ' On failure the status text is hidden again, and since the disable step was skipped,
            ' Apply stays enabled for a retry.
            SetControlVisible(lblInitializingSettings, False)
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles TextChanged rather than SelectedIndexChanged, so typed text as well as a picked item
    ''' marks the connection as changed.
    ''' </summary>
    Private Sub ComboBox_ProxyType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_ProxyType.TextChanged
        If bLoaded Then
            bConnectionChanged = True
            Button2.Enabled = True
        End If
    End Sub

    Private Sub TextBox_ProxyAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_ProxyAddress.TextChanged
        If bLoaded Then
            bConnectionChanged = True
            Button2.Enabled = True
        End If
    End Sub

    Private Sub TextBox_ProxyPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_ProxyPort.TextChanged
        If bLoaded Then
            bConnectionChanged = True
            Button2.Enabled = True
        End If
    End Sub

    Private Sub TextBox_ProxyUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_ProxyUsername.TextChanged
        If bLoaded Then
            bConnectionChanged = True
            Button2.Enabled = True
        End If
    End Sub

    Private Sub TextBox_ProxyPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_ProxyPassword.TextChanged
        If bLoaded Then
            bConnectionChanged = True
            Button2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The colour grid edits the ListTheme object in place, so changes reach disk through
    ''' SaveListThemes with no flag; Apply is not enabled here.
    ''' </summary>
    Private Sub PropertyGridColor_PropertyValueChanged1(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGridColor.PropertyValueChanged
    End Sub

    ''' <summary>
    ''' Sets the template refresh flag on mdiPortal and the general change flag, and stores "Y"/"N"
    ''' in ObjGeneral.Flash.
    ''' </summary>
    Private Sub CheckBox_Flash_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Flash.CheckedChanged
        If bLoaded Then
            mdiPortal.doAboutTemplate = True
            bGeneralChanged = True
            If ObjGeneral IsNot Nothing Then
                UpdateObjectCheckBoxValue(ObjGeneral.Flash, CheckBox_Flash.Checked)
            End If
            Button2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Font grid edits only raise bFontChanged and enable Apply; the grid already holds the edited
    ''' object.
    ''' </summary>
    Private Sub PropertyGridFont_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGridFont.PropertyValueChanged
        If bLoaded Then
            bFontChanged = True
            Button2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Resets the general settings to a fresh clsGeneralSetting, keeping the five news-bar font and
    ''' colour values. It saves the result to the general config file, starts the portal's apply
    ''' worker and refreshes the check boxes.
    ''' </summary>
    Private Sub ButtonRestoreGeneral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRestoreGeneral.Click
        Try
            Dim FontSizeTemp As String
            Dim FontNameTemp As String
            Dim BgColorNewsTemp As String
            Dim fontNewsTemp As String
            Dim hotNewsTemp As String

            FontNameTemp = MainGeneral.FontNameNewsBarefin         ' bo thuoc tinh khac ko thiet lap
            FontSizeTemp = MainGeneral.FontSizeNewsBareFin
            BgColorNewsTemp = MainGeneral.BgColorNewsBareFin
            fontNewsTemp = MainGeneral.FontNewsColoreFin
            hotNewsTemp = MainGeneral.HotNewsColorNewsBareFin

            ' After this, ObjGeneral and MainGeneral are the same instance, so later dialog edits
            ' write straight into the live settings.
            ObjGeneral = New clsGeneralSetting
            MainGeneral = ObjGeneral

            MainGeneral.FontSizeNewsBareFin = FontSizeTemp
            MainGeneral.FontNameNewsBarefin = FontNameTemp
            MainGeneral.BgColorNewsBareFin = BgColorNewsTemp
            MainGeneral.FontNewsColoreFin = fontNewsTemp
            MainGeneral.HotNewsColorNewsBareFin = hotNewsTemp

            MainGeneral.Save(MainConfig.LocalConfigGeneralFile)


            ' RunWorkerAsync throws on a busy BackgroundWorker, so a run already in progress is
            ' left to finish without a second start.
            If Not mdiPortal.bgWorkerSetGeneralConfig.IsBusy Then
                mdiPortal.bgWorkerSetGeneralConfig.RunWorkerAsync()
            End If
            ' Refilling the boxes raises CheckedChanged for any that change, and it also enables
            ' Apply.
            UpdateGeneral()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
