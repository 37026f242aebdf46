' Finishes the portal window's startup once its components are loaded. It reads the user's feature
' permissions to enable or show menus, tools, timers and forms, and starts asynchronous web
' service calls for the tradescript template download and the takeover record. It builds the top
' banner browser, applies the layout, and then hands the chosen template to a background worker.
' The download's completion handler unpacks the returned records into files, guarded by a folder
' check. Other members upload tradescript items and use marker files named after the assembly
' version to decide whether the what's-new and disclaimer dialogs appear.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports efinTools.Utillities.WebBrowser
Imports Newtonsoft.Json
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Windows.Forms.StockChart

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region "Load All Component"
    ''' <summary>
    ''' The main body runs inside Try and the tail inside Finally. An exception part-way through the
    ''' body skips the rest of the body, but the banner, news bar, eFinTrade, layout and template
    ''' load in Finally still run.
    ''' </summary>
    Private Sub LoadingComponentSuccess()
        Try
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().ToString())
            ' Any returned value other than exactly "Y" disables the formula button, so this check
            ' can only turn the button off.
            If Not GetValuePermission(FeatureType.Graph, "ENABLED_FORMULAR") = "Y" Then tsGraphFormular.Enabled = False
            ' The drawing tools below are only ever switched on here, never off; without a "Y"
            ' they keep their existing Enabled state. Errors in this group are swallowed so the
            ' following groups still run.
            Try
                If GetValuePermission(FeatureType.Graph, "TOOL_FIBO_PROJECTIONS") = "Y" Then
                    FiboProButton.Enabled = True
                    FiboTimeRetButton.Enabled = True
                    FiboTimeProButton.Enabled = True
                End If
                If GetValuePermission(FeatureType.Graph, "TOOL_ANDREW_PITCHFORK") = "Y" Then
                    AndrewPitchForg.Enabled = True
                End If
                If GetValuePermission(FeatureType.Graph, "TOOL_AUTO_SNAP") = "Y" Then
                    MagentBT.Enabled = True
                    VeticalBT.Enabled = True
                End If
                If GetValuePermission(FeatureType.Graph, "TOOL_DRAW_MODE") = "Y" Then
                    ToolStripDrawMode.Enabled = True
                End If

            Catch ex As Exception
            End Try
            ' Both the script maker and the expert buttons depend on separate Graph parameters; an
            ' error here is swallowed without logging.
            Try
                If GetValuePermission(FeatureType.Graph, "SUPPORT_TRADESCRIPT_2") = "Y" Then
                    ts_maker.Enabled = True
                End If
                If GetValuePermission(FeatureType.Graph, "SUPPORT_BACKTEST_2") = "Y" Then
                    ts_Expert.Enabled = True
                End If
            Catch ex As Exception
            End Try
            Try
                ' Only the presence of the key matters; its parameter values are not read.
                If dictPermission.ContainsKey(FeatureType.ENABLE_GROUP_TP) Then
                    doGroupMSGTP = True 'true
                End If
            Catch ex As Exception

            End Try
            Try
                ' The download is requested only when the local folder does not exist yet. The
                ' folder is created before the request, so once it exists, later starts do not
                ' request "0106" again, whatever the first request returned.
                If GetValuePermission(FeatureType.Graph, "SUPPORT_TRADESCRIPT_2") = "Y" AndAlso Not Directory.Exists(MainConfig.LocalTemplateUserTradescript) Then
                    Directory.CreateDirectory(MainConfig.LocalTemplateUserTradescript)
                    wsTradescriptTemplate = New wsRef.Service
                    wsTradescriptTemplate.Url = MainConfig.WebService
                    wsTradescriptTemplate.Proxy = MainConfig.Myproxy
                    wsTradescriptTemplate.MyKeepAlive = MainConfig.KeepAlive
                    wsTradescriptTemplate.SoapVersion = MainConfig.SoapVersion
                    wsTradescriptTemplate.Timeout = MainConfig.TimeoutWS
                    wsTradescriptTemplate.MyHttpVersion = MainConfig.ProtocalVersion
                    ' This call is asynchronous; the reply arrives in
                    ' wsTradescriptTemplate_ReturnValueCompleted, which writes the files into the
                    ' folder created above.
                    wsTradescriptTemplate.ReturnValueAsync(MainConfig.UserID, "0106", "")
                    AddLogsTaggingGetWS("0106", wsTradescriptTemplate.Url)
                End If
            Catch ex As Exception
            End Try
            If dictPermission.ContainsKey(FeatureType.SOCIALMenu) Then
                ToolStripMenuFB.Visible = True
                ToolStripMenuTwitter.Visible = True
            End If
            If dictPermission.ContainsKey(FeatureType.RTDExcel) Then
                ' The RTD helper objects and the menu are created only for users holding the
                ' RTDExcel permission.
                IpDamons = New clsIpdamons
                formSmartRTO = New frmSmartRTD
                SmartRTD.Enabled = True
            End If
            ' Conversion needs both the doConvertTemplate flag and the ConvertTemplate permission.
            If doConvertTemplate AndAlso dictPermission.ContainsKey(FeatureType.ConvertTemplate) Then
                ConvertTemplate(MainConfig.UserID)
            End If
            '' init user config Smart Alert
            If dictPermission.ContainsKey(FeatureType.SmartAlert) Then ' load for smart alert
                ' load for smart alert
                SmartAlertToolStripMenuItem.Enabled = True
                ' A new alert form is built on every call and styled from the current theme and
                ' title bar sizes before ResizepnlClient lays out its client panel.
                frmSAlert = New frmSmartAlert
                frmSAlert.FormColor = MainColor.ActiveFormColor
                frmSAlert.BorderColor = MainColor.BorderFormColor
                frmSAlert.FontColor = MainColor.TitleFontColor
                Dim Font As New System.Drawing.Font(objFontName, objFontSize, System.Drawing.FontStyle.Bold)
                frmSAlert.titleFont = Font
                frmSAlert.TitleHeight = SizeTitleBar
                frmSAlert.GripSize = SizeGripBorder
                frmSAlert.ResizepnlClient()
                ' An existing timer is reused rather than replaced, so a second call restarts the
                ' same timer instead of adding another.
                If TimerSmartAlert Is Nothing Then
                    TimerSmartAlert = New System.Windows.Forms.Timer
                End If
                TimerSmartAlert.Enabled = True
                TimerSmartAlert.Interval = 2000 ' 2s check 1 times.
                TimerSmartAlert.Start()

            End If
            If MainConfig.Customer_UserID = "98" Then
                DebugItem.Visible = True
            End If


            ' The flag is set before the template worker starts in Finally; if the body throws
            ' before this line, the template still loads but the flag stays unset.
            FlagReadyLoadTemplate = True

            '' get eir list.
            If dictPermission.ContainsKey(FeatureType.IRLink) Then
                GetListedIR(CInt(MainConfig.Customer_ID))
            End If
            ' The template panel takes the left panel's current height.
            PanelTemplate.Height = PanelLeft.Height

            If Not dictPermission.ContainsKey(FeatureType.AlertNormal) Then
                AlertSettingsMenu.Enabled = False
                ViewMenu_AlertPopup.Enabled = False
            End If

            ' The Bank Rate menu stays enabled only if at least one of its drop-down items is
            ' enabled; with no items, or all disabled, it is disabled.
            Dim bEnable As Boolean = False
            For Each objToolStripMenuItem As ToolStripItem In BankRateMenu.DropDownItems
                If objToolStripMenuItem.Enabled = True Then
                    bEnable = True
                    Exit For
                End If 'end if
            Next 'end for next 
            BankRateMenu.Enabled = bEnable

            LabelSymbol.BringToFront()

            '' load dequeue limit
            Dim value As String
            ' The limit is stored decoded. A non-numeric result leaves DequeueLimit unchanged, and
            ' CInt rounds to even, so "12.5" gives 12.
            value = Decode(GetValuePermission(FeatureType.Ipport, "DEQUEUE_LIMIT"))
            If IsNumeric(value) Then
                DequeueLimit = CInt(value)
            End If
            ' The SAA Consensus page (Open With > Fundamental > SAA Consensus): its feature's page.
            PathSAAConsensus = Decode(GetValuePermission(FeatureType.SAAConsensus, My.Resources.resModuleProperty.TEXT_URL))

            PanelMdi.ContextMenuStrip = ContextMenuMdl
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Everything from here runs even when the body failed; drag-drop is allowed only with
            ' the DragDrop permission.
            CanDragDrop = dictPermission.ContainsKey(FeatureType.DragDrop)
            bgWorkerSendSymbolLink = New BackgroundWorker
            TimerHotkey.Start()
            'add banner top
            CreateTopBanner()
            'news bar,eFinTrade,TradeLineOrder
            Dim isCheckVisible As Boolean = False
            ' The news button starts hidden and is shown only by an eFinTrade parameter that
            ' allows it, compared after trimming and case-folding; a value of " n " becomes "N"
            ' and keeps it hidden.
            SetControlVisible(ToolStripButtonNews, False)
            If dictPermission.ContainsKey(FeatureType.eFinTrade) Then
                For Each paraObj As clsParameters In dictPermission(FeatureType.eFinTrade).ParamList
                    If paraObj.Name.Trim().ToLower = "ke trade" AndAlso paraObj.Value.Trim().ToUpper <> "N" Then
                        SetControlVisible(ToolStripButtonNews, True)
                        isCheckVisible = True
                        ' Continue For only moves on to the next parameter; the button stays
                        ' visible once any parameter has shown it.
                        Continue For
                    End If
                    ' The "i2trade" parameter counts only when
                    ' bSupportefinBarTradeAndTradeLineOrder is set.
                    If bSupportefinBarTradeAndTradeLineOrder AndAlso paraObj.Name.Trim().ToLower = "i2trade" AndAlso paraObj.Value.Trim().ToUpper <> "N" Then
                        SetControlVisible(ToolStripButtonNews, True)
                        isCheckVisible = True
                        Continue For
                    End If
                Next
            End If
            ' A news bar left on in the user's settings is switched off when no trade parameter
            ' allowed the button, then the panel and splitter are hidden and the client area
            ' resized.
            If MainGeneral.NewsBar = "Y" AndAlso isCheckVisible = False Then
                MainGeneral.NewsBar = "N"
                SetControlVisible(PanelNews, ConvertFlagOption(MainGeneral.NewsBar))
                SetControlVisible(SplitterNews, ConvertFlagOption(MainGeneral.NewsBar))
                SetSizeClient()
            End If
            LoadNewsBar()
            InitialEFINTrade() ' set eFinTrade

            SetValueToIpport()

            ' The takeover is recorded only when both the user id and the session value are
            ' non-empty. The payload is "user|session". doTakeOver is set either way.
            If Not MainConfig.UserID = "" AndAlso Not MainConfig.Session_takeover = "" Then
                ' The service is asynchronous; its completion handler only logs the user and
                ' session.
                ws_insertTakeover = New wsRef.Service
                ws_insertTakeover.Url = MainConfig.WebService
                ws_insertTakeover.Proxy = MainConfig.Myproxy
                ws_insertTakeover.MyKeepAlive = MainConfig.KeepAlive
                ws_insertTakeover.SoapVersion = MainConfig.SoapVersion
                ws_insertTakeover.Timeout = MainConfig.TimeoutWS
                ws_insertTakeover.MyHttpVersion = MainConfig.ProtocalVersion
                ws_insertTakeover.ReturnValueAsync(MainConfig.UserID, "0123", MainConfig.UserID & "|" & MainConfig.Session_takeover)
                AddLogsTaggingGetWS("0123", ws_insertTakeover.Url)
            End If ' If Not MainConfig.UserID = "" AndAlso Not MainConfig.Session_takeover = "" Then 
            doTakeOver = True

            ' The bars (the status bar with the template tabs, the quick bar ...) as the user's
            ' settings set them, and the kept theme drawn; the work area (MainVar) is measured with
            ' them, and the template's windows take their sizes from it.
            SetGeneralConfig()
            SetColorOption()
            SetSizeClient()
            ' A fresh worker is made on each call and is given the template name as its argument.
            bgWorkerLoadTemplate = New BackgroundWorker
            ' When auto-import is on, the template and chart import dialogs open before any
            ' template is loaded.
            If bIsAutoImportTemplate Then
                ' call form import template
                DisplayFormImportTemplateDialog(True)
                DisplayFormImportChartDialog(True)
            End If
            Try
                ' This is a load template from remote
                If TemplateList.ListOfTabTemplate.Count > 0 Then
                    '---------------------------------------------
                    ' This is a case, load multi tabTemplates
                    'Create tab control startup
                    For Each tabTemplate As String In TemplateList.ListOfTabTemplate
                        ' Both sides are trimmed and lower-cased, so a tab named "_BLANK " is
                        ' skipped while every other name gets a tab.
                        If Not tabTemplate.Trim.ToLower = "_Blank".Trim.ToLower Then
                            CreateTabControlStartUp(tabTemplate)
                        End If
                    Next
                    ' load template
                    bgWorkerLoadTemplate.RunWorkerAsync(TemplateList.currentTemplate)
                    '----------------------------
                ElseIf MainConfig.ForceTemplate = "Y" Then
                    ' With ForceTemplate set, AlwaysUseDefault picks the configured startup
                    ' template; otherwise the saved start template is used, just as when
                    ' ForceTemplate is off.
                    If TemplateList.StartTemplate.AlwaysUseDefault Then
                        bgWorkerLoadTemplate.RunWorkerAsync(MainConfig.StartUpTemplate)
                    Else
                        bgWorkerLoadTemplate.RunWorkerAsync(TemplateList.StartTemplate.NameTemplate)
                    End If

                Else
                    bgWorkerLoadTemplate.RunWorkerAsync(TemplateList.StartTemplate.NameTemplate)
                End If
            Catch ex As Exception
                ' A failure while starting the template load is logged with its type, method,
                ' message and line number.
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' The reply in e is not inspected; the handler only records the trimmed, lower-cased user id
    ''' and the session in the log.
    ''' </summary>
    Private Sub ws_insertTakeover_ReturnValueCompleted(sender As Object, e As ReturnValueCompletedEventArgs) Handles ws_insertTakeover.ReturnValueCompleted
        AddErrorToLog("Insert Session Takerover : " & MainConfig.UserID.Trim.ToLower & " - " & MainConfig.Session_takeover.Trim)
    End Sub
    ''
    Private Sub wsTradescriptTemplate_ReturnValueCompleted(ByVal sender As System.Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsTradescriptTemplate.ReturnValueCompleted
        ' The reply holds records separated by "|", each "name#b1;b2;...". The record
        ' "a.txt#65;66" becomes the file a.txt with the two bytes 65 and 66.
        Try
            ' get list item
            Dim lstItem() As String = Split(e.Result, "|", -1, CompareMethod.Text)
            For i As Integer = 0 To lstItem.Length - 1
                ' Each record has its own Try, so a record without "#" or with a value CByte
                ' rejects, such as 300, is dropped silently while the others are still written.
                Try
                    Dim lstSubItem() As String = Split(lstItem(i), "#", -1, CompareMethod.Text)
                    ' get binary file content
                    Dim lstBinaryItem() As String = Split(lstSubItem(1), ";", -1, CompareMethod.Text)
                    ' The array is sized to the number of ";" items, so an empty byte list still
                    ' yields one item, which CByte must convert.
                    Dim MyByteArray(lstBinaryItem.Length - 1) As Byte
                    For j As Integer = 0 To lstBinaryItem.Length - 1
                        MyByteArray(j) = CByte(lstBinaryItem(j))
                    Next
                    ' write data byte array to file
                    Dim sTargetFile As String = MainConfig.LocalTemplateUserTradescript & "\" & lstSubItem(0)
                    ' Names that resolve outside the tradescript folder, such as "..\x.txt", are
                    ' skipped without a log entry.
                    If Not IsPathInsideFolder(MainConfig.LocalTemplateUserTradescript, sTargetFile) Then Continue For
                    ' The third argument makes WriteAllBytes append, so a file that already exists
                    ' grows instead of being replaced.
                    My.Computer.FileSystem.WriteAllBytes(sTargetFile, MyByteArray, True)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for paths strictly below the base folder. The base gets a trailing "\"
    ''' before normalising, so with base "C:\T", "C:\T2\a" fails, "C:\T\..\x" resolves to "C:\x" and
    ''' fails, and "C:\T\a" passes. The length test rejects the folder itself, and case is ignored.
    ''' </summary>
    Private Function IsPathInsideFolder(ByVal sBaseFolder As String, ByVal sPath As String) As Boolean
        Dim sBaseFull As String = Path.GetFullPath(sBaseFolder & "\")
        Dim sFull As String = Path.GetFullPath(sPath)
        Return sFull.Length > sBaseFull.Length AndAlso sFull.StartsWith(sBaseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Sends the given scripts to the template web service. The payload holds the trimmed,
    ''' lower-cased user id and the items, is serialised to JSON and encoded as UTF-8 Base64, and
    ''' goes under the "NEW_TEMPLATE_0032" code. The service object is local and not WithEvents, so
    ''' no reply is handled here.
    ''' </summary>
    Private Sub AddTradescriptTemplate(ByVal oitems As List(Of TradeScriptItem))
        Try
            Dim sEncodeParam As String = ""
            Dim ourParam As String = ""
            Dim oDataSend As SaveTradeSciptParam
            Dim jsonParam As String = ""
            Dim myWebService As wsRef.Service
            myWebService = New wsRef.Service
            oDataSend = New SaveTradeSciptParam
            With myWebService
                .Url = MainConfig.WebServiceTemplate
                .MyKeepAlive = MainConfig.KeepAlive
                .SoapVersion = MainConfig.SoapVersion
                .Timeout = MainConfig.TimeoutWS
                .MyHttpVersion = MainConfig.ProtocalVersion
                .Proxy = MainConfig.Myproxy
                .userAgent = GetKeyUserAgentTemplateWS()
                .UserAgent = GetKeyUserAgentTemplateWS()
            End With
            oDataSend.user_id = MainConfig.UserID.Trim.ToLower
            oDataSend.script_list.AddRange(oitems.ToArray)
            ' convert to json parameter
            jsonParam = JsonConvert.SerializeObject(oDataSend)
            ' encode base64
            Dim plainTextBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(jsonParam)
            ' convert to base64string
            sEncodeParam = Convert.ToBase64String(plainTextBytes)
            ' //send paramters
            myWebService.ReturnValueAsync(MainConfig.UserID, "NEW_TEMPLATE_0032", sEncodeParam)
            AddLogsTaggingGetWS("NEW_TEMPLATE_0032", myWebService.Url)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on its completion handler is attached whenever
    ''' LoadingComponentSuccess assigns a new instance.
    ''' </summary>
    Private WithEvents wsTradescriptTemplate As wsRef.Service

    Private Sub Script_Error(sender As Object,
                             e As HtmlElementErrorEventArgs)
        Try
            ' Setting Handled to True tells the WinForms browser the script error is dealt with,
            ' so no error dialog is shown.
            e.Handled = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The banner browser is created once and then reused; later calls to CreateTopBanner do not
    ''' navigate it again.
    ''' </summary>
    Private WithEvents oWebBrowserBannerNew As ucWebBrowserWebView2

    ''' <summary>
    ''' Only the banner URL parameter of the TopBanner permission is acted on. A value other than
    ''' "N" shows the banner panel and splitter exactly when the menu bar is visible, then decodes
    ''' the value, passes it through ChangePathURL and forces https before navigating. With no
    ''' permission, or "N", only the splitter is hidden.
    ''' </summary>
    Private Sub CreateTopBanner()
        Try
            'for view banner
            If dictPermission.ContainsKey(FeatureType.TopBanner) Then
                Dim sBannerUrl As String
                For Each oclsParameters As clsParameters In dictPermission(FeatureType.TopBanner).ParamList
                    If oclsParameters.Name = PermissionString.TEXT_BANNDER_URL.ToString Then
                        ' "N".ToUpper is just "N", so the value is compared ignoring case.
                        If oclsParameters.Value.ToUpper <> "N".ToUpper Then
                            PanelBannerBrowser.Visible = MenuBarPanel.Visible
                            SplitterBanner.Visible = MenuBarPanel.Visible
                            sBannerUrl = Decode(oclsParameters.Value)
                            ChangePathURL(sBannerUrl)
                            sBannerUrl = ConvertUrlToHttps(sBannerUrl)
                            If oWebBrowserBannerNew Is Nothing Then
                                oWebBrowserBannerNew = New ucWebBrowserWebView2
                                oWebBrowserBannerNew.Dock = DockStyle.Fill
                                oWebBrowserBannerNew.ShowToolStrip = False
                                oWebBrowserBannerNew.AreScriptErrorsSuspended = False
                                PanelBannerBrowser.Controls.Add(oWebBrowserBannerNew)
                                oWebBrowserBannerNew.Navigate(sBannerUrl)
                            End If
                        Else
                            SplitterBanner.Visible = False
                        End If
                    End If
                Next
            Else
                SplitterBanner.Visible = False
            End If
            'banner top
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
    ''
    Public Function CheckDisplayDisclaimer() As Boolean
        ' Starts as True, so a missing marker file, or any error while checking, means the
        ' disclaimer should be shown.
        Dim bDisplayDisclaimer As Boolean = True
        Try
            Dim file_path As String = Application.ProductVersion
            Dim bcheckDisclaimer As Boolean = False
            Dim sLocalDailyDisclaimerPath As String
            Dim ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim version As Version = ass.GetName().Version
            file_path = version.ToString()
            sLocalDailyDisclaimerPath = MainConfig.LocalConfigPath + "\" + file_path + "_DisclaimerMS.txt"
            bcheckDisclaimer = My.Computer.FileSystem.FileExists(sLocalDailyDisclaimerPath)
            If bcheckDisclaimer Then ' have been show frmdisclaimer
                bDisplayDisclaimer = False
                Exit Function
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return bDisplayDisclaimer
    End Function

    ''' <summary>
    ''' With bAction True, the what's-new dialog appears once per assembly version; the
    ''' "&lt;version&gt;.txt" marker records that. With bAction False it always appears. The
    ''' disclaimer follows only when fund-data parameters are on, bAction is True and
    ''' CheckDisplayDisclaimer finds no marker.
    ''' </summary>
    Private Sub ShowDecscriptionProcess(ByVal bAction As Boolean)
        Try
            ' get the application version
            Dim file_path As String = Application.ProductVersion
            Dim ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim version As Version = ass.GetName().Version
            file_path = version.ToString()

            Dim bcheck As Boolean = False
            Dim sLocalPathWhatNews As String = MainConfig.LocalConfigPath + "\" & file_path & ".txt"
            Dim bdataChanged As Boolean = False
            Dim ParaList As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Dim oFileInfoItem As FileInfoItem = Nothing
            Dim SortQueue As New Queue(Of FileInfoItem)
            Dim SortQueueDic As New SortedDictionary(Of String, FileInfoItem)
            Dim keyName As String = ""
            Dim sArraysMsg() As String = Nothing
            ParaList = Nothing
            Dim msgDisclaimerify As String = ""
            If bAction Then ' if have action.
                bcheck = My.Computer.FileSystem.FileExists(sLocalPathWhatNews)
                If Not bcheck Then
                    ' The marker, a new GUID and a timestamp, is written before the dialog opens,
                    ' so the version counts as shown even if the dialog is closed early.
                    My.Computer.FileSystem.WriteAllText(sLocalPathWhatNews, Guid.NewGuid.ToString().Trim & vbCrLf & "HAVE BEEN SHOW WHAT S NEW ON " & Now.ToString("yyyy-MM-dd HH:mm:ss.fff", oGlobalCulture), True)
                    bdataChanged = True
                End If
            Else
                ' Without an action the marker file is neither checked nor written, so the dialog
                ' is shown every time.
                bdataChanged = True
            End If ' bAction.

            'bdataChanged
            If bdataChanged Then
                Dim ofrmWhatsNewF As frmWhatsNewF = New frmWhatsNewF
                ofrmWhatsNewF.ShowDialog()
            End If
            ' after this, show Disclaimer
            If bIsParamGetFundData Then
                If bAction Then
                    ' The disclaimer form is told it was opened automatically, not from a menu.
                    If CheckDisplayDisclaimer() Then
                        Dim oFormMFund As New frmDisclaimerF
                        oFormMFund.bDisplayFromAuto = True
                        oFormMFund.ShowDialog()
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
