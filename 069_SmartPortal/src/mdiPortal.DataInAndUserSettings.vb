' Part of the main portal form: it routes each incoming broadcast message to the open template
' windows, the alert form, the Excel link and the menu-bar index labels, and it restores per-user
' settings at startup. DataInLoopDict is the entry point for a message: it parses the text into
' the shared oMsg3P, then fans it out through DataInWindows and SendMsgToClientWindows.
' LoadUserSetting runs the startup chain in a fixed order: colour, font, chart, news, general,
' templates, alert form and popup, then hotkeys. Each method catches its own exceptions and either
' logs them with AddErrorToLog or swallows them, so a failure is never passed to the caller.
Imports System.IO.File
Imports System.IO.StreamWriter
Imports System.Reflection
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Windows.Forms.AlertPopup
Imports TorneRel.Windows.Forms.AlertSettings
Imports TorneRel.Windows.Forms.BetaView
Imports TorneRel.Windows.Forms.BetaViewBySector
Imports TorneRel.Windows.Forms.eInvestorChanel
Imports TorneRel.Windows.Forms.FundScreener
Imports TorneRel.Windows.Forms.Hotkey
Imports TorneRel.Windows.Forms.IndexBoard
Imports TorneRel.Windows.Forms.ImpactStock
Imports TorneRel.Windows.Forms.NewsBar
Imports TorneRel.Windows.Forms.Tickers
Imports TorneRel.Windows.Forms.ProbabilityAnalysis
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports TorneRel.Windows.Forms.TradeLineOrder
Imports System.Threading.Thread
Imports SmartPortal.My.Resources
Imports TorneRel.Windows.Forms.FundRanking
Imports TorneRel.Windows.Forms.StockChart

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so this class can handle its events with Handles clauses. DataInLoopDict
    ''' passes it the parsed message only while ToolStripExcel is visible, so it must be set before
    ''' that toolbar is shown.
    ''' </summary>
    Public WithEvents IpDamons As clsIpdamons

    ''' <summary>
    ''' Builds dictClearDRSessionMarketCode from a text of groups split by "|", each written as
    ''' "group;code,code". Keys are trimmed and upper-cased, and each code is stored as both key and
    ''' value. For example, "g1;a, b|G1;B" gives {"G1": {"A","B"}}.
    ''' </summary>
    Private Sub InitialParamClearDRSession()
        Dim sTextClearDRSessionGroupandMarket As String = ""
        Dim sSplitTextClearDRSessionGroupandMarket() As String = Nothing
        Dim sSplitTextGroupNumber() As String = Nothing
        Dim sSplitTextGroupMarketCode() As String = Nothing
        Try
            ' Runs only while the dictionary is Nothing. It is created before the text is read, so
            ' empty text or a parse error leaves it empty but non-Nothing, and later calls do not
            ' retry.
            If dictClearDRSessionMarketCode Is Nothing Then
                dictClearDRSessionMarketCode = New Dictionary(Of String, Dictionary(Of String, String))
                sTextClearDRSessionGroupandMarket = Decode(GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_STATUS_CLEAR_DR_SESSION"))
                If sTextClearDRSessionGroupandMarket <> "" Then
                    sSplitTextClearDRSessionGroupandMarket = Split(sTextClearDRSessionGroupandMarket, "|", -1, CompareMethod.Text)
                    If Not sSplitTextClearDRSessionGroupandMarket Is Nothing Then
                        For I As Integer = 0 To UBound(sSplitTextClearDRSessionGroupandMarket)
                            If sSplitTextClearDRSessionGroupandMarket(I).Trim <> "" Then
                                sSplitTextGroupNumber = Split(sSplitTextClearDRSessionGroupandMarket(I).Trim, ";", -1, CompareMethod.Text)
                                ' An entry with no ";" has fewer than two parts and is skipped.
                                ' Anything after a second ";" is ignored.
                                If sSplitTextGroupNumber.Length >= 2 Then
                                    ' Splitting an empty code list gives one empty string, so
                                    ' "G1;" adds "" as a market code under G1.
                                    sSplitTextGroupMarketCode = Split(sSplitTextGroupNumber(1).Trim, ",")
                                    ' A group that repeats in later entries is not replaced. Its
                                    ' new codes are merged into the existing inner dictionary, and
                                    ' duplicate codes are skipped.
                                    If Not dictClearDRSessionMarketCode.ContainsKey(sSplitTextGroupNumber(0).Trim.ToUpper) Then
                                        dictClearDRSessionMarketCode.Add(sSplitTextGroupNumber(0).Trim.ToUpper, New Dictionary(Of String, String))
                                    End If
                                    For iMarketCode As Integer = 0 To UBound(sSplitTextGroupMarketCode)
                                        If Not dictClearDRSessionMarketCode(sSplitTextGroupNumber(0).Trim.ToUpper).ContainsKey(sSplitTextGroupMarketCode(iMarketCode).Trim.ToUpper) Then
                                            dictClearDRSessionMarketCode(sSplitTextGroupNumber(0).Trim.ToUpper).Add(sSplitTextGroupMarketCode(iMarketCode).Trim.ToUpper, sSplitTextGroupMarketCode(iMarketCode).Trim.ToUpper)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Hands one message straight to a single window's form. It bypasses the per-template
    ''' dictReceiveDataIn filter that DataInWindows applies.
    ''' </summary>
    Public Sub DataTOText(ByRef win As ModuleController, ByRef Text As String, ByRef MsgType As String, ByRef Symbol As String)
        Try
            win.Form.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it re-invokes itself through Invoke, so the
    ''' Ranking forms are only touched on the form's own thread.
    ''' </summary>
    Private Sub ClearDRxNewSessionWindows()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ClearDRNewSessionHandler(AddressOf ClearDRxNewSessionWindows))
            Else
                If Not TemplateList Is Nothing AndAlso Not TemplateList.Templates Is Nothing AndAlso TemplateList.Templates.Count > 0 Then
                    ' Visits every window of every template. Only forms of type Ranking are told
                    ' to check for a clear of the new session; all other window types are left
                    ' alone.
                    For Each oTemplate As Template In TemplateList.Templates
                        For Each oWindow As ModuleController In oTemplate.Windows
                            If Not oWindow.Form Is Nothing AndAlso TypeOf oWindow.Form Is Ranking Then
                                CType(oWindow.Form, Ranking).CheckClearDRNewSession()
                            End If
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Sends a message only to templates whose dictReceiveDataIn has the message type as a key.
    ''' Each matching template gets all its windows in one call. If TemplateList is Nothing, the
    ''' exception is caught and logged here.
    ''' </summary>
    Public Sub DataInWindows(ByVal strDataInText As String, ByVal strMsgType As String, ByVal strSymbol As String)
        Dim oParams() As Object
        Try
            Dim iTemplate As Integer = 0
            Dim iWindow As Integer = 0
            For iTemplate = 0 To TemplateList.Templates.Count - 1
                If TemplateList.Templates(iTemplate).dictReceiveDataIn.ContainsKey(strMsgType) Then
                    ' The array layout is windows, type, text, symbol. SendMsgToClientWindows
                    ' reads it back by these exact positions, so both sides must change together.
                    oParams = New Object() {TemplateList.Templates(iTemplate).Windows, strMsgType, strDataInText, strSymbol}
                    SendMsgToClientWindows(oParams)
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Unpacks the Object array built by DataInWindows and calls DataInText on each window in list
    ''' order. If one window throws, the rest of that template's windows are skipped, but
    ''' DataInWindows carries on with the next template.
    ''' </summary>
    Private Sub SendMsgToClientWindows(ByVal oRet As Object)
        Try
            Dim oParams() As Object = CType(oRet, Object())
            Dim lstWindows As List(Of ModuleController) = CType(oParams(0), List(Of ModuleController))
            Dim sDataInText As String = CStr(oParams(2))
            Dim sMsgType As String = CStr(oParams(1))
            Dim sSymbol As String = CStr(oParams(3))
            For iWindow As Integer = 0 To lstWindows.Count - 1
                lstWindows(iWindow).Form.DataInText(sDataInText, sMsgType, sSymbol)
            Next
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' oMsg3P holds the state of the last parsed message. DataInMsg must run first, because every
    ''' later read of MsgType and GetValue in this method refers to this text.
    ''' </summary>
    Public Sub DataInLoopDict(ByVal symbol As String, ByVal text As String)
        Try
            oMsg3P.DataInMsg(text)
            DataInWindows(text, oMsg3P.MsgType, symbol)
            ' The alert form receives each message, whatever its type, once it exists.
            If Not frmAlert Is Nothing Then
                frmAlert.DataIn(text, oMsg3P.MsgType)
            End If
            If ToolStripExcel.Visible Then
                IpDamons.RecieveTEXT(oMsg3P, symbol)
            End If
            ' A trade brings the symbol's last price and change (dicSET) up to date, and the IR panel's of its symbol.
            If oMsg3P.MsgType = "LE" AndAlso dicSET IsNot Nothing AndAlso dicSET.ContainsKey(symbol) Then
                ' The LE fields are converted with CDbl. If a value is not numeric, the conversion
                ' throws, and the remaining updates (including the IR labels) are skipped and
                ' logged.
                dicSET(symbol).Last = CDbl(oMsg3P.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.ExcPrice))
                dicSET(symbol).Chg = CDbl(oMsg3P.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Change))
                dicSET(symbol).PerChg = CDbl(oMsg3P.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PChange))
            End If
            ' Only a trade for the symbol named by MainConfig.LinkIR updates the IR labels. Each
            ' value is formatted as "#,##0.00", so 1234.5 shows as "1,234.50".
            If oMsg3P.MsgType = "LE" AndAlso symbol = MainConfig.LinkIR Then
                SetControlText(lbIRLast, CDbl(oMsg3P.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.ExcPrice)).ToString("#,##0.00"))
                SetControlText(lbIRChg, CDbl(oMsg3P.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Change)).ToString("#,##0.00"))
                SetControlText(lbIRPerChg, CDbl(oMsg3P.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PChange)).ToString("#,##0.00"))
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Every text goes to IndexBoardSET if it exists. Only lines starting "IU," also update the
    ''' menu bar.
    ''' </summary>
    Private Sub DataInIndexBoardSET(ByVal Text As String)
        Try
            If Not IndexBoardSET Is Nothing Then
                IndexBoardSET.DataIn(Text)
            End If
            ' The menu bar's compact SET index (Index Bar off, Full Screen): index, change, % change.
            If Text.StartsWith("IU,") Then
                ' Substring(3) drops the "IU," prefix. "IU,1500.12;-3.40;-0.23" gives "1500.12",
                ' "-3.40" and "-0.23%". With fewer than three fields, the indexing throws and is
                ' logged.
                Dim arrField() As String = Text.Substring(3).Split(";"c)
                SetControlText(menulastset, arrField(0)) : SetControlText(menuchgset, arrField(1)) : SetControlText(menuPOSET, arrField(2) & "%")
            End If
        Catch ex As Exception
            AddErrorToLog("DataIn DataInIndexBoardSET " & ex.Message)
        End Try
    End Sub
    Private Sub DataInIndexBoardTFEX(ByVal Text As String)
        Try
            If Not IndexBoardTFEX Is Nothing Then
                IndexBoardTFEX.DataIn(Text)
            End If
            ' The whole market's line (no instrument class, "TFEX-ALL"): its deals and volume in the menu bar.
            Dim arrTfex() As String = Text.Substring(Text.IndexOf(",") + 1).Split(";"c)
            If arrTfex.Length >= 4 AndAlso arrTfex(0) = "" Then SetControlText(menudealtfex, arrTfex(2)) : SetControlText(menuvoltfex, arrTfex(3))
        Catch ex As Exception
            AddErrorToLog("DataIn DataInIndexBoardTFEX " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters. The display settings come first, then the general settings, then the
    ''' templates, and only then the alert forms and hotkeys, which read TemplateList.
    ''' </summary>
    Private Sub LoadUserSetting()
        Try

            Dim sPortfolio As String = ""
            ' One try covers all four loads. If one throws, the loads after it are skipped and
            ' those settings keep their earlier values; each one still Nothing after the try
            ' gets a new default.
            Try
                MainColor = SerializeProvider.Load(MainConfig.LocalConfigColorFile, GetType(clsColorSetting))
                MainFont = SerializeProvider.Load(MainConfig.LocalConfigFontFile, GetType(clsFontSetting))

                MainChartSetting = SerializeProvider.Load(MainConfig.LocalConfigChartSetting, GetType(clsChartSetting))
                MainDetailNews = SerializeProvider.Load(MainConfig.LocalDetailNews, GetType(clsDetailNews))
            Catch ex As Exception
                AddErrorToLog("LoadUserSetting " & ex.Message)
            End Try
            ' The defaults are filled after the shared try, so a missing or unreadable file still
            ' leaves a usable, non-Nothing setting object.
            If MainColor Is Nothing Then
                MainColor = New clsColorSetting
            End If
            If MainFont Is Nothing Then
                MainFont = New clsFontSetting
            End If
            If MainChartSetting Is Nothing Then
                MainChartSetting = New clsChartSetting
            End If
            If MainDetailNews Is Nothing Then
                MainDetailNews = New clsDetailNews
            End If

            ' Unlike the four settings above, if this Load throws, the outer catch leaves
            ' MainGeneral as it was before, without a new default.
            Try
                MainGeneral = SerializeProvider.Load(MainConfig.LocalConfigGeneralFile, GetType(clsGeneralSetting))
                If MainGeneral Is Nothing Then
                    MainGeneral = New clsGeneralSetting
                Else
                    Dim bConvert As Boolean
                    ' Conversion is wanted when doConvert is "N" or cannot be read. A value of
                    ' Nothing compares equal to "" in VB, so it does not trigger conversion.
                    Try
                        If MainGeneral.doConvert = "N" Then
                            bConvert = True
                        End If
                    Catch excp As Exception
                        bConvert = True
                    End Try


                    Try
                        ' Rebuilds the general settings as a fresh clsGeneralSetting. Only the
                        ' fourteen values saved below are carried over; every other property takes
                        ' the new instance's default. doConvert is then set to "Y", so the rebuild
                        ' does not repeat when it later reads "Y".
                        If bConvert Then
                            Dim bFlash As String = MainGeneral.Flash
                            Dim bAutoComplete As String = MainGeneral.AutoComplete
                            Dim bDisplayVolume As String = MainGeneral.DisplayVolume
                            Dim bTooltip As String = MainGeneral.Tooltip
                            Dim bNewsBar As String = MainGeneral.NewsBar
                            Dim bBannerBar As String = MainGeneral.BannerBar
                            Dim bQuickBar As String = MainGeneral.QuickBar
                            Dim bStatusBar As String = MainGeneral.StatusBar
                            Dim bFullScreen As String = MainGeneral.FullScreen
                            Dim sNameFontNews As String = MainGeneral.FontNameNewsBarefin
                            Dim sSizeFontNews As String = CStr(MainGeneral.FontSizeNewsBareFin)
                            Dim bgColorNews As String = MainGeneral.BgColorNewsBareFin
                            Dim fontColorNews As String = MainGeneral.FontNewsColoreFin
                            Dim hotNewsColor As String = MainGeneral.HotNewsColorNewsBareFin

                            MainGeneral = New clsGeneralSetting

                            MainGeneral.Flash = bFlash
                            MainGeneral.AutoComplete = bAutoComplete
                            MainGeneral.DisplayVolume = bDisplayVolume
                            MainGeneral.Tooltip = bTooltip
                            MainGeneral.NewsBar = bNewsBar
                            MainGeneral.BannerBar = bBannerBar
                            MainGeneral.QuickBar = bQuickBar
                            MainGeneral.StatusBar = bStatusBar
                            MainGeneral.FullScreen = bFullScreen
                            MainGeneral.FontNameNewsBarefin = sNameFontNews
                            ' The font size goes through CStr and then CInt. An exception here is
                            ' swallowed after the new instance exists, leaving MainGeneral only
                            ' partly filled.
                            MainGeneral.FontSizeNewsBareFin = CInt(sSizeFontNews)
                            MainGeneral.HotNewsColorNewsBareFin = hotNewsColor
                            MainGeneral.FontNewsColoreFin = fontColorNews
                            MainGeneral.BgColorNewsBareFin = bgColorNews
                            MainGeneral.doConvert = "Y"

                        End If
                    Catch excp As Exception
                    End Try

                End If
            Catch ex As Exception

            Finally
            End Try

            ' TemplateList is replaced only when the template file yields an object. Otherwise it
            ' keeps its earlier value.
            If Not SerializeProvider.Load(MainConfig.LocalConfigTemplateFile, GetType(TemplateCollection)) Is Nothing Then
                TemplateList = SerializeProvider.Load(MainConfig.LocalConfigTemplateFile, GetType(TemplateCollection))
            End If
            LoadTemplateInfoDetail()
            LoadTemplateSetToPanel("")
            ' Runs after the two template loads because it reads and prunes dictTemplateInfoDetail
            ' and TemplateList.
            CheckTabTemplateIsExistTemplateAndRemove()

            ' Both alert forms are created before LoadAlert and LoadAlertPopup, which do their
            ' main work only on an existing form.
            frmAlert = New frmAlertSetting
            frmAlertPopupWindow = New frmAlertPopup
            LoadAlert()

            LoadAlertPopup()
            frmSetFontDialog = New frmFontSettingDialog
            LoadHotkeys()

        Catch ex As Exception
            AddErrorToLog("LoadUserSetting " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Drops tab templates that have no entry in dictTemplateInfoDetail, along with every key in
    ''' dictTempRemoveOldTemplates. They are removed from both the tab list and the detail
    ''' dictionary.
    ''' </summary>
    Private Sub CheckTabTemplateIsExistTemplateAndRemove()
        ' Used as a set, so a code listed twice or found by both scans is removed only once. Codes
        ' are collected first so the tab list is not changed while it is being enumerated.
        Dim dicTempRemovedTemplate As New Dictionary(Of String, String)
        Dim sTemplateCode As String = ""
        Try
            If Not dictTemplateInfoDetail Is Nothing Then
                If Not TemplateList Is Nothing AndAlso Not TemplateList.ListOfTabTemplate Is Nothing AndAlso TemplateList.ListOfTabTemplate.Count > 0 Then
                    For Each sTemplateCode In TemplateList.ListOfTabTemplate
                        If Not dictTemplateInfoDetail.ContainsKey(sTemplateCode) AndAlso Not dicTempRemovedTemplate.ContainsKey(sTemplateCode) Then
                            dicTempRemovedTemplate.Add(sTemplateCode, sTemplateCode)
                        End If
                    Next
                End If

                If Not dictTempRemoveOldTemplates Is Nothing AndAlso dictTempRemoveOldTemplates.Count > 0 Then
                    For Each sTemplateCode In dictTempRemoveOldTemplates.Keys
                        If Not dicTempRemovedTemplate.ContainsKey(sTemplateCode) Then
                            dicTempRemovedTemplate.Add(sTemplateCode, sTemplateCode)
                        End If
                    Next
                End If

                If dicTempRemovedTemplate.Count > 0 Then
                    For Each sRemovedTemplateCode As String In dicTempRemovedTemplate.Keys
                        If TemplateList.ListOfTabTemplate.Contains(sRemovedTemplateCode) Then
                            TemplateList.ListOfTabTemplate.Remove(sRemovedTemplateCode)
                        End If
                        If dictTemplateInfoDetail.ContainsKey(sRemovedTemplateCode) Then
                            dictTemplateInfoDetail.Remove(sRemovedTemplateCode)
                        End If
                    Next
                End If

            End If
            ' "@Market" is the fallback start template unless dictGroupConfig supplies
            ' TEXT_STARTUP_TEMPLATE.
            Dim sCurrentTemplate As String = "@Market"

            If Not dictGroupConfig Is Nothing AndAlso dictGroupConfig.ContainsKey("TEXT_STARTUP_TEMPLATE") Then
                sCurrentTemplate = dictGroupConfig("TEXT_STARTUP_TEMPLATE")
            End If

            ' Falls back only when the saved current template no longer exists and the fallback
            ' does. Otherwise a missing current template stays as it is.
            If Not TemplateList.currentTemplate Is Nothing AndAlso Not dictTemplateInfoDetail Is Nothing AndAlso Not dictTemplateInfoDetail.ContainsKey(TemplateList.currentTemplate) AndAlso dictTemplateInfoDetail.ContainsKey(sCurrentTemplate) Then
                TemplateList.currentTemplate = sCurrentTemplate
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Fills the alert form's condition lists from the alert file. When the path is empty or Dir
    ''' finds no such file, it uses new empty collections instead. It then decides whether the popup
    ''' lives in the MDI panel or floats on its own.
    ''' </summary>
    Private Sub LoadAlert()
        Try

            If Not frmAlert Is Nothing Then
                If Not MainConfig.LocalConfigAlertFile = "" AndAlso Not Dir(MainConfig.LocalConfigAlertFile, FileAttribute.Normal) = "" Then
                    frmAlert.wcAlertSetting._ConditionList = SerializeProvider.Load(MainConfig.LocalConfigAlertFile, GetType(ConditionCollection))
                    frmAlert.wcAlertSetting._SaveConditionList = SerializeProvider.Load(MainConfig.LocalConfigAlertFile, GetType(ConditionCollection))
                Else
                    frmAlert.wcAlertSetting._ConditionList = New ConditionCollection
                    frmAlert.wcAlertSetting._SaveConditionList = New ConditionCollection
                End If
                ' Guarantees that _SaveConditionList and its SaveConditions are non-Nothing. The
                ' line after the check reads both, so this must come first.
                If Not frmAlert Is Nothing Then
                    If Not frmAlert.wcAlertSetting Is Nothing Then
                        If frmAlert.wcAlertSetting._SaveConditionList Is Nothing Then
                            frmAlert.wcAlertSetting._SaveConditionList = New ConditionCollection
                        End If
                        If frmAlert.wcAlertSetting._SaveConditionList.SaveConditions Is Nothing Then
                            frmAlert.wcAlertSetting._SaveConditionList.SaveConditions = New List(Of TorneRel.Windows.Forms.AlertSettings.Condition)
                        End If
                    End If
                End If
                ' Conditions is set from the saved list before FilePath and RefreshList, so the
                ' list refreshes with the loaded conditions.
                frmAlert.wcAlertSetting._ConditionList.Conditions = frmAlert.wcAlertSetting._SaveConditionList.SaveConditions

                frmAlert.wcAlertSetting.FilePath = MainConfig.LocalConfigAlertFile
                frmAlert.wcAlertSetting.RefreshList()
            End If

            ' For the Panel style, the popup form is made non-top-level and then added to PanelMdi
            ' on the UI thread. WinForms does not allow a top-level form to be added as a child
            ' control, so this order is required.
            If frmAlert.wcAlertSetting._ConditionList.AlertPopUpStyle = PopupStyle.Panel Then
                If Not frmAlertPopupWindow Is Nothing Then
                    frmAlertPopupWindow.TopLevel = False
                    frmAlertPopupWindow.pnlRef = PanelMdi
                End If
                If Me.InvokeRequired Then
                    Me.Invoke(New AddFrmAlertPopupHandler(AddressOf AddFrmAlertPopupProcess))
                Else
                    AddFrmAlertPopupProcess()
                End If
            Else
                ' Any other style leaves the popup as its own top-level window.
                If Not frmAlertPopupWindow Is Nothing Then
                    frmAlertPopupWindow.TopLevel = True
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Called directly or through Invoke from LoadAlert, so the control is always added on the
    ''' form's thread.
    ''' </summary>
    Private Sub AddFrmAlertPopupProcess()
        Try
            PanelMdi.Controls.Add(frmAlertPopupWindow)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Applies the saved popup size. It is called directly or through Invoke by LoadAlertPopup.
    ''' </summary>
    Private Sub SetAlertPopupSizeProcess()
        Try
            frmAlertPopupWindow.Width = CInt(frmAlertPopupWindow.wcPopup.oAlertPopupSize.ControlWidth)
            frmAlertPopupWindow.Height = CInt(frmAlertPopupWindow.wcPopup.oAlertPopupSize.ControlHeight)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Loads the saved popup size from the popup file, or uses a new AlertPopupSize when the path
    ''' is empty or the file is missing. FilePath is set either way.
    ''' </summary>
    Private Sub LoadAlertPopup()
        Try
            If Not frmAlertPopupWindow Is Nothing Then

                If Not MainConfig.LocalConfigAlertPopupFile = "" AndAlso Not Dir(MainConfig.LocalConfigAlertPopupFile, FileAttribute.Normal) = "" Then
                    frmAlertPopupWindow.wcPopup.oAlertPopupSize = SerializeProvider.Load(MainConfig.LocalConfigAlertPopupFile, GetType(AlertPopupSize))

                Else
                    frmAlertPopupWindow.wcPopup.oAlertPopupSize = New AlertPopupSize
                End If

                frmAlertPopupWindow.FilePath = MainConfig.LocalConfigAlertPopupFile

                ' The form is resized if either dimension is positive, and both dimensions are
                ' then applied. A saved width of 0 with a height of 200 therefore sets the width
                ' to 0.
                If (frmAlertPopupWindow.wcPopup.oAlertPopupSize.ControlWidth > 0 OrElse frmAlertPopupWindow.wcPopup.oAlertPopupSize.ControlHeight > 0) Then
                    If Me.InvokeRequired Then
                        Me.Invoke(New SetAlertPopupSizeHandler(AddressOf SetAlertPopupSizeProcess))
                    Else
                        SetAlertPopupSizeProcess()
                    End If
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub LoadHotkeys()
        Try
            ' An empty start template name is filled first from MainConfig.StartUpTemplate and,
            ' failing that, from the resource default. A name that was already saved is kept.
            If TemplateList.StartTemplate.NameTemplate = "" Then
                If Not MainConfig.StartUpTemplate = "" Then
                    TemplateList.StartTemplate.NameTemplate = MainConfig.StartUpTemplate
                Else
                    TemplateList.StartTemplate.NameTemplate = resStartup.TEMPLATE
                End If
            End If
            ' The report hot keys, when the template file kept none: the Hotkeys List's own key
            ' (1, F1), which the templates' keys never take (CheckingHotkey, InitialHotKeyList).
            If TemplateList.HotKeysReport Is Nothing Then TemplateList.HotKeysReport = New List(Of HotKey) From {New HotKey With {.NameTemplate = CStr(CInt(FeatureType.FormHotkeyList)), .cb = 1}}

        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


End Class
