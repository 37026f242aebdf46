Imports System.Reflection
Imports System.Threading
Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's templates against the stand-in: a template saved, kept on the
''' server from the template dialog (Cmd 0034), listed there (0032) and opened again
''' (NEW_TEMPLATE_0002) with its windows; a template name the program refuses.
''' </summary>
<Collection("SmartWS")>
Public Class MainWindowTemplateTests

    Private ReadOnly oServer As ServerFixture
    Private ReadOnly oAnswer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly lstMessages As New List(Of String)
    Private intNameDialogs As Integer
    Private ReadOnly queNames As New Queue(Of String)
    Private ReadOnly oConfigBefore As MyConfig = MainConfig

    Public Sub New(ByVal oServer As ServerFixture)
        Me.oServer = oServer
        ' The connection settings the config page gives, and the user's folders.
        MainConfig.UserID = "template-user"
        MainConfig.Customer_UserID = "customer"
        MainConfig.WebService = oServer.ServiceUrl
        MainConfig.WebServiceTemplate = oServer.ServiceUrl.Replace("/SmartWS/", "/SmartWSTemplate/")
        MainConfig.KeyAuth = SmartWS.ConfigPage.KeyAuth
        MainConfig.TimeoutWS = 10000
        MainConfig.ProtocalVersion = Net.HttpVersion.Version11
        MainConfig.SoapVersion = Web.Services.Protocols.SoapProtocolVersion.Soap11
        MainConfig.LocalTemplatePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "MainWindowTemplateTests-" & Guid.NewGuid().ToString("N"))).FullName
        MainConfig.LocalConfigTemplateFile = MainConfig.LocalTemplatePath & "/Template.xml"
        If MainColor Is Nothing Then MainColor = New clsColorSetting
        If MainFont Is Nothing Then MainFont = New clsFontSetting
        If MainGeneral Is Nothing Then MainGeneral = New clsGeneralSetting
        If dictTemplateInfoDetail Is Nothing Then dictTemplateInfoDetail = New SortedDictionary(Of String, TemplateInfoDetailItem)
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        AddHandler oAnswer.Tick, AddressOf AnswerDialogs
    End Sub

    ''' <summary>A new main window as the program has it (its default instance, which its parts name).</summary>
    Private Shared Function NewMainWindow() As mdiPortal
        SmartPortal.My.MyProject.Forms.mdiPortal = Nothing
        TemplateList.Templates.Clear()
        Dim oMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        Dim hWnd As IntPtr = oMain.Handle
        oMain.CreateBlankTemplate()
        Return oMain
    End Function

    ''' <summary>The name dialog gets "a-b", then is cancelled; a message box is read and answered.</summary>
    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If TypeOf oForm Is frmSaveTemplate Then
                intNameDialogs += 1
                CType(oForm, frmSaveTemplate).tbTemplateName.Text = If(queNames.Count > 0, queNames.Dequeue(), "a-b")
                If intNameDialogs = 1 OrElse CType(oForm, frmSaveTemplate).tbTemplateName.Text <> "a-b" Then CType(oForm, frmSaveTemplate).btnOK.PerformClick() Else CType(oForm, frmSaveTemplate).btnCancel.PerformClick()
            ElseIf oForm.Modal Then
                Dim oText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                lstMessages.Add(If(oText Is Nothing, oForm.Text, CStr(oText.GetValue(oForm))))
                oForm.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    ''' <summary>The main window goes with its templates, so that the next test starts on none.</summary>
    Private Sub CloseMainWindow()
        SmartPortal.My.MyProject.Forms.mdiPortal = Nothing
        ' The template folder, and the files the program named "folder\name.xml" (one name on Mono).
        For Each strFile As String In IO.Directory.GetFiles(IO.Path.GetTempPath(), IO.Path.GetFileName(MainConfig.LocalTemplatePath) & "*")
            IO.File.Delete(strFile)
        Next
        IO.Directory.Delete(MainConfig.LocalTemplatePath, True)
        MainConfig = oConfigBefore
        TemplateList.Templates.Clear()
        TemplateList.ActiveTemplate = Nothing
    End Sub

    ''' <summary>The template dialog as the File menu opens it (shown here without blocking), once the server's list is in.</summary>
    Private Function ShowTemplateDialog(ByVal oMain As mdiPortal) As frmDialogTemplate
        If oMain.frmTemplate IsNot Nothing AndAlso Not oMain.frmTemplate.IsDisposed Then oMain.frmTemplate.Close()
        oMain.frmTemplate = New frmDialogTemplate
        oMain.frmTemplate.Show()
        Assert.True(PumpUntil(Function() oMain.bGetWsUploadDownloadTemplate, 30000), "the server's list did not come")
        Return oMain.frmTemplate
    End Function

    <Fact>
    Public Sub ATemplateSavedAndKeptOnTheServerIsListedThereAndReopensWithItsWindows()
        dictPermission(FeatureType.SectorIndex) = New clsPermission With {.FeaturesType = FeatureType.SectorIndex}
        ' The user may keep templates on the server (the licence's parameter: up to 5).
        Dim oUpload As New clsPermission With {.FeaturesType = FeatureType.UploadDownloadTemplate}
        oUpload.ParamList.Add(New clsParameters With {.Name = "TEXT_LIMIT_TEMPLATE", .Value = "5"})
        dictPermission(FeatureType.UploadDownloadTemplate) = oUpload
        dictPermissionUpTemplate = Nothing
        Dim oMain As mdiPortal = NewMainWindow()
        Try
            oAnswer.Start()
            ' On the screen, so that its windows are (the start that follows showing it is not this test's).
            oMain.TimerStartApplication.Interval = Integer.MaxValue
            oMain.Show()
            oMain.SectorIndexToolStripMenuItem.PerformClick()
            ' Saved under a new name from the template dialog. The save runs on a worker that hands
            ' it back to this thread; it opens the new template from the server, which hasn't got
            ' it yet (its message is answered).
            Dim strName As String = "ServerTemplate"
            ShowTemplateDialog(oMain).TextBoxTemplateName.Text = strName
            oMain.frmTemplate.buttonSave.PerformClick()
            Assert.True(PumpUntil(Function() IO.File.Exists(MainConfig.LocalTemplatePath & "\" & strName & ".xml"), 30000), "the save wrote no file")

            ' The dialog lists it; uploaded to the server's User list, it is kept there (0034).
            ShowTemplateDialog(oMain).ListViewTemplate.Items(strName).Selected = True
            oMain.frmTemplate.btnUpload.PerformClick()
            Assert.True(PumpUntil(Function() oMain.frmTemplate.pnlUser.Controls.OfType(Of ucTemplateUpload).Count = 1, 30000), "the upload shows no tile")
            ' A new dialog shows the server's list (0032).
            ShowTemplateDialog(oMain)
            Assert.Equal(strName, oMain.frmTemplate.pnlUser.Controls.OfType(Of ucTemplateUpload).Single.NameControl)
            oMain.frmTemplate.Close()
            oMain.frmTemplate = Nothing

            ' Opened from the server (NEW_TEMPLATE_0002) with its window.
            oMain.LoadTemplateByClick(strName)

            Assert.Equal(strName, TemplateList.ActiveTemplate.Name)
            Assert.IsType(Of SectorIndex)(TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Single.Form)
        Finally
            oAnswer.Stop()
            CloseMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub SaveAsOfANewTemplateGivesItTheNameAskedWithItsTabButtonAndWindows()
        dictPermission(FeatureType.SectorIndex) = New clsPermission With {.FeaturesType = FeatureType.SectorIndex}
        Dim oMain As mdiPortal = NewMainWindow()
        Try
            oMain.TimerStartApplication.Interval = Integer.MaxValue
            oMain.Show()
            oMain.SectorIndexToolStripMenuItem.PerformClick()
            queNames.Enqueue("SaveAsNew")
            oAnswer.Start()
            ' The new (blank) template is saved under the name asked, in its place with its window.
            oMain.QuickSaveAs.PerformClick()
            PumpUntil(Function() TemplateList.ActiveTemplate.Name = "SaveAsNew" OrElse lstMessages.Count > 0, 30000)

            Assert.Empty(lstMessages)
            Assert.True(oMain.TabControlTemplate.TabPages.ContainsKey("SaveAsNew"))
            Assert.Contains("SaveAsNew", oMain.PanelCustomize.Controls.OfType(Of Button).Select(Function(b) GetSplitTemplateName(b.Text)))
            Assert.IsType(Of SectorIndex)(TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Single.Form)
        Finally
            oAnswer.Stop()
            CloseMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub ATemplateNameWithAReservedCharacterGivesTheProgramsMessage()
        Dim oMain As mdiPortal = NewMainWindow()
        Try
            oAnswer.Start()
            ' Save As of the blank template asks the name (on the save's worker); "a-b" is refused
            ' and the name asked again (then cancelled).
            oMain.QuickSaveAs.PerformClick()
            PumpUntil(Function() intNameDialogs = 2, 30000)
            oAnswer.Stop()

            Assert.Equal(2, intNameDialogs)
            Assert.Equal({"Do not enter the '-' character in the name of Template."}, lstMessages)
        Finally
            oAnswer.Stop()
            CloseMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub TheExportDialogListsTheUsersTemplatesFromTheServerAndExportsTheChecked()
        ' A template of the user's kept on the server as the program uploads it (Cmd 0034).
        MainConfig.UserID = "export-listed"
        Dim strFile As String = IO.Path.Combine(MainConfig.LocalTemplatePath, "ExportListed.xml")
        Call New Template With {.Name = "ExportListed", .Filename = strFile}.Save()
        Dim oMain As mdiPortal = NewMainWindow()
        oServer.NewService().ReturnValue(MainConfig.UserID, "0034", oMain.GetStrUpdateByClass(New clsUploadDownloadTemplate With {.CustomerID = MainConfig.Customer_UserID,
            .TemplateTypeID = UploadDownloadTemplateType.User, .UserID = MainConfig.UserID, .TemplateName = "ExportListed", .TemplateValue = IO.File.ReadAllText(strFile)}))
        ' The user's templates (an earlier start of the program left its own in the list): ExportListed only.
        dictTemplateInfoDetail.Clear()
        dictTemplateInfoDetail("ExportListed") = New TemplateInfoDetailItem With {.template_name = "ExportListed", .type = enumTemplateTypeId.customize_template}
        Dim strFolder As String = MainConfig.LocalTemplatePath & "-out"
        Dim lstRows As New List(Of String)
        Dim oExport As New System.Windows.Forms.Timer With {.Interval = 100}
        Dim dtmEnd As Date = Date.Now.AddSeconds(30)
        Try
            ' Opened as File > Export opens it; once the server's templates are listed (all checked),
            ' Export; the message boxes are answered (the dialog is given up after 30 s).
            Using frm As New frmExportFileF(strFolder, strFolder)
                AddHandler oExport.Tick,
                    Sub()
                        If Date.Now > dtmEnd Then frm.DialogResult = DialogResult.Cancel
                        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                            If oForm Is frm AndAlso lstRows.Count = 0 AndAlso frm.ButtonExport.Enabled AndAlso frm.ListView1.CheckedItems.Count > 0 Then
                                lstRows.AddRange(frm.ListView1.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(1).Text & ":" & r.SubItems(2).Text))
                                frm.ButtonExport.PerformClick()
                            ElseIf oForm IsNot frm AndAlso oForm.Modal Then
                                lstMessages.Add(CStr(oForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oForm)))
                                oForm.DialogResult = DialogResult.OK
                            End If
                        Next
                    End Sub
                oExport.Start()
                frm.ShowDialog()
            End Using
        Finally
            oExport.Stop()
            dictTemplateInfoDetail.Remove("ExportListed")
            If IO.Directory.Exists(strFolder) Then IO.Directory.Delete(strFolder, True)
            CloseMainWindow()
        End Try
        Assert.Equal({"ExportListed:File complete"}, lstRows)
        Assert.Equal({"Template export process has completed"}, lstMessages)
    End Sub

End Class
