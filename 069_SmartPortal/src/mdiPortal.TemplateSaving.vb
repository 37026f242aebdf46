' Saves the layout of the portal's active template in one of three ways, chosen by comparing the
' requested name with the active template. A blank workspace gets named and saved, the active
' template is saved again, or a copy is saved under a new name and then loaded. The requested name
' may carry a numeric hotkey before "-" and a symbol after "$". SaveTemplate hands the request to
' a BackgroundWorker whose DoWork marshals SaveTemplateProcess back to the UI thread with Invoke.
' KeepFormBounds stores each window's bounds, and DisplayMsgBox marshals message boxes to the UI
' thread in the same way.
Imports System.ComponentModel
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.Serialization

Partial Public Class mdiPortal
    Inherits Form
    ''' <summary>
    ''' Created on first use by SaveTemplate. While it is busy, a further save request is ignored.
    ''' </summary>
    Private WithEvents bgWorkerSaveTemplate As BackgroundWorker
    ''' <summary>
    ''' Expects a name such as "3-Report$ABC": 3 is the hotkey code, Report is the template name and
    ''' ABC is the symbol. Nothing happens when there is no active template, and any exception is
    ''' logged rather than thrown.
    ''' </summary>
    Private Sub SaveTemplateProcess(ByVal TemplateName As String)
        Try
            Dim symbol As String = ""
            Dim hasSymbol As Boolean = False
            ' The first split keeps only the text before and after the first "$". For
            ' "Report$ABC$X" this gives the symbol "ABC" and the name "Report", and "X" is
            ' dropped.
            If InStr(TemplateName, "$", CompareMethod.Text) > 0 Then
                Dim arr() As String = TemplateName.Split("$")
                If arr.Length > 1 Then
                    symbol = arr(1)
                    hasSymbol = True
                End If
                TemplateName = arr(0)
            End If
            Dim hotkeys As Integer = 0
            Dim hasHotkey As Boolean = False
            ' Every path that is not left early ends with SetTemplateByUpdateType, so the UI is
            ' refreshed after any of the three kinds of save.
            If TemplateList.ActiveTemplate IsNot Nothing Then
                ' Both sides are lowered, so "_BLANK" and "_blank" also take this first branch,
                ' which names an unnamed workspace.
                If TemplateList.ActiveTemplate.Name.Trim.ToLower = "_Blank".Trim.ToLower AndAlso TemplateName.Trim.ToLower = "_Blank".Trim.ToLower Then
                    ' CheckNameTemplate supplies the real name. An empty answer, or one that is
                    ' still the blank name, ends the save with nothing changed.
                    TemplateName = CheckNameTemplate(TemplateName)
                    If (TemplateName.Trim.ToLower = "") OrElse (TemplateName.Trim.ToLower = "_Blank".Trim.ToLower) Then
                        Exit Sub
                    End If
                    ' The returned name is parsed again for "$" and "-", because it may include a
                    ' symbol and a hotkey.
                    doProgressBar = True 'set progressbar
                    If InStr(TemplateName, "$", CompareMethod.Binary) > 0 Then
                        Dim arr() As String = TemplateName.Split("$")
                        If arr.Length > 1 Then
                            symbol = arr(1)
                        End If
                        TemplateName = arr(0)
                    End If
                    ' Only arr(1) becomes the name. "5-Sales" gives the hotkey 5 and the name
                    ' "Sales", while "My-Sales" becomes "Sales" with no hotkey, because "My" is
                    ' not numeric.
                    If InStr(TemplateName, "-", CompareMethod.Binary) > 0 Then
                        Dim arr() As String = TemplateName.Split("-")
                        TemplateName = arr(1)
                        If IsNumeric(arr(0)) Then
                            hotkeys = Integer.Parse(arr(0))
                            hasHotkey = True
                        End If
                    End If

                    ' Every window is marked built-in and stamped with the new template name. Its
                    ' bounds are stored the same way KeepFormBounds does it.
                    For Each Child As ModuleController In TemplateList.ActiveTemplate.Windows

                        If Not Child.Builtin Then
                            Child.Builtin = True
                        End If
                        If Not Child.FormInOut Then
                            ' Bounds are stored as percentages of the main area. For example, with
                            ' LeftPos 100, MaxWidth 1000, Form.Left 350 and Width 500, the stored
                            ' Left is (250*100)/1000 = 25 and the stored Width is 50.
                            Child.Left = ((Child.Form.Left - MainVar.LeftPos) * 100) / MainVar.MaxWidth
                            Child.Top = ((Child.Form.Top - MainVar.TopPos) * 100) / MainVar.MaxHeight
                            Child.Width = ((Child.Form.Width * 100) / MainVar.MaxWidth)
                            Child.Height = ((Child.Form.Height * 100) / MainVar.MaxHeight)
                        Else
                            ' For a window outside the main area, negative screen coordinates are
                            ' saved as 0.
                            If Child.Form.Left < 0 Then
                                Child.SetParameter("OUT_LEFT", 0)
                            Else
                                Child.SetParameter("OUT_LEFT", Child.Form.Left)
                            End If
                            If Child.Form.Top < 0 Then
                                Child.SetParameter("OUT_TOP", 0)
                            Else
                                Child.SetParameter("OUT_TOP", Child.Form.Top)
                            End If
                            Child.SetParameter("OUT_WIDTH", Child.Form.Width)
                            Child.SetParameter("OUT_HEIGHT", Child.Form.Height)
                        End If
                        Child.ParentTemplate = TemplateName
                    Next
                    Dim arr2 As New ArrayList
                    ' Visible browser windows that are held in the ToolStripBrowser menu become
                    ' built-in windows of the template.
                    For Each item2 As ToolStripDropDownItem In ToolStripBrowser.DropDownItems
                        If item2.Tag.form.visible = True Then
                            item2.Tag.Builtin = True
                            TemplateList.ActiveTemplate.Windows.Add(item2.Tag)
                            arr2.Add(item2.Tag)
                        End If
                    Next
                    ' The items are collected first and removed afterwards, so nothing is taken
                    ' out of the toolstrip while its items are still being enumerated.
                    For i As Integer = 0 To arr2.Count - 1
                        RemoveToolstripBrowser(arr2(i))
                    Next
                    arr2 = Nothing
                    ' The hotkey entry is added even when there is no hotkey, in which case cb is
                    ' 0.
                    Dim ht As New HotKey
                    ht.NameTemplate = TemplateName
                    ht.cb = hotkeys 'ctrl+b
                    TemplateList.HotKeys.Add(ht)
                    AddNewLink(ht.NameTemplate, ht.cb, PanelCustomize, True)

                    TemplateList.UpdateDetialTemplate(TemplateName, symbol)
                    ' The tab text shows the hotkey name in brackets only when a hotkey exists.
                    ' The tab page is looked up by the old active name, so this must run before
                    ' that name is changed.
                    If ht.cb > 0 Then
                        SetControlText(TabControlTemplate.TabPages(TemplateList.ActiveTemplate.Name), "[" & GetHotKeysName(ht.cb) & "]" & "-" & ht.NameTemplate)
                        TabControlTemplate.TabPages(TemplateList.ActiveTemplate.Name).Name = ht.NameTemplate
                    Else
                        SetControlText(TabControlTemplate.TabPages(TemplateList.ActiveTemplate.Name), ht.NameTemplate)
                        TabControlTemplate.TabPages(TemplateList.ActiveTemplate.Name).Name = ht.NameTemplate
                    End If
                    ' Renaming the template also sets its file name, for example
                    ' LocalTemplatePath\Sales.xml, which UpdateTemplate then writes.
                    TemplateList.ActiveTemplate.Name = ht.NameTemplate
                    TemplateList.ActiveTemplate.Filename = MainConfig.LocalTemplatePath & "\" & TemplateList.ActiveTemplate.Name & ".xml"
                    TemplateList.UpdateTemplate(TemplateList.ActiveTemplate.Name) 'save to file
                    ' The tab list gets each name only once, and the blank name is never added to
                    ' it.
                    If Not TemplateList.ListOfTabTemplate.Contains(TemplateList.ActiveTemplate.Name) AndAlso TemplateList.ActiveTemplate.Name.ToUpper() <> "_BLANK" Then
                        TemplateList.ListOfTabTemplate.Add(TemplateList.ActiveTemplate.Name)
                    End If
                    TemplateList.currentTemplate = TemplateList.ActiveTemplate.Name
                    ' The server copy is saved with the parsed hotkey. The hotkey views are then
                    ' refreshed only if those forms exist, and the portal regains focus.
                    SaveTemplateToServerNew(TemplateList.ActiveTemplate, hotkeys, False, False, True, 1)
                    CheckForDisableContextMenuDelete(TemplateList.ActiveTemplate.Name)
                    If Not frmHotKeyListView Is Nothing Then 'set when templatename
                        frmHotKeyListView.RefreshListView()
                    End If
                    If Not frmHotKey Is Nothing Then 'set when templatename
                        frmHotKey.InitialListHotKey(False)
                    End If
                    Me.Activate()
                ElseIf TemplateList.ActiveTemplate.Name.ToUpper() = TemplateName.ToUpper Then
                    doProgressBar = True 'set progressbar
                    ' Windows are gathered here and moved after the loop, because the Windows
                    ' collection cannot change while For Each is walking it.
                    Dim pendingWindowToRemove As New ArrayList

                    ' In a standard template, non-built-in windows are kept, but they are removed
                    ' and added again so that they come after the built-in ones.
                    If IsStandardTemplate(TemplateName) Then
                        For Each Child As ModuleController In TemplateList.ActiveTemplate.Windows
                            If Not Child.Builtin Then
                                pendingWindowToRemove.Add(Child)
                            Else
                                ' Built-in windows of a standard template only get new
                                ' percentages when the template is customizable and not of the
                                ' standard type; one outside the main area always keeps its bounds.
                                If Child.FormInOut OrElse ((TemplateList.ActiveTemplate.TemplateTypeId <> enumTemplateTypeId.standard_template) AndAlso (TemplateList.ActiveTemplate.Customizable)) Then
                                    KeepFormBounds(Child)
                                End If
                                Child.ParentTemplate = TemplateName
                            End If
                        Next
                        For Each Child As ModuleController In pendingWindowToRemove
                            TemplateList.ActiveTemplate.Windows.Remove(Child)
                        Next
                        For Each Child As ModuleController In pendingWindowToRemove
                            TemplateList.ActiveTemplate.Windows.Add(Child)
                        Next
                        ' A standard template skips the pruning of hidden windows and the
                        ' collection of browser windows below.
                        GoTo CONTINUE_SAVE
                    End If

                    ' Outside standard templates, hidden windows are dropped from the template and
                    ' their Form reference is cleared.
                    For Each Child As ModuleController In TemplateList.ActiveTemplate.Windows
                        If Not Child.Form.Visible Then
                            pendingWindowToRemove.Add(Child)
                        End If
                    Next

                    For Each Child As ModuleController In pendingWindowToRemove
                        TemplateList.ActiveTemplate.Windows.Remove(Child)
                        Child.Form = Nothing
                    Next
                    ' Each window that is left is made built-in, and its current bounds and the
                    ' template name are recorded.
                    For Each Child As ModuleController In TemplateList.ActiveTemplate.Windows
                        If Not Child.Builtin Then
                            Child.Builtin = True
                            IsStandardTemplate(TemplateName)
                        End If
                        KeepFormBounds(Child)
                        Child.ParentTemplate = TemplateName
                    Next
                    ' Visible browser windows are absorbed exactly as in the blank-template
                    ' branch.
                    Dim arr2 As New ArrayList
                    For Each item2 As ToolStripDropDownItem In ToolStripBrowser.DropDownItems
                        If item2.Tag.form.visible = True Then
                            item2.Tag.Builtin = True
                            TemplateList.ActiveTemplate.Windows.Add(item2.Tag)
                            arr2.Add(item2.Tag)
                        End If
                    Next
                    For i As Integer = 0 To arr2.Count - 1
                        RemoveToolstripBrowser(arr2(i))
                    Next
                    arr2 = Nothing
' Both paths of this branch save to the server with hotkey 0. Any hotkey or symbol changes, and
' then the file, are updated afterwards.
CONTINUE_SAVE:
                    SaveTemplateToServerNew(TemplateList.ActiveTemplate, 0, True, False, True, 1)
                    If hasHotkey Then
                        TemplateList.UpdateHotkey(TemplateName, hotkeys, 0, True)
                    End If
                    If hasSymbol Then
                        TemplateList.UpdateDetialTemplate(TemplateName, symbol)
                    End If
                    TemplateList.UpdateTemplate(TemplateList.ActiveTemplate.Name)
                    pendingWindowToRemove = Nothing
                ElseIf TemplateList.ActiveTemplate.Name.ToUpper <> TemplateName.ToUpper Then
                    ' An empty name stops the save before any parsing or change.
                    If TemplateName = "" Then Exit Sub
                    If InStr(TemplateName, "$", CompareMethod.Binary) > 0 Then
                        Dim arr() As String = TemplateName.Split("$")
                        If arr.Length > 1 Then
                            symbol = arr(1)
                        End If
                        TemplateName = arr(0)
                    End If
                    If InStr(TemplateName, "-", CompareMethod.Binary) > 0 Then
                        Dim arr() As String = TemplateName.Split("-")
                        TemplateName = arr(1)
                        If IsNumeric(arr(0)) Then
                            hotkeys = Integer.Parse(arr(0))
                            hasHotkey = True
                        End If
                    End If
                    ' Whether the name is already known decides two things: whether a new link is
                    ' added, and whether a hotkey is added as a new entry or an existing one is
                    ' updated.
                    Dim hasTname As Boolean = False
                    hasTname = dictTemplateInfoDetail.ContainsKey(TemplateName)
                    If Not hasTname Then
                        AddNewLink(TemplateName, hotkeys, PanelCustomize, False)
                    End If
                    If hasHotkey AndAlso (Not hasTname) Then
                        Dim ht As New HotKey
                        ht.NameTemplate = TemplateName
                        ht.cb = hotkeys 'ctrl+b
                        TemplateList.HotKeys.Add(ht)
                    ElseIf hasHotkey AndAlso (hasTname <> False) Then
                        TemplateList.UpdateHotkey(TemplateName, hotkeys, 0, True)
                    ElseIf hasHotkey Then
                        TemplateList.UpdateHotkey(TemplateName, hotkeys, 0, True)
                    End If
                    If hasSymbol Then
                        TemplateList.UpdateDetialTemplate(TemplateName, symbol)
                    End If
                    ' The copy shares the ModuleController objects of the active template; it does
                    ' not duplicate them.
                    Dim newTemplate As New Template
                    Dim mytemplate As Template = TemplateList.ActiveTemplate
                    For index = 0 To mytemplate.Windows.Count - 1
                        Dim ChildObject As ModuleController = mytemplate.Windows(index)

                        ' Only visible windows are copied, each refreshed from its form first with
                        ' UpdateController and the form's bounds, so the saved file keeps them.
                        If ChildObject.Form.Visible Then
                            ChildObject.Form.UpdateController()
                            KeepFormBounds(ChildObject)
                            ChildObject.ParentTemplate = TemplateName
                            newTemplate.Windows.Add(ChildObject)
                        End If
                    Next
                    ' This snapshot holds only the copied template windows, taken before the
                    ' browser windows are added. It is used later to match windows by index.
                    Dim lsCopied As New List(Of ModuleController)(newTemplate.Windows)
                    ' Visible browser windows are added to the copy. Unlike the other branches,
                    ' they stay in the toolstrip and their Builtin flag is left unchanged.
                    For Each item2 As ToolStripDropDownItem In ToolStripBrowser.DropDownItems
                        If item2.Tag.form.visible = True Then
                            newTemplate.Windows.Add(item2.Tag)
                        End If
                    Next
                    ' Whatever the type of the source template, the copy is always saved as a
                    ' customizable template of the customize type.
                    newTemplate.Name = TemplateName
                    newTemplate.Customizable = True
                    newTemplate.TemplateTypeId = enumTemplateTypeId.customize_template
                    SaveTemplateToServerNew(newTemplate, hotkeys, False, False, True, 1)
                    If Not frmHotKeyListView Is Nothing Then 'set when templatename
                        frmHotKeyListView.RefreshListView()
                    End If
                    If Not frmHotKey Is Nothing Then 'set when templatename
                        frmHotKey.InitialListHotKey(False)
                    End If
                    ' The copy is disposed once saved. Opening it again depends on LoadTemplate
                    ' reading it back.
                    newTemplate.Dispose()
                    newTemplate = Nothing

                    ' The saved template is opened only if CheckUserOpenTabTemplateLimit allows
                    ' another tab; otherwise it is saved but not shown.
                    If CheckUserOpenTabTemplateLimit("") Then

                        LoadTemplate(TemplateName)

                        Dim cc As ModuleController = Nothing
                        ' The GraphName reset has its own Try, so a failure is only logged and the
                        ' loaded template is still shown.
                        Try
                            ' The windows copied from the old template are matched to the newly
                            ' loaded template by index; it holds them first and in the same order.
                            For index = 0 To lsCopied.Count - 1
                                Dim ChildObject As ModuleController = lsCopied(index)
                                If ChildObject.Form.BuildIn Then
                                    cc = TemplateList.ActiveTemplate.Windows(index)
                                    cc.GraphName = ""
                                End If
                            Next
                        Catch ex As Exception
                            AddErrorToLog("Set Size Form Save AS MdiPortal " & ex.Message)
                        End Try
                        TemplateList.ActiveTemplate.Show()
                    End If
                End If
                ' This runs after every branch that reaches this point, as long as an active
                ' template exists.
                SetTemplateByUpdateType(UpdateTemplateType.UpdateOfSave, "", Nothing)
            End If
        Catch ex As Exception
            ' The log entry names the type, the method, the message and the line taken from the
            ' exception.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' The window's bounds as its form has them: a percentage of the main area, or the
    ''' OUT_ parameters of a window outside it (negative coordinates saved as 0).
    ''' </summary>
    Private Sub KeepFormBounds(ByVal Child As ModuleController)
        If Not Child.FormInOut Then
            Child.Left = ((Child.Form.Left - MainVar.LeftPos) * 100) / MainVar.MaxWidth
            Child.Top = ((Child.Form.Top - MainVar.TopPos) * 100) / MainVar.MaxHeight
            Child.Width = ((Child.Form.Width * 100) / MainVar.MaxWidth)
            Child.Height = ((Child.Form.Height * 100) / MainVar.MaxHeight)
        Else
            If Child.Form.Left < 0 Then
                Child.SetParameter("OUT_LEFT", 0)
            Else
                Child.SetParameter("OUT_LEFT", Child.Form.Left)
            End If
            If Child.Form.Top < 0 Then
                Child.SetParameter("OUT_TOP", 0)
            Else
                Child.SetParameter("OUT_TOP", Child.Form.Top)
            End If
            Child.SetParameter("OUT_WIDTH", Child.Form.Width)
            Child.SetParameter("OUT_HEIGHT", Child.Form.Height)
        End If
    End Sub
    ''' <summary>
    ''' Starts a save in the background and returns at once. A call made while an earlier save is
    ''' still running is silently dropped.
    ''' </summary>
    Public Sub SaveTemplate(ByVal TemplateName As String)
        Try
            ' The worker is created lazily. It is declared WithEvents, so assigning it here
            ' connects the DoWork handler below.
            If bgWorkerSaveTemplate Is Nothing Then
                bgWorkerSaveTemplate = New BackgroundWorker()
            End If

            If bgWorkerSaveTemplate.IsBusy = False Then
                bgWorkerSaveTemplate.RunWorkerAsync(TemplateName)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Invoke blocks this worker thread until SaveTemplateProcess finishes on the UI thread. This
    ''' keeps IsBusy true for the whole save, which is how overlapping saves are refused.
    ''' </summary>
    Private Sub bgWorkerSaveTemplate_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgWorkerSaveTemplate.DoWork
        Try
            ' The forms and controls touched by the save belong to the UI thread, so the work is
            ' sent there whenever it is called from another thread.
            If InvokeRequired Then
                Invoke(New SaveTemplateHandler(AddressOf SaveTemplateProcess), e.Argument)
            Else
                SaveTemplateProcess(e.Argument)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Shows a message box from any thread by marshalling the call through Invoke when needed. An
    ''' oIcon of 0 adds no icon.
    ''' </summary>
    Public Sub DisplayMsgBox(ByVal strMsg As String, ByVal oButton As MsgBoxStyle, Optional ByVal oIcon As MsgBoxResult = 0, Optional ByVal strCaption As String = "")
        Try
            If InvokeRequired Then
                Invoke(New DisplayMsgBoxHandler(AddressOf DisplayMsgBoxProcess), strMsg, oButton, oIcon, strCaption)
            Else
                DisplayMsgBoxProcess(strMsg, oButton, oIcon, strCaption)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The button and icon values are combined with Or into a single style. A failure is logged and
    ''' no result is returned.
    ''' </summary>
    Private Sub DisplayMsgBoxProcess(ByVal strMsg As String, ByVal oButton As MsgBoxStyle, ByVal oIcon As MsgBoxStyle, ByVal strCaption As String)
        Try
            MsgBox(strMsg, oButton Or oIcon, strCaption)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


End Class
