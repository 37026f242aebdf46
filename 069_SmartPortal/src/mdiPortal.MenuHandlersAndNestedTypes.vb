' Turns main-form menu choices into client windows by calling CreateClientForm with the active
' template, a FeatureType and fixed numeric arguments. Menu items that need a symbol list also
' pass a "name#symbols" string. It also routes the banner browser's link clicks to
' DetectOpenLinkUrl and its error reports to the error log. Most handlers catch any exception and
' pass the type, method, message and line number to AddErrorToLog, so the failure does not leave
' the UI event. The rest of the class holds small private parameter and result classes, delegate
' signatures and enums used elsewhere in mdiPortal.
Imports TorneRel.Windows.Forms.StockChart

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The three board handlers here call CreateClientForm without a Try/Catch, so an exception
    ''' from it reaches the WinForms event dispatch. The ETF board handlers below log it instead.
    ''' Apart from that, the three differ only in the FeatureType.
    ''' </summary>
    Private Sub ValueToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles ValueToolStripMenuItem.Click
        'Create Client Form
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveDRBoardValue, 5, 5, 80, 50, False, "", False)
    End Sub

    Private Sub GainerToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles GainerToolStripMenuItem.Click
        'Create Client Form
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveDRBoardGainer, 5, 5, 80, 50, False, "", False)
    End Sub

    Private Sub LoserToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles LoserToolStripMenuItem.Click
        'Create Client Form
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveDRBoardLoser, 5, 5, 80, 50, False, "", False)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Re-runs SetWebBrowserProperties on every resize so the browser layout follows the panel. A
    ''' throw inside a resize event would surface during layout, so it is logged instead.
    ''' </summary>
    Private Sub PanelMdi_Resize(sender As Object, e As EventArgs)
        Try
            Call SetWebBrowserProperties()
        Catch ex As Exception
            ' The log line reads "<declaring type's full name>, <method signature> : <message>,
            ' <line>". The signature comes from MethodBase.ToString, for example "Void
            ' PanelMdi_Resize(System.Object, System.EventArgs)".
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only strUrl is forwarded. IsActionNewWindow and IsActionHideTopMenu are ignored, so
    ''' DetectOpenLinkUrl decides from the URL alone how the link opens.
    ''' </summary>
    Private Sub oWebBrowserNew_ClickOpenLinkNewWindow(strUrl As String, IsActionNewWindow As Boolean, IsActionHideTopMenu As Boolean) Handles oWebBrowserBannerNew.ClickOpenLinkNewWindow
        Try
            DetectOpenLinkUrl(strUrl)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The banner control reports its own failures through this event, and they are logged as
    ''' "SubName : ErrorMsg" with no line number attached.
    ''' </summary>
    Private Sub oWebBrowserNew_SendErrorMsg(SubName As String, ErrorMsg As String) Handles oWebBrowserBannerNew.SendErrorMsg
        Try
            AddErrorToLog(SubName & " : " & ErrorMsg)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The extra argument is the list name, then "#", then the symbols, encoded as the board
    ''' decodes them, joined by ";". An empty symbol list gives "2L#". A name holding "#" or a
    ''' symbol holding ";" makes the two parts impossible to tell apart.
    ''' </summary>
    Public Sub LeverageETFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LeverageETFToolStripMenuItem.Click
        ' The name and symbol array are read when the menu is clicked, so the window opens with
        ' whatever arrListOfSymbol2L_LeveragedETFs holds at that moment. The 72, 70 arguments
        ' differ from the 80, 50 used by the board windows.
        Try
            'Create Client Form
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceNormal, 5, 5, 72, 70, False, str2L_ETFName & "#" & EncodeSymbols(arrListOfSymbol2L_LeveragedETFs), False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same "name#encoded;symbols" argument as the leveraged handler, from str1R_ETFName
    ''' and arrListOfSymbol1R_InverseETFs. The same limits on "#" in the name and ";" in symbols
    ''' apply.
    ''' </summary>
    Public Sub InverseETFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InverseETFToolStripMenuItem.Click
        Try
            'Create Client Form
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceNormal, 5, 5, 72, 70, False, str1R_ETFName & "#" & EncodeSymbols(arrListOfSymbol1R_InverseETFs), False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the two handlers above, using str2R_ETFName and
    ''' arrListOfSymbol2R_LeveragedInverseETFs. An empty array yields the name followed by "#" and
    ''' nothing else.
    ''' </summary>
    Public Sub LeveragedInverseETFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LeveragedInverseETFToolStripMenuItem.Click
        Try
            'Create Client Form
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceNormal, 5, 5, 72, 70, False, str2R_ETFName & "#" & EncodeSymbols(arrListOfSymbol2R_LeveragedInverseETFs), False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The four ETF board handlers mirror the DR board ones: same 5, 5, 80, 50 arguments, an empty
    ''' extra string and a trailing False. They differ in the FeatureType and in catching errors.
    ''' </summary>
    Private Sub VolumeToolStripMenuItem1_Click_1(sender As Object, e As EventArgs) Handles VolumeToolStripMenuItem1.Click
        Try
            'Create Client Form
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveETFBoardVolume, 5, 5, 80, 50, False, "", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ValueToolStripMenuItem1_Click_1(sender As Object, e As EventArgs) Handles ValueToolStripMenuItem1.Click
        Try
            'Create Client Form
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveETFBoardValue, 5, 5, 80, 50, False, "", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub GainerToolStripMenuItem1_Click_1(sender As Object, e As EventArgs) Handles GainerToolStripMenuItem1.Click
        Try
            'Create Client Form
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveETFBoardGainer, 5, 5, 80, 50, False, "", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub LoserToolStripMenuItem1_Click_1(sender As Object, e As EventArgs) Handles LoserToolStripMenuItem1.Click
        Try
            'Create Client Form
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveETFBoardLoser, 5, 5, 80, 50, False, "", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Fund info opens with 70, 80 instead of the board values and needs no extra argument.
    ''' </summary>
    Private Sub FundInfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FundInfoToolStripMenuItem.Click
        Try
            'Create Client Form
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.FundInfo, 5, 5, 70, 80, False, "", False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub DisclaimerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisclaimerToolStripMenuItem.Click
        Try
            ' A form shown with ShowDialog is hidden, not disposed, when it closes. Using disposes
            ' it once ShowDialog returns, so each click builds a fresh dialog.
            Using oFrmDisclaimer As New frmDisclaimerF

                oFrmDisclaimer.ShowDialog()
            End Using
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The message is shown as a modal exclamation box. Its title is a fixed prefix, the running
    ''' Application.ProductVersion and a warning suffix, so the version shown always matches the
    ''' executing build.
    ''' </summary>
    Private Sub oWebBrowserMainConfigNew_SendInformaionMsg(Msg As String)
        Try
            MsgBox(Msg, MsgBoxStyle.Exclamation, "Nordwell Stock PickUp " & System.Windows.Forms.Application.ProductVersion & " : Warning!!!")
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Carries the text to write plus the target path and file name as one object. This lets the
    ''' single-argument WriteLogActivityHandler delegate pass all three.
    ''' </summary>
    Private Class WriteLogFileItem
        Public data As String = ""
        Public path As String = ""
        Public name As String = ""
    End Class

    ''' <summary>
    ''' type starts as FileInfoItemType.file (0), so an item is treated as a file unless folder is
    ''' set explicitly.
    ''' </summary>
    Private Class FileInfoItem
        Public type As FileInfoItemType = FileInfoItemType.file
        Public path As String = ""
    End Class

    ''' <summary>
    ''' clear_flag defaults to False, so a copy request leaves the destination's contents alone
    ''' unless the caller sets it.
    ''' </summary>
    Private Class CopyFolderItem
        Public source As String = ""
        Public destination As String = ""
        Public clear_flag As Boolean = False
    End Class

    ''' <summary>
    ''' data stays Nothing until a result is filled in, so callers must check status, or data for
    ''' Nothing, before reading bCustomizable or dTemplate.
    ''' </summary>
    Private Class ResultGetTemplateDataByName
        Public msg As String = ""
        Public data As ResultGetTemplateDataByNameItem = Nothing
        Public status As Boolean = False
        Public timestamp As String = ""
    End Class

    Private Class ResultGetTemplateDataByNameItem
        Public bCustomizable As Boolean = False
        Public dTemplate As String = ""
        ''' <summary>
        ''' Type has no initializer, so a new item holds the enum's zero value until set.
        ''' </summary>
        Public Type As enumTemplateTypeId
    End Class

    ''' <summary>
    ''' version is filled from Application.ProductVersion when the object is created, so each
    ''' request carries the running build's version without the caller setting it.
    ''' </summary>
    Private Class ParamGetTemplateDataInfoByName
        Public template_name As String = ""
        Public type As Integer = 0
        Public user_id As String = ""
        Public package As String = ""
        Public version As String = System.Windows.Forms.Application.ProductVersion
    End Class

    ''' <summary>
    ''' script_list is created per instance, so callers can Add to it at once. Its items are
    ''' TradeScriptItem, not the SaveTradeSciptParam_item class declared next.
    ''' </summary>
    Private Class SaveTradeSciptParam
        Public user_id As String = ""
        Public script_list As New List(Of TradeScriptItem)
    End Class

    Private Class SaveTradeSciptParam_item
        Public name As String = ""
        Public new_name As String = ""
        Public value As String = ""
        Public description As String = ""
    End Class

    Private Class DeleteChartCriteriaParam
        Public user_id As String = ""
        Public name As String = ""
    End Class

    Private Class SaveChartCriteriaParam
        Public user_id As String = ""
        Public name As String = ""
        Public value As String = ""
    End Class

    ''' <summary>
    ''' Pairs a URL with an add_event flag. The only constructor takes both values, so there is no
    ''' parameterless New and every instance is built with both set.
    ''' </summary>
    Private Class clsTimerTagItem
        Public url As String = ""
        Public add_event As Boolean = False

        Public Sub New(_url As String, _add_event As Boolean)
            url = _url
            add_event = _add_event
        End Sub
    End Class

    ''' <summary>
    ''' subscribe_id and day_remaining default to 0 and checked to False, so any field a caller does
    ''' not set is sent as zero or false.
    ''' </summary>
    Private Class SetCheckNotRemindAgainParam
        Public user_id As String = ""
        Public subscribe_id As Integer = 0
        Public day_remaining As Integer = 0
        Public temp_value As String = ""
        Public checked As Boolean = False
    End Class

    Private Class GetChartCriteriaParam
        Public user_id As String = ""
    End Class

    ''' <summary>
    ''' Both timestamps are set to the creation time in "yyyy-MM-dd HH:mm:ss" (24-hour) form. Until
    ''' overwritten they are equal, and a duration computed from them is 0.
    ''' </summary>
    Private Class GetChartCriteriaResult
        Public data As DataTable = Nothing
        Public status As Boolean = False
        Public start_timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Public end_timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Public msg As String = ""
    End Class

    Private Class GetConfigDataFromWebServiceParam
        Public user_id As String = ""
        Public broker_id As String = ""
    End Class

    ''' <summary>
    ''' Unlike GetChartCriteriaResult, the timestamps start empty and data starts as Nothing. Both
    ''' timestamps must be filled before duration is read.
    ''' </summary>
    Private Class GetConfigDataFromWebServiceResult
        Public msg As String = ""
        Public status As Boolean = False
        Public data As List(Of ConfigDataItem) = Nothing
        Public start_timestamp As String = ""
        Public end_timestamp As String = ""

        ''' <summary>
        ''' CDate parses both strings with the current culture, and the difference is returned as a
        ''' string of total milliseconds. For example, end 1.5 seconds after start gives "1500", and
        ''' end before start gives a negative number. An empty or unparsable timestamp makes CDate
        ''' throw InvalidCastException, including the initial "" values.
        ''' </summary>
        Public ReadOnly Property duration As String
            Get
                Dim tsDuration As TimeSpan = Nothing
                ' With second-resolution strings such as "HH:mm:ss", the result is always a whole
                ' number of seconds expressed in milliseconds.
                tsDuration = CDate(end_timestamp) - CDate(start_timestamp)
                Return CStr(tsDuration.TotalMilliseconds)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A method can be bound to one of these nested delegate types only if its parameter list
    ''' matches exactly. Changing a signature here means changing every method bound to it.
    ''' </summary>
    Private Delegate Sub AddChartComboBoxHandler(strName As String)
    Public Delegate Sub AddFrmAlertPopupHandler()
    Private Delegate Sub AddNewLinkProcessHandler(strTempName As String, strHotKeyId As Integer, oParentPanel As System.Windows.Forms.Panel)
    Private Delegate Sub ApplyTemplateButtonsToPanelHandler(oButtons As List(Of Button), oPanel As System.Windows.Forms.Panel)

    ''' <summary>
    ''' As a Structure, BrokerMsg is copied on assignment and when passed ByVal, so editing a copy
    ''' does not change the original. Its strings start as Nothing.
    ''' </summary>
    Public Structure BrokerMsg
        Public NewId As String
        Public ServiceSymbol As String
        Public Title As String
    End Structure

    ''' <summary>
    ''' The Integer values are the numeric codes the Windows WebBrowser control's browser emulation
    ''' setting accepts, so a member can be converted straight to the number to store. Default is 0.
    ''' </summary>
    Public Enum BrowserEmulationVersion As Integer
        [Default] = 0
        Version7 = 7000
        Version8 = 8000
        Version8Standards = 8888
        Version9 = 9000
        Version9Standards = 9999
        Version10 = 10000
        Version10Standards = 10001
        Version11 = 11000
        Version11Edge = 11001
    End Enum

    Public Delegate Sub ChangeFontContextMenuCallback(ContextItem As ToolStripMenuItem)
    Private Delegate Sub CheckGetWebServiceTimestampDRxHandler()
    Private Delegate Sub ClearDRNewSessionHandler()
    Private Delegate Sub ClearStockAnalysisWebViewHandler()
    Private Delegate Sub ClickedUrlRemindUserExpiredHandler(strUrl As String)
    Private Delegate Sub CloseMenuStripHandler()
    Public Delegate Sub CreateAutoCompleteCallback()
    ''' <summary>
    ''' etext is ByRef, so the target can replace the caller's string and the caller sees the new
    ''' value after the call.
    ''' </summary>
    Public Delegate Sub DataInCallBack(ByRef etext As String)
    Public Delegate Sub DataInHandler(Text As String)
    ''' <summary>
    ''' All four parameters are ByRef, so the target may replace the controller reference as well as
    ''' the text, message type and symbol the caller holds.
    ''' </summary>
    Public Delegate Sub DataInWindow(ByRef win As ModuleController, ByRef Text As String, ByRef MsgType As String, ByRef Symbol As String)
    Public Delegate Sub DisableMenuStripCallback(MenuItem As ToolStripMenuItem)
    Private Delegate Sub DisplayLogingWindowHandler()
    Private Delegate Sub DisplayMsgBoxHandler(strMsg As String, oButton As MsgBoxStyle, oIcon As MsgBoxResult, strCaption As String)
    Private Delegate Sub DisplayefinBarTradeLoginHandler(strMsg As String, bShowFormLogin As Boolean)

    ''' <summary>
    ''' file is 0, the default for an unset field of this type, which is why FileInfoItem treats an
    ''' item as a file by default.
    ''' </summary>
    Private Enum FileInfoItemType As Integer
        file = 0
        folder = 1
    End Enum

    Public Delegate Sub GetLastIRPanelCallBack()
    Private Delegate Sub Group3PBHandler()
    Private Delegate Sub Group3PSHandler()
    Public Delegate Sub InitialTempDataHandler(Temp As String)
    Private Delegate Sub Initiali2TradeInfoResultHandler(strResult As String)
    Public Delegate Sub IpportHandler()
    Public Delegate Sub LoadChartComboboxCallback()
    Private Delegate Sub LoadImportTemplateHandler()
    Public Delegate Sub LoadNewsBarHandle()
    Public Delegate Sub LoadTemplateHandler(NameTemplate As String)

    Public Enum MouseStatePanelEnumeration As Integer
        Out = 0
        Over = 1
    End Enum

    ''' <summary>
    ''' Explicit values keep each member's integer fixed even if members are reordered, so stored or
    ''' passed numbers keep their meaning.
    ''' </summary>
    Public Enum ParamStringTemplate As Integer
        TEXT_LIMIT_TEMPLATE = 0
        SM_DISTRIBUTE_SYSTEM_TEMPLATE = 1
        SM_DISTRIBUTE_BROKER_TEMPLATE = 2
        SM_DISTRIBUTE_SPECIAL_TEMPLATE = 3
    End Enum

    ''' <summary>
    ''' Values run 0 to 6 with no gaps. Adding a member at the end keeps existing numbers valid,
    ''' while inserting one in the middle would not.
    ''' </summary>
    Public Enum PermissionString As Integer
        TEXT_VISIBLE = 0
        TEXT_ENABLE = 1
        PATH_WEB_EFIN_KNOWLEDGE = 2
        TEXT_GRAPH_COMMAND_LIST = 3
        TEXT_BANNDER_URL = 4
        ADD_INDICATOR_COMPARE_MODE = 5
        DISPLAY = 6
    End Enum

    Public Delegate Sub PressHotkeyCallBack(WParam As IntPtr)
    Private Delegate Sub ReCheckTabTemplateNameHandler()
    Private Delegate Sub RefreshTradeLineOrderLogsHandler()
    Private Delegate Sub RefreshTrademanTokenHandler()
    Private Delegate Sub RegisterHotKeyAppHandler(hWnd As IntPtr)
    Public Delegate Sub RegisterOCXHandler()
    Private Delegate Sub RequestBuyPackageHandler(strUrl As String)
    Private Delegate Sub RequestRestartApplicationHandler()
    Private Delegate Sub RequestViewPackageHandler(strUrl As String, frm As frmStockAnalysisWebF)
    Private Delegate Sub ResetTemplateNewHandler()
    Private Delegate Sub RestartApplicationProcessHandler()
    Public Delegate Sub SaveTemplateHandler(TemplateName As String)
    Private Delegate Sub SendMsgToClientWindowsHandler(oRet As Object)
    Public Delegate Sub SendSymbolLinkHandler(symbol As String)
    Public Delegate Sub SetAlertPopupSizeHandler()
    Private Delegate Sub SetConfirmEnabledContextMenuHandler(oitem As ToolStripItem)
    Private Delegate Sub SetControlBackColorHandler(oitem As Object, oColor As Color)
    Private Delegate Sub SetControlEnabledHandler(oitem As Object, bRet As Boolean)
    Private Delegate Sub SetControlPositionHandler(bAction As Boolean)
    Private Delegate Sub SetControlTextHandler(oitem As Object, strRet As String)
    Private Delegate Sub SetControlVisibleHandler(oitem As Object, bRet As Boolean)
    Public Delegate Sub SetGeneralCallback(T As Template)
    Public Delegate Sub SetGeneralConfigHandler()
    Private Delegate Sub SetMaxTimestampDRxToStockChartHandler(strTimestamp As String)
    Private Delegate Sub SetPanelBackColorWebBrowserHandler()
    Public Delegate Sub SetProxyDeleagateCallBack()
    Private Delegate Sub SetSmartStmpSessionProcessHandler()
    Public Delegate Sub SetThemeControlCallBack()
    Public Delegate Sub SetThemeControlCallBack2()
    Public Delegate Sub SetThemeControlCallBack3()
    Public Delegate Sub SetThemeControlCallBack4()
    Private Delegate Sub SetWebBrowserPropertiesHandler()
    Private Delegate Sub ShowDescriptionProcessHandler(bAction As Boolean)
    Private Delegate Sub SortTemplateAZHandler()
    Private Delegate Sub SortTemplateZAHandler()

    ''' <summary>
    ''' Show is 0, so an unset field of this type reads as Show.
    ''' </summary>
    Public Enum StatePanelEnumeration As Integer
        Show = 0
        Hide = 1
    End Enum

    Private Delegate Sub TaskDeleteTemplateDoWorkHandler(strTemplateName As String)
    ''' <summary>
    ''' Takes raw bytes, so whoever calls it must decode the text itself.
    ''' </summary>
    Private Delegate Sub TimerFlashRealtimeCallBack(TextB As Byte())
    Public Delegate Sub TimerIpportCallBack()
    Public Delegate Sub UpdateRealtimeColorCallBack(forecolor As Color)
    Private Delegate Sub WebBrowserMainConfigNavigationCompletedHandler(strUrl As String, strContent As String)
    ''' <summary>
    ''' Receives the whole WriteLogFileItem, so data, path and name travel together in one call.
    ''' </summary>
    Private Delegate Sub WriteLogActivityHandler(oitem As WriteLogFileItem)
    Private Delegate Sub efinBarTradeOnSessionLockHandler(strMsg As String, bShowFrmLogin As Boolean)
    Public Delegate Sub tmRefreshTocomCallback()

End Class
