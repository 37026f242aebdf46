' Shared helpers of the main module: they map a template name to a FeatureType, write diagnostics,
' report version strings, apply post-login account data to chart windows and trade menus, read the
' proxy setting, send page-hit stats through a hidden browser, and supply font and market-session
' time lists. Diagnostics flow through AddErrorToLog, which most catch blocks here call. When
' bWriteDebugLog is set, it appends to a per-run file under LocalSecurityProtocolPath\Debug, and
' it mirrors each message to frmLoggingWindow when one is attached. Several helpers keep module
' state between calls: the debug file path, one-shot flags so each version is logged once, the
' cached font list and the shared WebBrowserTruehit. Permission lookups through dictPermission and
' GetValuePermission decide whether stats are sent, whether the proxy is read and which time
' windows replace the built-in defaults.
Imports System.IO
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports System.Math
Imports SmartPortal.SmartPortalCollections
Imports SmartPortal.Constant

Imports prjBidOfferVol.Constant
Imports prjBidOfferVol.TorneRel.Utillities
Imports ComparativeRelativeStrength

Imports prjBidOfferVol10Spread
Imports prjMostActiveByPeriod
Imports prjPortfolioSet
Imports System.Xml.Serialization
Imports System.Drawing.Text
Imports System.ServiceProcess
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Globalization.CultureInfo


Partial Module mdlFunctions

#Region "Set Log / DebugGame"
    ''' <summary>
    ''' Holds the page name last built for a news hit in SendTrueHitsStat; each news call overwrites
    ''' it.
    ''' </summary>
    Private strNewsTruekits As String
    ''' <summary>
    ''' Optional on-screen log; while it is Nothing, AddErrorToLog writes only to the debug file.
    ''' </summary>
    Public frmLoggingWindow As frmLogging
    ''' <summary>
    ''' Chosen on the first debug write and reused afterwards, so all lines of one run go to one
    ''' file; it starts as Nothing, which VB's string "=" treats as equal to "".
    ''' </summary>
    Private strWriteDebugLogPath As String

    ''' <summary>
    ''' Get FeatureType From Template Name
    ''' </summary>
    Public Function GetTemplateID(ByVal Templatename As String) As FeatureType
        ' Each case compares against a resource string, so the resource file decides which names
        ' map where. The first matching case wins, and a name matching none of them, including an
        ' empty one, yields FeatureType.None.
        Select Case Templatename
            Case My.Resources.resStandardTemplate.STOCKQUOTE_TEMPLATE
                Return FeatureType.StockQuoteF2
            Case My.Resources.resStandardTemplate.WARRANT_TEMPLATE
                Return FeatureType.WarrantF3
            Case My.Resources.resStandardTemplate.FOREIGN_TEMPLATE
                Return FeatureType.ForeignF4
            Case My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE
                Return FeatureType.MostActiveF5
            Case My.Resources.resStandardTemplate.COMPARE_AVG_VOL5_TEMPLATE
                Return FeatureType.CompareAvgVol5F6
            Case My.Resources.resStandardTemplate.GRAPH_TEMPLATE
                Return FeatureType.GraphF7
            Case My.Resources.resStandardTemplate.NEWS_TEMPLATE
                Return FeatureType.NewsF8
            Case My.Resources.resStandardTemplate.PORTFOLIO_TEMPLATE
                Return FeatureType.PortfolioSETF9
            Case My.Resources.resStandardTemplate.IMPACT_TEMPLATE
                Return FeatureType.ImpactF10
            Case My.Resources.resStandardTemplate.MIX1_TEMPLATE
                Return FeatureType.Mix1
            Case My.Resources.resStandardTemplate.MIX2_TEMPLATE
                Return FeatureType.Mix2
            Case My.Resources.resStandardTemplate.STOCKINFO_TEMPLATE
                Return FeatureType.StockInfoF11
            Case My.Resources.resStandardTemplate.TFEXQUOTE_TEMPLATE
                Return FeatureType.TFEXQuote
            Case My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE
                Return FeatureType.TFEXMostActive
            Case My.Resources.resStandardTemplate.TFEXPORTFOLIO_TEMPLATE
                Return FeatureType.TFEXPortfolio
            Case My.Resources.resStandardTemplate.TFEXOPTIONQUOTE_TEMPLATE
                Return FeatureType.TFEXOptionQuote
            Case My.Resources.resStandardTemplate.NEWSFOREIGN_TEMPLATE
                Return FeatureType.NewsForeign
            Case My.Resources.resStandardTemplate.ANALYSIS_STOCK_TEMPLATE
                Return FeatureType.AnalysisStock
            Case My.Resources.resStandardTemplate.MARKET_TEMPLATE
                Return FeatureType.Market
            Case My.Resources.resStandardTemplate.EXCHANGE_TEMPLATE
                Return FeatureType.Exchange
            Case My.Resources.resStandardTemplate.FUND_FLOW_TEMPLATE
                Return FeatureType.FundFlow
            Case My.Resources.resStandardTemplate.SCAN_TEMPLATE
                Return FeatureType.Scan
            Case My.Resources.resStandardTemplate.FUTUREQUOTE_TEMPLATE
                Return FeatureType.FutureQuote
            Case My.Resources.resStandardTemplate.YAHOOFINANCE_TEMPLATE
                Return FeatureType.YahooFinance
            Case My.Resources.resStandardTemplate.NVDR_TEMPLATE
                Return FeatureType.NVDR
            Case Else
                Return FeatureType.None
        End Select
    End Function

    ''' <summary>
    ''' Add Logs Tagging GetWebservice
    ''' </summary>
    ''' <param name="strRet">Headercmd / Detail</param>
    Public Sub AddLogsTaggingGetWS(ByVal strRet As String, strUrl As String)
        Dim UserName As String = ""
        ' UserName is assigned "" just above, so the first test passes on every call and each
        ' command is logged with its URL.
        If UserName = "" OrElse UserName.ToLower = "98-user.a" OrElse UserName.ToLower = "98-user.b" OrElse UserName.ToLower = "98-user.c" Then
            AddErrorToLog("Tagging Get Web Service: Cmd: " & strRet & " (" & strUrl & ")")
        End If
    End Sub

    ''' <summary>
    ''' Central log sink for the helpers: it writes the file first and then the window, and swallows
    ''' any exception, so logging never throws back into a caller's catch block.
    ''' </summary>
    Public Sub AddErrorToLog(ByVal str As String)
        Try
            WriteDebugLog(str)

            If Not frmLoggingWindow Is Nothing Then
                frmLoggingWindow.AddLog(str)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub WriteDebugLog(ByVal strRet As String)
        Dim strPath As String = ""

        Try

            ' A Nothing message becomes "" so Trim cannot fail, and a line with only the timestamp
            ' is still written.
            If strRet Is Nothing Then strRet = ""
            strRet = strRet.Trim

            ' Both folders are created on every call, even when bWriteDebugLog is off, so the
            ' Debug folder exists once anything has been logged.
            If Not IO.Directory.Exists(MainConfig.LocalSecurityProtocolPath) Then
                IO.Directory.CreateDirectory(MainConfig.LocalSecurityProtocolPath)
            End If

            If Not IO.Directory.Exists(MainConfig.LocalSecurityProtocolPath & "\Debug") Then
                IO.Directory.CreateDirectory(MainConfig.LocalSecurityProtocolPath & "\Debug")
            End If

            If bWriteDebugLog Then
                If strWriteDebugLogPath = "" Then
                    ' The time part of the file name uses dots because ":" is not allowed in
                    ' Windows file names; for example, a first write at 09:05:02.123 ends the name
                    ' with "09.05.02.123.log".
                    strWriteDebugLogPath = Path.Combine(MainConfig.LocalSecurityProtocolPath & "\Debug", Now.ToString("yyyy-MM-dd HH.mm.ss.fff", oGlobalCulture) & ".log")
                End If

                strPath = strWriteDebugLogPath
                ' Each line gets a millisecond timestamp and " - " in front, and WriteAllText with
                ' append True adds it to the end of the run's file, creating the file on first
                ' use.
                strRet = Now.ToString("yyyy-MM-dd HH:mm:ss.fff", oGlobalCulture) & " - " & strRet
                My.Computer.FileSystem.WriteAllText(strPath, strRet & vbNewLine, True)
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Set after the first successful lookup, so the backup version is logged once per run.
    ''' </summary>
    Private bAddGetVersionBackUp As Boolean
    Public Function GetVersionBackUp() As String
        Dim strVersion As String = ""
        Try
            ' Installed copies take one of two sources: the deployment version when network
            ' deployed, otherwise the assembly version for a WiX install. Any other run falls to
            ' the ProductVersion branch.
            If Deployment.Application.ApplicationDeployment.IsNetworkDeployed OrElse bIsWixInstallation Then

                If Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
                    strVersion = Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.Major & "_" & Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.Minor & "_" & Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.Build & "_" & Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.Revision
                Else
                    strVersion = GetAssemblyVersion().Replace(".", "_")
                End If

                If Not bAddGetVersionBackUp Then
                    bAddGetVersionBackUp = True
                    AddErrorToLog("GET VERSION BACKUP : " & strVersion)
                End If

                Return strVersion
            Else
                Return Application.ProductVersion.Replace(".", "_") & "_EXE"
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Reached only after an exception has been logged.
        Return ""
    End Function

    Private Function GetAssemblyVersion() As String
        Dim strFullName As String = ""
        Dim strSplitVersion() As String = Nothing
        Dim strTemp As String = ""
        Dim strVersionByAssembly() As String = Nothing
        Try
            Dim assemblyName As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            strFullName = assemblyName.FullName
            If strFullName Is Nothing Then strFullName = ""
            strFullName = strFullName.Trim

            If strFullName <> "" Then
                strSplitVersion = Split(strFullName, ",", -1, CompareMethod.Text)
                For i As Integer = 0 To UBound(strSplitVersion)

                    If strSplitVersion(i).Trim <> "" Then
                        If InStr(strSplitVersion(i).Trim.ToLower, "Version".ToLower, CompareMethod.Text) > 0 Then
                            strTemp = strSplitVersion(i).Trim
                            strVersionByAssembly = Split(strTemp, "=", -1, CompareMethod.Text)
                            ' If the matching segment holds no "=", index 1 is out of range, the
                            ' exception is swallowed, and the whole trimmed full name comes back;
                            ' the same text is returned when no segment matches.
                            strFullName = strVersionByAssembly(1).Trim
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        Return strFullName
    End Function

    ''' <summary>
    ''' One-shot flag like bAddGetVersionBackUp, used for the dotted application version.
    ''' </summary>
    Private bAddLogGetVersionApplication As Boolean

    ''' <summary>
    ''' Get Version
    ''' </summary>
    ''' <remarks>Modify 07-09-2024</remarks>
    Public Function GetVersionApplication() As String
        Dim strVersion As String = ""
        Try
            If Deployment.Application.ApplicationDeployment.IsNetworkDeployed OrElse bIsWixInstallation Then
                If Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
                    strVersion = Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.Major & "." & Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.Minor & "." & Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.Build
                Else
                    strVersion = Application.ProductVersion
                End If

                'add log
                If Not bAddLogGetVersionApplication Then
                    bAddLogGetVersionApplication = True
                    AddErrorToLog("GET VERSION APPLICATION : " & strVersion)
                End If

                Return strVersion
            Else
                ' Non-installed runs return ProductVersion unchanged and without logging.
                Return Application.ProductVersion
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return ""
    End Function

    Public Function GetVersionApplicationDisplay() As String
        Dim strVersion As String = ""
        Dim strSplit() As String = Nothing
        Try
            strSplit = Application.ProductVersion.Split(".")
            For i As Integer = 0 To UBound(strSplit)

                If (i <= 2) Then
                    If strVersion <> "" Then strVersion &= "."
                    strVersion &= strSplit(i)
                End If
            Next


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strVersion
    End Function


    ''' <summary>
    ''' Applies a login's account result to the app: it stores the DataSet, passes the account list
    ''' to the open chart windows, sets the auto-trade flag and then enables or disables the trade
    ''' menus.
    ''' </summary>
    Public Sub SetLoadInfoCompleted(ds As DataSet)
        Dim strStatus As String = ""
        Dim strAccountTypeLogin As String = ""
        Try

            ' Reset 
            bIsSupportAutoTrade = False

            ' Row 0, column 1 of RETURN_TORDANO holds the account list, and the result is used
            ' only when that cell is non-empty. Because bIsSupportAutoTrade was cleared just
            ' before, a Nothing, empty or unusable DataSet leaves auto trade disabled.
            If Not ds Is Nothing AndAlso Not ds.Tables Is Nothing AndAlso ds.Tables.Contains("RETURN_TORDANO") AndAlso ds.Tables("RETURN_TORDANO").Rows.Count > 0 AndAlso ds.Tables("RETURN_TORDANO").Rows(0)(1) <> "" Then

                ' Stored only when the result is usable, so a failed result keeps the previous
                ' ds_i2Trade.
                ds_i2Trade = ds

                AccountList = ds.Tables("RETURN_TORDANO").Rows(0)(1)
                If AccountList Is Nothing Then AccountList = ""
                AccountList = AccountList.Trim

                '-------- add 01-07-2016 ---------
                For Each oTemplate As Template In TemplateList.Templates
                    For Each oController As ModuleController In oTemplate.Windows
                        ' Both chart feature types get the new account list. The cast assumes
                        ' their Form is a StockChart; if it is not, the exception is logged and
                        ' the rest of the method, menu updates included, is skipped.
                        If oController.FeatureTypeId = FeatureType.Graph OrElse oController.FeatureTypeId = FeatureType.GraphF7 Then
                            CType(oController.Form, StockChart).wcStockChart1.AccountList = AccountList
                        End If
                    Next
                Next
                '-------- add 01-07-2016 ---------


                If ds.Tables("RETURN_TORDANO").Rows.Count >= 2 AndAlso Not ds.Tables("RETURN_TORDANO").Rows(1)(1) Is Nothing Then
                    ' Row 1, column 1 is read as a flag; only the text "true", in any case and
                    ' with surrounding spaces ignored, turns auto trade on.
                    strStatus = ds.Tables("RETURN_TORDANO").Rows(1)(1).ToString.Trim.ToLower

                    If strStatus = "true" Then
                        bIsSupportAutoTrade = True
                    End If

                End If

            End If
            ' Runs whatever the DataSet held, so the menu item matches the flag just computed.
            frmMainAppRef.SetControlEnabled(frmMainAppRef.AutoTradeToolStripMenuItem, bIsSupportAutoTrade)

            ' Trade-line items follow the bar-trade login state only when the TradeLineOrder
            ' permission exists; without it they stay disabled even when logged in.
            If dictPermission.ContainsKey(FeatureType.TradeLineOrder) Then
                frmMainAppRef.SetControlEnabled(frmMainAppRef.TradeLineOrderToolStripMenuItem, bBarTradeIsLogin)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.TradeLineOrderLogToolStripMenuItem, bBarTradeIsLogin)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.ToolStripSplitButton2, bBarTradeIsLogin)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.BuyHorLineMenuItem2, bBarTradeIsLogin)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.OrderLineToolStripMenuItem, bBarTradeIsLogin)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.tsbtnTradeLine, bBarTradeIsLogin)
            Else
                frmMainAppRef.SetControlEnabled(frmMainAppRef.TradeLineOrderToolStripMenuItem, False)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.TradeLineOrderLogToolStripMenuItem, False)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.ToolStripSplitButton2, False)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.BuyHorLineMenuItem2, False)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.OrderLineToolStripMenuItem, False)
                frmMainAppRef.SetControlEnabled(frmMainAppRef.tsbtnTradeLine, False)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Check Windvista
    ''' </summary>
    Public Function isWindowVista() As Boolean
        ' Decided only by the text of the OS full name: any name containing "VISTA" in any case
        ' counts.
        Dim strTemp As String = UCase(My.Computer.Info.OSFullName)
        If InStr(strTemp, "VISTA") > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Get IP Proxy Server
    ''' </summary>
    Public Function GetIPProxyServer() As String
        Dim strkey As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings"


        ' Opened writable; if the key is missing, OpenSubKey returns Nothing and the method
        ' returns "".
        Dim my_key As RegistryKey = Registry.CurrentUser.OpenSubKey(strkey, True)
        Dim str_keyname As String = ""

        Try
            ' Returns "" when the NotAutoProxyDetect permission is present, when the proxy is
            ' disabled or not set, or on error.
            If my_key IsNot Nothing AndAlso Not dictPermission.ContainsKey(FeatureType.NotAutoProxyDetect) Then
                Dim currValue As String = "ProxyServer"
                Dim ProxyEnable As String = "ProxyEnable"
                Dim value As String = ""
                'Set IP Proxy Server
                value = my_key.GetValue(ProxyEnable)
                ' value is a String compared with the number 1, so VB converts it to a number; the
                ' proxy address is read only when ProxyEnable equals 1.
                If value = 1 Then
                    str_keyname = my_key.GetValue(currValue)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Where the user has no Internet Settings key (no proxy set, as under Mono) there is none to close.
            If my_key IsNot Nothing Then my_key.Close()
            my_key = Nothing
        End Try

        Return str_keyname
    End Function

#Region "Send TrueHitsStat/StatCounter"
    ''' <summary>
    ''' Send True Hits Stat
    ''' </summary>
    Public Sub SendTrueHitsStat(ByVal NameTurehit As String, Optional isDetailNews As Boolean = False)
        Try

            ' The hidden browser is created on first use and kept in WebBrowserTruehit for later
            ' hits, including those from SendStatCounter.
            If WebBrowserTruehit Is Nothing Then WebBrowserTruehit = New System.Windows.Forms.WebBrowser
            WebBrowserTruehit.ScriptErrorsSuppressed = True

            ' Nothing is sent unless the TrueHitStat permission is present, even though the
            ' browser was created above.
            If dictPermission.ContainsKey(FeatureType.TrueHitStat) AndAlso Not WebBrowserTruehit Is Nothing Then
                If Not isDetailNews Then
                    WebBrowserTruehit.ScriptErrorsSuppressed = True
                    ' Normal hits use the page name "SmartPortal " followed by the given name, and
                    ' CheckMergeDomainBackslash is applied to the joined URL.
                    Dim TextHitsStat As String = CheckMergeDomainBackslash(MainConfig.MainWeb & "truehitsstat.asp?pagename=SmartPortal " & NameTurehit)
                    WebBrowserTruehit.Navigate(TextHitsStat, Nothing, Nothing, strWebBrowserHeader)
                Else
                    ' News hits instead take a pattern from the TrueHitStat parameter
                    ' TEXT_NEWS_FROM_SMART and put NameTurehit into its {0}; e.g. pattern "News
                    ' {0}" with name "SET" gives page name "News SET".
                    strNewsTruekits = GetValuePermission(FeatureType.TrueHitStat, "TEXT_NEWS_FROM_SMART")
                    strNewsTruekits = String.Format(strNewsTruekits, NameTurehit)
                    WebBrowserTruehit.ScriptErrorsSuppressed = True
                    Dim TextHitsStat As String = CheckMergeDomainBackslash(MainConfig.MainWeb & "truehitsstat.asp?pagename=" & strNewsTruekits)
                    WebBrowserTruehit.Navigate(TextHitsStat, Nothing, Nothing, strWebBrowserHeader)
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Send StatCounter
    ''' </summary>
    Public Sub SendStatCounter(ByVal Projectid As String, ByVal Security As String)
        Try
            ' Needs both ids non-empty and an existing browser. This method does not create the
            ' browser, so while WebBrowserTruehit is Nothing the call does nothing;
            ' SendTrueHitsStat creates it.
            If Projectid <> "" AndAlso Security <> "" AndAlso Not WebBrowserTruehit Is Nothing Then
                WebBrowserTruehit.ScriptErrorsSuppressed = True
                Dim TextStatCounter As String = CheckMergeDomainBackslash(MainConfig.MainWeb & "SmartPortal/statcounter.asp?projectid=" & Projectid & "&security=" & Security)
                WebBrowserTruehit.Navigate(TextStatCounter, Nothing, Nothing, strWebBrowserHeader)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Lists installed font families that support Regular style and caches them in strFontList.
    ''' Only a call that finds the list empty scans the system, and every call returns the same list
    ''' object, so changes a caller makes to it persist.
    ''' </summary>
    Public Function GetFontNameProperty() As List(Of String)
        If strFontList.Count = 0 Then
            Dim fonts As New InstalledFontCollection
            Dim families As FontFamily()
            families = fonts.Families

            Dim f As FontFamily
            For Each f In families
                If f.IsStyleAvailable(FontStyle.Regular) Then strFontList.Add(f.Name)
            Next
        End If

        Return strFontList
    End Function

    Public Function GetTimeHilightPOBg() As String
        Dim strReturn As String = ""
        ' Default used when the permission gives no value: ranges separated by "|", each written
        ' "start;end", here three windows such as 09:30:00 to 09:55:00.
        Dim strTime As String = "09:30:00;09:55:00|14:00:00;14:25:00|16:30:00;16:35:00"
        Try

            strReturn = GetValuePermission(FeatureType.ATO_ATC_TIME, ParameterString.TEXT_TIME_HILIGHT_PO.ToString.ToUpper)
            If strReturn = "" Then
                strReturn = strTime
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' If GetValuePermission throws, the default is not applied and "" is returned.
        Return strReturn
    End Function

    ''' <summary>
    ''' get time ATO ATC for auto report
    ''' </summary>
    Public Function GetATOATCTIME() As String
        ' Default entries are separated by "|", each holding a start, an end and further ";"
        ' fields such as ATO or ATC; the string is not parsed here.
        Dim strTime As String = "09:30:00;10:05:00;ATO;R|14:00:00;14:35:00;ATO;R|16:25:00;16:45:00;ATC;R;PC"
        Dim strReturn As String = ""
        Try

            strReturn = GetValuePermission(FeatureType.ATO_ATC_TIME, ParameterString.TEXT_ATO_ATC_TIME.ToString.ToUpper)
            If strReturn <> "" Then
                Return strReturn
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Reached when the permission value is empty or its lookup threw, so the default covers
        ' both cases, unlike GetTimeHilightPOBg.
        Return strTime
    End Function

End Module
