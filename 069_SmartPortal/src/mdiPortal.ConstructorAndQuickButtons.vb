' Main portal form partial covering four areas: construction, the session check, quick-toolbar
' template actions, and the browser drop-down list. The constructor sets every field to its
' starting value before the designer builds the controls, then publishes the form through
' frmMainAppRef. CheckStampSession may navigate a browser to the config URL, then starts one
' asynchronous web-service request chosen from the session values in MainConfig. Template deletion
' runs in order: confirm, remove the local XML file, remove the template from memory and the
' server, then remove its button. Browser windows are tracked as drop-down items whose Tag holds
' the owning ModuleController.
Imports MsXML2
Imports TorneRel.Libraries.WebService
Imports System.Web.Services.Protocols
Imports System.Threading
Imports System.Web
Imports System.Xml.Serialization
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebServiceTemplate
Imports TorneRel.Libraries.WebServiceAPI
Imports SmartPortal.mdlMain
Imports SmartPortal.mdlFunctions

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigns every field explicitly before InitializeComponent, so designer-created controls and
    ''' any handlers they raise already see initialised collections and flags.
    ''' </summary>
    Public Sub New()
        StatePanel = StatePanelEnumeration.Hide
        MouseStatePanel = MouseStatePanelEnumeration.Out
        frmDetail = Nothing
        frmReadNews = Nothing
        frmReadNewsBCS = Nothing
        Me.frmPleaseLogin = Nothing
        frmRemindUserExpired = Nothing
        frmConfigHasProblem = Nothing
        doGroupMSGTP = False
        formNewBareFin = Nothing
        ' Quick-bar menus keyed by string; created empty here and filled elsewhere.
        dictQuickBar = New Dictionary(Of String, clsQuickBarMenu)
        oWebBrowserMainConfigNew = Nothing
        Me.frmDetailNewsInsight = Nothing
        IpportsMain = New clsIpport
        tmKeepLogToWebServiceRedis = Nothing
        tmCheckGetWebServiceTimestampDRx = Nothing
        SupportOldTFEX = False
        strUrlConfig = ""
        strUrlWS = ""
        strAutorun = ""
        strTempGetStringHttpDomain = Nothing
        FileProxyXMLName = "ProxyDetail.XML"
        strErrorCheckingConfigProxy = ""
        strTempScriptSetBgColor = "document.body.style.backgroundColor='" & strHtmlColorCode & "'; document.documentElement.style.backgroundColor='" & strHtmlColorCode & "'; document.body.style.overflow='hidden'; document.documentElement.style.overflow='hidden';"
        strLatestGetDataConfigTimestamp = ""
        bIsFromLoginManualSuccess = False
        strTempAutoSingleSignOnPath = ""
        oListCustomizeTemplate = New List(Of String)
        intGetTradeLineOrderNumber = 0
        frmSaveWorkSpace = Nothing
        ' Six folder names; each entry is paired with the CopyFolderItem queue below when folders
        ' are copied.
        arrCopyFolderNames = New String() {"Chart", "Config", "SmartAlert", "Theme", "ToolsConfig", "BackUp_Template"}
        oListOfCopyFolders = New Queue(Of CopyFolderItem)
        tmCopyFolderFromMyDocument = Nothing
        bCopyFolderAction = False
        doActivity = False
        value_receive_temp = 0
        falgUpdateDate = False
        oMsg = New TorneRel.Libraries.BroadcastMsg.Message
        oMsg3P = New TorneRel.Libraries.BroadcastMsg.Message
        oCurrentSymbolTPBTPS = New List(Of String)
        strMsgText = ""
        dict3PB = New Dictionary(Of String, String)
        dict3PS = New Dictionary(Of String, String)
        bIsFirstDataInPO = False
        bIsFirstDataInTPB = False
        bIsFirstDataInTPS = False
        bIsFirstDataIn3P = False
        bIsFirstDataIn3S = False
        bIsFirstDataInLE = False
        tmGroup3PB = Nothing
        tmGroup3PS = Nothing
        bIsFirstDataInSS = False
        tmCheckClearSessionDR = Nothing
        dictClearDRSessionMarketCode = Nothing
        ' Heights come in normal/touch-screen pairs: 24 or 35 for bars and 23 or 35 for buttons,
        ' picked according to FlagCurrentModeControl.
        SizeDefault = 24
        SizeTouchScreen = 35
        SizeButtonDefault = 23
        SizeButtonTouchScreen = 35
        FlagCurrentModeControl = 0
        intPositionX = 0
        doTakeOver = False
        arrDataSETTemp = Nothing
        arrSETData = Nothing
        arrDataTFEXTemp = Nothing
        arrTFEXData = Nothing
        intGetWsNewsSourceNumber = 0
        strGetInitialDataKeyAuth = ""
        strGetNewsOptionKeyAuth = ""
        strGetUserNewsSourceKeyAuth = ""
        ' Declares a three-slot array (indices 0 to 2) whose entries all start as Nothing.
        objPopupBrokerNews = New PopupNotifier(2) {}
        wsTradescriptTemplate = Nothing
        oWebBrowserBannerNew = Nothing
        CurrentFlagAutoRun = ""
        ' The timer is only created here; its interval and Tick handler are not set in this
        ' constructor, and qMsg is a non-generic queue, so items come out as Object.
        tmQueue = New System.Windows.Forms.Timer
        qMsg = New System.Collections.Queue
        strLatestStampSessionTimestamp = ""
        bIsNavigateWebBrowserStampSessionNew = False
        bIsNavigateWebBrowserMainNew2 = False
        bIsNavigateWebBrowserMainConfigNew = False
        oRemindUserExpired = Nothing
        strLatestGetWebServiceReCheckRemindUserExpired = ""
        bGetWebServiceReCheckRemindUserExpired = False
        strLatestGetTempSymbolDate = ""
        wsReCheckRemindUserExpired = Nothing
        WsCheckStampSession = Nothing
        frmRelogin = Nothing
        WsStampSessionLogUser = Nothing
        BrowserStampCookies = Nothing
        oWebBrowserStampSessionNew = Nothing
        doLoadDataQB = False
        ' Unlike most flags these start True, as do doingSelectChangeView,
        ' bGetWsUploadDownloadTemplate and doSortAZ.
        bIsGetQuickBar = True
        countConnection = 0
        Me.frmCompareGraph = Nothing
        doingSelectChangeView = True
        booDragDrop = False
        bIsGetWsTitle = False
        intGetWsTitleAuthenNumber = 0
        doGetAuturized = False
        doGroupConfigAuthen = False
        bGetGroupConfigAuthen = False
        intGetWsMaxTimestampDRxNumber = 0
        intGetWsGroupConfigAuthenNumber = 0
        wsGetConfigDataFromWebService = Nothing
        intGetConfigDataNumber = 0
        UseSSL = False
        wsQueryMeaning = New wsRef.Service
        frmDownloadFactSheet = Nothing
        doFlashNumIR = 0
        oWebBrowserSystemTradeNew = Nothing
        BarTrade1 = Nothing
        User_i2Trade_Value = ""
        PATH_i2InfoFile = ""
        strTradeLineOrderGraphMenuValue = ""
        strTradeLineOrderGraphMenuTemplateParam = ""
        strTradeLineOrderGraphMenuTemplateName = ""
        bInitialTimerKeepLogUsageGraphIndicatorToWebService = False
        dblRecordNumberLogUsageGraphIndicator = 0
        strTimestampCheckTradeNextDate = ""
        intGetWsMaxFundInforNumber = 0
        wsGetFundInforData = Nothing
        wsGetWebServiceTimestampDRx = Nothing
        dblRecordNumberLogUsageFeature = 0
        oTaskDeleteTemplates = New List(Of Task)
        bFirstShownBCS = False
        doSETeFinTradeTemplate = False
        i_SmartAlert = 0
        tmFlashRealtimeData = Nothing
        tmReceiveData = Nothing
        bGetWsUploadDownloadTemplate = True
        oWebBrowserMainNew2 = Nothing
        doSortAZ = True
        bgSortTemplateAZ = Nothing
        bgSortTemplateZA = Nothing
        intAllCustomizeTemplateNumber = 0
        oListAllTemplateButtons = New Queue(Of List(Of Button))
        oMasterButton = Nothing
        bIsRenderTemplatePanel = False
        bIsDisplayFormRestarting = False
        bIsDisplayFormBuyPackage = False
        boolLean = False
        strHtmlColorCode = ""
        strTradeLineOrderDisplayInfoInterval = ""
        bClickButtonTradeLineOrderAction = False
        ' This counter starts at 1, not 0.
        intTempCountTestNumber = 1
        _strLatestClickLoginTimestamp = ""
        InitializeComponent()
        ' The shared reference is set only after InitializeComponent, so code reached through
        ' frmMainAppRef sees a form whose controls exist; SetWebBrowserProperties runs last.
        frmMainAppRef = Me
        SetWebBrowserProperties()
    End Sub

    'Check session WS
    Public Sub CheckStampSession()
        ' Does nothing unless the user holds the CheckLastAccess permission and
        ' FlagReadyLoadTemplate is set.
        Try
            If dictPermission.ContainsKey(FeatureType.CheckLastAccess) AndAlso FlagReadyLoadTemplate Then
                ' The service proxy is created once and reused, but its connection settings are
                ' copied from MainConfig on every call, so config changes apply at the next check.
                If WsCheckStampSession Is Nothing Then
                    WsCheckStampSession = New wsRef.Service
                End If
                WsCheckStampSession.Url = MainConfig.WebService
                WsCheckStampSession.MyKeepAlive = MainConfig.KeepAlive
                WsCheckStampSession.SoapVersion = MainConfig.SoapVersion
                WsCheckStampSession.Timeout = MainConfig.TimeoutWS
                WsCheckStampSession.MyHttpVersion = MainConfig.ProtocalVersion
                WsCheckStampSession.Proxy = MainConfig.Myproxy

                AddErrorToLog("Check stamp session...")
                Dim strUrlStampSession As String = ""

                ' With no web session ID yet, a browser is first sent to the config URL carrying
                ' the user ID, e.g. "userid=U1" appended through AppendConfigUrl.
                If MainConfig.Session_WebID = "" Then
                    If WebBrowserMain2 Is Nothing Then
                        WebBrowserMain2 = New System.Windows.Forms.WebBrowser
                    End If
                    WebBrowserMain2.ScriptErrorsSuppressed = True
                    strUrlStampSession = AppendConfigUrl(strUrlConfig, "userid=" & MainConfig.UserID)
                    ' The two branches exclude each other: the legacy WebBrowserMain2 is navigated
                    ' with strWebBrowserHeader, otherwise the URL is stored in
                    ' strTempWebBrowserMain2NewUrl and passed to NavigateWebBrowserMain2New.
                    If bIsUseNewWebBrowser = False Then
                        WebBrowserMain2.Navigate(strUrlStampSession, Nothing, Nothing, strWebBrowserHeader)
                        AddErrorToLog("WebBrowserMain2 : Navigate : " & strUrlStampSession)
                    End If
                    If bIsUseNewWebBrowser Then
                        strTempWebBrowserMain2NewUrl = strUrlStampSession
                        NavigateWebBrowserMain2New(strUrlStampSession, False)
                    End If
                End If

                ' The request is sent only after startup has finished. A non-empty takeover value
                ' wins and sends code 0122 with "user|takeover". Otherwise an empty web ID sends
                ' 0036 with the user alone, and a set web ID sends 0043 with "user|webid|mac".
                If doEndProcessStartUp Then
                    If MainConfig.Session_takeover <> "" Then
                        ' ReturnValueAsync starts the request and returns; this method neither
                        ' waits for nor reads the reply.
                        WsCheckStampSession.ReturnValueAsync(MainConfig.UserID, "0122", MainConfig.UserID & "|" & MainConfig.Session_takeover)
                        AddLogsTaggingGetWS("0122", WsCheckStampSession.Url)
                    Else
                        If MainConfig.Session_WebID = "" Then
                            WsCheckStampSession.ReturnValueAsync(MainConfig.UserID, "0036", MainConfig.UserID)
                            AddLogsTaggingGetWS("0036", WsCheckStampSession.Url)
                        Else
                            WsCheckStampSession.ReturnValueAsync(MainConfig.UserID, "0043", MainConfig.UserID & "|" & MainConfig.Session_WebID & "|" & MainConfig.myMacAddress)
                            AddLogsTaggingGetWS("0043", WsCheckStampSession.Url)
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            ' Each handler in this file catches everything and only logs the type, method, message
            ' and error line; no exception reaches the caller.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Event Click Toolstrip button Template
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub QuickButtonDelete_Click(sender As Object, e As EventArgs) Handles QuickButtonDelete.Click
        Try
            ' Returns without action while the button is disabled; otherwise only the active
            ' template is deleted, and with no active template nothing happens.
            If QuickButtonDelete.Enabled = False Then Exit Sub
            If TemplateList.ActiveTemplate IsNot Nothing Then
                DeleteTemplate(TemplateList.ActiveTemplate.Name)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Delete template
    ''' </summary>
    ''' <param name="TemplateName">Name Template</param>
    ''' <param name="frm">Form Confirm Delete</param>
    ''' <remarks></remarks>
    Public Sub DeleteTemplate(ByVal TemplateName As String, Optional ByVal frm As frmDisplayLoadTemplateInfoF = Nothing)
        Dim strFileName As String = ""
        Try
            ' The file path is LocalTemplatePath, a backslash, the name and ".xml"; e.g. "C:\T"
            ' and "Daily" give "C:\T\Daily.xml".
            strFileName = MainConfig.LocalTemplatePath + "\" & TemplateName & ".xml"

            ' Any answer other than OK (Cancel or closing the box) exits before anything is
            ' touched.
            If Not MsgBox("Do you want to delete this template ?" + vbNewLine + vbNewLine + "- " & TemplateName, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Confirm Delete") = MsgBoxResult.Ok Then
                Exit Sub
            End If

            ' A missing file is not an error: deletion is permanent (no recycle bin), dialogs
            ' appear only on errors, and DeleteTemplateProcess still runs so memory and server
            ' stay in step.
            If "" <> strFileName AndAlso My.Computer.FileSystem.FileExists(strFileName) Then
                FileIO.FileSystem.DeleteFile(strFileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
            End If

            DeleteTemplateProcess(TemplateName, frm)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Proccess of delete template
    ''' </summary>
    ''' <param name="TemplateName">Name templa</param>
    ''' <param name="frm">Form confirm delete</param>
    ''' <remarks></remarks>
    Private Sub DeleteTemplateProcess(ByVal TemplateName As String, Optional ByVal frm As frmDisplayLoadTemplateInfoF = Nothing)
        Try
            ' Removes the template from the in-memory list first, then asks the server to delete
            ' it.
            TemplateList.DeleteTemplateByName(TemplateName)

            '' Update to server
            DeleteTemplateFormServerNew(TemplateName, True)

            ' The name is also dropped from the customized-template list and the tab list, so
            ' later lookups do not find the deleted name.
            If oListCustomizeTemplate.Contains(TemplateName) Then
                oListCustomizeTemplate.Remove(TemplateName)
            End If

            TemplateList.ListOfTabTemplate.Remove(TemplateName)
            ' Standard templates never change the startup template. For other templates, when the
            ' deleted one was the startup template, startup falls back to
            ' MainConfig.StartUpTemplate, or to the resource default when that is empty.
            If Not IsStandardTemplate(TemplateName) Then
                If TemplateList.StartTemplate.NameTemplate = TemplateName Then
                    If MainConfig.StartUpTemplate <> "" Then
                        TemplateList.StartTemplate.NameTemplate = MainConfig.StartUpTemplate
                    Else
                        TemplateList.StartTemplate.NameTemplate = My.Resources.resStartup.TEMPLATE
                    End If
                    ' The startup label is refreshed only if the template form currently exists.
                    If Not frmTemplate Is Nothing Then
                        If MainConfig.StartUpTemplate <> "" Then
                            frmTemplate.LabelStartUpTemplate.Text = MainConfig.StartUpTemplate
                        Else
                            frmTemplate.LabelStartUpTemplate.Text = My.Resources.resStartup.TEMPLATE
                        End If
                    End If
                End If
            End If

            ' Notifies the template update logic with the delete type after the lists are already
            ' changed.
            SetTemplateByUpdateType(UpdateTemplateType.UpdateOfDelete, TemplateName, Nothing)

            ' When the call came from the confirm form, setting DialogResult to Yes reports the
            ' deletion back to that form.
            If Not frm Is Nothing Then
                frm.DialogResult = Windows.Forms.DialogResult.Yes
            End If

            ' Remove the button of the deleted template
            Dim j As Object
            Dim strTemplateName As String = ""
            Dim intIndexRemove As Integer = -1
            ' Finds the first panel button whose name, parsed from its text by
            ' GetSplitTemplateName, matches case-insensitively with outer spaces trimmed; e.g. "
            ' Daily " matches "daily".
            For Each j In PanelCustomize.Controls
                If TypeOf j Is Button Then
                    Dim BTN As Button = CType(j, Button)
                    Dim strText As String = BTN.Text
                    strTemplateName = GetSplitTemplateName(strText)
                    BTN.Text = strText

                    If strTemplateName.Trim.ToLower = TemplateName.Trim.ToLower Then
                        intIndexRemove = PanelCustomize.Controls.IndexOf(j)
                        Exit For
                    End If
                End If
            Next
            ' Removal waits until after the loop so the control collection is not changed while it
            ' is being enumerated; if no button matches, the index stays -1 and nothing is
            ' removed.
            If intIndexRemove <> -1 Then
                PanelCustomize.Controls.RemoveAt(intIndexRemove)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub QuickSave_Click(sender As Object, e As EventArgs) Handles QuickSave.Click
        Try
            ' Saves the active template under its own name; with no active template the click does
            ' nothing.
            If TemplateList.ActiveTemplate IsNot Nothing Then
                SaveTemplate(TemplateList.ActiveTemplate.Name)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub QuickSaveAs_Click(sender As Object, e As EventArgs) Handles QuickSaveAs.Click
        Try
            ' Any active template except "_Blank" (compared case-insensitively) gets a name from
            ' CheckNameTemplate, starting from an empty string, and is saved under that name.
            If TemplateList.ActiveTemplate IsNot Nothing AndAlso TemplateList.ActiveTemplate.Name.Trim.ToLower <> "_Blank".Trim.ToLower Then
                Dim strName As String = ""
                strName = CheckNameTemplate(strName)
                SaveTemplate(strName)
            ElseIf TemplateList.ActiveTemplate.Name.Trim.ToLower = "_Blank".Trim.ToLower Then
                QuickSave_Click(sender, New EventArgs)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub QuickButtonNewTemplate_Click(sender As Object, e As EventArgs) Handles QuickButtonNewTemplate.Click
        ' Always creates a blank template, with no checks.
        CreateBlankTemplate()
    End Sub

    Public Sub RemoveToolstripBrowser(ByVal Window As ModuleController)
        Try
            ' Items are matched by reference identity (Is) on Tag, and the loop exits right after
            ' removing, so it never continues over the changed collection.
            For Each tool As ToolStripDropDownItem In ToolStripBrowser.DropDownItems
                If tool.Tag Is Window Then
                    ToolStripBrowser.DropDownItems.Remove(tool)
                    Exit For
                End If
            Next
            ' The panel hides when the last item goes; otherwise the caption shows the count, e.g.
            ' two left gives "(2) Browsers".
            If ToolStripBrowser.DropDownItems.Count = 0 Then
                PanelBrowser.Visible = False
            Else
                ToolStripBrowser.Text = "(" & ToolStripBrowser.DropDownItems.Count & ") Browsers"
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub AddToolstripBrowser(ByVal Window As ModuleController)
        Try
            ' New items start with the placeholder text "about : blank" until
            ' SetNameToolStripBrowser replaces it with the window's title.
            Dim tool As ToolStripDropDownItem = ToolStripBrowser.DropDownItems.Add("about : blank")
            ' Tag ties the item to its window, which is how the remove, rename and click methods
            ' find it.
            tool.Tag = Window
            AddHandler tool.Click, AddressOf ToolStripBrowser_Click
            If PanelBrowser.Visible = False Then
                PanelBrowser.Visible = True
            End If
            ' The count includes the new item, e.g. the first browser gives "(1) Browsers".
            ToolStripBrowser.Text = "(" & ToolStripBrowser.DropDownItems.Count & ") Browsers"
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub ToolStripBrowser_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim tool As ToolStripDropDownItem
        Try
            ' Tag and its members are late-bound and resolved at run time; if the tagged object
            ' lacks form, Active, visible or Bringtofront, the exception is caught and logged.
            tool = sender
            tool.Tag.form.Active()
            tool.Tag.form.visible = True
            tool.Tag.form.Bringtofront()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Delegate matching SetNameToolStripBrowser's signature, so the call can be marshalled onto
    ''' the UI thread.
    ''' </summary>
    Delegate Sub SetNameToolStripBrowserHandler(ByVal Window As ModuleController)
    Public Sub SetNameToolStripBrowser(ByVal Window As ModuleController)
        Try
            ' When called from a worker thread, Invoke re-enters this same method on the form's
            ' thread and blocks until it finishes; only that call touches the items.
            If Me.InvokeRequired Then
                Me.Invoke(New SetNameToolStripBrowserHandler(AddressOf SetNameToolStripBrowser), Window)
            Else
                For Each tool As ToolStripDropDownItem In ToolStripBrowser.DropDownItems
                    If tool.Tag Is Window Then
                        ' Renames only the first item tagged with this exact window to its current
                        ' WebTitle.
                        tool.Text = Window.WebTitle
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub SelectTabControlBrowser(ByVal Window As ModuleController)

    End Sub

    ''' <summary>
    ''' Handles both feedback menu items. The URL is MainWeb plus the feedback page with the backup
    ''' version as a query value, passed through CheckMergeDomainBackslash before DetectOpenLinkUrl
    ''' opens it.
    ''' </summary>
    Private Sub SendFeedbackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SendFeedbackToolStripMenuItem.Click, FeedbackMenuItem.Click
        Try
            Call DetectOpenLinkUrl(CheckMergeDomainBackslash(MainConfig.MainWeb & "CRMWeb/Feedback/Feedback.aspx?version=" & GetVersionBackUp))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TecnicalAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            ' Opens the web technical-analysis client form in the active template. The URL is
            ' built from MainWeb, whereas the return-analysis handler below passes an empty URL
            ' and a smaller size (75 instead of 80).
            Call CreateClientForm(TemplateList.ActiveTemplate, FeatureType.WebTechnicalAnalysis, 5, 5, 80, 80, False, CheckMergeDomainBackslash(MainConfig.MainWeb & "technical/technical.aspx"), False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ReturnAnalysisToolStripMenuItem1.Click, ToolStripButton7.Click
        Try
            ' Shared by a menu item and a toolbar button, so both open the same return-analysis
            ' form in the active template.
            Call CreateClientForm(TemplateList.ActiveTemplate, FeatureType.ReturnAnalysis, 5, 5, 75, 75, False, "", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
