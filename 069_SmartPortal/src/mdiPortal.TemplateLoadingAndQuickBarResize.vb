' Handles three jobs for the main portal window: opening templates, refreshing the
' standard-template list, and resizing and filling the quick bar. A template opens in two steps.
' The bgWorkerLoadTemplate DoWork handler checks the open-tab limit through
' CheckUserOpenTabTemplateLimit, then runs LoadTemplate on the UI thread, and RunWorkerCompleted
' records the selected tab and finishes first-run startup. GetTemplateDataInfoByName fetches a
' template definition from the template web service and leaves any error text in
' _strGetTemplateDataErrorMsg for the caller. The quick-bar splitter handlers share intPositionX,
' ObjectPanel, LineResizeBar and TimerResizeQuickBar, and they depend on MouseDown running before
' MouseUp.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Web.Services
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms
Imports TorneRel.Windows.Forms.QuickBar
Imports TorneRel.Windows.Forms.AlertPopup
Imports TorneRel.Windows.Forms.AlertSettings

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the form can handle the completion event of its asynchronous "107"
    ''' request; LoadDataQuickBar creates it on first use and reuses it afterwards.
    ''' </summary>
    Private WithEvents ws_quickbar As TorneRel.Libraries.WebService.wsRef.Service

#Region "check limit open template"
    ''' <summary>
    ''' Returns False and warns the user when opening strName would go past the permitted number of
    ''' open template tabs. A name that is already open is only checked against the current count,
    ''' because reopening it adds no tab. Example with limit 5 and 5 in use: a new name gives 6 &gt;
    ''' 5 and is rejected, while an already-open name gives 5 &gt; 5 and is allowed.
    ''' </summary>
    Public Function CheckUserOpenTabTemplateLimit(Optional ByVal strName As String = "") As Boolean
        Dim bReturn As Boolean = True

        ' The limit comes from a permission value that is passed through Decode; if it is missing
        ' or not numeric, the limit check is skipped entirely.
        Dim strLimit As String = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "LIMIT_OPEN_TAB_TEMPLATE_NUMBER"))
        Dim strIsUsed As String = GetOpenTabTemplateNumber()

        Try

            ' A negative or non-numeric limit leaves bReturn True. If strIsUsed is not numeric,
            ' CInt throws, the Catch logs it, and the method still returns True.
            If strLimit <> "" AndAlso IsNumeric(strLimit) AndAlso CInt(strLimit) >= 0 Then

                If CheckTemplateNameIsExistInTab(strName) Then 'case open tab duplicate

                    ' A duplicate tab only fails if usage is already above the limit.
                    If CInt(strIsUsed) > CInt(strLimit) Then
                        bReturn = False
                        DisplayMsgBox("Your open tab template number usage is limit (" & CInt(strIsUsed).ToString("#,##0") & " / " & CInt(strLimit).ToString("#,##0") & ") !", vbExclamation, , "Warning !")
                    End If

                ElseIf (CInt(strIsUsed) + 1) > CInt(strLimit) Then
                    bReturn = False
                    DisplayMsgBox("Your open tab template number usage is limit (" & CInt(strIsUsed).ToString("#,##0") & " / " & CInt(strLimit).ToString("#,##0") & ") !", vbExclamation, , "Warning !")
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return bReturn

    End Function
    ''' <summary>
    ''' Matches against the tab pages' Name keys, not their displayed Text, so the caller must pass
    ''' the key used when the tab was added; a Nothing tab control counts as not found.
    ''' </summary>
    Private Function CheckTemplateNameIsExistInTab(strName As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            If TabControlTemplate IsNot Nothing Then
                If TabControlTemplate.TabPages.ContainsKey(strName) Then
                    bReturn = True
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return bReturn
    End Function
#End Region

    ''' <summary>
    ''' Runs on the background worker thread. It gates a template load on the delete-menu state, the
    ''' tab limit, and the trade/login check for templates that are already open, then hands the
    ''' actual load to the UI thread.
    ''' </summary>
    Private Sub bgWorkerLoadTemplate_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgWorkerLoadTemplate.DoWork
        Dim strTemplateName As String = ""
        Try
            strTemplateName = CStr(e.Argument)

            Call CheckForDisableContextMenuDelete(strTemplateName)

            ' The tab limit applies only to templates that are not loaded yet; switching to an
            ' open one never counts against it.
            If TemplateList.ContainName(strTemplateName) = False Then 'it not loaded in window
                If CheckUserOpenTabTemplateLimit(strTemplateName) = False Then Exit Sub
            End If

            If TemplateList IsNot Nothing AndAlso TemplateList.ContainName(strTemplateName) = True Then 'case select search and it is already open
                ' An already-open template that fails the trade-bar/login check is not loaded
                ' again, so no loading dialog appears.
                If TemplateList.CheckThisTemplateHaveBarTradeAndIsLogin(TemplateList.GetTemplateByName(strTemplateName)) = False Then Exit Sub
            End If

            If TemplateList.ContainName(strTemplateName) = False Then 'it not loaded in window
                ' The loading dialog is shown only for a first load; reactivating an open template
                ' skips it.
                Call ShowfrmDialogLoading()
            End If

            ' LoadTemplate touches form controls, so when called from the worker thread it is
            ' marshalled through Invoke, which blocks until the UI thread has finished it.
            If Not Me.InvokeRequired Then
                LoadTemplate(CStr(e.Argument))
            Else
                Call Me.Invoke(New LoadTemplateHandler(AddressOf LoadTemplate), e.Argument)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Downloads one template definition by name from the template web service and turns it into a
    ''' Template. It returns Nothing when every attempt fails or the reply has no data, and the
    ''' reason is left in _strGetTemplateDataErrorMsg by the Finally block.
    ''' </summary>
    Public Function GetTemplateDataInfoByName(ByVal oTemplateData As TemplateDataItem) As Template

        Dim oService As New TorneRel.Libraries.WebService.wsRef.Service
        Dim oParam As New ParamGetTemplateDataInfoByName
        Dim strParam As String = ""
        Dim web_result As String = ""
        Dim oResult As ResultGetTemplateDataByName = Nothing
        Dim oTemplate As Template = Nothing
        ' Upper bound on web-service attempts; the loop below runs at most 10 times.
        Dim intMaxCheck As Integer = 10
        Dim intNowCheck As Integer = 0
        Dim strReturnValue As String = ""
        Dim strDetail As String = ""

        Try

            With oParam
                .template_name = oTemplateData.data.template
                .type = GetTemplateInfoDetailType(.template_name)
                .user_id = MainConfig.UserID.ToLower
                .package = strPackageCode
            End With

            With oService
                .Url = MainConfig.WebServiceTemplate
                .MyKeepAlive = MainConfig.KeepAlive
                .SoapVersion = MainConfig.SoapVersion
                .Timeout = MainConfig.TimeoutWS
                .MyHttpVersion = MainConfig.ProtocalVersion
                .Proxy = MainConfig.Myproxy
                .userAgent = GetKeyUserAgentTemplateWS()
                .UserAgent = GetKeyUserAgentTemplateWS()
            End With


            ' The parameters are serialised once to JSON and resent unchanged on every retry.
            strParam = JsonConvert.SerializeObject(oParam)
            Do
                Try
                    intNowCheck += 1
                    ' Cleared at the start of each attempt so a stale message from an earlier call
                    ' is not read while this one is running.
                    _strGetTemplateDataErrorMsg = ""
                    AddLogsTaggingGetWS("NEW_TEMPLATE_0002 (" & oParam.template_name & ")", oService.Url)
                    web_result = oService.ReturnValue(MainConfig.UserID, "NEW_TEMPLATE_0002", strParam)
                Catch ex As Exception
                    ' A failed call is treated as an empty reply, and its message is kept in
                    ' strDetail for logging and for the final error text.
                    web_result = ""
                    strDetail = ex.Message
                End Try

                'test log
                If InStr(MainConfig.UserID.ToLower, "98-testuser1", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.ToLower, "98-testuser2", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID.ToLower, "98-testuser3", CompareMethod.Text) > 0 Then
                    If InStr(web_result.ToLower, "success", CompareMethod.Text) <= 0 OrElse InStr(web_result.ToLower, "true", CompareMethod.Text) <= 0 OrElse InStr(web_result.ToLower, "msg", CompareMethod.Text) <= 0 OrElse InStr(web_result.ToLower, "status", CompareMethod.Text) <= 0 Then
                        AddLogsTaggingGetWS("NEW_TEMPLATE_0002 (" & oParam.template_name & ")", oService.Url & ", Result : " & web_result & ", " & strDetail)
                    End If
                End If

                If web_result <> "" Then
                    ' Any non-empty reply ends the retries unless it contains both "exception" and
                    ' "error"; an empty reply always leads to another attempt.
                    If InStr(web_result.ToLower, "exception", CompareMethod.Text) <= 0 OrElse InStr(web_result.ToLower, "error", CompareMethod.Text) <= 0 Then
                        Exit Do
                    End If
                End If

            Loop While intNowCheck < intMaxCheck


            If web_result <> "" Then

                oResult = JsonConvert.DeserializeObject(Of ResultGetTemplateDataByName)(web_result)
                ' The reply must deserialise, carry data, and have a true status before it is
                ' converted; otherwise oTemplate stays Nothing.
                If oResult IsNot Nothing AndAlso oResult.data IsNot Nothing AndAlso oResult.status Then

                    strReturnValue = oResult.data.dTemplate

                    oTemplate = CType(ConvertTemplateDataTypeToObject(strReturnValue, GetType(Template), strDetail), Template)
                    ' These settings mark the downloaded template as server-provided, so it is
                    ' neither saved back to the user server nor written to a local file, and it
                    ' takes its name and type from the request and the reply.
                    oTemplate.IsCanUpdate = False 'no save in user server
                    oTemplate.Filename = "" 'no save local
                    oTemplate.Name = oTemplateData.data.template
                    oTemplate.TemplateTypeId = oResult.data.Type
                    oTemplate.Customizable = oResult.data.bCustomizable

                    ' Success clears strDetail, so the Finally block stores an empty error
                    ' message.
                    strDetail = ""
                Else
                    ' The specific "not found" message is used only when a reply was parsed but
                    ' had no template payload; other failures keep the last exception text.
                    If oResult IsNot Nothing AndAlso (oResult.data Is Nothing OrElse oResult.data.dTemplate Is Nothing) Then
                        strDetail = "Template data is not found !"
                    End If
                End If

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            _strGetTemplateDataErrorMsg = strDetail
        End Try

        Return oTemplate

    End Function


    ''' <summary>
    ''' Compares the standard-template buttons in PanelStandard with the list saved in
    ''' MainConfig.LocalStandardTemplate. New buttons are added to the list and announced in a
    ''' frmDisplayNewTemplate window, and hotkeys and local XML files are removed for names that are
    ''' no longer present.
    ''' </summary>
    Private Sub CheckNewTemplate()

        Try

            Dim listOfTemplate As New List(Of String)
            Dim oBtn As System.Windows.Forms.Button
            Dim oFrm As frmDisplayNewTemplate = Nothing
            Dim strTemplate As String = ""
            Dim strBTN As String
            Dim i As Integer
            Dim isFound As Boolean

            MainStandardTemplate = CType(SerializeProvider.Load(MainConfig.LocalStandardTemplate, GetType(clsStandardTemplate)), clsStandardTemplate)
            If MainStandardTemplate Is Nothing Then MainStandardTemplate = New clsStandardTemplate

            ' An empty Filename means nothing was saved before, so the list is only seeded from
            ' the current buttons and no new-template window is shown.
            If MainStandardTemplate.Filename = "" Then 'first time login

                MainStandardTemplate = New clsStandardTemplate
                'load button standard default
                For Each oBtn In PanelStandard.Controls
                    ' Button text such as "1-ABC" is stored as "ABC"; only the part after the
                    ' first "-" is kept, so "1-ABC-X" also becomes "ABC".
                    MainStandardTemplate.ListStandardTemplate.Add(If(oBtn.Text.Contains("-"), oBtn.Text.Split("-"c)(1), oBtn.Text)) 'remove first digit "-"
                    MainStandardTemplate.Filename = MainConfig.LocalStandardTemplate 'mark don't call add button again
                Next

            Else 'check new button from website

                ' Each button is normalised the same way as when seeding, so names compare equally
                ' with the stored list.
                For Each oBtn In PanelStandard.Controls

                    strTemplate = ""
                    If oBtn.Text.Contains("-") Then 'check have first digit "-" ?
                        strTemplate = oBtn.Text.Split("-"c)(1) 'remove first digit "-"
                    Else
                        strTemplate = oBtn.Text
                    End If

                    If MainStandardTemplate.ListStandardTemplate.Contains(strTemplate) = False Then
                        'add to datalist
                        If oFrm Is Nothing Then
                            oFrm = New frmDisplayNewTemplate
                        End If

                        MainStandardTemplate.ListStandardTemplate.Add(strTemplate)
                        oFrm.AddTemplate(oBtn.Text)

                    End If

                    ' Collects every name that still exists; the cleanup below treats any stored
                    ' name missing from this list as removed.
                    listOfTemplate.Add(strTemplate) 'for remove some template

                Next

                MainStandardTemplate.Filename = MainConfig.LocalStandardTemplate

                If oFrm IsNot Nothing Then

                    oFrm.FormColor = MainColor.ActiveFormColor
                    oFrm.BorderColor = MainColor.BorderFormColor
                    oFrm.FontColor = MainColor.TitleFontColor

                    ' Embedded as a child control of PanelMdi instead of a top-level window, at a
                    ' fixed offset of 200,200.
                    oFrm.TopLevel = False
                    oFrm.pnlRef = PanelMdi
                    PanelMdi.Controls.Add(oFrm)
                    oFrm.Show()
                    oFrm.Top = 200
                    oFrm.Left = 200
                    oFrm.BringToFront()

                End If

            End If

            'delete some template
            If listOfTemplate.Count > 0 Then
                For Each strBTN In MainStandardTemplate.ListStandardTemplate
                    If listOfTemplate.Contains(strBTN) = False Then
                        'delete
                        For i = 0 To TemplateList.HotKeys.Count - 1
                            ' The hotkey name is compared case-insensitively, and only the first
                            ' matching hotkey is removed because of the Exit For below.
                            If TemplateList.HotKeys(i).NameTemplate.ToUpper = strBTN.ToUpper Then


                                TemplateList.HotKeys.RemoveAt(i)

                                ' The local file name is built as LocalTemplatePath\<name>.xml and
                                ' is deleted permanently, not sent to the recycle bin.
                                isFound = My.Computer.FileSystem.FileExists(MainConfig.LocalTemplatePath & "\" & strBTN & ".xml")

                                If isFound Then
                                    FileIO.FileSystem.DeleteFile(MainConfig.LocalTemplatePath & "\" & strBTN & ".xml",
                                                                  FileIO.UIOption.OnlyErrorDialogs,
                                                                  FileIO.RecycleOption.DeletePermanently)

                                End If

                                Exit For
                            End If
                        Next
                    End If

                Next
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after a template load finishes. It records the tab order, shows the
    ''' active template, and updates the lock menu item; on the first completion only, it also
    ''' finishes startup and starts the last-access timer.
    ''' </summary>
    Private Sub bgWorkerLoadTemplate_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgWorkerLoadTemplate.RunWorkerCompleted
        Try
            'save order tab
            Try
                Dim strTabOrder As String
                strTabOrder = TabControlTemplate.SelectedTab.Text
                GetSplitTemplateName(strTabOrder)
                ' Each tab name is added once, and the placeholder "_BLANK" tab is never recorded;
                ' the comparison ignores case and surrounding spaces.
                If TemplateList.ListOfTabTemplate.Contains(strTabOrder) = False AndAlso strTabOrder.Trim.ToLower <> "_BLANK".Trim.ToLower Then TemplateList.ListOfTabTemplate.Add(strTabOrder)
                TemplateList.currentTemplate = strTabOrder
            Catch ex As Exception

            End Try


            PanelLoading.Visible = False
            If TemplateList.ActiveTemplate IsNot Nothing Then
                TemplateList.ActiveTemplate.Show()

                ' The menu text and icon follow the active template's lock state, so the item
                ' always reflects the template just shown.
                If TemplateList.ActiveTemplate.TemplateLocked = True Then
                    LockToolStripMenuItem1.Text = "Locked"
                    LockToolStripMenuItem1.Image = My.Resources.Lock
                Else
                    LockToolStripMenuItem1.Text = "Lock"
                    LockToolStripMenuItem1.Image = My.Resources.Unlock
                End If

            End If
            ' doEndProcessStartUp makes this block run only after the first template load of the
            ' session.
            If Not doEndProcessStartUp Then
                EnableMenuBar()
                Call LoadDataToIndexBar()
                Call ShowDescription(True)
                doEndProcessStartUp = True

                ' The timer interval is overridden only when the permission exists and its value
                ' is numeric; otherwise the designer's interval is kept.
                If dictPermission.ContainsKey(FeatureType.CheckLastAccess) AndAlso IsNumeric(GetValuePermission(FeatureType.CheckLastAccess, "TEXT_TIMER_STAMP_LASTACCESS")) Then
                    TimerStampCookies.Interval = GetValuePermission(FeatureType.CheckLastAccess, "TEXT_TIMER_STAMP_LASTACCESS")
                End If

                TimerStampCookies.Enabled = True
                TimerStampCookies.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "for resize quickbar"
    ''' <summary>
    ''' Starts a quick-bar resize by recording the screen X in intPositionX and showing a guide line
    ''' over the full height of ObjectPanel. The timer then moves the line with the mouse until
    ''' MouseUp applies the new width.
    ''' </summary>
    Public Sub SplitterQuickBar_MouseDown(sender As Object, e As MouseEventArgs) Handles SplitterQuickBar.MouseDown
        Try
            intPositionX = Control.MousePosition.X
            LineResizeBar.Height = ObjectPanel.Height
            ' Converts the screen X to a position relative to the form's left edge, minus 3
            ' pixels; the timer tick uses the same formula so the line does not jump.
            LineResizeBar.Left = MousePosition.X - Me.Left - 3
            LineResizeBar.Top = ObjectPanel.Top
            LineResizeBar.Visible = True
            TimerResizeQuickBar.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The sender's Tag is a ";"-separated key into dictQuickBar. Field 0 is sent to web-service
    ''' call "108", and field 2 set to "Y" appends Customer_UserID. For example, Tag "ABC;x;Y" sends
    ''' "ABC|" followed by the customer id, while "ABC;x;N" sends "ABC|".
    ''' </summary>
    Public Sub ButtonRefresh_Click(sender As Object, e As EventArgs)
        Try
            ''get data with this panel
            Dim strTag As String
            strTag = ""
            strTag = CStr(CType(sender, System.Windows.Forms.Button).Tag).Trim

            If strTag.Trim <> "" AndAlso dictQuickBar.ContainsKey(strTag) Then
                Dim oPanel As System.Windows.Forms.Panel = Nothing
                If dictQuickBar(strTag).GetType Is GetType(clsQuickBarMenu) Then
                    oPanel = dictQuickBar(strTag).Panel
                End If
                ' A request is sent only when the panel's Tag is not 1 and bIsGetQuickBar is True.
                ' Clearing the flag first makes further clicks skip the request while it stays
                ' False.
                If oPanel.Tag <> 1 AndAlso bIsGetQuickBar Then 'check it on show or hide
                    bIsGetQuickBar = False

                    ' Shows the loading indicator and hides the refresh button while the
                    ' asynchronous request is pending.
                    dictQuickBar(strTag).pnlLoading.Visible = True
                    dictQuickBar(strTag).pnlRefresh.Visible = False
                    Dim strData As String() = strTag.Split(";")
                    Dim strUserID As String = ""
                    If strData(2).ToUpper.Trim = "Y" Then
                        strUserID = MainConfig.Customer_UserID
                    End If


                    Dim ws_requestdata As New TorneRel.Libraries.WebService.wsRef.Service
                    With ws_requestdata
                        .Url = MainConfig.WebService
                        .MyKeepAlive = MainConfig.KeepAlive
                        .SoapVersion = MainConfig.SoapVersion
                        .Timeout = MainConfig.TimeoutWS
                        .MyHttpVersion = MainConfig.ProtocalVersion
                        .Proxy = MainConfig.Myproxy
                    End With

                    ' The reply is handled by ws_quickbarRecieveData through the
                    ' ReturnValueCompleted event, which is attached before the asynchronous call
                    ' starts.
                    AddHandler ws_requestdata.ReturnValueCompleted, AddressOf ws_quickbarRecieveData
                    ws_requestdata.ReturnValueAsync(MainConfig.UserID, "108", strData(0) & "|" & strUserID)
                    AddLogsTaggingGetWS("108", ws_requestdata.Url)

                End If

                ' ObjectPanel is the panel the splitter handlers resize, so clicking refresh also
                ' makes this panel the resize target.
                ObjectPanel = oPanel

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Applies the drag distance to ObjectPanel's width, with a minimum of 20. For example, a width
    ''' of 150 dragged from 400 to 300 becomes 50, and a width of 30 dragged by -50 is held at 20.
    ''' </summary>
    Public Sub SplitterQuickBar_MouseUp(sender As Object, e As MouseEventArgs) Handles SplitterQuickBar.MouseUp
        Try

            Dim p As Point = Control.MousePosition
            Dim intDistance = p.X - intPositionX

            If ObjectPanel.Width + intDistance < 20 Then
                ObjectPanel.Width = 20
            Else
                ObjectPanel.Width = ObjectPanel.Width + intDistance
            End If

            ' Stops the guide-line timer and hides the line; it must match the Start in MouseDown.
            TimerResizeQuickBar.Stop()

            LineResizeBar.Visible = False

            ' Only a pinned quick bar takes space from the MDI client, so only then is the client
            ' area recalculated and the active template resized to fit.
            If doPinQuickbar Then
                Call CalSizeMDIClient()
                TemplateList.ActiveTemplate.ResizeTemplate()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the guide line under the mouse during a drag, using the same offset as MouseDown.
    ''' </summary>
    Private Sub TimerResizeQuickBar_Tick(sender As Object, e As EventArgs) Handles TimerResizeQuickBar.Tick
        LineResizeBar.Left = MousePosition.X - Me.Left - 3
    End Sub
#End Region


    ''' <summary>
    ''' Adds the fixed Template and Alert buttons according to the user's permissions and, with
    ''' QuickLink permission, asks the web service asynchronously for the user's quick links. The
    ''' bar is made visible whether or not that request has answered.
    ''' </summary>
    Private Sub LoadDataQuickBar()
        Try

            '----------------Template
            If dictPermission.ContainsKey(FeatureType.QuickLinkTemplate) Then
                QuickBarMenu.AddNewButton("Template", My.Resources.Final_Template_Logo_9_, "")
            End If

            '-----------------Alert
            If dictPermission.ContainsKey(FeatureType.QuickLinkAlerts) Then
                QuickBarMenu.AddNewButton("Alert", My.Resources.Alert_New__2_, "")
            End If

            If dictPermission.ContainsKey(FeatureType.QuickLink) Then

                If ws_quickbar Is Nothing Then ws_quickbar = New TorneRel.Libraries.WebService.wsRef.Service
                With ws_quickbar
                    .Url = MainConfig.WebService
                    .Proxy = MainConfig.Myproxy
                    .MyKeepAlive = MainConfig.KeepAlive
                    .SoapVersion = MainConfig.SoapVersion
                    .Timeout = MainConfig.TimeoutWS
                    .MyHttpVersion = MainConfig.ProtocalVersion
                    ' Call "107" is asynchronous; its result arrives later through the ws_quickbar
                    ' field's completion event, so no quick-link buttons exist yet when this
                    ' method returns.
                    .ReturnValueAsync(MainConfig.UserID, "107", MainConfig.Customer_UserID)
                    AddLogsTaggingGetWS("107", .Url)
                End With

            End If

            QuickBarMenu.Visible = True

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
