' Lets the user pick a folder of template XML files, lists each file with its validity, hotkey and
' status, and imports the checked ones to the server in batches. Loading starts from Shown or a
' folder browse: a BackgroundWorker runs LoadTemplate, which marshals onto the UI thread, reads
' any server hotkeys and starts a 10 ms timer. Each timer tick adds one file's row to the list
' view. An import click disables the controls, and a second BackgroundWorker runs ImportTemplate
' on the UI thread to ask questions and load the templates into oListImportTemplateFiles. A
' dedicated thread then sends that list through ImportTemplateToServer. The flags bDoAction,
' bCheckFromAll and bCheckFromClient keep timer ticks and check-box events from re-entering one
' another.
Imports System.IO
Imports System.Reflection
Imports TorneRel.Libraries.Serialization

Public Class frmImportFile

    ''' <summary>
    ''' These delegates let each helper call itself again through Me.Invoke when it runs off the UI
    ''' thread. For this one, the second argument carries validity, with True meaning a usable file,
    ''' as SetValueIntoListView passes it.
    ''' </summary>
    Private Delegate Sub SetValueIntoListViewHandler(ByVal filename As String, ByVal bIsBroken As Boolean)
    Private Delegate Sub CloseFormHandler()
    Private Delegate Sub SetControlEnabledHandler(oitem As Object, bRet As Boolean)
    Private Delegate Sub SetControlTextHandler(oitem As Object, strRet As String)
    Private Delegate Sub SetControlVisibleHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Delegate Sub LoadTemplateHandler()
    Private Delegate Sub SetComponentPositionHandler()
    Private Delegate Sub SetCheckBoxChackedHandler(oitem As Object, ByVal bCheck As Boolean)
    Private Delegate Sub ImportTemplateHandler()
    Private Delegate Sub CheckBoxAllCheckedChangedHandler(bRet As Boolean)

    ''' <summary>
    ''' Holds one template chosen for import: the full source path, the name without extension that
    ''' is used as the template and hotkey key, and the deserialized template.
    ''' </summary>
    Private Class ImportTemplateItem
        Public filename As String = ""
        Public template_name As String = ""
        Public data As Template = Nothing
    End Class

    ''' <summary>
    ''' Folder combined with each row's file name when templates are opened for import; after a
    ''' browse it equals SelectedPath.
    ''' </summary>
    Dim Path As String = ""
    ''' <summary>
    ''' Folder scanned for top-level *.xml files. Its last segment also builds the server key, and
    ''' its immediate subfolders are copied when the subfolder option is on.
    ''' </summary>
    Dim SelectedPath As String = ""
    ''' <summary>
    ''' Counts rows reported valid by the file check, including valid rows later relabelled as
    ''' standard or cancelled; shown as the numerator of lblCanImportTemplateNumber.
    ''' </summary>
    Dim intCompleteNumber As Integer = 0
    Dim intBrokenNumber As Integer = 0
    ''' <summary>
    ''' Set while the select-all box checks or unchecks rows in bulk, so ItemCheck does not veto
    ''' rows and ItemChecked does not recount after each one.
    ''' </summary>
    Private bCheckFromAll As Boolean = False
    ''' <summary>
    ''' Set while CheckSelectAll updates the select-all box from code, so its CheckedChanged handler
    ''' does not check or uncheck every row in return.
    ''' </summary>
    Private bCheckFromClient As Boolean = False

    ''' <summary>
    ''' Busy flag for timer ticks, read and set under oTickLock so only one tick processes a file at
    ''' a time.
    ''' </summary>
    Private bDoAction As Boolean = False
    ''' <summary>
    ''' Full paths of the XML files found by the last load; intCurIdx walks through them one per
    ''' tick.
    ''' </summary>
    Private oAllFileName As New List(Of String)
    Private oTickLock As New Object

    ''' <summary>
    ''' When True the form runs unattended: the subfolder option is hidden, every selectable row is
    ''' checked once loading ends, the import starts by itself, and the form closes without a
    ''' success message.
    ''' </summary>
    Public _bIsAutoImportTemplate As Boolean = False

    ''' <summary>
    ''' Created once by InitialTimer and reused for later loads; its Elapsed handler runs on
    ''' thread-pool threads.
    ''' </summary>
    Private WithEvents tmTimer As System.Timers.Timer = Nothing

    Private oListImportTemplateFiles As New List(Of ImportTemplateItem)
    ''' <summary>
    ''' Maps a template name without extension to the hotkey code read from the server copy. An
    ''' entry whose code is already held by a different existing template is removed, so that
    ''' template is imported with hotkey 0.
    ''' </summary>
    Private dictTemplateHotKeys As Dictionary(Of String, Integer) = Nothing
    ''' <summary>
    ''' Decompressed server template data, reset on each load; left empty when the server call fails
    ''' or returns no template entry.
    ''' </summary>
    Private strTemplateDataFromServer As String = ""
    Private intCurIdx As Integer = 0

    ''' <summary>
    ''' Centres the progress and loading labels on the form; for example, a form 800 wide and a
    ''' label 200 wide put the label at x = 300.
    ''' </summary>
    Private Sub SetComponentPosition()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetComponentPositionHandler(AddressOf SetComponentPosition), New Object() {})
            Else
                lblImportProgress.Location = New Point(CInt((Me.Width - lblImportProgress.Width) / 2), CInt((Me.Height - lblImportProgress.Height) / 2))
                lblLoading.Location = New Point(CInt((Me.Width - lblLoading.Width) / 2), CInt((Me.Height - lblLoading.Height) / 2))
            End If
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the line reported by GetErrorLineNumber, and every handler below writes the same
            ' format.
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread and sets the Checked state only when the object is a CheckBox;
    ''' anything else is ignored.
    ''' </summary>
    Private Sub SetCheckBoxChecked(oitem As Object, ByVal bCheck As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetCheckBoxChackedHandler(AddressOf SetCheckBoxChecked), New Object() {oitem, bCheck})
            Else
                If TypeOf oitem Is CheckBox Then
                    DirectCast(oitem, CheckBox).Checked = bCheck
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Path is where files are opened from at import time, while SelectedPath is where files are
    ''' listed from; a browse later makes them the same folder.
    ''' </summary>
    Sub New(ByVal _path As String, ByVal _selectedpath As String)
        Try
            InitializeComponent()
            Path = _path
            Me.SelectedPath = _selectedpath
            Me.userResizable = False
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Looks through the hotkeys of the already loaded TemplateList and returns a new HotKey
    ''' holding the first owner name found for this code, or Nothing when the list is empty or the
    ''' code is unused.
    ''' </summary>
    Private Function GetHotKeyByCode(ByVal intHotKeyCode As Integer) As HotKey
        Dim hk As HotKey = Nothing
        Dim item As HotKey

        Try
            If TemplateList IsNot Nothing AndAlso TemplateList.HotKeys IsNot Nothing AndAlso TemplateList.HotKeys.Count > 0 Then
                For Each item In TemplateList.HotKeys
                    If item.cb = intHotKeyCode Then
                        hk = New HotKey
                        With hk
                            .NameTemplate = item.NameTemplate
                            .cb = intHotKeyCode
                        End With
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return hk
    End Function

    Private Sub ListView1_DrawSubItem(sender As Object, e As DrawListViewSubItemEventArgs)
    End Sub

    ''' <summary>
    ''' Adds one row for a file name with extension. The row's Tag decides whether the row may be
    ''' checked, its colour and status text give the outcome, and subitem 1 keeps the file name that
    ''' ImportTemplate later combines with Path.
    ''' </summary>
    Public Sub SetValueIntoListView(ByVal filename As String, ByVal bIsValid As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetValueIntoListViewHandler(AddressOf SetValueIntoListView), New Object() {filename, bIsValid})
            Else
                Dim isFoundAnother As Boolean = False
                Dim item As ListViewItem = Nothing
                Dim fcolor As Color = Drawing.Color.DarkBlue
                Dim strStatus As String = "File complete"
                Dim strTemplateName As String = ""
                Dim strTemplateNameOnly As String = ""
                Dim strHotKeyCode As String = ""
                Dim strHotKey As String = ""
                Dim hks As HotKey = Nothing

                strHotKeyCode = ""
                strHotKey = ""
                strTemplateName = filename

                item = New ListViewItem
                fcolor = Drawing.Color.DarkBlue
                strStatus = "File complete"
                ' A failed file check turns the row red and updates the broken-template label
                ' right away, while a passing check only raises intCompleteNumber.
                If bIsValid = False Then
                    strStatus = "File not complete"
                    fcolor = Drawing.Color.Red
                    strTemplateName = strTemplateName
                    intBrokenNumber += 1
                    SetControlText(lblBrokenTemplate, "* Broken Template : " + intBrokenNumber.ToString("#,##0"))
                Else
                    intCompleteNumber += 1
                End If

                ' Tag starts as the check result, so broken files cannot be ticked; the later
                ' rules may overwrite it.
                item.Tag = bIsValid

                strTemplateNameOnly = IO.Path.GetFileNameWithoutExtension(strTemplateName)
                ' Two lookups are made: first the hotkey code for this template from the server
                ' data, then that code's display name from dictHotKeysName. Either can be missing,
                ' which leaves the hotkey column blank.
                If dictTemplateHotKeys IsNot Nothing AndAlso dictTemplateHotKeys.ContainsKey(strTemplateNameOnly) Then
                    strHotKeyCode = CStr(dictTemplateHotKeys(strTemplateNameOnly))
                    If dictHotKeysName IsNot Nothing AndAlso dictHotKeysName.ContainsKey(CInt(strHotKeyCode)) Then
                        strHotKey = dictHotKeysName(CInt(strHotKeyCode))
                    End If
                End If

                ' Code 0 or a non-numeric code skips the clash test, because such a template has
                ' no hotkey to clash.
                If strHotKeyCode <> "" AndAlso IsNumeric(strHotKeyCode) AndAlso CInt(strHotKeyCode) > 0 Then
                    hks = GetHotKeyByCode(CInt(strHotKeyCode))
                    If hks IsNot Nothing Then
                        ' If the code already belongs to another existing template, the row shows
                        ' "(Duplicate-Cancelled)" and the entry is dropped, so
                        ' ImportTemplateToServer sends hotkey 0 for it. If the owner has the same
                        ' name, the hotkey is kept.
                        If strTemplateNameOnly <> hks.NameTemplate Then
                            isFoundAnother = True
                            strHotKey += " (Duplicate-Cancelled)"
                            dictTemplateHotKeys.Remove(strTemplateNameOnly)
                        End If
                    End If
                End If

                ' A valid file whose name is a known standard template is labelled "Standard
                ' Template" but keeps Tag True, so it stays checkable and dark blue. Clearing
                ' bIsValid here also keeps it out of the cancelled test below.
                If bIsValid = True Then
                    If dictTemplateInfoDetail.ContainsKey(strTemplateNameOnly) Then
                        Dim tti As TemplateInfoDetailItem = dictTemplateInfoDetail(strTemplateNameOnly)
                        If tti.type = enumTemplateTypeId.standard_template Then
                            bIsValid = False
                            item.Tag = True
                            strStatus = "Standard Template"
                        End If
                    End If
                End If

                ' A valid file listed in dictTempRemoveOldTemplates is greyed out and made
                ' uncheckable through Tag False.
                If bIsValid = True Then
                    If dictTempRemoveOldTemplates IsNot Nothing AndAlso dictTempRemoveOldTemplates.ContainsKey(strTemplateNameOnly) Then
                        item.Tag = False
                        bIsValid = False
                        fcolor = Drawing.Color.Gray
                        strStatus = "Cancelled Template"
                    End If
                End If

                item.ForeColor = fcolor
                ' The first column is a 1-based running row number; with three rows already
                ' listed, the new row shows "4".
                item.Text = (Me.ListView1.Items.Count + 1).ToString("###0")
                item.SubItems.Add(strTemplateName)
                item.SubItems.Add(strHotKey)
                item.SubItems.Add(strStatus)
                Me.ListView1.Items.Add(item)
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Counts checked rows whose name has no entry in dictTemplateInfoDetail, which are templates
    ''' that do not exist yet. Rows already known add nothing, whatever their type. The count is
    ''' given to CheckSaveCustomizeTemplateLimit.
    ''' </summary>
    Private Function GetCountCustomizeNumberOnly() As Integer
        Dim intRet As Integer = 0
        Dim strTemplateNameOnly As String = ""
        Dim item As ListViewItem

        If Me.ListView1.CheckedItems IsNot Nothing AndAlso Me.ListView1.CheckedItems.Count > 0 Then
            For Each item In Me.ListView1.CheckedItems
                strTemplateNameOnly = IO.Path.GetFileNameWithoutExtension(item.SubItems(1).Text)
                If dictTemplateInfoDetail.ContainsKey(strTemplateNameOnly) Then
                    If dictTemplateInfoDetail(strTemplateNameOnly).type <> enumTemplateTypeId.customize_template Then
                    End If
                Else
                    intRet += 1
                End If
            Next
        End If

        Return intRet
    End Function

    ''' <summary>
    ''' Marshals to the UI thread and writes the text by control type. A ComboBox gets the string as
    ''' its selected item, and types not listed are ignored.
    ''' </summary>
    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If (Me.InvokeRequired) Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlText), New Object() {oitem, strRet})
            Else
                If TypeOf oitem Is Label Then
                    DirectCast(oitem, Label).Text = strRet
                ElseIf TypeOf oitem Is ToolStripStatusLabel Then
                    DirectCast(oitem, ToolStripStatusLabel).Text = strRet
                ElseIf TypeOf oitem Is ToolStripLabel Then
                    DirectCast(oitem, ToolStripLabel).Text = strRet
                ElseIf TypeOf oitem Is TabPage Then
                    DirectCast(oitem, TabPage).Text = strRet
                ElseIf TypeOf oitem Is Button Then
                    DirectCast(oitem, Button).Text = strRet
                ElseIf TypeOf oitem Is TextBox Then
                    DirectCast(oitem, TextBox).Text = strRet
                ElseIf TypeOf oitem Is ComboBox Then
                    DirectCast(oitem, ComboBox).SelectedItem = strRet
                ElseIf TypeOf oitem Is DateTimePicker Then
                    ' A DateTimePicker is only set when the string parses as a date; rendering it
                    ' as yyyy-MM-dd and parsing it back drops the time part.
                    If strRet <> "" AndAlso IsDate(strRet) Then
                        DirectCast(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                    End If
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only labels, text boxes and buttons are handled; other types are left unchanged.
    ''' </summary>
    Private Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlVisibleHandler(AddressOf SetControlVisible), New Object() {oitem, bRet})
            Else
                If (TypeOf oitem Is Label) Then
                    DirectCast(oitem, Label).Visible = bRet
                ElseIf (TypeOf oitem Is TextBox) Then
                    DirectCast(oitem, TextBox).Visible = bRet
                ElseIf (TypeOf oitem Is Button) Then
                    DirectCast(oitem, Button).Visible = bRet
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Turns the seven controls that loading and importing disable back on; used by the error
    ''' paths.
    ''' </summary>
    Private Sub EnableImportControls()
        SetControlEnabled(chkSelectTemplate, True)
        SetControlEnabled(ButtonClose, True)
        SetControlEnabled(ButtonImport, True)
        SetControlEnabled(btnBrowns, True)
        SetControlEnabled(chkIncludeSubFolder, True)
        SetControlEnabled(chkHotKeys, True)
        SetControlEnabled(ListView1, True)
    End Sub

    ''' <summary>
    ''' DoWork calls this from a worker thread, so the Invoke moves the whole import onto the UI
    ''' thread, where MsgBox and the question dialog must run. The worker's DoWork returns only
    ''' after the UI thread finishes this body.
    ''' </summary>
    Private Sub ImportTemplate()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ImportTemplateHandler(AddressOf ImportTemplate), New Object() {})
            Else
                Dim MyDialog As frmDialogImportQuestion = Nothing
                Dim bImportChildFolder As Boolean = False
                Dim objTemplate As Template = Nothing
                Dim filename As String = ""
                Dim TemplateName As String = ""
                Dim ds As DialogResult
                Dim dirData As IO.DirectoryInfo
                Dim folders As IO.DirectoryInfo()
                Dim item As IO.DirectoryInfo
                Dim i As Integer = 0

                Dim bkImportTemplateItem As ImportTemplateItem = Nothing
                Dim iiTemplateItem As ImportTemplateItem = Nothing

                ' Only a manual run insists on a checked row or the subfolder option; an
                ' unattended run goes on even with nothing checked.
                If _bIsAutoImportTemplate = False Then
                    If ListView1.CheckedItems Is Nothing OrElse ListView1.CheckedItems.Count <= 0 Then
                        If chkIncludeSubFolder.Checked = False Then
                            MsgBox("Please select template or import options before import template !", MsgBoxStyle.Exclamation, "Warning !")
                            SetControlEnabled(chkSelectTemplate, True)
                            SetControlEnabled(ButtonClose, True)
                            SetControlEnabled(ButtonImport, True)
                            SetControlEnabled(btnBrowns, True)
                            SetControlEnabled(chkIncludeSubFolder, True)
                            SetControlEnabled(chkHotKeys, True)
                            SetControlEnabled(ListView1, True)
                            Exit Sub
                        End If
                    End If
                End If

                ' The customize-template limit is tested before any copying or loading, so a
                ' refusal leaves the disk and the server untouched and just gives back the
                ' controls.
                If CheckSaveCustomizeTemplateLimit(GetCountCustomizeNumberOnly()) = False Then
                    SetControlEnabled(chkSelectTemplate, True)
                    SetControlEnabled(ButtonClose, True)
                    SetControlEnabled(ButtonImport, True)
                    SetControlEnabled(btnBrowns, True)
                    SetControlEnabled(chkIncludeSubFolder, True)
                    SetControlEnabled(chkHotKeys, True)
                    SetControlEnabled(ListView1, True)
                    Exit Sub
                End If

                ' Each immediate subfolder of SelectedPath is copied into a folder of the same
                ' name under the local template path. This happens before the checked rows are
                ' read, and whether or not any row is checked.
                If chkIncludeSubFolder.Checked = True Then
                    bImportChildFolder = True
                    dirData = New IO.DirectoryInfo(Me.SelectedPath)
                    folders = dirData.GetDirectories()
                    Dim dirDest As String = ""
                    For Each item In folders
                        dirDest = IO.Path.Combine(MainConfig.LocalTemplatePath, item.Name)
                        DirectoryCopy(item.FullName, dirDest, True)
                    Next
                End If

                objTemplate = Nothing
                filename = ""
                oListImportTemplateFiles.Clear()
                ds = Windows.Forms.DialogResult.No

                ' Rows are walked by index so the file name in subitem 1 can be read and combined
                ' with Path to give the file to load.
                If ListView1.CheckedItems IsNot Nothing AndAlso ListView1.CheckedItems.Count > 0 Then
                    For i = 0 To ListView1.Items.Count - 1
                        If ListView1.Items(i).Checked = True Then
                            TemplateName = ListView1.Items(i).SubItems(1).Text
                            filename = IO.Path.Combine(Path, TemplateName)
                            ' Only a template that already exists and is not standard needs the
                            ' overwrite question; new or standard ones are loaded at once through
                            ' the Else branch below.
                            If dictTemplateInfoDetail.ContainsKey(IO.Path.GetFileNameWithoutExtension(TemplateName)) = True AndAlso dictTemplateInfoDetail(IO.Path.GetFileNameWithoutExtension(TemplateName)).is_standard = False Then
                                ' display question
                                If MyDialog Is Nothing OrElse MyDialog.DialogResult <> Windows.Forms.DialogResult.OK Then
                                    If MyDialog Is Nothing Then
                                        MyDialog = New frmDialogImportQuestion
                                    End If
                                    MyDialog.SetTextDisplay("Template", TemplateName)
                                    ds = MyDialog.ShowDialog
                                    If ds = Windows.Forms.DialogResult.Cancel Then
                                        Exit For
                                    ElseIf ds <> Windows.Forms.DialogResult.Yes AndAlso ds <> Windows.Forms.DialogResult.OK Then
                                        Continue For
                                    Else
                                        ' The loaded template's Filename is cleared and its Name
                                        ' is set from the file name, so the server copy is named
                                        ' after the file rather than the name stored inside it.
                                        ' The same three steps repeat in both branches below.
                                        objTemplate = SerializeProvider.Load(filename, GetType(Template))
                                        objTemplate.Filename = ""
                                        objTemplate.Name = IO.Path.GetFileNameWithoutExtension(TemplateName)
                                        bkImportTemplateItem = New ImportTemplateItem
                                        With bkImportTemplateItem
                                            .filename = filename
                                            .template_name = IO.Path.GetFileNameWithoutExtension(TemplateName)
                                            .data = objTemplate
                                        End With
                                        oListImportTemplateFiles.Add(bkImportTemplateItem)
                                    End If
                                Else
                                    objTemplate = SerializeProvider.Load(filename, GetType(Template))
                                    objTemplate.Filename = ""
                                    objTemplate.Name = IO.Path.GetFileNameWithoutExtension(TemplateName)
                                    iiTemplateItem = New ImportTemplateItem
                                    With iiTemplateItem
                                        .filename = filename
                                        .template_name = IO.Path.GetFileNameWithoutExtension(TemplateName)
                                        .data = objTemplate
                                    End With
                                    oListImportTemplateFiles.Add(iiTemplateItem)
                                End If
                            Else
                                objTemplate = SerializeProvider.Load(filename, GetType(Template))
                                objTemplate.Filename = ""
                                objTemplate.Name = IO.Path.GetFileNameWithoutExtension(TemplateName)
                                iiTemplateItem = New ImportTemplateItem
                                With iiTemplateItem
                                    .filename = filename
                                    .template_name = IO.Path.GetFileNameWithoutExtension(TemplateName)
                                    .data = objTemplate
                                End With
                                oListImportTemplateFiles.Add(iiTemplateItem)
                            End If
                        End If
                    Next
                End If

                ' The dialog is disposed only once the loop is done, because its DialogResult
                ' drives the skip-question rule above.
                If MyDialog IsNot Nothing Then
                    MyDialog.Dispose()
                End If

                ' With the subfolder option on and no file loaded, the copy was the whole job, so
                ' the user is told it finished and the form closes.
                If bImportChildFolder = True AndAlso oListImportTemplateFiles.Count <= 0 Then
                    MsgBox("Template import process has completed", MsgBoxStyle.Information, "Information")
                    ListView1 = Nothing
                    CloseForm()
                End If

                ' ds keeps the last reply, or stays No when nothing was asked, so a Cancel drops
                ' every template gathered so far. Otherwise the upload runs on its own thread with
                ' bDoAction cleared first.
                If oListImportTemplateFiles.Count > 0 AndAlso ds <> Windows.Forms.DialogResult.Cancel Then
                    bDoAction = False
                    InitialTimerImportTemplate()
                Else
                    SetControlEnabled(chkSelectTemplate, True)
                    SetControlEnabled(ButtonClose, True)
                    SetControlEnabled(ButtonImport, True)
                    SetControlEnabled(btnBrowns, True)
                    SetControlEnabled(chkIncludeSubFolder, True)
                    SetControlEnabled(chkHotKeys, True)
                    SetControlEnabled(ListView1, True)

                    ' An unattended run with nothing to upload closes the form here instead of
                    ' waiting for the user.
                    If _bIsAutoImportTemplate = True Then
                        CloseForm()
                    End If
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            EnableImportControls()
            MsgBox("Template import process has not completed", MsgBoxStyle.Exclamation, "Warning !")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the thread started by InitialTimerImportTemplate. It walks oListImportTemplateFiles
    ''' in order, adds each template's hotkey id, and sends the items in batches through
    ''' SaveTemplateToServerNewLists while updating the progress label, then refreshes the
    ''' standard-template form and closes this one.
    ''' </summary>
    Private Sub ImportTemplateToServer()
        Try
            Dim itm As ImportTemplateItem = Nothing

            Dim iLeft As Double = 0
            Dim iTotal As Double = 0
            Dim iCount As Integer = 0
            Dim tmp As Template = Nothing
            Dim percent As Double

            iTotal = oListImportTemplateFiles.Count
            percent = 0
            iCount = 0
            Dim templates As List(Of SaveTemplateDataItem) = Nothing
            Dim iSendToSaveTemplate As Integer = -1
            Dim strSendToSaveTemplate As String = ""


            ' The batch size comes from a decoded permission value; if it is missing or not
            ' numeric, -1 means no batch is sent inside the loop and everything goes in the single
            ' send after it.
            strSendToSaveTemplate = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "SEND_TO_SAVE_TEMPLATE_NUMBER"))
            If strSendToSaveTemplate <> "" AndAlso IsNumeric(strSendToSaveTemplate) Then
                iSendToSaveTemplate = CInt(strSendToSaveTemplate)
            Else
                iSendToSaveTemplate = -1
            End If

            templates = New List(Of SaveTemplateDataItem)

            For Each itm In oListImportTemplateFiles
                Dim bditem As New SaveTemplateDataItem
                tmp = itm.data

                Dim strTemplateNameOnly As String = ""
                Dim iHotKey As Integer = 0
                strTemplateNameOnly = itm.template_name
                iHotKey = 0
                ' The hotkey id is 0 when the server data had no hotkey for this name or when the
                ' duplicate rule removed it.
                If dictTemplateHotKeys IsNot Nothing AndAlso dictTemplateHotKeys.ContainsKey(strTemplateNameOnly) Then
                    iHotKey = dictTemplateHotKeys(strTemplateNameOnly)
                End If

                bditem.template = tmp
                bditem.hotkey_id = iHotKey

                iCount += 1
                templates.Add(bditem)

                ' With a batch size of 4 and 10 templates, sends happen after items 4 and 8,
                ' giving 40% and 80%, and the last 2 go in the send after the loop at 100%. A
                ' batch size of 0 sends each template on its own.
                If iSendToSaveTemplate <> -1 AndAlso templates.Count >= iSendToSaveTemplate Then
                    ' save template to server.
                    Call SaveTemplateToServerNewLists(templates, False)
                    ' percent is the share of items sent so far. The equality test pins the last
                    ' full batch to exactly 100.
                    percent = (iCount * 100) / iTotal
                    If iCount >= oListImportTemplateFiles.Count Then
                        percent = 100
                    End If

                    SetControlText(lblImportProgress, "Import Template: " + percent.ToString("#,##0.00") + "%")
                    SetComponentPosition()
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                    templates.Clear()
                End If

            Next

            ' The leftover items that did not fill a batch are sent here, and the progress is then
            ' set to 100%.
            If templates.Count > 0 Then
                ' save template to server.
                Call SaveTemplateToServerNewLists(templates, False)
                percent = 100
                SetControlText(lblImportProgress, "Import Template: " + percent.ToString("#,##0.00") + "%")
                SetComponentPosition()
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                templates.Clear()
            End If

            ' If the standard-template form is open, it reloads so it shows the newly saved
            ' templates.
            If frmStandardTemplate IsNot Nothing Then
                frmStandardTemplate.RefreshAfterSaveTemplate()
            End If

            SetControlEnabled(chkSelectTemplate, True)
            SetControlEnabled(ButtonClose, True)
            SetControlEnabled(ButtonImport, True)
            SetControlEnabled(btnBrowns, True)
            SetControlEnabled(chkIncludeSubFolder, True)
            SetControlEnabled(chkHotKeys, True)
            SetControlEnabled(ListView1, True)

            ' The success message appears only in a manual run.
            If _bIsAutoImportTemplate = False Then
                frmMainAppRef.DisplayMsgBox("Import template is successfully.", MsgBoxStyle.Information, CType(0, MsgBoxResult), "Information")
            End If

            ListView1 = Nothing
            CloseForm()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            EnableImportControls()
            frmMainAppRef.DisplayMsgBox("Import template is not completed.", MsgBoxStyle.Exclamation, CType(0, MsgBoxResult), "Warning !")
        Finally
            ' Clears the busy flag whether the upload finished or failed.
            bDoAction = False
        End Try
    End Sub

    ''' <summary>
    ''' Closing has to run on the UI thread, so a call from the upload thread or a worker is sent
    ''' there through Invoke.
    ''' </summary>
    Private Sub CloseForm()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New CloseFormHandler(AddressOf CloseForm), New Object() {})
            Else
                Me.Close()
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A plain thread marked as background, so a running upload does not keep the process alive
    ''' once the application exits.
    ''' </summary>
    Private Sub InitialTimerImportTemplate()
        Try
            Dim bgImportTemplate As System.Threading.Thread
            bgImportTemplate = New System.Threading.Thread(AddressOf ImportTemplateToServer)
            With bgImportTemplate
                .IsBackground = True
                .Start()
            End With
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' DoWork runs on a pool thread; ImportTemplate sends itself to the UI thread at once, so this
    ''' worker only waits for it.
    ''' </summary>
    Private Sub bgImportTemplate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ImportTemplate()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A new worker is created for each import click, so each one is disposed when it completes.
    ''' </summary>
    Private Sub bgImportTemplate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
        Try
            ClickImportTemplate()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The controls are disabled before the worker starts, so no second import or reload can begin
    ''' meanwhile. They come back through the early exits in ImportTemplate or at the end of
    ''' ImportTemplateToServer. Auto mode calls this method from the timer tick as well.
    ''' </summary>
    Private Sub ClickImportTemplate()
        Try
            SetControlEnabled(chkSelectTemplate, False)
            SetControlEnabled(ButtonClose, False)
            SetControlEnabled(ButtonImport, False)
            SetControlEnabled(btnBrowns, False)
            SetControlEnabled(chkIncludeSubFolder, False)
            SetControlEnabled(chkHotKeys, False)
            SetControlEnabled(ListView1, False)

            Dim bg As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
            AddHandler bg.DoWork, AddressOf bgImportTemplate_DoWork
            AddHandler bg.RunWorkerCompleted, AddressOf bgImportTemplate_RunWorkerCompleted
            bg.RunWorkerAsync()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The list needs check boxes because import works only on checked rows.
    ''' </summary>
    Private Sub frmImportFile_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            AddHandler ListView1.DrawSubItem, AddressOf ListView1_DrawSubItem
            SetControlText(lblImportProgress, "")
            ListView1.CheckBoxes = True
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Try
            CloseForm()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Checking only sets rows whose Tag is True, so broken and cancelled rows stay unticked;
    ''' unchecking clears every row. The selected count is then updated once, and the Finally clears
    ''' the bulk flag even on error.
    ''' </summary>
    Private Sub CheckBoxAllCheckedChangedProcess(bRet As Boolean)
        Try
            Dim i As Integer
            bCheckFromAll = True
            If bRet = True Then
                For i = 0 To ListView1.Items.Count - 1
                    If ListView1.Items(i).Tag = True Then
                        ListView1.Items(i).Checked = True
                    End If
                Next
            Else
                For i = 0 To ListView1.Items.Count - 1
                    ListView1.Items(i).Checked = False
                Next
            End If
            SetSelectedNumber()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bCheckFromAll = False
        End Try
    End Sub

    ''' <summary>
    ''' When a background thread calls this, the Invoke goes straight to the process method on the
    ''' UI thread.
    ''' </summary>
    Private Sub CheckBoxAllCheckedChanged(bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New CheckBoxAllCheckedChangedHandler(AddressOf CheckBoxAllCheckedChangedProcess), New Object() {bRet})
            Else
                CheckBoxAllCheckedChangedProcess(bRet)
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while CheckSelectAll is syncing this box from code, so a row change can untick it
    ''' without unchecking every other row.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectTemplate.CheckedChanged
        Try
            If bCheckFromClient = True Then
                Exit Sub
            End If
            CheckBoxAllCheckedChanged(Me.chkSelectTemplate.Checked)
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Outside a bulk change, a click on a row with Tag False keeps its current state, so such rows
    ''' cannot be ticked by hand.
    ''' </summary>
    Private Sub ListView1_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
        Try
            If bCheckFromAll = False Then
                If ListView1.Items(e.Index).Tag = False Then
                    e.NewValue = e.CurrentValue
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Ticks the select-all box only when the number of checked rows equals the number of checkable
    ''' rows. For example, with 5 checkable rows all checked it is ticked; uncheck one and 4 versus
    ''' 5 unticks it.
    ''' </summary>
    Private Sub CheckSelectAll()
        Try
            Dim countSelect As Integer = 0
            Dim countItems As Integer = 0
            Dim i As Integer

            For i = 0 To ListView1.Items.Count - 1
                If ListView1.Items(i).Tag = True Then
                    countSelect += 1
                End If
            Next

            For i = 0 To ListView1.Items.Count - 1
                If ListView1.Items(i).Checked = True Then
                    countItems += 1
                End If
            Next

            bCheckFromClient = True
            If countSelect = countItems Then
                Me.chkSelectTemplate.Checked = True
            Else
                Me.chkSelectTemplate.Checked = False
            End If
            bCheckFromClient = False

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread and sets Enabled for the listed control types; other types are
    ''' ignored.
    ''' </summary>
    Private Sub SetControlEnabled(oitem As Object, bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlEnabledHandler(AddressOf SetControlEnabled), New Object() {oitem, bRet})
            Else
                If TypeOf oitem Is Button Then
                    DirectCast(oitem, Button).Enabled = bRet
                ElseIf TypeOf oitem Is CheckBox Then
                    DirectCast(oitem, CheckBox).Enabled = bRet
                ElseIf TypeOf oitem Is TextBox Then
                    DirectCast(oitem, TextBox).Enabled = bRet
                ElseIf TypeOf oitem Is GroupBox Then
                    DirectCast(oitem, GroupBox).Enabled = bRet
                ElseIf TypeOf oitem Is ComboBox Then
                    DirectCast(oitem, ComboBox).Enabled = bRet
                ElseIf TypeOf oitem Is RadioButton Then
                    DirectCast(oitem, RadioButton).Enabled = bRet
                ElseIf TypeOf oitem Is ListView Then
                    DirectCast(oitem, ListView).Enabled = bRet
                ElseIf TypeOf oitem Is DateTimePicker Then
                    DirectCast(oitem, DateTimePicker).Enabled = bRet
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Import, close and browse stay off until loading ends. Loading runs through a worker so the
    ''' form can paint first, and the subfolder option is hidden in auto mode.
    ''' </summary>
    Private Sub frmImportFile_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Try
            SetControlText(lblImportProgress, "")
            SetComponentPosition()
            SetControlEnabled(btnBrowns, False)
            SetControlEnabled(ButtonClose, False)
            SetControlEnabled(ButtonImport, False)

            If _bIsAutoImportTemplate = True Then
                chkIncludeSubFolder.Visible = False
            Else
                chkIncludeSubFolder.Visible = True
            End If

            Dim bgTemplate As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
            AddHandler bgTemplate.DoWork, AddressOf bgLoadTemplate_DoWork
            AddHandler bgTemplate.RunWorkerCompleted, AddressOf bgLoadTemplate_RunWorkerCompleted
            bgTemplate.RunWorkerAsync()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The worker calls this first, so the loading text and centring are applied, each through its
    ''' own Invoke, before the method sends itself to the UI thread. On the UI-thread pass those two
    ''' lines run again and the rest of the body follows.
    ''' </summary>
    Public Sub LoadTemplate()
        Try
            SetControlText(lblLoading, "Initializing Template...")
            SetComponentPosition()

            If Me.InvokeRequired Then
                Me.Invoke(New LoadTemplateHandler(AddressOf LoadTemplate), New Object() {})
            Else
                ' Counters, labels, rows and the file index are reset so a reload after a browse
                ' starts clean.
                strTemplateDataFromServer = ""
                Me.Refresh()
                Me.ListView1.Refresh()
                intCompleteNumber = 0
                intBrokenNumber = 0
                SetControlEnabled(chkSelectTemplate, False)
                SetControlEnabled(ButtonClose, False)
                SetControlEnabled(ButtonImport, False)
                SetControlEnabled(btnBrowns, False)
                SetControlEnabled(chkIncludeSubFolder, False)
                SetControlEnabled(chkHotKeys, False)
                SetControlEnabled(ListView1, False)

                SetControlText(lblDestinantionPath, InitialDestinationPath())
                SetControlText(lblSelectNumber, "")
                SetControlText(lblBrokenTemplate, "")
                ListView1.Items.Clear()
                bDoAction = False
                intCurIdx = 0
                InitialTimer()
                oAllFileName.Clear()
                ' Only files directly in SelectedPath are listed; subfolders are handled only by
                ' the copy step during import.
                Dim s As String() = Directory.GetFiles(SelectedPath, "*.xml", SearchOption.TopDirectoryOnly)
                oAllFileName.AddRange(s.ToArray)

                Dim oConfig As TorneRel.Libraries.WebServiceTemplate.WSService.Service
                Dim jsonStr As String = ""
                Dim tmpArr As String() = Nothing
                Dim data_parts As String() = Nothing
                Dim data1 As String() = Nothing
                Dim data2 As String() = Nothing
                Dim strKeyParams As String = ""
                Dim strFolderName As String = ""
                Dim arrFolderPaths As String() = Nothing
                Dim strParams As String = ""

                ' The last folder segment is used as the server key when it has at least five
                ' '_'-separated parts and parts 1 to 4 are numeric. For example, "T_12_34_56_78"
                ' gives "12_34_56_78", and the first part and anything after part 4 are dropped.
                arrFolderPaths = Me.SelectedPath.Split("\"c)
                If arrFolderPaths IsNot Nothing Then
                    strFolderName = arrFolderPaths(arrFolderPaths.Length - 1)
                    If strFolderName <> "" AndAlso InStr(strFolderName, "_", CompareMethod.Text) > 0 Then
                        data_parts = strFolderName.Split("_"c)
                        If data_parts.Length >= 5 AndAlso IsNumeric(data_parts(1)) AndAlso IsNumeric(data_parts(2)) AndAlso IsNumeric(data_parts(3)) AndAlso IsNumeric(data_parts(4)) Then
                            strFolderName = data_parts(1) & "_" & data_parts(2) & "_" & data_parts(3) & "_" & data_parts(4)
                            strKeyParams = MainConfig.UserID + "|" + strFolderName + "|#Template.xml:1"

                            ' Any failure while building or calling the service is swallowed,
                            ' which leaves jsonStr empty, so loading goes on without server
                            ' hotkeys.
                            Try
                                oConfig = New TorneRel.Libraries.WebServiceTemplate.WSService.Service

                                ' A decoded PATH_SERVICE permission value other than "N" or empty
                                ' replaces the service address; otherwise the address is built
                                ' from the main web base.
                                If Decode(GetValuePermission(FeatureType.KeepTemplateServer, "PATH_SERVICE")) <> "N" AndAlso Decode(GetValuePermission(FeatureType.KeepTemplateServer, "PATH_SERVICE")) <> "" Then
                                    oConfig.Url = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "PATH_SERVICE"))
                                Else
                                    oConfig.Url = MainConfig.MainWeb & "SmartWSTemplate/Service.asmx"
                                End If

                                oConfig.SoapVersion = MainConfig.SoapVersion
                                oConfig.Timeout = MainConfig.TimeoutWS
                                oConfig.Proxy = MainConfig.Myproxy
                                AddLogsTaggingGetWS("0096", oConfig.Url)
                                jsonStr = oConfig.ReturnValue(MainConfig.UserID, "0096", strKeyParams)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If

                If jsonStr <> "" Then
                    ' The reply is split on '#'. Its third part holds ';'-separated entries of
                    ' ':'-separated fields. For example, "a#b#Template.xml:1:XYZ" matches the name
                    ' test case-insensitively, and "XYZ" is decompressed.
                    tmpArr = jsonStr.Split("#"c)
                    If tmpArr.Length >= 3 AndAlso tmpArr(2).Trim() <> "" Then
                        data1 = tmpArr(2).Trim().Split(";"c)
                        For i As Integer = 0 To UBound(data1)
                            If data1(i).Trim() <> "" Then
                                data2 = data1(i).Trim().Split(":"c)
                                If data2(0).Trim().ToLower() = "template.xml" Then
                                    Dim strTemplateLocalPath As String = ""
                                    Dim pathUserTemplateBack As String = ""

                                    strTemplateLocalPath = MainConfig.LocalRootPath
                                    strTemplateLocalPath = IO.Path.Combine(strTemplateLocalPath, "Temp")
                                    pathUserTemplateBack = IO.Path.Combine(strTemplateLocalPath, "Template_Back.xml")
                                    strTemplateDataFromServer = UnCompressDataTemplateServer(data2(2))

                                    Try
                                        ' Any existing Template_Back.xml in the Temp folder under
                                        ' the local root is deleted, and a failure to delete is
                                        ' ignored.
                                        If Dir(pathUserTemplateBack, FileAttribute.Normal) <> "" Then
                                            My.Computer.FileSystem.DeleteFile(pathUserTemplateBack)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' Only the first template.xml entry is used.
                                    Exit For
                                End If
                            End If

                        Next
                    End If
                End If

                If dictTemplateHotKeys Is Nothing Then
                    dictTemplateHotKeys = New Dictionary(Of String, Integer)
                End If
                ' The map is cleared on every load, so hotkeys reflect the current folder and the
                ' current state of the hotkeys box.
                dictTemplateHotKeys.Clear()

                Dim strTemplateFileName As String = ""
                strTemplateFileName = MainConfig.LocalRootPath
                strTemplateFileName = IO.Path.Combine(strTemplateFileName, "Temp")
                strTemplateFileName = IO.Path.Combine(strTemplateFileName, "Template_Back.xml")
                ' Server hotkeys are read only when the hotkeys box is checked and the
                ' decompressed text holds both the opening and closing TemplateCollection tags,
                ' compared without regard to case.
                If chkHotKeys.Checked = True AndAlso strTemplateFileName <> "" AndAlso strTemplateDataFromServer <> "" AndAlso InStr(strTemplateDataFromServer, "<TemplateCollection", vbTextCompare) > 0 AndAlso InStr(strTemplateDataFromServer, "</TemplateCollection>", vbTextCompare) > 0 Then
                    Dim tmpTemplate As TemplateCollection = Nothing
                    Try
                        ' If the conversion throws, tmpTemplate stays Nothing and no hotkeys are
                        ' taken from the server.
                        tmpTemplate = ConvertTemplateDataTypeToObject(CompressDataTemplateServer(strTemplateDataFromServer), GetType(TemplateCollection), "")
                    Catch ex As Exception

                    End Try

                    If tmpTemplate IsNot Nothing AndAlso tmpTemplate.HotKeys IsNot Nothing AndAlso tmpTemplate.HotKeys.Count > 0 Then
                        For Each hk As HotKey In tmpTemplate.HotKeys
                            ' The first hotkey for a template name wins; later ones are skipped,
                            ' which also keeps Add from throwing on a repeated key.
                            If dictTemplateHotKeys.ContainsKey(hk.NameTemplate) = False Then
                                dictTemplateHotKeys.Add(hk.NameTemplate, hk.cb)
                            End If
                        Next
                    End If
                End If

                ' With files found, the timer lists them one by one and later re-enables the
                ' controls. With none, the controls come back here right away.
                If oAllFileName.Count > 0 Then
                    SetControlText(lblLoading, "Loading Template...")
                    SetComponentPosition()
                    tmTimer.Start()
                Else
                    SetControlEnabled(chkSelectTemplate, True)
                    SetControlEnabled(ButtonClose, True)
                    SetControlEnabled(ButtonImport, True)
                    SetControlEnabled(btnBrowns, True)
                    SetControlEnabled(chkIncludeSubFolder, True)
                    SetControlEnabled(chkHotKeys, True)
                    SetControlEnabled(ListView1, True)

                    SetControlText(lblLoading, "")
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            SetControlText(lblLoading, "")
            EnableImportControls()
        End Try
    End Sub

    ''' <summary>
    ''' Each tick lists one file: the one at intCurIdx. The tick after the last file stops the
    ''' timer, re-enables the controls and, in auto mode, starts the import.
    ''' </summary>
    Private Sub tmTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Elapsed can fire again while a tick is still running. A tick that finds the flag set
        ' returns before the Try, so its Finally does not clear the running tick's flag.
        SyncLock oTickLock
            If bDoAction = True Then
                Exit Sub
            End If

            bDoAction = True
        End SyncLock

        Try
            Dim filename As String = ""
            Dim foldername() As String = Nothing
            Dim bIsValid As Boolean = False
            filename = oAllFileName(intCurIdx)
            ' The last path segment is the file name shown in the row and used later at import.
            foldername = Split(filename, "\")
            bIsValid = False
            ' GetFiles matches "*.xml" in any case, and this test ignores case as well.
            If InStr(foldername(UBound(foldername)), ".xml", CompareMethod.Text) > 0 Then
                ' The validity result from CheckTemplateFileNameIsOk sets the row's colour, status
                ' and whether it can be checked.
                bIsValid = CheckTemplateFileNameIsOk(filename, True, "")
                SetValueIntoListView(foldername(UBound(foldername)), bIsValid)
            End If

            intCurIdx += 1

            ' With three files, ticks handle index 0, 1 and 2. After the third, intCurIdx is 3,
            ' which is past the last index 2, so the timer stops.
            If intCurIdx > oAllFileName.Count - 1 Then
                tmTimer.Stop()
                SetControlText(lblLoading, "")
                SetControlEnabled(chkSelectTemplate, True)
                SetControlEnabled(ButtonClose, True)
                SetControlEnabled(ButtonImport, True)
                SetControlEnabled(btnBrowns, True)
                SetControlEnabled(chkIncludeSubFolder, True)
                SetControlEnabled(chkHotKeys, True)
                SetControlEnabled(ListView1, True)

                ReleaseMemory()

                ' Ticking the select-all box fires its CheckedChanged handler, which checks every
                ' checkable row before the import starts.
                If _bIsAutoImportTemplate = True Then
                    SetCheckBoxChecked(chkSelectTemplate, True)
                    ClickImportTemplate()
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' The label is refreshed after every tick, success or not, as valid files over total
            ' files, for example "Template : 7 / 10".
            SetControlText(lblCanImportTemplateNumber, "Template : " + intCompleteNumber.ToString("#,##0") + " / " + oAllFileName.Count.ToString("#,##0"))
            bDoAction = False
        End Try
    End Sub

    ''' <summary>
    ''' Only the first call creates the timer and attaches Elapsed, so repeated loads reuse it
    ''' without adding a second handler.
    ''' </summary>
    Private Sub InitialTimer()
        Try
            If tmTimer Is Nothing Then
                tmTimer = New System.Timers.Timer
                tmTimer.Interval = 10
                AddHandler tmTimer.Elapsed, AddressOf tmTimer_Elapsed
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Turns forward slashes in Path into backslashes and ends the path with a backslash; for
    ''' example, "C:/data/tpl" becomes "C:\data\tpl\".
    ''' </summary>
    Private Function InitialDestinationPath() As String
        Dim strRet As String = ""
        Dim strPath As String
        Dim shortFilename() As String = Nothing
        Dim sbFolder As New System.Text.StringBuilder
        Dim i As Integer
        strPath = Me.Path

        Try
            strPath = strPath.Replace("/", "\")
            shortFilename = Split(strPath, "\")
            sbFolder.Length = 0

            For i = 0 To UBound(shortFilename)
                sbFolder.Append(shortFilename(i)).Append("\")
            Next

            strPath = sbFolder.ToString
            strRet = strPath
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return strRet
    End Function


    ''' <summary>
    ''' Runs LoadTemplate from the worker's pool thread; LoadTemplate moves its own work onto the UI
    ''' thread.
    ''' </summary>
    Private Sub bgLoadTemplate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            LoadTemplate()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A new worker is made for each load, from Shown or from a browse, so each one is disposed
    ''' here.
    ''' </summary>
    Private Sub bgLoadTemplate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows the checked-row count in brackets, such as "(3)", or clears the label when nothing is
    ''' checked.
    ''' </summary>
    Private Sub SetSelectedNumber()
        Try
            If ListView1.CheckedItems IsNot Nothing AndAlso ListView1.CheckedItems.Count > 0 Then
                SetControlText(lblSelectNumber, "(" + Me.ListView1.CheckedItems.Count.ToString("#,##0") + ")")
            Else
                SetControlText(lblSelectNumber, "")
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' During a bulk change the count and the select-all box are updated once at the end rather
    ''' than after each row.
    ''' </summary>
    Private Sub ListView1_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If bCheckFromAll = True Then
            Exit Sub
        End If
        Try
            SetSelectedNumber()
            CheckSelectAll()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The counter and file list are reset before the dialog opens, so the label reads "Template :
    ''' 0 / 0" even if the user cancels.
    ''' </summary>
    Private Sub btnBrowns_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowns.Click
        Try
            Dim strSelectPath As String = ""
            intCompleteNumber = 0
            oAllFileName.Clear()
            SetControlText(lblCanImportTemplateNumber, "Template : " + intCompleteNumber.ToString("#,##0") + " / " + oAllFileName.Count.ToString("#,##0"))

            Dim myFile As New FolderBrowserDialog
            strSelectPath = ""
            ' The dialog opens at the path shown in the destination label.
            strSelectPath = Me.lblDestinantionPath.Text
            myFile.SelectedPath = strSelectPath
            If (myFile.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                ' Both paths are set to the chosen folder, so rows are listed from and imported
                ' from the same place.
                Me.Path = myFile.SelectedPath
                Me.SelectedPath = myFile.SelectedPath

                SetControlText(lblImportProgress, "")

                Dim bgTemplate As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
                AddHandler bgTemplate.DoWork, AddressOf bgLoadTemplate_DoWork
                AddHandler bgTemplate.RunWorkerCompleted, AddressOf bgLoadTemplate_RunWorkerCompleted
                bgTemplate.RunWorkerAsync()
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the destination label works like the browse button, but only while that button is
    ''' enabled; clicks during loading or importing are ignored.
    ''' </summary>
    Private Sub lblDestinantionPath_Click(sender As System.Object, e As System.EventArgs) Handles lblDestinantionPath.Click
        Dim strPath As String = ""
        Try
            If Me.btnBrowns.Enabled = False Then
                Exit Sub
            End If
            btnBrowns_Click(Me.btnBrowns, New System.EventArgs())
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
