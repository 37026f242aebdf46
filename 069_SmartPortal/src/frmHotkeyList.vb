''' <summary>
''' Two lists are shown here: ListViewHotkeyList holds templates and their hotkey names, and
''' ListView1 holds report hotkeys, filled once on load. RefreshListView starts a BackgroundWorker
''' whose DoWork sends RefreshListViewProcess back to the UI thread with Invoke, so the rebuild
''' itself runs on the UI thread, and the worker disposes itself when it completes.
''' RefreshListViewProcess clears both dictHotKeyList and the list, then passes each template to
''' AddItemTolistView, which keeps dictHotKeyList mapping each template name to its row.
''' RemoveTemplate and UpdateHotKey also move to the UI thread before they edit rows. Closing the
''' form only hides it, so its state lasts between showings.
''' </summary>
Public Class frmHotkeyList
#Region "Constructor"
    Private Loaded As Boolean = False
    ''' <summary>
    ''' Records whether the blank separator row has been added. AddItemTolistViewProcess sets it for
    ''' templates that are not standard, and RefreshListViewProcess resets it before the second
    ''' group.
    ''' </summary>
    Private doNewLine As Boolean = False
    ''' <summary>
    ''' Maps a template name to its row, so a second add for the same name updates that row instead
    ''' of inserting a duplicate.
    ''' </summary>
    Private dictHotKeyList As New Dictionary(Of String, ListViewItem)
#End Region

#Region "Destructor"

#End Region

#Region "Properties"

#End Region

#Region "Sub / Function"
    Private Delegate Sub AddItemToListViewHandler(ByVal NameTemplate As String, ByVal HotKey As Integer)
    Private Delegate Sub RefreshListViewHandler()
    ''' <summary>
    ''' DoWork runs on a pool thread, so InvokeRequired is normally true. The refresh then runs
    ''' synchronously on the UI thread while the worker thread waits, and errors are logged here
    ''' instead of reaching RunWorkerCompleted.
    ''' </summary>
    Private Sub bgRefreshLisView_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New RefreshListViewHandler(AddressOf RefreshListViewProcess))
            Else
                RefreshListViewProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgRefreshLisView_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' Disposes the worker that RefreshListView created for this one refresh. Setting
            ' sender to Nothing clears only the local parameter.
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Each call creates its own worker, so overlapping calls produce separate Invoke requests, and
    ''' these run one after another on the UI thread.
    ''' </summary>
    Public Sub RefreshListView()
        Try
            Dim bgRefreshLisView As New System.ComponentModel.BackgroundWorker()
            AddHandler bgRefreshLisView.DoWork, AddressOf bgRefreshLisView_DoWork
            AddHandler bgRefreshLisView.RunWorkerCompleted, AddressOf bgRefreshLisView_RunWorkerCompleted
            bgRefreshLisView.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub RefreshListViewProcess()
        ' hotkeysingle collects standard_template entries and hotkeyStandard all other types.
        ' Both are sorted by name, so each group is listed in order. Templates with hotkey_code
        ' zero or less are left out, and the first entry seen for a template_name wins.
        Dim hotkeysingle As New SortedDictionary(Of String, Integer)
        Dim hotkeyStandard As SortedDictionary(Of String, Integer)
        hotkeyStandard = New SortedDictionary(Of String, Integer)
        Try
            ' When dictTemplateInfoDetail is Nothing both groups stay empty, and the clears below
            ' still run, which leaves an empty list.
            If Not dictTemplateInfoDetail Is Nothing Then
                Dim tmp As TemplateInfoDetailItem
                For Each tmp In dictTemplateInfoDetail.Values
                    If tmp.hotkey_code > 0 Then
                        If tmp.type = enumTemplateTypeId.standard_template Then
                            If Not hotkeysingle.ContainsKey(tmp.template_name) Then
                                hotkeysingle.Add(tmp.template_name, tmp.hotkey_code)
                            End If
                        Else
                            If Not hotkeyStandard.ContainsKey(tmp.template_name) Then
                                hotkeyStandard.Add(tmp.template_name, tmp.hotkey_code)
                            End If
                        End If
                    End If
                Next
            End If
            ' Both clears are needed together. If only the view were cleared, dictHotKeyList would
            ' still hold the old rows, and AddItemTolistViewProcess would skip adding names it
            ' already knows.
            dictHotKeyList.Clear()
            ListViewHotkeyList.Items.Clear()

            For Each tmpHotkey As String In hotkeysingle.Keys
                AddItemTolistView(tmpHotkey, hotkeysingle.Item(tmpHotkey))
            Next
            ' Reset here so one blank separator row goes in before the first hotkeyStandard
            ' template. With no such template, no separator appears.
            doNewLine = False
            For Each tmpHotkey As String In hotkeyStandard.Keys
                AddItemTolistView(tmpHotkey, hotkeyStandard.Item(tmpHotkey))
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling the close and hiding the form keeps this instance, its lists, b_Load and
    ''' dictHotKeyList alive, so it can be shown again without reloading.
    ''' </summary>
    Private Sub frmHotKeyList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
        Me.Visible = False
    End Sub

    Protected Overrides Sub MasterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' pnlClient is set before the base handler is called, so that handler sees Panel1.
            pnlClient = Panel1
            MyBase.MasterForm_Load(sender, e)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Invoke is synchronous, so the row has already been removed when this call returns.
    ''' </summary>
    Public Sub RemoveTemplate(ByVal NameTemplate As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New RemoveTemplateHandler(AddressOf RemoveTemplateProcess), NameTemplate)
            Else
                RemoveTemplateProcess(NameTemplate)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub RemoveTemplateHandler(ByVal NameTemplate As String)
    Private Sub RemoveTemplateProcess(ByVal NameTemplate As String)
        Try
            For Each tmp As ListViewItem In ListViewHotkeyList.Items
                ' Rows match on trimmed text, but dictHotKeyList is keyed by the exact name. The
                ' entry is dropped there only when the given name equals the stored key. Exit For
                ' stops after the first match, so the collection is not enumerated further after
                ' Remove.
                If tmp.Text.Trim = NameTemplate.Trim Then
                    ListViewHotkeyList.Items.Remove(tmp)
                    If dictHotKeyList.ContainsKey(NameTemplate) Then dictHotKeyList.Remove(NameTemplate)
                    Exit For
                End If
            Next
            Return
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub UpdateHotkeyProcess(ByVal NameTemplate As String, ByVal NameHotkey As String)
        Try
            For Each tmp As ListViewItem In ListViewHotkeyList.Items
                If tmp.Text.Trim = NameTemplate.Trim Then
                    ' SubItems(1) is the hotkey column that AddItemTolistViewProcess adds. The
                    ' blank separator row has no such column, so a blank name matches it, the
                    ' assignment throws, and the error is logged.
                    tmp.SubItems(1).Text = NameHotkey
                    If dictHotKeyList.ContainsKey(NameTemplate) Then dictHotKeyList(NameTemplate) = tmp
                    Exit For
                End If
            Next
            Return
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub UpdateHotKeyHandler(ByVal NameTemplate As String, ByVal NameHotKey As String)
    ''' <summary>
    ''' Takes a hotkey name that is already formatted, while AddItemTolistView takes the numeric
    ''' code and converts it with GetHotKeysName.
    ''' </summary>
    Public Sub UpdateHotKey(ByVal NameTemplate As String, ByVal NameHotKey As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateHotKeyHandler(AddressOf UpdateHotkeyProcess), NameTemplate, NameHotKey)
            Else
                UpdateHotkeyProcess(NameTemplate, NameHotKey)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Sub AddItemTolistView(ByVal NameTemplate As String, ByVal HotKey As Integer)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New AddItemToListViewHandler(AddressOf AddItemTolistViewProcess), NameTemplate, HotKey)
            Else
                AddItemTolistViewProcess(NameTemplate, HotKey)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' New rows get their hotkey column appended; rows that already exist get that column
    ''' overwritten.
    ''' </summary>
    Private Sub AddItemTolistViewProcess(ByVal NameTemplate As String, ByVal HotKey As Integer)
        Dim bNew As Boolean = False
        Dim bIsStandard As Boolean = False
        Dim strHotkey As String = ""
        Try
            Dim itm As ListViewItem = Nothing
            ' The type is looked up again using NameTemplate as the dictionary key. A name missing
            ' from dictTemplateInfoDetail counts as not standard, so it goes below the separator.
            If Not dictTemplateInfoDetail Is Nothing AndAlso dictTemplateInfoDetail.ContainsKey(NameTemplate) AndAlso dictTemplateInfoDetail(NameTemplate).type = enumTemplateTypeId.standard_template Then
                bIsStandard = True
            End If
            If bIsStandard Then
                If Not dictHotKeyList.ContainsKey(NameTemplate) Then
                    itm = ListViewHotkeyList.Items.Add(NameTemplate, NameTemplate)
                    dictHotKeyList.Add(NameTemplate, itm)
                    bNew = True
                End If
            Else
                ' Only the first such template after doNewLine is reset inserts the empty row. For
                ' example, standard A and B plus another X give rows A, B, blank, X.
                If Not doNewLine Then
                    doNewLine = True
                    ListViewHotkeyList.Items.Add("", "")
                End If
                If Not dictHotKeyList.ContainsKey(NameTemplate) Then
                    itm = ListViewHotkeyList.Items.Add(NameTemplate, NameTemplate)
                    dictHotKeyList.Add(NameTemplate, itm)
                    bNew = True
                End If
            End If

            ' For a name already present, itm comes from the dictionary and bNew is False, so the
            ' existing second column is written. A new row has no SubItems(1) yet, so it needs
            ' Add.
            If dictHotKeyList.ContainsKey(NameTemplate) Then
                itm = dictHotKeyList.Item(NameTemplate)
            End If

            ' A code of zero or less writes an empty hotkey column. RefreshListViewProcess passes
            ' only positive codes.
            If HotKey > 0 Then
                strHotkey = GetHotKeysName(CStr(HotKey))
                If bNew Then
                    itm.SubItems.Add(strHotkey)
                Else
                    itm.SubItems(1).Text = strHotkey
                End If
            Else
                If bNew Then
                    itm.SubItems.Add("")
                Else
                    itm.SubItems(1).Text = ""
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub ListViewHotkeyList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewHotkeyList.MouseDoubleClick
        Try
            ' SelectedItems(0) throws when nothing is selected, and the error is logged. The
            ' separator row has empty text, so double-clicking it does nothing. The load is
            ' skipped while bgWorkerLoadTemplate is busy, because RunWorkerAsync throws on a busy
            ' worker.
            If ListViewHotkeyList.SelectedItems(0).Text <> "" AndAlso Not My.Forms.mdiPortal.bgWorkerLoadTemplate.IsBusy Then
                My.Forms.mdiPortal.bgWorkerLoadTemplate.RunWorkerAsync(ListViewHotkeyList.SelectedItems(0).Text)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Keeps ListView1 from being filled a second time if the Load handler runs again.
    ''' </summary>
    Dim b_Load As Boolean = False
    Private Sub frmHotkeyList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not b_Load Then
                Dim hotkeyItem As HotKey = Nothing
                Dim itm As ListViewItem = Nothing
                Dim templatename As String = ""
                ' Looping backwards while inserting at index 0 keeps the order of HotKeysReport.
                ' For [P, Q, R], R is inserted first, then Q above it, then P, which gives P, Q,
                ' R.
                For i As Integer = TemplateList.HotKeysReport.Count - 1 To 0 Step -1
                    hotkeyItem = TemplateList.HotKeysReport(i)
                    itm = Nothing
                    ' NameTemplate must hold a numeric string, which becomes the FeatureType used
                    ' for the caption. A non-numeric value makes CInt throw, which ends the loop
                    ' and leaves b_Load False.
                    templatename = mdlFunctions.GetWindowCaption(CType(CInt(hotkeyItem.NameTemplate), FeatureType))
                    ' The entry with cb equal to 1 gets this fixed caption, and the double-click
                    ' handler ignores it.
                    If hotkeyItem.cb = 1 Then templatename = "HotKeys List"
                    ' Entries that have no caption get no row.
                    If templatename = "" Then Continue For
                    itm = ListView1.Items.Insert(0, templatename, templatename)
                    ' cb is stored as an Integer, which is the type ListView1_MouseDoubleClick
                    ' checks before acting.
                    itm.Tag = hotkeyItem.cb
                    itm.SubItems.Add(GetHotKeysName(CStr(hotkeyItem.cb)))
                Next

                b_Load = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        Dim value As Integer = 0
        Try
            ' Only rows whose Tag is an Integer act. A value of 1 returns without doing anything,
            ' and any other value is sent to mdiPortal as an IntPtr before the form hides. With
            ' nothing selected, SelectedItems(0) throws and the error is logged.
            If ListView1.SelectedItems(0).Tag.GetType Is GetType(Integer) Then
                value = CInt(ListView1.SelectedItems(0).Tag)
                If value = 1 Then Return
                My.Forms.mdiPortal.SendHotkeyReport(CType(CInt(ListView1.SelectedItems(0).Tag), IntPtr))
                Me.Visible = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub frmHotkeyList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        ' Both a click and a mouse-down bring the form to the front.
        Me.BringToFront()
    End Sub

    Private Sub frmHotkeyList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Me.BringToFront()
    End Sub

#End Region

End Class
