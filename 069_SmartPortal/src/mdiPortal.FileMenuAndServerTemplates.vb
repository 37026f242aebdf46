' The File menu of the main window (template dialog, import, export, work offline, clear screen,
' exit) and the members that keep the user's templates on the server (Cmds 0032, 0034, 0035 of
' mdiPortal.IpportDaemonsAndServerTemplates.vb and mdiPortal.ServerTemplateReplies.vb) that the template code calls and that no part of mdiPortal declared.

Partial Public Class mdiPortal

#Region "File menu"

    Private Sub TemplateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TemplateToolStripMenuItem.Click
        If frmTemplate Is Nothing OrElse frmTemplate.IsDisposed Then frmTemplate = New frmDialogTemplate
        frmTemplate.ShowDialog(Me)
    End Sub

    Private Sub ImportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportToolStripMenuItem.Click
        DisplayFormImportTemplateDialog(False)
    End Sub

    Private Sub ImportChartToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportChartToolStripMenuItem.Click
        DisplayFormImportChartDialog(False)
    End Sub

    Private Sub ExportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportToolStripMenuItem.Click
        Dim strFolder As String = SelectImportExportFolder()
        If strFolder = "" Then Exit Sub
        Using frm As New frmExportFileF(strFolder, strFolder)
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub WorkOfflineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WorkOfflineToolStripMenuItem.Click
        SetWorkStatus(WorkOfflineToolStripMenuItem.Checked)
    End Sub

    Private Sub CloseAllToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseAllToolStripMenuItem1.Click
        If TemplateList IsNot Nothing Then TemplateList.CloseAllForms()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>The folder templates are imported from or exported to; "" when the user cancels.</summary>
    Private Function SelectImportExportFolder() As String
        Using dlg As New FolderBrowserDialog
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return ""
            Return dlg.SelectedPath
        End Using
    End Function

    ''' <summary>Imports the templates of a folder (frmImportFile); at start (SUPPORT_AUTO_IMPORT_TEMPLATE) those of the template folder.</summary>
    Public Sub DisplayFormImportTemplateDialog(ByVal bIsAuto As Boolean)
        Dim strFolder As String = If(bIsAuto, MainConfig.LocalTemplatePath, SelectImportExportFolder())
        If strFolder = "" Then Exit Sub
        Using frm As New frmImportFile(MainConfig.LocalTemplatePath, strFolder)
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>Imports the saved charts of a folder (frmImportChart).</summary>
    Public Sub DisplayFormImportChartDialog(ByVal bIsAuto As Boolean)
        Dim strFolder As String = If(bIsAuto, MainConfig.LocalTemplatePath, SelectImportExportFolder())
        If strFolder = "" Then Exit Sub
        Using frm As New frmImportChart(MainConfig.LocalTemplatePath, strFolder)
            frm.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region "Templates on the server"

    ''' <summary>
    ''' Charts (File > Import Chart, the graph toolbar's Add) are kept on the server as its chart
    ''' list gives them back (SetChartTemplateToCombo, NEW_TEMPLATE_0037: the graph windows of the
    ''' user's kept templates, under their template's name): each a user template of the chart's
    ''' name holding the chart, sent as the template dialog's upload sends one (0034). The chart
    ''' list and the graph toolbar's box are then read again.
    ''' </summary>
    Public Sub SaveChartToServerNewLists(ByVal Charts As List(Of SaveChartDataItem), ByVal bIsClose As Boolean)
        If Charts Is Nothing OrElse Charts.Count = 0 Then Exit Sub
        Dim lstEntries As New List(Of String)
        For Each oChart As SaveChartDataItem In Charts
            Dim oTemplate As New Template With {.Name = oChart.name}
            oTemplate.Windows.Add(oChart.data)
            Using oWriter As New IO.StringWriter
                Call New Xml.Serialization.XmlSerializer(GetType(Template)).Serialize(oWriter, oTemplate)
                lstEntries.Add(CStr(GetStrUpdateByClass(New clsUploadDownloadTemplate With {.CustomerID = MainConfig.Customer_UserID, .TemplateTypeID = UploadDownloadTemplateType.User,
                    .UserID = MainConfig.UserID, .TemplateName = oChart.name, .TemplateValue = oWriter.ToString, .TemplateUpdateTimeStamp = Now.ToString("yyyy-MM-dd HH:mm:ss")})))
            End Using
        Next
        Dim oService As New TorneRel.Libraries.WebService.wsRef.Service With {.Url = MainConfig.WebService, .Proxy = MainConfig.Myproxy, .MyKeepAlive = MainConfig.KeepAlive,
            .SoapVersion = MainConfig.SoapVersion, .Timeout = MainConfig.TimeoutWS, .MyHttpVersion = MainConfig.ProtocalVersion}
        AddLogsTaggingGetWS("0034", oService.Url)
        oService.ReturnValue(MainConfig.UserID, "0034", String.Join("$", lstEntries))
        If InvokeRequired Then Invoke(New MethodInvoker(AddressOf SetChartTemplateToCombo)) Else SetChartTemplateToCombo()
    End Sub

    ''' <summary>A deleted template is deleted on the server too (0035).</summary>
    Public Sub DeleteTemplateFormServerNew(ByVal TemplateName As String, ByVal bIsDelete As Boolean)
        SetTemplateByUpdateType(UpdateTemplateType.UpdateOfDelete, TemplateName)
    End Sub

    ''' <summary>
    ''' Custom templates that the user deleted on the standard-template page (frmStandardTemplateF,
    ''' frmStandardTemplateNewF): the page has asked already, so each goes like a confirmed delete.
    ''' </summary>
    Public Sub DeleteTemplateFromWebSite(ByVal TemplateNames As List(Of String))
        For Each strName As String In TemplateNames.ToArray
            Dim strFileName As String = MainConfig.LocalTemplatePath & "\" & strName & ".xml"
            If IO.File.Exists(strFileName) Then IO.File.Delete(strFileName)
            DeleteTemplateProcess(strName)
        Next
    End Sub

#End Region

End Class
