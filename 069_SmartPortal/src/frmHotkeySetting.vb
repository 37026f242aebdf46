''' <summary>
''' Hosts a hotkey dialog control (FrmDialogHotkey1) and reacts to its assign, clear and reset
''' events. Each change is written to the shared dictTemplateInfoDetail entry, TemplateList and the
''' saved settings. It then refreshes the hotkey list window, if one exists, and has the main form
''' recheck its tab template names. The list is rebuilt by InitialListHotKey, which starts a
''' BackgroundWorker whose DoWork uses Invoke to run the fill on the form's thread. strSelectedName
''' is the template the fill selects when called with True, which Shown does. FormClosing clears
''' that name and registers hotkeys again on mdiPortal's handle.
''' </summary>
Public Class frmHotkeySetting

    ''' <summary>
    ''' Matches InitialListHotKeyProcess so the fill can be passed to Invoke with its Boolean
    ''' argument.
    ''' </summary>
    Private Delegate Sub InitialListHotKeyHandler(ByVal bAction As Boolean)

    ''' <summary>
    ''' An empty string means no row is selected after a rebuild; closing the form sets it back to
    ''' empty.
    ''' </summary>
    Private strSelectedName As String = ""

    Public Sub New()

        InitializeComponent()


    End Sub

    ''' <summary>
    ''' The dictionary entry is updated only if it exists, but TemplateList, the saved setting and
    ''' the refreshes happen either way.
    ''' </summary>
    Private Sub FrmDialogHotkey1_AssignHotkey(ByVal NameTemplate As String, ByVal Hotkey As Integer) Handles FrmDialogHotkey1.AssignHotkey

        Try

            If dictTemplateInfoDetail IsNot Nothing Then
                If dictTemplateInfoDetail.ContainsKey(NameTemplate) Then
                    Dim ObjTmp As TemplateInfoDetailItem = dictTemplateInfoDetail(NameTemplate)
                    ObjTmp.hotkey_code = Hotkey
                    ObjTmp.hotkey = GetHotKeysName(Hotkey)
                    ObjTmp = Nothing
                End If
            End If

            ' Assign passes 0 as the third argument, where Clear and Reset pass 1.
            TemplateList.UpdateHotkey(NameTemplate, Hotkey, 0, False)
            SaveHotKeySetting(NameTemplate, Hotkey, True)

            If frmHotKeyListView IsNot Nothing Then
                frmHotKeyListView.RefreshListView()
            End If

            ' Runs after the save so the main form reads the hotkeys as they now stand.
            frmMainAppRef.ReCheckTabTemplateName()

            MsgBox("Assign Hotkey [" & GetHotKeysName(Hotkey) & "] to " & NameTemplate & " is successfully.", MsgBoxStyle.Information, "Information")

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A key pressed in the dialog (KeyPreview: before the list or a button takes it) that the key
    ''' map names is the hot key shown, which Assign gives the chosen template.
    ''' </summary>
    Private Sub frmHotkeySetting_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' The candidates searched are codes 1 through 348, and a result of 0 means e.KeyData
        ' matched none of them.
        Dim intHotkey As Integer = GetHotKeyCodeOfKeys(e.KeyData, Enumerable.Range(1, 348))
        ' Codes without a display name are also dropped, so the dialog only ever shows keys that
        ' GetHotKeysName can label.
        If intHotkey = 0 OrElse String.IsNullOrEmpty(GetHotKeysName(intHotkey)) Then Exit Sub
        FrmDialogHotkey1.PressHotKey(intHotkey)
        ' Marking the key handled stops it from also reaching the focused list or button.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Code 0 together with an empty name is how a template is stored as having no hotkey.
    ''' </summary>
    Private Sub FrmDialogHotkey1_ClearHotkey(ByVal NameTemplate As String) Handles FrmDialogHotkey1.ClearHotkey

        Try

            If dictTemplateInfoDetail IsNot Nothing Then
                If dictTemplateInfoDetail.ContainsKey(NameTemplate) Then
                    Dim ObjTmp As TemplateInfoDetailItem = dictTemplateInfoDetail(NameTemplate)
                    ObjTmp.hotkey_code = 0
                    ObjTmp.hotkey = ""
                    ObjTmp = Nothing
                End If
            End If

            TemplateList.UpdateHotkey(NameTemplate, 0, 1, False)
            SaveHotKeySetting(NameTemplate, 0, True)

            If frmHotKeyListView IsNot Nothing Then
                frmHotKeyListView.RefreshListView()
            End If

            frmMainAppRef.ReCheckTabTemplateName()

            MsgBox("Clear Hotkey form " & NameTemplate & " is successfully.", MsgBoxStyle.Information, "Information")

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Moving the selection in the dialog shows the selected template's current hotkey, as looked
    ''' up in TemplateList.
    ''' </summary>
    Private Sub FrmDialogHotkey1_ItemChanged(ByRef NameTemplate As String) Handles FrmDialogHotkey1.ItemChanged
        Try

            FrmDialogHotkey1.PressHotKey(TemplateList.GetHotkeyByNameTemplate(NameTemplate))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub FrmDialogHotkey1_ResetHotkey(ByRef LV As System.Windows.Forms.ListView) Handles FrmDialogHotkey1.ResetHotkey

        Try
            ' Nothing changes unless the user answers Yes.
            If MsgBox("Do you want to reset all your Hotkey setting to default ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm !!") = MsgBoxResult.Yes Then

                ' Reused here to hold the first template enumerated, so that row can be selected
                ' again after the rebuild.
                strSelectedName = ""

                If dictTemplateInfoDetail IsNot Nothing Then
                    For Each ObjTmp As TemplateInfoDetailItem In dictTemplateInfoDetail.Values
                        If strSelectedName = "" Then strSelectedName = ObjTmp.template_name

                        ' Standard templates go back to their default code and name, and all other
                        ' templates lose their hotkey.
                        If ObjTmp.type = enumTemplateTypeId.standard_template Then
                            ObjTmp.hotkey_code = ObjTmp.hotkey_code_default
                            ObjTmp.hotkey = ObjTmp.hotkey_default
                        Else
                            ObjTmp.hotkey_code = 0
                            ObjTmp.hotkey = ""
                        End If
                        TemplateList.UpdateHotkey(ObjTmp.template_name, ObjTmp.hotkey_code, 1, False)
                    Next
                    ' All templates are saved in one call after the loop, and only when the
                    ' dictionary exists.
                    SaveResetAllHotKeySetting(True)
                End If

                ' False keeps the fill from selecting a row, because the selection is made further
                ' down from the name captured in the loop.
                InitialListHotKey(False)

                If frmHotKeyListView IsNot Nothing Then
                    frmHotKeyListView.RefreshListView()
                End If

                frmMainAppRef.ReCheckTabTemplateName()

                MsgBox("Reset Hotkey is successfully.", MsgBoxStyle.Information, "Information")

                If strSelectedName <> "" Then
                    FrmDialogHotkey1.SelectIndexListview(strSelectedName)
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Stores the name that the next InitialListHotKey(True) selects in the list.
    ''' </summary>
    Public Sub SetSelectedTabTemplate(ByVal NameTemplate As String)
        Try

            strSelectedName = NameTemplate

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sends errors raised inside the dialog control to the same log that this form uses.
    ''' </summary>
    Private Sub FrmDialogHotkey1_SendError(ByVal strMethodName As String, ByVal strErrorMsg As String) Handles FrmDialogHotkey1.SendErrorMsg

        AddErrorToLog(strMethodName & " : " & strErrorMsg)

    End Sub

    ''' <summary>
    ''' Rebuilds the list as standard templates sorted by name, then a blank separator row, then the
    ''' other templates sorted by name.
    ''' </summary>
    Private Sub InitialListHotKeyProcess(ByVal bAction As Boolean)
        Try
            Dim bStandard As Boolean = False
            ' SortedDictionary orders each group by template name, and Add throws on a duplicate
            ' name, leaving the list partly filled and the error logged.
            Dim DictListTemplate, DictListExternal As New SortedDictionary(Of String, Integer)

            FrmDialogHotkey1.ClearListView()

            ' If dictTemplateInfoDetail is Nothing, this throws, the error is logged and the list
            ' stays empty after the clear.
            For Each ObjTmp In dictTemplateInfoDetail.Values
                bStandard = False

                If ObjTmp.type = enumTemplateTypeId.standard_template Then
                    bStandard = True
                End If

                If bStandard Then
                    DictListTemplate.Add(ObjTmp.template_name, ObjTmp.hotkey_code)
                Else
                    DictListExternal.Add(ObjTmp.template_name, ObjTmp.hotkey_code)
                End If
            Next


            For Each templateName As String In DictListTemplate.Keys
                FrmDialogHotkey1.AddHotkeyToListview(templateName, DictListTemplate(templateName), True)
            Next

            ' An empty name with code 0 serves as a separator row between the two groups.
            FrmDialogHotkey1.AddHotkeyToListview("", 0, False)

            For Each templateName As String In DictListExternal.Keys
                FrmDialogHotkey1.AddHotkeyToListview(templateName, DictListExternal(templateName), False)
            Next

            ' A row is selected only when the caller asks for it and a name has been stored.
            If bAction Then
                If strSelectedName <> "" Then
                    FrmDialogHotkey1.SelectIndexListview(strSelectedName)
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgInitialListHotKey_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try

            ' The fill touches controls, so it is marshalled to the UI thread, and the worker
            ' thread waits until it ends.
            If Me.InvokeRequired Then
                Me.Invoke(New InitialListHotKeyHandler(AddressOf InitialListHotKeyProcess), e.Argument)
            Else
                InitialListHotKeyProcess(e.Argument)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgInitialListHotKey_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' Each InitialListHotKey call creates its own worker, so each worker is disposed when
            ' it completes.
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The Boolean travels as the worker's argument and arrives at the fill through e.Argument.
    ''' </summary>
    Public Sub InitialListHotKey(ByVal bAction As Boolean)
        Try

            Dim bg As New System.ComponentModel.BackgroundWorker
            AddHandler bg.DoWork, AddressOf bgInitialListHotKey_DoWork
            AddHandler bg.RunWorkerCompleted, AddressOf bgInitialListHotKey_RunWorkerCompleted
            bg.RunWorkerAsync(bAction)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmHotkeySetting_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            strSelectedName = ""

            ' Hotkeys are registered again against the main portal window once this dialog closes.
            RegisterHotKey(mdiPortal.Handle)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmHotkeySetting_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' The fill runs asynchronously, so the column widths below may be set before the rows
            ' arrive.
            InitialListHotKey(True)

            FrmDialogHotkey1.ListView1.Columns(0).Width = 315
            FrmDialogHotkey1.ListView1.Columns(1).Width = 80

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


End Class
