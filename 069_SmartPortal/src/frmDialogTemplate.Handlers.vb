' The template dialog's Load and its buttons, which no part of frmDialogTemplate joined: the local
' list (the user's templates of the main window's template panel, with their hot keys and details),
' load, save and delete of a local template, the start template, the synchronize settings, and the
' server lists' refresh (Cmd 0032), upload (0034), download and delete (0035).

Imports System.Reflection

Partial Public Class frmDialogTemplate

    ''' <summary>
    ''' The local list is built from the buttons of the main window's template panel rather than
    ''' from TemplateList, so only templates with a button there appear. Each button's text goes
    ''' through GetSplitTemplateName to get the name, and the hot key and detail are then looked up
    ''' by that name.
    ''' </summary>
    Private Sub frmDialogTemplate_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ListViewTemplate.Items.Clear()
            For Each oButton As Button In frmMainAppRef.PanelCustomize.Controls.OfType(Of Button)()
                Dim strName As String = GetSplitTemplateName(oButton.Text)
                Dim intHotkey As Integer = TemplateList.GetHotkeyByNameTemplate(strName)
                With ListViewTemplate.Items.Add(strName, strName, 0)
                    ' A hot key of 0 or less shows an empty column instead of a key name.
                    .SubItems.Add(If(intHotkey > 0, GetHotKeysName(intHotkey), ""))
                    .SubItems.Add(TemplateList.GetDetialByNameTemplate(strName))
                End With
            Next
            LabelStartUpTemplate.Text = TemplateList.StartTemplate.NameTemplate
            ' An empty StartUpTemplate setting falls back to the resource text TEMPLATE.
            lblAlwaysUseDefault.Text = If(MainConfig.StartUpTemplate <> "", MainConfig.StartUpTemplate, My.Resources.resStartup.TEMPLATE)
            chkAlwayUseDefault.Checked = TemplateList.StartTemplate.AlwaysUseDefault
            chkSyncronize.Checked = TemplateList.SyncronizeTemplate
            cbAlwayChecktemplateserver.Checked = MainGeneral.AlwaysSyncTemplateToServer = "Y"
            dictListSelect = New Dictionary(Of UploadDownloadTemplateType, List(Of ucTemplateUpload))
            PanelActive = pnlUser
            AddHandler pnlUser.DragEnter, AddressOf pnlUser_DragEnter
            AddHandler pnlUser.DragDrop, AddressOf pnlUser_DragDrop
            AddHandler pnlUser.MouseHover, AddressOf pnlUser_MouseHover
            AddHandler pnlBroker.MouseHover, AddressOf pnlBroker_MouseHover
            AddHandler pnlSpecial.MouseHover, AddressOf pnlSpecial_MouseHover
            AddHandler pnlSystem.MouseHover, AddressOf pnlSystem_MouseHover
            ' The handler is attached only after the box's initial state is set above, so that
            ' assignment runs no handler.
            AddHandler cbAlwayChecktemplateserver.CheckedChanged, AddressOf cbAlwayChecktemplateserver_CheckedChanged
            ' b_load is set only after every check box has its initial state, so the
            ' CheckedChanged handlers that test it do not write those initial values back.
            b_load = True
            ' The refresh runs with a Nothing sender once dictListSelect exists, so the clear
            ' inside it always has a dictionary to clear.
            btnRefresh_Click(Nothing, EventArgs.Empty)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Function SelectedTemplateName() As String
        ' Only the first selected item counts, even with multi-select on. No selection gives an
        ' empty string, which every caller treats as no template.
        Return If(ListViewTemplate.SelectedItems.Count = 0, "", ListViewTemplate.SelectedItems(0).Text)
    End Function

    Private Sub ListViewTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListViewTemplate.SelectedIndexChanged
        If SelectedTemplateName() <> "" Then TextBoxTemplateName.Text = SelectedTemplateName()
    End Sub

    ''' <summary>A template dragged from the local list onto a server list is uploaded (pnlUser_DragDrop).</summary>
    Private Sub ListViewTemplate_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles ListViewTemplate.ItemDrag
        ' The list control's name is the drag data, and pnlUser_DragDrop uploads only when the
        ' dropped text matches it.
        ListViewTemplate.DoDragDrop(ListViewTemplate.Name, DragDropEffects.Copy)
    End Sub

    Private Sub buttonLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLoad.Click
        If SelectedTemplateName() = "" Then Exit Sub
        frmMainAppRef.LoadTemplateByClick(SelectedTemplateName())
        Close()
    End Sub

    ''' <summary>The active template is saved under the name and detail typed (the name checked as the save dialog checks it).</summary>
    Private Sub buttonSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSave.Click
        If Not frmMainAppRef.CheckCondition(TextBoxTemplateName.Text) Then Exit Sub
        ' The detail is appended after a "$" only when one is typed: name "Day" with detail
        ' "intraday" gives "Day$intraday", while an empty detail gives just "Day".
        frmMainAppRef.SaveTemplate(TextBoxTemplateName.Text & If(txtDetialTemplate.Text <> "", "$" & txtDetialTemplate.Text, ""))
        Close()
    End Sub

    Private Sub buttonDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonDelete.Click
        If SelectedTemplateName() <> "" Then frmMainAppRef.DeleteTemplate(SelectedTemplateName())
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Close()
    End Sub

    ''' <summary>
    ''' The four start-template buttons share this method. An empty name changes nothing; otherwise
    ''' the name is stored, shown and written to the local template file at once.
    ''' </summary>
    Private Sub SetStartTemplate(ByVal strName As String)
        If strName = "" Then Exit Sub
        TemplateList.StartTemplate.NameTemplate = strName
        LabelStartUpTemplate.Text = strName
        TemplateList.Save(MainConfig.LocalConfigTemplateFile)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        SetStartTemplate(SelectedTemplateName())
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        ' With no active template, nothing is set.
        If TemplateList.ActiveTemplate IsNot Nothing Then SetStartTemplate(TemplateList.ActiveTemplate.Name)
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        ' "_Blank" is passed through as a template name, unchanged.
        SetStartTemplate("_Blank")
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        SetStartTemplate(lblAlwaysUseDefault.Text)
    End Sub

    Private Sub chkAlwayUseDefault_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAlwayUseDefault.CheckedChanged
        ' Unlike SetStartTemplate, this only changes the value in memory and writes no file here.
        If b_load Then TemplateList.StartTemplate.AlwaysUseDefault = chkAlwayUseDefault.Checked
    End Sub

    Private Sub chkSyncronize_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSyncronize.CheckedChanged
        If b_load Then TemplateList.SyncronizeTemplate = chkSyncronize.Checked
    End Sub

    Private Sub chkSelectAllTemplate_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSelectAllTemplate.CheckedChanged
        ' MultiSelect follows the box, so checking it lets every item be selected, and clearing it
        ' deselects every item.
        ListViewTemplate.MultiSelect = chkSelectAllTemplate.Checked
        For Each oItem As ListViewItem In ListViewTemplate.Items
            oItem.Selected = chkSelectAllTemplate.Checked
        Next
    End Sub

    ''' <summary>The server lists are asked for again (0032); the reply shows the chosen tab (ManageTemplate).</summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        ' Clearing drops the chosen tiles of all tabs, so SetColorControls highlights none when
        ' the new list is shown.
        If dictListSelect IsNot Nothing Then dictListSelect.Clear()
        frmMainAppRef.GetTemplateServer()
    End Sub

    Private Sub btnUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpload.Click
        UploadTemplate()
    End Sub

    Private Sub btnDownload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDownload.Click
        DownloadTemplate()
    End Sub

    Private Sub btnDeletefromServer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeletefromServer.Click
        DeleteTemplate()
    End Sub

End Class
