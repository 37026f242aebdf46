' Lays out the main MDI window and opens feature windows from its menus. SetGeneralConfigProcess
' applies the MainGeneral settings to the bars and panels, and sends the AutoRun flag to the web
' service without waiting for it. Each bar change sets doResize, and once FlagReadyLoadTemplate is
' set that leads to SetSizeClient. SetSizeClient calls CalSizeMDIClient first, which stores the
' free client rectangle in MainVar, and only then resizes the active template, so the template
' reads fresh bounds. OpenNewsDetail reuses or recreates one of two news reader forms and can log
' the read remotely. The menu handlers all hand a feature type and sizes to CreateClientForm.
Imports Microsoft.Win32
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService
Imports nsoftware.IPWorksSSL
Imports System.Drawing.Printing
Imports TorneRel.Libraries.WebServiceTemplate
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause below follows whichever Service instance is
    ''' assigned here, including the new instance SetGeneralConfigProcess creates on each send.
    ''' </summary>
    Private WithEvents ws_flagAutorun As wsRef.Service
    Private WithEvents ws_insertTakeover As wsRef.Service

    ''' <summary>
    ''' Runs when the asynchronous AutoRun call finishes and only writes its result to the log.
    ''' Errors are logged with the declaring type, method, message and line number, as in the other
    ''' handlers in this class.
    ''' </summary>
    Private Sub ws_flagAutorun_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws_flagAutorun.ReturnValueCompleted
        Try
            Call AddErrorToLog("Set AutoRun Complete " & e.Result)
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Brings every bar, panel and menu item in line with MainGeneral. Layout is recomputed only if
    ''' some visibility changed and templates are ready.
    ''' </summary>
    Public Sub SetGeneralConfigProcess()
        Try
            ' Kept in its own Try so that a failure here does not stop the settings below from
            ' being applied.
            PanelRight.Visible = True
            PanelTop.Visible = True
        Catch ex As Exception

        End Try

        With MainGeneral
            Try
                ' Hidden at the start of every run. Only the NewsBar change further down shows it
                ' again.
                SplitterNews.Visible = False

                Try
                    ' Sends the flag when a new value is waiting in strAutorun, or when startup
                    ' has finished and the stored setting differs from the last value sent.
                    ' Otherwise no web call is made.
                    If strAutorun <> "" OrElse (doEndProcessStartUp AndAlso CurrentFlagAutoRun <> .AutoRun) Then
                        ' A value of only spaces passes the outer test but not this one. In that
                        ' case the current .AutoRun is sent unchanged and strAutorun is not
                        ' cleared.
                        If strAutorun.Trim <> "" Then
                            .AutoRun = ConvertFlagOption2(strAutorun)
                            CurrentFlagAutoRun = .AutoRun
                            strAutorun = ""
                        End If

                        ' A new Service replaces the previous one on each send, so the completion
                        ' handler receives the reply for this request through the WithEvents
                        ' field.
                        ws_flagAutorun = New wsRef.Service
                        ws_flagAutorun.Url = MainConfig.WebService
                        ws_flagAutorun.Proxy = MainConfig.Myproxy
                        ws_flagAutorun.MyKeepAlive = MainConfig.KeepAlive
                        ws_flagAutorun.SoapVersion = MainConfig.SoapVersion
                        ws_flagAutorun.Timeout = MainConfig.TimeoutWS
                        ws_flagAutorun.MyHttpVersion = MainConfig.ProtocalVersion
                        ' The request uses operation code "1012", and its payload is the user ID
                        ' and the converted AutoRun flag joined by "|".
                        ws_flagAutorun.ReturnValueAsync(MainConfig.UserID, "1012", MainConfig.UserID & "|" & ConvertFlagOption(.AutoRun))
                        Call AddLogsTaggingGetWS("1012", ws_flagAutorun.Url)

                        ' Records the value just sent so that a later call with the same setting
                        ' and an empty strAutorun skips the web call.
                        CurrentFlagAutoRun = .AutoRun
                    End If
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try

                ' The alert settings form is created on demand so its DisplayVolume can be set
                ' before the user has ever opened it.
                If frmAlert Is Nothing Then
                    frmAlert = New frmAlertSetting
                End If
                ' The alert form gets the opposite of the setting: "Y" sets frmAlert.DisplayVolume
                ' to False, and any other value sets it to True.
                If MainGeneral.DisplayVolume = "Y" Then
                    btdisplayVolume.Text = My.Resources.resSettingMenu.TEXT_VALUE_BOARD_LOT_SHARE
                    frmAlert.DisplayVolume = False
                Else
                    btdisplayVolume.Text = My.Resources.resSettingMenu.TEXT_VALUE_BOARD_LOT
                    frmAlert.DisplayVolume = True
                End If

                MainVar.OpenInternalFormStatus = True

                ' Normal screen. Each bar is compared with its current visibility and changed only
                ' when it differs, and each change sets doResize so the client area is recomputed
                ' below.
                If .FullScreen = "N" Then
                    NormalScreenToolStripMenuItem.Text = "Full Screen"

                    If Not (ConvertFlagOption(.BannerBar) = MenuBarPanel.Visible) Then
                        MenuBarPanel.Visible = ConvertFlagOption(.BannerBar)
                        BannerBarToolStripMenuItem.Checked = MenuBarPanel.Visible
                        doResize = True
                    End If

                    ' These index menu items are shown exactly when the banner bar is off. The
                    ' permission checks after this If can still hide them.
                    menunameset.Visible = Not ConvertFlagOption(.BannerBar)
                    menulastset.Visible = Not ConvertFlagOption(.BannerBar)
                    menuPOSET.Visible = Not ConvertFlagOption(.BannerBar)
                    menuchgset.Visible = Not ConvertFlagOption(.BannerBar)

                    menunametfex.Visible = Not ConvertFlagOption(.BannerBar)
                    menudealtfex.Visible = Not ConvertFlagOption(.BannerBar)
                    menuvoltfex.Visible = Not ConvertFlagOption(.BannerBar)
                    menuStatustfex.Visible = Not ConvertFlagOption(.BannerBar)

                    ' In normal mode Panel2 is always collapsed and the BCS button hidden. Panel1
                    ' opens with NewsDetail permission and AllNewsBar "Y", or with eFinTrade
                    ' permission alone.
                    SplitContainer1.Panel2Collapsed = True
                    BtHideBCS.Visible = False
                    If dictPermission.ContainsKey(FeatureType.NewsDetail) AndAlso .AllNewsBar = "Y" Then
                        SplitContainer1.Panel1Collapsed = False
                    ElseIf dictPermission.ContainsKey(FeatureType.eFinTrade) Then
                        SplitContainer1.Panel1Collapsed = False
                    Else
                        SplitContainer1.Panel1Collapsed = True
                    End If


                    If ConvertFlagOption(.NewsBar) <> PanelNews.Visible Then
                        PanelNews.Visible = ConvertFlagOption(.NewsBar)
                        SplitterNews.Visible = ConvertFlagOption(.NewsBar)
                        NewsBarToolStripMenuItem.Checked = ConvertFlagOption(.NewsBar)
                        doResize = True
                    End If

                    ' With both the BCS and all-news bars off, a visible news panel stays only for
                    ' users with eFinTrade permission. If either bar is on and NewsBar is "Y", a
                    ' hidden panel is shown. None of these steps set doResize.
                    If .BCSBar = "N" AndAlso .AllNewsBar = "N" AndAlso PanelNews.Visible = True Then
                        If dictPermission.ContainsKey(FeatureType.eFinTrade) Then
                            PanelNews.Visible = True
                            ToolStripButtonNews.Visible = True
                        Else
                            PanelNews.Visible = False
                            ToolStripButtonNews.Visible = False
                        End If
                    ElseIf .BCSBar = "Y" OrElse .AllNewsBar = "Y" Then

                        If .NewsBar = "Y" AndAlso PanelNews.Visible = False Then
                            PanelNews.Visible = True
                            ToolStripButtonNews.Visible = True
                        End If
                    End If
                    ' Keeps the toggle button visible whenever the panel is visible, whichever
                    ' branch above ran.
                    If PanelNews.Visible = True AndAlso ToolStripButtonNews.Visible = False Then
                        ToolStripButtonNews.Visible = True
                    End If

                    If ConvertFlagOption(.QuickBar) <> PanelLeft.Visible Then
                        PanelLeft.Visible = ConvertFlagOption(.QuickBar)


                        QuickBarToolStripMenuItem.Checked = ConvertFlagOption(.QuickBar)
                        doResize = True
                    End If

                    If ConvertFlagOption(.StatusBar) <> PanelBottom.Visible Then

                        PanelBottom.Visible = ConvertFlagOption(.StatusBar)

                        StatusBarToolStripMenuItem.Checked = ConvertFlagOption(.StatusBar)


                        ' Docking in WinForms is processed from the back of the z-order, so
                        ' sending the bottom panel to the back lets it take the full width of the
                        ' bottom edge before the other docked panels.
                        PanelBottom.SendToBack()

                        doResize = True
                    End If
                    ' The news panel height is reset from the settings on every run, whether or
                    ' not its visibility changed.
                    PanelNews.Height = MainGeneral.HeightNewsBarBroker

                    bResizeBrokerNews = True
                Else 'full
                    NormalScreenToolStripMenuItem.Text = "Normal Screen"
                    ' Every item in the Screen menu is re-enabled in full-screen mode.
                    For Each MS As ToolStripMenuItem In Me.ScreenToolStripMenuItem.DropDownItems
                        MS.Enabled = True
                    Next
                    'hide

                    MenuBarPanel.Visible = False

                    PanelNews.Visible = False

                    PanelLeft.Visible = False

                    PanelBottom.Visible = False

                    menunameset.Visible = True
                    menulastset.Visible = True
                    menuPOSET.Visible = True
                    menuchgset.Visible = True

                    menunametfex.Visible = True
                    menudealtfex.Visible = True
                    menuvoltfex.Visible = True
                    menuStatustfex.Visible = True

                    doResize = True
                End If

                ' Keeps the second screen-mode menu item's caption identical to the first.
                FullScreenToolStripMenuItem.Text = NormalScreenToolStripMenuItem.Text

                ' Runs after both screen modes, so users without index-bar permission never see
                ' these items, even in full screen where they were just shown.
                If dictPermission.ContainsKey(FeatureType.IndexBarSET) = False Then

                    menunameset.Visible = False
                    menulastset.Visible = False
                    menuPOSET.Visible = False
                    menuchgset.Visible = False

                End If

                If dictPermission.ContainsKey(FeatureType.IndexBarTFEX) = False Then
                    menunametfex.Visible = False
                    menudealtfex.Visible = False
                    menuvoltfex.Visible = False
                    menuStatustfex.Visible = False
                End If

                ' "IR Info" turned on or off shows or hides the IR item of the last symbol.
                SetLinkIR(MainConfig.LinkIR)

                ' Resizing waits until templates can be loaded. Before that, only the flags and
                ' visibility are updated.
                If doResize AndAlso FlagReadyLoadTemplate Then
                    SetSizeClient()

                End If

                ' The caption follows the final visibility of the news panel after every rule
                ' above has run.
                If PanelNews.Visible Then
                    ToolStripButtonNews.Text = "Hide"
                Else
                    ToolStripButtonNews.Text = "Bar Trade"
                End If
            Catch ex As Exception
                AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Sends usage statistics, opens the matching news reader form with NewsID, and optionally logs
    ''' the read through the web service.
    ''' </summary>
    Public Sub OpenNewsDetail(ByVal NewsID As String, Optional ByVal strSouce As String = "", Optional ByVal strTypeBCS As String = "", Optional ByVal bCanReadNews As Boolean = True, Optional strTempSymbol As String = "", Optional ByVal strTempNewsefinColumnId As String = "", Optional ByVal strTempNewsefinColumnTypeId As String = "", Optional ByVal strTempNewsefinColumnFile As String = "")
        Try

            If strSouce <> "" Then
                SendTrueHitsStat(strSouce, True)
            End If

            ' The BCS type is compared without regard to case. Only "PR" and "RES" send a counter,
            ' and any other value sends nothing.
            If strTypeBCS <> "" Then
                If strTypeBCS.ToUpper = "PR" Then
                    SendStatCounter(PROJECTID_PR, SECURITY_PR)
                ElseIf strTypeBCS.ToUpper = "RES" Then
                    SendStatCounter(PROJECTID_RESEARCH, SECURITY_RESEARCH)
                End If

            End If

            ' The standard reader is used when the decoded banner permission is neither "N" nor
            ' empty and no BCS type was given. Every other case, including any BCS type, uses the
            ' BCS reader, which takes only NewsID and bCanReadNews.
            If Decode(GetValuePermission(FeatureType.News, "TEXT_SHOW_NEWS_BANNER")) <> "N" AndAlso Decode(GetValuePermission(FeatureType.News, "TEXT_SHOW_NEWS_BANNER")) <> "" AndAlso strTypeBCS = "" Then
                'Target Link
                If frmReadNews Is Nothing OrElse frmReadNews.IsDisposed Then frmReadNews = New frmReadNewsDetailF
                frmReadNews.LinkNewsBanner = Decode(GetValuePermission(FeatureType.News, "TEXT_SHOW_NEWS_BANNER"))
                frmReadNews.Show()
                ' Show runs before LoadNewsID, so the form is already on screen while the item
                ' loads. A form is reused unless it is Nothing or disposed.
                frmReadNews.LoadNewsID(NewsID, bCanReadNews, strTempSymbol, strTempNewsefinColumnId, strTempNewsefinColumnTypeId, strTempNewsefinColumnFile)
                ' For this customer ID the title carries the news ID. When both column IDs are
                ' non-empty, the type ID and column ID are added to the title as well.
                If MainConfig.Customer_UserID = "98" Then
                    If Not strTempNewsefinColumnId = "" AndAlso Not strTempNewsefinColumnTypeId = "" Then
                        frmReadNews.Text = "< " & NewsID & ":" & strTempNewsefinColumnTypeId & ":" & strTempNewsefinColumnId & " > www.marketnews.example"
                    Else
                        frmReadNews.Text = "< " & NewsID & " > www.marketnews.example"
                    End If

                End If
                frmReadNews.Activate()

            Else
                If frmReadNewsBCS Is Nothing OrElse frmReadNewsBCS.IsDisposed Then frmReadNewsBCS = New frmReadNewsDetailBCS
                frmReadNewsBCS._strNewsId = NewsID
                frmReadNewsBCS._bCanRead = bCanReadNews
                frmReadNewsBCS.Show()
                frmReadNewsBCS.LoadNewsID(NewsID, bCanReadNews)
                If MainConfig.Customer_UserID = "98" Then
                    If Not strTempNewsefinColumnId = "" AndAlso Not strTempNewsefinColumnTypeId = "" Then
                        frmReadNewsBCS.Text = "< " & NewsID & ":" & strTempNewsefinColumnTypeId & ":" & strTempNewsefinColumnId & " > www.marketnews.example"
                    Else
                        frmReadNewsBCS.Text = "< " & NewsID & " > www.marketnews.example"
                    End If


                End If
                frmReadNewsBCS.Activate()

            End If
            ' A separate, local Service sends the read log asynchronously with code "0119". No
            ' completion handler is attached, so the result is not observed. For NewsID "N5", user
            ' "U1" and an empty source, the payload is "N5|U1||1".
            If Decode(GetValuePermission(FeatureType.News, "TEXT_KEEP_LOG")) = "Y" Then
                Dim wsManageAlert As New wsRef.Service
                wsManageAlert.Url = MainConfig.WebService
                wsManageAlert.MyKeepAlive = MainConfig.KeepAlive
                wsManageAlert.SoapVersion = MainConfig.SoapVersion
                wsManageAlert.Timeout = MainConfig.TimeoutWS
                wsManageAlert.MyHttpVersion = MainConfig.ProtocalVersion
                wsManageAlert.Proxy = MainConfig.Myproxy
                wsManageAlert.ReturnValueAsync(MainConfig.UserID, "0119", NewsID & "|" & MainConfig.UserID & "|" & strSouce & "|1")
                Call AddLogsTaggingGetWS("0119", wsManageAlert.Url)
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Works out where child forms may sit and how large they may be, from the bars that are
    ''' currently visible, and stores the result in MainVar for templates and client forms.
    ''' </summary>
    Public Sub CalSizeMDIClient()
        Try
            Dim client As System.Drawing.Size
            ' A form with zero width or height leaves the MainVar values untouched.
            If (Not Me.Width = 0 AndAlso Not Me.Height = 0) Then

                ' A full-screen setting on a sizable window maximizes it. The normal-screen branch
                ' changes nothing.
                If MainGeneral.FullScreen = "Y" AndAlso Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf MainGeneral.FullScreen = "N" AndAlso Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None Then
                End If

                Dim width As Single
                Dim MenuBarH As Single
                Dim MenuBarW As Single
                Dim PanelLeftW As Single
                Dim PanelBottomH As Single
                Dim PanelNewsH As Single
                Dim PanelTopH As Single
                Dim PanelRightW As Single
                Dim PanelTickerColored As Single
                Dim MostActiveSET As Single
                Dim MostActiveTFEX As Single
                Dim PanelNewsBarH As Single

                MainVar.LeftPos = 0
                MainVar.TopPos = 0

                PanelBottomH = 0
                width = 0
                MenuBarW = 0
                MenuBarH = 0
                PanelNewsH = 0
                PanelTopH = 0
                MostActiveSET = 0
                MostActiveTFEX = 0
                PanelRightW = 0
                PanelNewsBarH = 0


                ' Each bar contributes its size only while visible, and zero otherwise.
                If SplitterNews.Visible Then
                    PanelNewsBarH = SplitterNews.Height
                End If

                If PanelBottom.Visible Then
                    PanelBottomH = PanelBottom.Height
                End If

                If ToolStripMostActiveTFEX.Visible Then
                    MostActiveTFEX = ToolStripMostActiveTFEX.Height
                End If

                If ToolStripMostActive.Visible Then
                    MostActiveSET = ToolStripMostActive.Height
                End If

                If PanelNews.Visible Then
                    PanelNewsH = PanelNews.Height
                Else
                    PanelNewsH = 0
                End If

                If PanelTop.Visible Then
                    PanelTopH = PanelTop.Height
                Else
                    PanelTopH = 0
                End If

                If PanelRight.Visible Then
                    PanelRightW = PanelRight.Width
                Else
                    PanelRightW = 0
                End If


                If MenuBarPanel.Visible Then
                    MenuBarH = MenuBarPanel.Height
                End If

                PanelLeftW = 0
                PanelTickerColored = 0

                If PanelLeft.Visible Then
                    PanelLeftW = PanelLeft.Width
                End If

                Try
                    ' The pinned ObjectPanel width counts toward the left margin only while
                    ' doPinQuickbar is set and the panel exists.
                    If doPinQuickbar AndAlso Not ObjectPanel Is Nothing Then
                        PanelTickerColored = ObjectPanel.Width
                    End If
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

                End Try

                client = Me.ClientSize

                MenuBarW = MenuBar.Height

                MainVar.X = PanelLeftW
                ' X and Y hold the left panel width and the two top bars' height, without the
                ' ticker, most-active strips or top panel that TopPos includes.
                MainVar.Y = (MenuBarH + MenuBarW)

                ' The top offset stacks the menu, banner, both most-active strips and the top
                ' panel. The bottom panel, news panel and splitter only reduce MaxHeight, so they
                ' sit below the area. Example: menu 24 and banner 60 give TopPos 84.
                MainVar.TopPos = MenuBarW + MenuBarH + MostActiveSET + MostActiveTFEX + PanelTopH
                ' The extra 1 puts the first usable column one pixel right of the left panels. A
                ' 200 wide quick bar with no pinned panel gives LeftPos 201.
                MainVar.LeftPos = PanelLeftW + PanelTickerColored + 1

                ' Example: client width 1600, left panel 200, nothing pinned and no right panel
                ' give MaxWidth 1400.
                MainVar.MaxWidth = Math.Floor(client.Width - width - PanelLeftW - PanelTickerColored) - PanelRightW
                ' Example: client height 900 with bottom 22, menu 24, banner 60, news 150,
                ' splitter 4 and no strips or top panel gives MaxHeight 640.
                MainVar.MaxHeight = Math.Floor(client.Height - PanelBottomH - MenuBarW - MenuBarH - PanelNewsH - width - MostActiveSET - MostActiveTFEX - PanelNewsBarH) - PanelTopH

                ' The loading panel is centred horizontally and placed 200 pixels above the
                ' window's vertical centre.
                PanelLoading.Left = Me.Width / 2 - PanelLoading.Width / 2
                PanelLoading.Top = Me.Height / 2 - 200

            End If
            client = Nothing
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Adjusts the date and graph area to the window width, then recomputes the client bounds
    ''' before the active template resizes.
    ''' </summary>
    Private Sub SetSizeClient()
        Try
            ' At 1300 pixels or wider the graph panel is shown and its hide label is hidden.
            ' Narrower windows show the label but leave the graph panel as it is.
            If Me.Width >= 1300 Then
                LabelHideDate.Visible = False
                If PaneldtGraph.Visible = False Then
                    PaneldtGraph.Visible = True
                    LabelHideDate.Image = My.Resources.Resources.arrowLeft
                End If

            Else
                LabelHideDate.Visible = True
            End If
            ' Must come before ResizeTemplate, because the template sizes itself from the MainVar
            ' values set here.
            CalSizeMDIClient()
            If TemplateList.ActiveTemplate IsNot Nothing Then
                TemplateList.ActiveTemplate.ResizeTemplate()
            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Wired to both a menu item and a toolbar button. Each handler is bound through its Handles
    ''' clause, not its name; for example, ToolStripMenuItem25_Click handles VolToolStripMenuItem.
    ''' </summary>
    Private Sub BetaViewBySymbolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BetaViewBySymbolToolStripMenuItem.Click, ToolStripButton6.Click

        ' Every handler here passes 5, 5 first and False, "", False last. Only the feature type
        ' and the third and fourth numbers differ between them.
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BetaViewBySymbol, 5, 5, 50, 50, False, "", False)

    End Sub

    Private Sub BetaViewBySectorlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub NetProfitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NetProfitToolStripMenuItem.Click
        ' The menu is named for net profit but opens FeatureType.NetProfileAnalysis.
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.NetProfileAnalysis, 5, 5, 70, 65, False, "", False)
    End Sub

    Private Sub DividendAnalysisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DividendAnalysisToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.DividendAnalysis, 5, 5, 45, 40, False, "", False)
    End Sub

    Private Sub ValueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueToolStripMenuItem9.Click
        ' The four TFEX option most-active handlers that follow open their lists with the same
        ' numbers, 90 and 50.
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveValueTFEXOption, 5, 5, 90, 50, False, "", False)
    End Sub

    Private Sub VolumeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VolumeToolStripMenuItem10.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveVolumeTFEXOption, 5, 5, 90, 50, False, "", False)
    End Sub

    Private Sub GainerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GainerToolStripMenuItem10.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveGainerTFEXOption, 5, 5, 90, 50, False, "", False)
    End Sub

    Private Sub LoserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoserToolStripMenuItem10.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveLoserTFEXOption, 5, 5, 90, 50, False, "", False)
    End Sub

    Private Sub OpenInterestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenInterestToolStripMenuItem3.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveOpenIntTFEXOption, 5, 5, 90, 50, False, "", False)
    End Sub

    ''' <summary>
    ''' The vertical average-volume comparison uses 90 and 90, as do the odd-lot and deal summaries.
    ''' </summary>
    Private Sub CompareAVGVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerticalToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.CompareAvgVol5Vertical, 5, 5, 90, 90, False, "", False)
    End Sub

    Private Sub ToolStripMenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VolToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, "", False)
    End Sub

    Private Sub ToolStripMenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LatOddLotSummaryToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.LastOddLot, 5, 5, 90, 90, False, "", False)
    End Sub

    Private Sub ToolStripMenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.DealSummary, 5, 5, 90, 90, False, "", False)
    End Sub

    Private Sub ToolStripMenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandToolStripMenuItem1.Click
        ' The expanded ticker is wide and short, with 90 and 30.
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TickerExpand, 5, 5, 90, 30, False, "", False)
    End Sub


    ''' <summary>
    ''' This handler is named ToolStripMenuItem7_Click but is wired to WarrantToolStripMenuItem1.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarrantToolStripMenuItem1.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.Warrant, 5, 5, 70, 90, False, "", False)
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PortfolioSET, 5, 5, 80, 50, False, "", False)
    End Sub

    ''' <summary>
    ''' The stock info menu opens FeatureType.PriceANDFundamental with 30 and 70, a narrow, tall
    ''' shape unlike the others.
    ''' </summary>
    Private Sub ToolStripMenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StockInfoMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceANDFundamental, 5, 5, 30, 70, False, "", False)
    End Sub

    Private Sub SpreadPriceMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpreadPriceAnalysisToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SpreadPriceAnalysis, 5, 5, 80, 50, False, "", False)
    End Sub

    Private Sub ToolStripMenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PutThroughSummary, 5, 5, 60, 90, False, "", False)
    End Sub

    ''' <summary>
    ''' Wired to the top-30 menu item and opens FeatureType.TopActive.
    ''' </summary>
    Private Sub ToolStripMenuItem81_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Top30ActiveToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TopActive, 5, 5, 80, 90, False, "", False)
    End Sub
    ''' <summary>
    ''' The fundamental view opens with 50 and 50, like the Beta-by-symbol and bid/offer volume
    ''' views.
    ''' </summary>
    Private Sub ToolStripMenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem26.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.Fundamental, 5, 5, 50, 50, False, "", False)
    End Sub

End Class
