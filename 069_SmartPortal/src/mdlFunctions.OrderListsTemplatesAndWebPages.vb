' Shared helpers of the trade-line order windows, the templates and the portal's web pages that
' the program's files call and that no file declared.

Partial Module mdlFunctions

#Region "Trade-line orders: every open order list shows the same orders"

    ''' <summary>The trade-line order windows of all templates, but the one given.</summary>
    Private Function GetOtherTradeLineOrderWindows(ByVal oFeature As FeatureType, ByVal frmExcept As Form) As List(Of frmMainModule)
        Dim lst As New List(Of frmMainModule)
        For Each oTemplate As Template In TemplateList.Templates
            For Each oModule As ModuleController In oTemplate.Windows
                If oModule.FeatureTypeId = oFeature AndAlso oModule.Form IsNot Nothing AndAlso oModule.Form IsNot frmExcept Then lst.Add(oModule.Form)
            Next
        Next
        Return lst
    End Function

    ''' <summary>A new order of a chart joins every order list window.</summary>
    Public Sub AddTradeLineOrderToAllOtherTradeLineOrder(ByVal oitem As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem, Optional ByVal frmExcept As Form = Nothing)
        Try
            For Each frm As frmTradeLineOrder In GetOtherTradeLineOrderWindows(FeatureType.TradeLineOrder, frmExcept)
                Dim oCopy As New TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem
                frm.wcTradeLineOrder1.CopyTradeLineOrderItem(oitem, oCopy)
                frm.wcTradeLineOrder1.AddTradeLineOrder(oCopy, TorneRel.Windows.Forms.TradeLineOrder.enumActionAddTradeLineOrder.NewTradeLineOrder)
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>An order deleted in one list goes from the others.</summary>
    Public Sub DeleteTradeLineOrderToAllTradeLineOrder(ByVal oitem As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem, ByVal frmExcept As Form)
        Try
            For Each frm As frmTradeLineOrder In GetOtherTradeLineOrderWindows(FeatureType.TradeLineOrder, frmExcept)
                frm.wcTradeLineOrder1.RemoveTradeLineOrder(oitem.symbol, oitem.trade_line_condition_id, oitem.price, oitem.vol, oitem.side)
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>An order switched on or off in one list is switched in the others.</summary>
    Public Sub EnableTradeLineOrderToAllOtherTradeLineOrder(ByVal oitem As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem, ByVal frmExcept As Form)
        Try
            For Each frm As frmTradeLineOrder In GetOtherTradeLineOrderWindows(FeatureType.TradeLineOrder, frmExcept)
                frm.wcTradeLineOrder1.EnabledTradeLineOrder(oitem.symbol, oitem.trade_line_condition_id, oitem.active, oitem.price, oitem.vol, oitem.side, False)
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>The order of a chart line, from the order list of the trade-line window.</summary>
    Public Function GetTradeLineOrder(ByVal strSymbol As String, ByVal strLineStudyId As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal strAccount As String) As TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem
        If frmTradeLineOrderTransection Is Nothing Then Return Nothing
        Return frmTradeLineOrderTransection.ucTradeLineOrder1.GetTradeLineOrder(strSymbol, strLineStudyId, Price, Vol, strSide, strAccount)
    End Function

    ''' <summary>How many trade-line orders the user may keep (TradeLineOrder permission).</summary>
    Public Function GetTradeLineOrderLimitNumber() As Integer
        Return CInt(Val(Decode(GetValuePermission(FeatureType.TradeLineOrder, "LIMIT_TRADE_LINE_ORDER_NUMBER"))))
    End Function

    ''' <summary>The broker accounts of the logged-in trade bar are the accounts of the order list.</summary>
    Public Sub SetAccountToTradeLineOrderProcess(ByVal frm As frmTradeLineOrder)
        frm.wcTradeLineOrder1.oListAccountId = If(oListOfAccounts, New List(Of String))
    End Sub

    Public Sub SetAccountToTradeLineOrderLogs(ByVal frm As frmTradeLineOrderLog)
        frm.wcNews1.oListAccountId = If(oListOfAccounts, New List(Of String))
    End Sub

    ''' <summary>The other order-log windows reload, so all show the same log.</summary>
    Public Sub LoadTradeLineOrderLogToAllOtherTradeLineOrderLog(ByVal frmExcept As frmTradeLineOrderLog)
        For Each frm As frmTradeLineOrderLog In GetOtherTradeLineOrderWindows(FeatureType.TradeLineOrderLog, frmExcept)
            frm.wcNews1.LoadControl()
        Next
    End Sub

#End Region

#Region "Templates"

    ''' <summary>Template data of the server (or a file) as an object; the detail text is the template's description.</summary>
    Public Function ConvertTemplateDataTypeToObject(ByVal strRet As String, ByVal oType As Type, ByVal strDetail As String) As Object
        Return TorneRel.Windows.Forms.StockChart.mdlGlobal.ConvertTemplateDataTypeToObject(strRet, oType)
    End Function

    ''' <summary>
    ''' A template is usable: a name, when given, is a valid file name, and (bCheckData) the data,
    ''' or with no data the file that the name gives (the import dialog's), reads as a template.
    ''' </summary>
    Public Function CheckTemplateFileNameIsOk(ByVal strName As String, ByVal bCheckData As Boolean, ByVal strData As String) As Boolean
        If strName IsNot Nothing AndAlso IO.Path.GetFileName(strName).IndexOfAny(IO.Path.GetInvalidFileNameChars) >= 0 Then Return False
        If Not bCheckData Then Return True
        If String.IsNullOrEmpty(strData) Then Return strName <> "" AndAlso IO.File.Exists(strName) AndAlso TypeOf TorneRel.Libraries.Serialization.SerializeProvider.Load(strName, GetType(Template)) Is Template
        Return TypeOf ConvertTemplateDataTypeToObject(strData, GetType(Template), "") Is Template
    End Function

    ''' <summary>The number of template tabs open now (against LIMIT_OPEN_TAB_TEMPLATE_NUMBER).</summary>
    Public Function GetOpenTabTemplateNumber() As String
        Return frmMainAppRef.TabControlTemplate.TabPages.Count.ToString
    End Function

    ''' <summary>The number of the user's own templates (against LIMIT_TEMPLATE_CUSTOMIZE_NUMBER).</summary>
    Public Function GetCustomizeTemplateNumber() As String
        Dim intCount As Integer = 0
        If dictTemplateInfoDetail IsNot Nothing Then
            For Each oItem As TemplateInfoDetailItem In dictTemplateInfoDetail.Values
                If oItem.type = enumTemplateTypeId.customize_template Then intCount += 1
            Next
        End If
        Return intCount.ToString
    End Function

    Public Function GetTemplateInfoDetailType(ByVal strTemplateName As String) As enumTemplateTypeId
        If dictTemplateInfoDetail IsNot Nothing AndAlso dictTemplateInfoDetail.ContainsKey(strTemplateName) Then Return dictTemplateInfoDetail(strTemplateName).type
        Return enumTemplateTypeId.customize_template
    End Function

    Public Function GetHotKeysName(ByVal strHotKey As String) As String
        Return TorneRel.Windows.Forms.Hotkey.HotkeyModule.GetHotKeysName(strHotKey)
    End Function

    ''' <summary>Copies a folder with its files (and its sub-folders when bCopySubDirs).</summary>
    Public Sub DirectoryCopy(ByVal strSource As String, ByVal strDestination As String, ByVal bCopySubDirs As Boolean)
        IO.Directory.CreateDirectory(strDestination)
        For Each strFile As String In IO.Directory.GetFiles(strSource)
            IO.File.Copy(strFile, IO.Path.Combine(strDestination, IO.Path.GetFileName(strFile)), True)
        Next
        If bCopySubDirs Then
            For Each strDir As String In IO.Directory.GetDirectories(strSource)
                DirectoryCopy(strDir, IO.Path.Combine(strDestination, IO.Path.GetFileName(strDir)), True)
            Next
        End If
    End Sub

    ''' <summary>After a large import or export the freed objects are collected.</summary>
    Public Sub ReleaseMemory()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

#End Region

#Region "Web pages of the portal"

    ''' <summary>The user and version parameters that the portal's own pages take ("?..." or "&amp;...").</summary>
    Public Function InitialParamForWebobviNex(ByVal strUrl As String, ByVal bEncode As Boolean) As String
        Dim strParam As String = "user_id=" & MainConfig.UserID.Trim.ToLower & "&version=" & GetVersionApplication() & "&package=" & strPackageCode
        If bEncode Then strParam = "p=" & clsEncryption.EncryptionQueryStringParam(strParam)
        Return If(strUrl.Contains("?"), "&", "?") & strParam
    End Function

    ''' <summary>The standard-template store page (KeepTemplateServer STANDARD_TEMPLATE_URL, else the portal's own).</summary>
    Public Function GetWebStandardTemplateUrl() As String
        Dim strUrl As String = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "STANDARD_TEMPLATE_URL"))
        If strUrl = "" Then strUrl = CheckMergeDomainBackslash(MainConfig.MainWeb & "/html5/STP/StandardTemplate/")
        Return ConvertUrlToHttps(strUrl)
    End Function

    ''' <summary>The trade-line order terms and conditions page.</summary>
    Public Function GetTradeLineOrderTermsAndConditionsUrl() As String
        Dim strUrl As String = ConvertUrlToHttps(CheckMergeDomainBackslash(MainConfig.MainWeb & "/html5/STP/TradeLineOrder/TermsAndConditions.asp"))
        Return strUrl & InitialParamForWebobviNex(strUrl, False)
    End Function

    ''' <summary>A path of the portal's site (e.g. the e-mail alert page) gets the site's scheme.</summary>
    Public Sub ChangePathURL(ByRef strPath As String)
        strPath = ConvertUrlToHttps(strPath)
    End Sub

    ''' <summary>The web-service calls are written to the log for the privileged ("98") users.</summary>
    Public Function CheckDisplayGetWsTaggingLog() As Boolean
        Return MainConfig.Customer_UserID = "98"
    End Function

    ''' <summary>This machine's first IPv4 address (sent to the trading pages).</summary>
    Public Function GetIPAddress() As String
        For Each oAddress As Net.IPAddress In Net.Dns.GetHostAddresses(Net.Dns.GetHostName())
            If oAddress.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then Return oAddress.ToString
        Next
        Return "127.0.0.1"
    End Function

#End Region

#Region "Trade-line order terms"

    Private Function GetAcceptTradeLineOrderTermsFile() As String
        Return MainConfig.LocalConfigPath & "\" & MainConfig.UserID & "_AcceptTradeLineOrderTerms.txt"
    End Function

    ''' <summary>Trade lines are drawn only after the user accepted the terms (asked once, then remembered).</summary>
    Public Function CheckUserAcceptTradeLineOrdersTermsAndConditions() As Boolean
        If Not IO.File.Exists(GetAcceptTradeLineOrderTermsFile()) Then
            Using frm As New frmAcceptTradeLineOrderTermsAndConditionsF
                frm.ShowDialog()
            End Using
        End If
        Return IO.File.Exists(GetAcceptTradeLineOrderTermsFile())
    End Function

    Public Sub SaveAcceptTradeLineOrderTermsAndConditions()
        IO.File.WriteAllText(GetAcceptTradeLineOrderTermsFile(), Now.ToString("yyyy-MM-dd HH:mm:ss"))
    End Sub

#End Region

    ''' <summary>Before a restart or exit: every changed open template and the general settings are written to their files.</summary>
    Public Sub SaveDataBeforeClosingApplication()
        Try
            For Each oTemplate As Template In TemplateList.Templates.ToArray()
                If oTemplate.IsCanUpdate Then TemplateList.UpdateTemplate(oTemplate.Name)
            Next
            If MainGeneral IsNot Nothing Then MainGeneral.Save(MainConfig.LocalConfigGeneralFile)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Module
