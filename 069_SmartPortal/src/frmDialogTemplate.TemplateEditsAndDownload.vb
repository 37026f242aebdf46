' Lets the user manage shared templates tab by tab. Uploads are checked against the server without
' waiting and then shown as tiles, and chosen tiles can be deleted from the server or written to
' local XML files. The per-tab state is keyed by GetTemplateType: the chosen tiles in
' dictListSelect and the server copies in dictTemplateOnServer. Each action therefore works on
' whichever tab is selected when it runs. An upload starts in EditTemplateToServer, its reply
' arrives in the completion handler, and ConfirmOverwriteTemplate inserts tiles from
' dictTemplateUploading. StartProgressBar wraps each server action, setting the progress bar and
' the upload and download buttons from the busy state and the permissions.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms.QuickBar

Partial Public Class frmDialogTemplate
    Inherits MasterForm

    ''' <summary>
    ''' A new selection dialog is assigned to this field for each overwrite confirmation.
    ''' </summary>
    Private WithEvents frmSelectTemplate As frmSelectTemplate
    ''' <summary>
    ''' Created on the first upload and kept for later ones; its ReturnValueCompleted event is
    ''' handled below.
    ''' </summary>
    Private WithEvents wsEditTemplateServer As wsRef.Service
    ''' <summary>
    ''' Working variable for SetNewPositionControl; after a layout pass it holds the last tile that
    ''' was placed.
    ''' </summary>
    Private WithEvents ucTemplate As ucTemplateUpload

#Region "  Variable "
#End Region

#Region "  Upload Template To Server "

#Region "Upload Template"

    ''' <summary>
    ''' Sends the caller's list string to the service under code "0034" and returns at once. The
    ''' shared flag on mdiPortal lets only one such request run. While the flag is False, a second
    ''' call does nothing, and only the completion handler sets it back to True.
    ''' </summary>
    Public Sub EditTemplateToServer(ByVal _strList As String)
        Try
            If mdiPortal.bGetWsUploadDownloadTemplate Then
                mdiPortal.bGetWsUploadDownloadTemplate = False
                ' Shows the progress bar and disables upload and download on the current tab until
                ' the reply arrives.
                StartProgressBar(True)
                If wsEditTemplateServer Is Nothing Then
                    wsEditTemplateServer = New wsRef.Service
                End If
                ' Address, proxy, keep-alive, SOAP version, timeout and HTTP version are copied
                ' from MainConfig on every call, not just when the object is created, so a
                ' configuration change applies to the next upload.
                wsEditTemplateServer.Url = mdlMain.MainConfig.WebService
                wsEditTemplateServer.Proxy = mdlMain.MainConfig.Myproxy

                wsEditTemplateServer.MyKeepAlive = MainConfig.KeepAlive
                wsEditTemplateServer.SoapVersion = MainConfig.SoapVersion
                wsEditTemplateServer.Timeout = MainConfig.TimeoutWS
                wsEditTemplateServer.MyHttpVersion = mdlMain.MainConfig.ProtocalVersion
                AddLogsTaggingGetWS("0034", wsEditTemplateServer.Url)
                ' The reply is raised later as ReturnValueCompleted; the same code "0034" is
                ' logged with the URL just before.
                wsEditTemplateServer.ReturnValueAsync(MainConfig.UserID, "0034", _strList)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' This runs when the asynchronous call ends, whether or not it succeeded. It reopens the
    ''' gate, restores the button states and shows the uploads (the reply names those that were
    ''' on the server already).
    ''' </summary>
    Private Sub wsEditTemplateServer_ReturnValueCompleted(sender As Object, e As wsRef.ReturnValueCompletedEventArgs) Handles wsEditTemplateServer.ReturnValueCompleted
        Try
            mdiPortal.bGetWsUploadDownloadTemplate = True
            StartProgressBar(False)
            ' When the call fails, only the gate and buttons are restored: no tiles are inserted
            ' and no message is shown.
            If e.Error Is Nothing Then ConfirmOverwriteTemplate(e.Result)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The reply lists, separated by ";", the names already on the server, each passed through
    ''' Decode. An empty reply means there is no clash, so every pending upload becomes a tile.
    ''' Otherwise the user chooses between overwriting and inserting nothing.
    ''' </summary>
    Private Sub ConfirmOverwriteTemplate(ByVal _listtemplate As String)
        Dim strMessage As String = ""
        Dim listTempName As New List(Of String)
        Dim bOverwrite As Boolean = True
        Try
            If _listtemplate <> "" Then
                ' For a reply whose parts decode to "X" and "Y", the message is "   - X", a new
                ' line, then "   - Y", with no line break after the last name.
                Dim arrTemp() As String = _listtemplate.Split(";"c)
                For m As Integer = 0 To arrTemp.Length - 1
                    strMessage &= "   - "
                    strMessage &= Decode(arrTemp(m))
                    If m <> arrTemp.Length - 1 Then
                        strMessage &= vbNewLine
                    End If
                Next
                If MsgBox("Already contains template them." & vbNewLine & strMessage & vbNewLine & "Do you want to overwrite ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confrim") = MsgBoxResult.Yes Then
                    ' The dialog lists every clashing name. Its result is not read, so ShowDialog
                    ' only pauses this method until the user closes it.
                    frmSelectTemplate = New frmSelectTemplate(" overwrite")

                    For i As Integer = 0 To arrTemp.Length - 1
                        If Decode(arrTemp(i)) <> "" Then
                            frmSelectTemplate.SetValueIntoListview(Decode(arrTemp(i)))
                            Dim bHave As Boolean = False
                            ' Looks for a tile with the same name and owner already in the panel,
                            ' ignoring case. Names found here go into listTempName so the loop
                            ' below does not add a second tile for them.
                            For Each ctl As Object In PanelActive.Controls
                                If TypeOf ctl Is ucTemplateUpload Then
                                    If CType(ctl, ucTemplateUpload).NameControl.ToLower = Decode(arrTemp(i)).ToLower AndAlso CType(ctl, ucTemplateUpload).NameUser.ToLower = MainConfig.UserID.ToLower Then
                                        bHave = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If bHave Then
                                listTempName.Add(Decode(arrTemp(i)))
                            End If
                        End If
                    Next
                    ' Modal: the insertion below runs only after the dialog closes.
                    frmSelectTemplate.ShowDialog()
                Else
                    StartProgressBar(False)
                    ' Answering No cancels every insertion, including uploads whose names the
                    ' server did not report.
                    bOverwrite = False
                End If
            Else
                ' Empty reply: bOverwrite stays True, so all pending uploads are inserted below.
                StartProgressBar(False)
            End If
            If bOverwrite Then
                For Each str As String In dictTemplateUploading.Keys
                    ' List.Contains matches the exact key string against the names collected
                    ' above.
                    If Not listTempName.Contains(str) Then
                        InsertTemplate(dictTemplateUploading(str), PanelActive)
                        ' The list for a tab is created the first time a template of that type is
                        ' recorded as on the server.
                        If Not dictTemplateOnServer.ContainsKey(GetTemplateType) Then
                            dictTemplateOnServer.Add(GetTemplateType, New List(Of clsUploadDownloadTemplate))
                        End If
                        dictTemplateOnServer(GetTemplateType).Add(dictTemplateUploading(str))
                    End If
                Next
            End If
            ' Re-runs the tab change handler so the view of the current tab reflects the new
            ' tiles.
            TabControlRemote_SelectedIndexChanged(Nothing, New EventArgs)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Delete Template"

    ''' <summary>
    ''' Shows one warning listing the templates the user may not delete and returns True. Returns
    ''' False for an empty list or after a logged error.
    ''' </summary>
    Private Function CannotDeletTemplate(ByVal _listCannotDelete As List(Of String)) As Boolean
        Try
            If _listCannotDelete.Count > 0 Then
                Dim strMessage As String = ""
                For m As Integer = 0 To _listCannotDelete.Count - 1
                    strMessage &= "   - "
                    strMessage &= _listCannotDelete(m)
                    If m <> _listCannotDelete.Count - 1 Then
                        strMessage &= vbNewLine
                    End If
                Next
                If strMessage <> "" Then
                    MsgBox("You can not delete template ,these template you have not created." & vbNewLine & vbNewLine & strMessage & vbNewLine, MsgBoxStyle.Exclamation, "Warning !")
                End If
                Return True
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Deletes the chosen tiles of the current tab that belong to the current user, comparing ids
    ''' without regard to case. Tiles and server lists are updated locally first, then one request
    ''' carries every deletion; tiles owned by others stay and are named in a warning.
    ''' </summary>
    Private Sub DeleteTemplate()
        Try
            If PanelActive IsNot Nothing Then
                Dim listDelete As New List(Of String)
                Dim strTemplate As String = ""
                Dim lisCannotDelete As New List(Of String)
                Dim listControls As New List(Of ucTemplateUpload)
                If dictListSelect.ContainsKey(GetTemplateType) Then
                    For Each ctl As ucTemplateUpload In dictListSelect(GetTemplateType)
                        Dim template As clsUploadDownloadTemplate = CType(ctl.Tag, clsUploadDownloadTemplate)
                        If template.UserID.ToLower = MainConfig.UserID.ToLower Then
                            ' Record format is CustomerID;TemplateTypeID;UserID;encoded name, e.g.
                            ' "C1;2;u1;" followed by the output of Encode.
                            strTemplate = template.CustomerID & ";" & template.TemplateTypeID & ";" & template.UserID & ";" & Encode(template.TemplateName)
                            If strTemplate <> "" Then
                                listDelete.Add(strTemplate)
                            End If
                            Dim IndexControls As Integer = PanelActive.Controls.IndexOf(ctl)
                            ' The tile leaves the panel at once, before the server request is
                            ' sent.
                            PanelActive.Controls.RemoveAt(IndexControls)
                            If dictTemplateOnServer.ContainsKey(GetTemplateType) Then
                                dictTemplateOnServer(GetTemplateType).Remove(template)
                            End If
                            listControls.Add(ctl)
                        Else
                            lisCannotDelete.Add(template.TemplateName)
                        End If
                    Next
                    ' Chosen tiles are removed from the selection only after the loop, because
                    ' removing items from a list while For Each walks it throws.
                    For Each ctrl As ucTemplateUpload In listControls
                        If dictListSelect(GetTemplateType).Contains(ctrl) Then
                            dictListSelect(GetTemplateType).Remove(ctrl)
                        End If
                    Next
                    ' Restacks the remaining tiles to close the gaps, then recolours them for the
                    ' new selection.
                    Call SetNewPositionControl(PanelActive)
                    Call SetColorControls(PanelActive)
                    Call CannotDeletTemplate(lisCannotDelete)
                    If listDelete.Count > 0 Then
                        StartProgressBar(True)
                        ' Records are joined by "$", e.g. two records become "r1$r2". Nothing is
                        ' sent when none of the chosen tiles belong to the user.
                        mdiPortal.DeleteTemplateServer(String.Join("$", listDelete.ToArray))
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Stacks tiles top to bottom by their index in the panel's Controls collection, so any other
    ''' control in the panel also takes a slot. AutoScrollPosition is zero or negative when
    ''' scrolled. With tiles 30 high, index 2 scrolled 50 down gives y = 2*30 + (-50) = 10.
    ''' </summary>
    Public Sub SetNewPositionControl(ByVal _panelEdit As System.Windows.Forms.Panel)
        Try
            Dim nYTemplate As Integer = 0
            For m As Integer = 0 To _panelEdit.Controls.Count - 1
                If TypeOf _panelEdit.Controls(m) Is ucTemplateUpload Then
                    ucTemplate = _panelEdit.Controls(m)
                    nYTemplate = m * ucTemplate.Height
                    ucTemplate.Location = New Point(_panelEdit.AutoScrollPosition.X, nYTemplate + _panelEdit.AutoScrollPosition.Y)
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Enables delete only when the permission table has an entry for the current tab's type. When
    ''' the table is Nothing the button is left as it is.
    ''' </summary>
    Private Sub ChkPermissionDelete()
        Try
            If dictPermissionUpTemplate IsNot Nothing Then
                If Not dictPermissionUpTemplate.ContainsKey(GetTemplateType) Then
                    btnDeletefromServer.Enabled = False
                Else
                    btnDeletefromServer.Enabled = True
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Maps tab index 0 to User, 1 to Broker, 2 to Special and 3 to System; all per-tab
    ''' dictionaries are keyed by this value.
    ''' </summary>
    Public Function GetTemplateType() As UploadDownloadTemplateType
        Try
            If dictPermissionUpTemplate IsNot Nothing Then
                If TabControlRemote.SelectedIndex = 0 Then
                    Return UploadDownloadTemplateType.User
                ElseIf TabControlRemote.SelectedIndex = 1 Then
                    Return UploadDownloadTemplateType.Broker
                ElseIf TabControlRemote.SelectedIndex = 2 Then
                    Return UploadDownloadTemplateType.Special
                ElseIf TabControlRemote.SelectedIndex = 3 Then
                    Return UploadDownloadTemplateType.System
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Reached when the permission table is Nothing, no tab of index 0 to 3 is selected, or an
        ' error was logged.
        Return UploadDownloadTemplateType.blank
    End Function


    ''' <summary>
    ''' Writes each chosen tile's template to a local XML file and updates the local template list,
    ''' list view and hotkeys. An open template with that name is reopened. One error ends the whole
    ''' loop, and the progress bar is hidden in every case.
    ''' </summary>
    Private Sub DownloadTemplate()
        Try
            If PanelActive IsNot Nothing Then
                ProgressBar1.Visible = True
                PanelActive.Focus()
                If dictListSelect.ContainsKey(GetTemplateType) Then
                    For Each ctl As ucTemplateUpload In dictListSelect(GetTemplateType)
                        If TypeOf ctl.Tag Is clsUploadDownloadTemplate Then
                            Dim template As clsUploadDownloadTemplate = CType(ctl.Tag, clsUploadDownloadTemplate)
                            Dim _templateFile As String = GetLocalTemplateFile(template.TemplateName)
                            ' Names that resolve outside the template folder are skipped and
                            ' nothing is written for them.
                            If _templateFile Is Nothing Then
                                Continue For
                            End If
                            Dim _bExist As Boolean = My.Computer.FileSystem.FileExists(_templateFile)
                            Dim _bReplace As Boolean = False
                            Dim _bInsert As Boolean = False
                            Dim _hotkey As String = ""
                            ' A missing file means a new entry is added; an existing file is only
                            ' replaced when the user answers Yes, and then the current list item
                            ' is updated instead.
                            If Not _bExist Then
                                _bReplace = True
                                _bInsert = True
                            Else
                                If MsgBox("Already contains a file named '" & template.TemplateName & "'" & vbNewLine & vbNewLine & "Do you want to replace '" & template.TemplateName & "' ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confrim") = MsgBoxResult.Yes Then
                                    _bReplace = True
                                End If
                            End If
                            If _bReplace Then
                                ' A hotkey already in use locally is dropped ("0") unless the
                                ' template is a standard one; "0" is then shown as an empty hotkey
                                ' column.
                                If mdlMain.TemplateList.ContainHotkey(template.TemplateHotkey) AndAlso (Not IsStandardTemplate(template.TemplateName)) Then
                                    template.TemplateHotkey = "0"
                                End If
                                If template.TemplateHotkey <> "0" Then
                                    _hotkey = mdlFunctions.GetHotKeysName(template.TemplateHotkey)
                                Else
                                    _hotkey = ""
                                End If
                                Dim _desc As String = template.TemplateDesc
                                Dim item As ListViewItem
                                If _bInsert Then
                                    item = ListViewTemplate.Items.Add(template.TemplateName, template.TemplateName, 0)
                                    item.SubItems.Add(_hotkey)
                                    item.SubItems.Add(_desc)
                                    mdiPortal.AddNewLink(template.TemplateName, template.TemplateHotkey, mdiPortal.PanelCustomize, True)
                                Else
                                    item = ListViewTemplate.Items.Item(template.TemplateName)
                                    ' An item with only its name cell gets the hotkey and
                                    ' description cells added; otherwise cells 1 and 2 are
                                    ' overwritten.
                                    If item.SubItems.Count = 1 Then
                                        item.SubItems.Add(_hotkey)
                                        item.SubItems.Add(_desc)
                                    Else
                                        item.SubItems.Item(1).Text = _hotkey
                                        item.SubItems.Item(2).Text = _desc
                                    End If
                                    ListViewTemplate.Invalidate()
                                End If
                                mdlMain.TemplateList.UpdateHotkey(template.TemplateName, template.TemplateHotkey, 0, True)
                                mdlMain.TemplateList.UpdateDetialTemplate(template.TemplateName, template.TemplateDesc)

                                If template.TemplateValue <> "" Then
                                    template.TemplateValue = template.TemplateValue.Trim
                                End If
                                ' The append argument is False, so any old file content is
                                ' replaced by the trimmed value.
                                My.Computer.FileSystem.WriteAllText(_templateFile, template.TemplateValue, False)
                                ' If the template is loaded, its form is closed and it is dropped
                                ' from the list and its tab. Reloading it by name then shows the
                                ' new file content.
                                If mdlMain.TemplateList.ContainName(template.TemplateName) Then
                                    Dim oOpenTemplate As Template = mdlMain.TemplateList.GetTemplateByName(template.TemplateName)
                                    Dim nIndex As Integer = mdlMain.TemplateList.Templates.IndexOf(oOpenTemplate)
                                    oOpenTemplate.CloseForm(0)
                                    mdlMain.TemplateList.Templates.RemoveAt(nIndex)
                                    Dim tbPage As TabPage = Nothing
                                    For Each tabPanel As TabPage In mdiPortal.TabControlTemplate.TabPages
                                        If tabPanel.Name = template.TemplateName Then
                                            tbPage = tabPanel
                                            Exit For
                                        End If
                                    Next
                                    If tbPage IsNot Nothing Then
                                        mdiPortal.TabControlTemplate.TabPages.Remove(tbPage)
                                    End If
                                    mdiPortal.LoadTemplateByClick(template.TemplateName)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs even after an error, so the progress bar never stays visible.
            ProgressBar1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Builds LocalTemplatePath\name.xml and returns Nothing when the full path falls outside that
    ''' folder. For example, a name of "..\x" resolves to the parent folder. Errors from
    ''' Path.GetFullPath are not caught here and go to the caller's handler.
    ''' </summary>
    Private Function GetLocalTemplateFile(ByVal _templateName As String) As String
        Dim strFile As String = MainConfig.LocalTemplatePath & "\" & _templateName & ".xml"
        Dim strBase As String = Path.GetFullPath(MainConfig.LocalTemplatePath & "\")
        ' Adding the trailing separator makes the prefix check reject a sibling folder whose name
        ' merely starts with the same text, such as "Templates2".
        If Not strBase.EndsWith(Path.DirectorySeparatorChar) Then
            strBase &= Path.DirectorySeparatorChar
        End If
        If Not Path.GetFullPath(strFile).StartsWith(strBase, StringComparison.OrdinalIgnoreCase) Then
            Return Nothing
        End If
        Return strFile
    End Function

#End Region

#Region "  Public Functions "

    ''' <summary>
    ''' Pass True while a server action runs and False when it ends. Buttons are disabled while
    ''' busy; once idle, each tab enables them only as its permissions allow. A blank type changes
    ''' no button.
    ''' </summary>
    Public Sub StartProgressBar(ByVal bStart As Boolean)
        Try
            PanelActive.Focus()
            ProgressBar1.Visible = bStart
            If dictPermissionUpTemplate IsNot Nothing Then
                If GetTemplateType() = UploadDownloadTemplateType.User Then
                    If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.User) Then
                        btnUpload.Enabled = Not bStart
                        btnDownload.Enabled = Not bStart
                    Else
                        btnUpload.Enabled = False
                        btnDownload.Enabled = False
                    End If
                ElseIf GetTemplateType() = UploadDownloadTemplateType.Broker Then
                    ' Broker and System downloads need no permission, only an idle state.
                    btnDownload.Enabled = Not bStart
                    If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.Broker) Then
                        btnUpload.Enabled = Not bStart
                    Else
                        btnUpload.Enabled = False
                    End If
                ElseIf GetTemplateType() = UploadDownloadTemplateType.Special Then
                    If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.Special) Then
                        btnUpload.Enabled = Not bStart
                    Else
                        btnUpload.Enabled = False
                    End If
                    ' Special downloads are checked in the feature permission table, not the
                    ' upload permission table.
                    If dictPermission.ContainsKey(FeatureType.DownloadSpecialTemplate) Then
                        btnDownload.Enabled = Not bStart
                    Else
                        btnDownload.Enabled = False
                    End If
                ElseIf GetTemplateType() = UploadDownloadTemplateType.System Then
                    btnDownload.Enabled = Not bStart
                    If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.System) Then
                        btnUpload.Enabled = Not bStart
                    Else
                        btnUpload.Enabled = False
                    End If
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "  Uploadcontrol Events"

    ''' <summary>
    ''' A left-button move starts a copy drag carrying the text "ucTemplate" from the list view.
    ''' DoDragDrop returns only when the drag ends.
    ''' </summary>
    Private Sub ucTemplate_ClickMouseMove(ByVal bClickLeft As Boolean)
        Try
            If bClickLeft Then
                ListViewTemplate.DoDragDrop("ucTemplate", DragDropEffects.Copy)
            Else
                ' Focus moves to the panel unless the list view already has it.
                If Not ListViewTemplate.Focused Then
                    PanelActive.Focus()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ucTemplate_ClickMouseUp(ByVal oitem As ucTemplateUpload)
        ' The new list is stored only when the current tab has no selection list yet; otherwise it
        ' is discarded. Each tile is then toggled in that list and all tiles are recoloured.
        Dim listOther As New List(Of ucTemplateUpload)
        Try
            ' A click chooses the tile or, when chosen, leaves it.
            If Not dictListSelect.ContainsKey(GetTemplateType) Then dictListSelect.Add(GetTemplateType, listOther)
            If dictListSelect(GetTemplateType).Contains(oitem) Then dictListSelect(GetTemplateType).Remove(oitem) Else dictListSelect(GetTemplateType).Add(oitem)
            SetColorControls(PanelActive)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
