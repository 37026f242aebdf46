' The template dialog's server lists (User, Broker, Special, System tabs) that its other parts and
' the main window call and that no part of frmDialogTemplate declared: the list of the chosen tab,
' one tile (ucTemplateUpload) per template on the server, and the upload of the chosen local
' templates' files (Cmd 0034, through EditTemplateToServer).

Imports System.Reflection

Partial Public Class frmDialogTemplate

    ''' <summary>The server list arrived (0032): the chosen tab is shown again.</summary>
    Public Sub ManageTemplate()
        TabControlRemote_SelectedIndexChanged(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>Shows the tiles of the templates on the server of the chosen tab's kind.</summary>
    Public Sub TabControlRemote_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabControlRemote.SelectedIndexChanged
        Try
            Dim oPanels() As System.Windows.Forms.Panel = {pnlUser, pnlBroker, pnlSpecial, pnlSystem}
            If TabControlRemote.SelectedIndex < 0 OrElse TabControlRemote.SelectedIndex >= oPanels.Length Then Exit Sub
            PanelActive = oPanels(TabControlRemote.SelectedIndex)
            PanelActive.Controls.Clear()
            If dictTemplateOnServer Is Nothing OrElse Not dictTemplateOnServer.ContainsKey(GetTemplateType) Then Exit Sub
            For Each oItem As clsUploadDownloadTemplate In dictTemplateOnServer(GetTemplateType)
                InsertTemplate(oItem, PanelActive)
            Next
            SetColorControls(PanelActive)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>One tile of a template on the server, below the others of the panel.</summary>
    Private Sub InsertTemplate(ByVal oItem As clsUploadDownloadTemplate, ByVal oPanel As System.Windows.Forms.Panel)
        Dim oTile As New ucTemplateUpload With {.Tag = oItem}
        oTile.SetTextTemplate(oItem.TemplateName, oItem.TemplateUpdateTimeStamp, oItem.UserID, oItem.TemplateHotkey, oItem.TemplateDesc)
        AddHandler oTile.ClickMouseUp, AddressOf ucTemplate_ClickMouseUp
        AddHandler oTile.ClickMouseMove, AddressOf ucTemplate_ClickMouseMove
        oPanel.Controls.Add(oTile)
        SetNewPositionControl(oPanel)
    End Sub

    ''' <summary>The chosen tiles of the panel are highlighted.</summary>
    Private Sub SetColorControls(ByVal oPanel As System.Windows.Forms.Panel)
        For Each oCtl As Control In oPanel.Controls
            Dim bSelected As Boolean = dictListSelect IsNot Nothing AndAlso dictListSelect.ContainsKey(GetTemplateType) AndAlso dictListSelect(GetTemplateType).Contains(TryCast(oCtl, ucTemplateUpload))
            oCtl.BackColor = If(bSelected, SystemColors.Highlight, SystemColors.Control)
        Next
    End Sub

    ''' <summary>The chosen local templates (their files) go to the server list of the chosen tab (0034).</summary>
    Private Sub UploadTemplate()
        Try
            Dim oList As New List(Of String)
            dictTemplateUploading = New Dictionary(Of String, clsUploadDownloadTemplate)
            For Each oListItem As ListViewItem In ListViewTemplate.SelectedItems
                Dim strFile As String = MainConfig.LocalTemplatePath & "\" & oListItem.Text & ".xml"
                If Not IO.File.Exists(strFile) OrElse dictTemplateUploading.ContainsKey(oListItem.Text) Then Continue For
                Dim oItem As New clsUploadDownloadTemplate With {.TemplateName = oListItem.Text, .UserID = MainConfig.UserID, .CustomerID = MainConfig.Customer_UserID, .TemplateTypeID = GetTemplateType,
                    .TemplateValue = IO.File.ReadAllText(strFile), .TemplateHotkey = CStr(TemplateList.GetHotkeyByNameTemplate(oListItem.Text)), .TemplateDesc = TemplateList.GetDetialByNameTemplate(oListItem.Text),
                    .TemplateUpdateTimeStamp = Now.ToString("yyyy-MM-dd HH:mm:ss")}
                oList.Add(CStr(frmMainAppRef.GetStrUpdateByClass(oItem)))
                dictTemplateUploading.Add(oListItem.Text, oItem)
            Next
            If oList.Count = 0 Then Exit Sub
            StartProgressBar(True)
            EditTemplateToServer(String.Join("$", oList.ToArray))
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
