' Applies asynchronous web service replies to the portal's main window and its shared data. Quick
' bar replies become menu objects and buttons. The news option string is filtered by permission
' and stored in MainVar.NewsOption. Temp-value data is parsed on a BackgroundWorker, whose
' completion either finishes startup or refreshes the open windows. Loading-panel calls may come
' from any thread, and ClearListSymbols empties the symbol collections so they can be filled
' again.
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Threading
Imports System.IO.Path
Imports System.IO.File
Imports System.Xml.Serialization
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Drawing.Color
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports System.Reflection

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region "Controls"
#End Region

#Region "QuickBar"

#Region "Private Variable"

#End Region

#Region "Private Method"
    ''' <summary>
    ''' Each '|'-separated segment of the reply describes one quick bar entry. The whole segment
    ''' text is both the key in dictQuickBar and the tag of the new button, and its second ';'
    ''' field, decoded, is the button caption. For example, 'a;b;c|d;e' gives two entries, captioned
    ''' Decode("b") and Decode("e").
    ''' </summary>
    Private Sub ws_quickbar_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws_quickbar.ReturnValueCompleted

        Dim strResult As String = ""
        Dim arrDataALL() As String = Nothing
        Try
            strResult = CType(e.Result, String)

            Dim arrContent() As String = Nothing

            ' An empty reply, or one containing 'exception' in any letter case, is taken as a
            ' server failure, and no entry is built.
            If Trim(strResult) <> "" AndAlso InStr(strResult.ToLower, "exception") <= 0 Then
                arrDataALL = strResult.Split("|")
                For index As Single = 0 To arrDataALL.Length - 1
                    ' Blank segments, such as the one after a trailing '|', are skipped without
                    ' creating a menu.
                    If Trim(arrDataALL(index)) <> "" Then
                        arrContent = arrDataALL(index).Split(";")

                        If arrContent IsNot Nothing Then
                            Dim objMyMenu As New clsQuickBarMenu
                            objMyMenu.CreateQuickBar(Me, arrDataALL(index))
                            ' AddHandler dereferences ButtonClose and PinQuickBar, so
                            ' CreateQuickBar must have set both.
                            AddHandler objMyMenu.ButtonClose.Click, AddressOf ButtonClose_Click
                            AddHandler objMyMenu.PinQuickBar.Click, AddressOf PinQuickBar_Click
                            ' Dictionary.Add throws when the same segment text is already a key. A
                            ' segment without a second ';' field throws at the Decode call below.
                            ' Either throw goes to the Catch, which logs it, and the later
                            ' segments are not built.
                            dictQuickBar.Add(arrDataALL(index), objMyMenu)
                            QuickBarMenu.AddNewButton(mdlFunctions.Decode(arrContent(1)), Nothing, arrDataALL(index))
                        End If
                    End If
                    arrContent = Nothing
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally

            ' Refresh runs in Finally, so buttons added before any failure are still painted.
            QuickBarMenu.Refresh()
        End Try
    End Sub
#End Region

#End Region

#Region "Template Present"

#Region "Private Variable"

#End Region

#Region "Public Method"
    Public Sub LoadTemplate(ByVal TemplateName As String)
        Try
            ' An empty name is ignored, and the take-over work is not triggered.
            If TemplateName = "" Then
                Exit Sub
            End If
            ' The flag is cleared before the timer starts and CheckStampSession runs, so this work
            ' happens once each time doTakeOver is set. The template still loads afterwards.
            If doTakeOver Then
                doTakeOver = False
                TimerTakeOver2015.Enabled = True
                TimerTakeOver2015.Start()
                CheckStampSession()
            End If
            TemplateList.LoadTemplate(TemplateName)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
#End Region

#Region "Dialog Loading"
    Public Delegate Sub DialogLoadingHandler()
    ''' <summary>
    ''' Safe to call from a non-UI thread. Invoke is synchronous, so the caller waits until the
    ''' panel is shown. The hide method below follows the same pattern.
    ''' </summary>
    Public Sub ShowfrmDialogLoading()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New DialogLoadingHandler(AddressOf ShowfrmDialogLoadingProcess))
            Else
                ShowfrmDialogLoadingProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Delegate Sub HideDialogLoadingHandler()
    Public Sub HidefrmDialogLoading()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New HideDialogLoadingHandler(AddressOf HidefrmDialogLoadingProcess))
            Else
                HidefrmDialogLoadingProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Private Method"

#Region "HideDialogLoading"
    Private Sub HidefrmDialogLoadingProcess()
        PanelLoading.Visible = False
    End Sub
#End Region
#Region "ShowDialogLoading"
    Private Sub ShowfrmDialogLoadingProcess()
        PanelLoading.Visible = True
        ' BringToFront keeps the panel above the other child controls. Refresh paints it at once
        ' rather than waiting for a paint message, so it appears even if the UI thread stays busy
        ' afterwards.
        PanelLoading.BringToFront()
        PanelLoading.Refresh()
    End Sub
#End Region

#End Region

#End Region

#Region "News Bar"
#Region "Private Method"
    Private Sub LoadNewsBar()
        Try
            With Me
                ' The news detail control is hosted only when NewsDetail is permitted and both
                ' formNewBareFin and its wcNewBareFin exist. Only the wcNewBareFin control is
                ' added to PanelNewsDetail, after the form is made non-top-level and borderless.
                If dictPermission.ContainsKey(FeatureType.NewsDetail) Then
                    Dim SizeNewsBar As Integer = 10
                    If formNewBareFin IsNot Nothing AndAlso formNewBareFin.wcNewBareFin IsNot Nothing Then
                        formNewBareFin.TopLevel = False
                        formNewBareFin.FormBorderStyle = FormBorderStyle.None
                        PanelNewsDetail.Controls.Add(formNewBareFin.wcNewBareFin)
                    End If
                End If

            End With

            'add trade line order 
            If Not SupportBCS Then
                Dim SupportBCS As Boolean = dictPermission.ContainsKey(FeatureType.TradeLineOrder)
            End If
            ' The news controls stay enabled if the split container's second panel is showing or
            ' NewsDetail is permitted. Otherwise the menu item is also unchecked, so it does not
            ' show the bar as on.
            If SplitContainer1.Panel2Collapsed = False OrElse dictPermission.ContainsKey(FeatureType.NewsDetail) Then
                ToolStripButtonNews.Enabled = True
                NewsBarToolStripMenuItem.Enabled = True
            Else
                NewsBarToolStripMenuItem.Enabled = False
                NewsBarToolStripMenuItem.Checked = False
                ToolStripButtonNews.Enabled = False
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "InitializeNewsOption"
    Private Sub InitialNewsOption(ByVal strRet As String)
        Try
            ' strRet is read as 'priority|fromDate|keywords'. A blank reply, or one containing
            ' 'error' in any case, leaves MainVar.NewsOption unchanged. Without the
            ' SupportTfexOnly permission the string is stored as received; with it, the keyword
            ' part is rebuilt first.
            If strRet.Trim <> "" AndAlso InStr(strRet.ToLower, "error", CompareMethod.Text) <= 0 Then
                If dictPermission.ContainsKey(FeatureType.SupportTfexOnly) Then

                    Dim arrllNewsCategory As String()
                    Dim dictInvestigateCategory As Dictionary(Of String, String) = Nothing
                    Dim objPermission = dictPermission(FeatureType.SupportTfexOnly)
                    ' Collects the decoded comma-separated values of NEWS_CATEGORY_TFEX_ONLY into
                    ' a set without duplicates. If no non-empty parameter of that name exists, the
                    ' set stays Nothing, which later means no category filtering.
                    For Each parameter In objPermission.ParamList
                        Select Case parameter.Name.ToUpper
                            Case "NEWS_CATEGORY_TFEX_ONLY"
                                Dim strParam As String = Decode(parameter.Value)
                                If strParam <> "" Then
                                    arrllNewsCategory = Split(strParam, ",")
                                    For Each strCategory In arrllNewsCategory
                                        If dictInvestigateCategory Is Nothing Then dictInvestigateCategory = New Dictionary(Of String, String)
                                        If Not dictInvestigateCategory.ContainsKey(strCategory) Then dictInvestigateCategory.Add(strCategory, strCategory)
                                    Next
                                End If
                        End Select
                    Next


                    Dim arrInitialMain() As String = Nothing
                    Dim arrInitialCompany() As String = Nothing
                    arrInitialMain = Split(strRet, "|")
                    Dim strPriority As String = ""
                    Dim strFromDate = ""
                    Dim strCutDate() As String = Nothing
                    Dim strKeywordRemove As String = ""
                    ' With fewer than three fields, priority, date and keywords all stay empty,
                    ' and the stored string becomes '||category#'.
                    If arrInitialMain IsNot Nothing AndAlso arrInitialMain.Length >= 3 Then
                        strPriority = arrInitialMain(0).Trim
                        strFromDate = arrInitialMain(1).Trim
                        If dictInvestigateCategory Is Nothing Then ' don't want to filter TFEX Only
                            strKeywordRemove = arrInitialMain(2).Trim
                        Else
                            ' Keywords are '#'-separated entries of at least three ';' fields. An
                            ' entry is kept only when its first field, wrapped in single quotes,
                            ' is in the category set, so the parameter values must carry the
                            ' quotes. For example, categories "'A','B'" and keywords 'A;x;y#C;p;q'
                            ' keep 'A;x;y#'.
                            Dim arrKeyword As String() = Split(arrInitialMain(2).Trim, "#")

                            For i As Integer = 0 To UBound(arrKeyword)
                                arrInitialCompany = Split(arrKeyword(i).Trim, ";")
                                If arrInitialCompany.Length >= 3 AndAlso dictInvestigateCategory.ContainsKey("'" & arrInitialCompany(0) & "'") Then
                                    ' Only the first three fields are copied, so any extra fields
                                    ' of a kept entry are dropped.
                                    strKeywordRemove &= arrInitialCompany(0) & ";" & arrInitialCompany(1) & ";" & arrInitialCompany(2) & "#"
                                End If
                            Next
                            ' The trailing '#' is removed, so the example above ends as 'A;x;y'.
                            ' If no entry matched, the keyword part stays empty.
                            If strKeywordRemove <> "" Then strKeywordRemove = strKeywordRemove.Substring(0, strKeywordRemove.Length - 1)
                        End If
                    End If

                    Dim strQueryFilterByTFEX As String = ""
                    ' The literal 'category#' is placed before the kept keywords. For example,
                    ' priority P and date D give 'P|D|category#A;x;y'.
                    strRet = strPriority & "|" & strFromDate & "|category" & "#" & strKeywordRemove
                End If
                MainVar.NewsOption = strRet
            End If

        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#End Region
#End Region

#Region "Web Service"
#Region "Read News Option"
    Private WithEvents wsNewsoption As TorneRel.Libraries.WebService.wsRef.Service
    Private Sub wsNewsoption_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
        Dim strSt As String = ""
        Try
            ' When CheckCompressMode returns a non-empty value, the reply is decompressed with
            ' strGetNewsOptionKeyAuth before parsing.
            If CheckCompressMode() = "" Then
                strSt = CType(e.Result, String)
            Else
                strSt = UnCompressData(CType(e.Result, String), strGetNewsOptionKeyAuth)
            End If

            InitialNewsOption(strSt)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs whether parsing succeeded or failed. The service is disposed and its field
            ' cleared, and doGetSymbol is set to True in every case.
            wsNewsoption.Dispose()
            wsNewsoption = Nothing
            doGetSymbol = True

        End Try

    End Sub
#End Region

#End Region

#Region "Temp Value"

#Region "WS Variable"


    Private WithEvents wsTempValue As TorneRel.Libraries.WebService.wsRef.Service
#End Region

#Region "Private Method"
    Private Sub wsTempValue_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsTempValue.ReturnValueCompleted

        Dim strResult As String = ""

        Try
            ' Decompresses the same way as the news option reply, but with
            ' strGetInitialDataKeyAuth.
            If CheckCompressMode() = "" Then
                strResult = CType(e.Result, String)
            Else
                strResult = UnCompressData(CType(e.Result, String), strGetInitialDataKeyAuth)
            End If

            If strResult <> "" Then

                ' The worker is created on first use and reused afterwards. If it is still busy,
                ' RunWorkerAsync throws InvalidOperationException, which the Catch logs, and that
                ' reply is not applied.
                If bgWorkerSetTempdata Is Nothing Then bgWorkerSetTempdata = New BackgroundWorker
                bgWorkerSetTempdata.RunWorkerAsync(strResult)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#End Region

#Region "BackGroundWorker"
    Private WithEvents bgWorkerSetTempdata As BackgroundWorker
    Private Sub bgWorkerSetTempdata_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerSetTempdata.DoWork

        Try
            ' DoWork runs on a pool thread, so InitialTempData is marshalled to the UI thread.
            ' Invoke blocks until it finishes, and only then does LoadSpeacilesHotkey run on the
            ' worker thread.
            Me.Invoke(New InitialTempDataHandler(AddressOf InitialTempData), e.Argument)
            LoadSpeacilesHotkey()
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgWorkerSetTempdata_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkerSetTempdata.RunWorkerCompleted
        Try

            ' Until doEndProcessStartUp is set, completion finishes startup by building the
            ' sector, industry and TFEX index menus from the new data. After that, each template
            ' window with a form runs BackGroundProcess, and the refresh is logged with the server
            ' time.
            If doEndProcessStartUp = False Then
                CreateMenuPriceAndBetaViewBySector()
                CreateMenuSmartRankingByIndustry()
                CreateMenuIndexBoardTFEX()
                LoadingComponentSuccess()
            Else
                With Me
                    For Each Template In TemplateList.Templates
                        For Each win In Template.Windows
                            If win.Form IsNot Nothing Then
                                win.Form.BackGroundProcess()
                            End If
                        Next
                    Next
                End With
                AddErrorToLog("Auto Get Symbol " & MainConfig.DateTimeServer)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            ' wsTempValue is disposed and cleared only when this completion step fails.
            wsTempValue.Dispose()
            wsTempValue = Nothing
        End Try
    End Sub

#End Region

#Region "RestStart"
    Private Sub ClearListSymbols()

        ' Each collection gets a new empty instance rather than being cleared, so any code still
        ' holding an old reference keeps the old contents.
        arrSign = New List(Of String)
        arrRightBenefit = New List(Of String)
        m_SET = New clsSET
        m_MAI = New clsMAI
        m_TFEX = New clsTFEX
        m_FOREIGN = New clsFOREIGN

        strListMarket_Symbol = New List(Of String)
        strListSETHD = New List(Of String)
        strListsSET = New List(Of String)
        strListSETCLMV = New List(Of String)
        strListSETTHSI = New List(Of String)
        strListSET50FF = New List(Of String)
        strListSET100FF = New List(Of String)
        strListSETWB = New List(Of String)

        arrListOfSymbolDR = New List(Of String)
        arrListOfSymbolDRx = New List(Of String)
        arrListOfSymbolW = New List(Of String)
        arrListOfSymbolETF = New List(Of String)
        arrListOfSymbolLIETF = New List(Of String)
        arrListOfSymbol1R_InverseETFs = New List(Of String)
        arrListOfSymbol2L_LeveragedETFs = New List(Of String)
        arrListOfSymbol2R_LeveragedInverseETFs = New List(Of String)

        arrSymbolListSetOnly = New List(Of String)
        arrSymbolListSet = New List(Of String)
        arrSymbolListSector = New List(Of String)
        arrSymbolListIndustry = New List(Of String)
        arrSymbolListIndustryMAI = New List(Of String)
        arrSymbolListForeign = New List(Of String)
        arrSymbolListTfex = New List(Of String)
        arrListMaiSymbol = New List(Of String)

        arrListWarrantSymbol = New List(Of String)
        arrListCoverWarrantSymbol = New List(Of String)
        arrListSet50Symbol = New List(Of String)
        arrListSet100Symbol = New List(Of String)
        arrListTfexFutureSymbol = New List(Of String)
        arrListTfexOptionSymbol = New List(Of String)
        arrListTfexTradingSymbol = New List(Of String)
        arrListTfexOptionQuoteSymbol = New List(Of String)
        arrListTfexContinuousSymbol = New List(Of String)
        arrListSETVISymbol = New List(Of String)
        arrListTFEXCombinationSeries = New List(Of String)
        arrListTfexOptionQuoteSymbol = New List(Of String)
        arrListTfexSingle = New List(Of String)

        '---------------dictionary-----------------

        dicIndustry = New Dictionary(Of String, clsIndustry)
        dicIndustryMAI = New Dictionary(Of String, clsIndustry)
        dicSector = New Dictionary(Of String, clsSector)
        dicSET = New Dictionary(Of String, clsSymbol)
        dicListedIR = New Dictionary(Of String, clsSymbol)
        dicSecnumSET = New Dictionary(Of String, clsSymbol)

        dicTFEXALL = New Dictionary(Of String, clsSymbolTFEX)
        dicTFEXTRADING = New Dictionary(Of String, clsSymbolTFEXTrading)
        dictTFEXCombinationSeries = New Dictionary(Of String, clsTFEXCombinationSeries)

        DicSymbols = New Dictionary(Of String, List(Of String))

        dicGroupTFEX = New Dictionary(Of String, List(Of String))
        dicIndustry = New Dictionary(Of String, clsIndustry)
        dicSector = New Dictionary(Of String, clsSector)
        dicSET = New Dictionary(Of String, clsSymbol)
        dicSecnumSET = New Dictionary(Of String, clsSymbol)
        dicTFEXALL = New Dictionary(Of String, clsSymbolTFEX)
        dicTFEXTRADING = New Dictionary(Of String, clsSymbolTFEXTrading)
        dictTFEXCombinationSeries = New Dictionary(Of String, clsTFEXCombinationSeries)
        dictShareType = New Dictionary(Of String, String)
        dictShareTypeIsWarrant = New List(Of String)
        dictShareTypeSymbol = New Dictionary(Of String, List(Of String))
        arrSymbolListSetUnderlying = New List(Of String)
        dictSymbolFund = New Dictionary(Of String, TorneRel.Windows.Forms.StockChart.SymbolFundItem)
        arrSymbolListSetMaiExcludeDW = New List(Of String)
        arrSymbolListFund = New List(Of String)
        m_Fund = New List(Of TorneRel.Windows.Forms.StockChart.SymbolFundItem)
        ' Prefix and category strings reset to empty so values from the previous data set do not
        ' carry over.
        SupportSymbolPrefixSector = ""
        SupportSymbolPrefixForeignIndex = ""
        strDefaultFundSymbol = ""
        NewsForeignIndexCategoryId = ""
        ' Unlike the collections above, the fund dictionaries are cleared in place, so they must
        ' already exist when this runs.
        dictFundBroker.Clear()
        dictFundCategory.Clear()
        dictFundCategoryByAsset.Clear()
        dictFundTaxAllowance.Clear()
        dictFundSymbolOthers.Clear()
    End Sub
#End Region
End Class
