' Hosts a news viewer control inside a portal module window and keeps it in step with the module's
' saved template. NewControl runs CreateNewsControl, which builds wcNews1 and sets it up from
' global config and from the News feature permission parameters. The Controller setter then calls
' LoadTemplate, which needs wcNews1 to exist already. LoadTemplate either seeds default parameters
' and reads InitialValue, or restores the saved values, including per-tab settings keyed by tab
' id. UpdateTemplate and UpdateController write the control's state back under the same keys. The
' wcNews1 event handlers pass drags, loading state, detail windows and title text on to the main
' portal. RSS consent is tracked by comparing the current default feed with the contents of
' DefaultRssFeed.ini.
Imports System.Net


Public Class News
    Inherits frmMainModule


    ''' <summary>
    ''' Only the member names matter here. Each one is turned into a string with ToString() and
    ''' passed to GetValuePermission as the key of a News permission parameter, so renaming a member
    ''' changes which parameter is read.
    ''' </summary>
    Public Enum PermissionString
        TEXT_LIMIT_ROW_PER_PAGE
        SUPPORT_RSS
        STR_DEFAULT_RSS
        INTERVAL_LIST_RSS
        TEXT_NEWS_FONT_COLOR

    End Enum


    ''' <summary>
    ''' Stays Nothing until CreateNewsControl assigns it. Because it is declared WithEvents, every
    ''' "Handles wcNews1.*" method below is attached as soon as the field is set, which is why
    ''' several overrides check it for Nothing first.
    ''' </summary>
    Friend WithEvents wcNews1 As prjNews.wcNews

    ''' <summary>
    ''' Set by the SendSourceName handler. In SetTitleText it takes priority over strMarketName when
    ''' the window title is built.
    ''' </summary>
    Private StrSouceName As String = ""
    ''' <summary>
    ''' Holds the market name: either the text before '#' in Controller.InitialValue or the saved
    ''' TEXT_FOREIGN_NEWS_NAME parameter. SetTitleText shows it only when no source name is set.
    ''' </summary>
    Private strMarketName As String = ""
    ''' <summary>
    ''' A comma-joined list of PR premium category ids. InitialPRPremiumNewsParameter only appends
    ''' to it and never resets it. LoadTemplate sends it into the tab list as "&lt;ids&gt;;&lt;tab
    ''' name&gt;".
    ''' </summary>
    Private strPRPremiumCatId As String = ""
    ''' <summary>
    ''' The PR premium tab name, taken from the text before the first '|' of the
    ''' PR_PREMIUM_NEWS_CATEGORY value.
    ''' </summary>
    Private strPRPremiumTabName As String = ""
    ''' <summary>
    ''' The last symbol dragged out of the news control, recorded by the Drag handler before the
    ''' drag is passed on to the main window.
    ''' </summary>
    Public CurrentDragSymbol As String

    ''' <summary>
    ''' Set to True by ClickReset while a reset reload runs. LoadComplete uses it to re-attach the
    ''' Reset click handler exactly once and then clears it.
    ''' </summary>
    Private doReset As Boolean
    Private ShowTitleBar As Boolean = False
    ''' <summary>
    ''' Title-bar Reset button, created in News_Shown. It is Nothing before the form is shown, so
    ''' every user checks it for Nothing.
    ''' </summary>
    Private ToolButtonReset As ButtonItem
    ''' <summary>
    ''' Title-bar label showing the control's date text without "(dd/mm/yy)". It is created in
    ''' News_Shown and updated after each load.
    ''' </summary>
    Private LabelButtonDate As ButtonItem

    ''' <summary>
    ''' Builds a new wcNews1 and configures it step by step: connection and display settings from
    ''' MainConfig, then the News permission parameters, foreign index symbols, the sector map,
    ''' adding it to the form, the context menu, news type colors, rows per page and RSS. All steps
    ''' share one Try. Any exception is logged and skips every step after it, including AddControl
    ''' if it happens early enough.
    ''' </summary>
    Private Sub CreateNewsControl()

        Dim arrNewseFinColumnTypePath() As String = Nothing
        Dim strNewseFinColumnTypePath As String = ""
        Dim arrNewseFinColumnType() As String = Nothing
        Dim strNewseFinColumnType As String = ""
        Dim strNewseFinColumnTypeName As String = ""
        Dim strNewseFinColumnTypePath1 As String = ""
        Dim strNewseFinColumnTypeFile As String = ""
        Dim strDriveLetter As String = ""
        Try
            With Me
                .wcNews1 = New prjNews.wcNews
                .wcNews1.Name = "wcNews1"
                ' Authentication key, proxy, HTTP and SOAP options, timeout and the web service
                ' URL all come from the global MainConfig, so every news module uses the same
                ' connection settings.
                .wcNews1.KeyAuth = MainConfig.UserID
                .wcNews1.SetIProxy = MainConfig.Myproxy
                .wcNews1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcNews1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcNews1.SetMySoapVersion = MainConfig.SoapVersion
                .wcNews1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcNews1.URL = MainConfig.WebService
                .wcNews1.booBudistDate = booBudistDate
                .wcNews1.ScriptErrorsSuppressed = MainConfig.ScriptErrorsSuppressed
                .wcNews1.WebBrowserHeader = strWebBrowserHeader
                .wcNews1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcNews1.Dock = Windows.Forms.DockStyle.Fill
                .wcNews1.HighLightColor = MainColor.HighLight
                .wcNews1.CustomerID = MainConfig.Customer_UserID
                .wcNews1.XMLPath = MainConfig.LocalConfigPath
                ' Parameter names are compared after Trim and ToUpper, so their case and
                ' surrounding spaces do not matter. Because this is an ElseIf chain, each
                ' parameter fills at most one setting. Most values go through Decode first;
                ' TEXT_STOCK_INSIGHT_NUMBER and the column width are used as they are.
                If dictPermission.Item(FeatureType.News).ParamList.Count > 0 Then
                    For Each myParameter As clsParameters In dictPermission.Item(FeatureType.News).ParamList
                        ' The decoded value is a ';'-separated list that is appended to
                        ' ExceptCatgory. An empty value is skipped.
                        If myParameter.Name.Trim().ToUpper() = "EXCEPT_CATEGORY" AndAlso myParameter.Value <> "" Then
                            .wcNews1.ExceptCatgory.AddRange(Decode(myParameter.Value).Split(";"c))
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_NOT_ALLOW_CATEGORY" AndAlso myParameter.Value <> "" Then
                            .wcNews1.CanNotReadCategoryNews.AddRange((Decode(myParameter.Value)).Split(";"c))
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_TAB_NEWS_CATEGORY" AndAlso myParameter.Value <> "N" Then
                            .wcNews1.NewTab = Decode(myParameter.Value)
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_SUPPORT_STOCK_INSIGHT" Then
                            If myParameter.Value = "Y" Then
                                Me.wcNews1.CanUseInsightNews = True
                            End If
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_STOCK_INSIGHT_NUMBER" Then
                            ' Assigned without Decode, unlike the other insight settings.
                            Me.wcNews1.StockInsightLimit = myParameter.Value
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_LIMIT_DATA" Then
                            ' CInt needs a decoded number. Text that is not a number throws here,
                            ' and the outer Catch then skips the rest of CreateNewsControl.
                            Me.wcNews1.strLimitData = CInt(Decode(myParameter.Value))
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_STOCK_INSIGHT_PATH" Then
                            Me.wcNews1.StockInsightPath = mdlFunctions.Decode(myParameter.Value)
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_STOCK_INSIGHT_COLUMN_WIDTH" Then
                            ' A width is only accepted when it is numeric and greater than zero.
                            ' Otherwise the control keeps its own width.
                            If myParameter.Value <> "" AndAlso IsNumeric(myParameter.Value) Then
                                If CDbl(myParameter.Value) > 0 Then
                                    Me.wcNews1.StockInsightWidth = CDbl(myParameter.Value)
                                End If
                            End If
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_NEWS_SECTOR_HIGHLIGHT" Then
                            ' As with the columnist tab below, an empty value or "N" leaves the
                            ' setting unset. A set TabSectorHighlight later turns on the sector
                            ' map and becomes the first entry of the tab list in LoadTemplate.
                            If myParameter.Value <> "" AndAlso myParameter.Value <> "N" Then
                                Me.wcNews1.TabSectorHighlight = Decode(myParameter.Value)
                            End If
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_NEWS_COLUMNIST" Then
                            If myParameter.Value <> "" AndAlso myParameter.Value <> "N" Then
                                Me.wcNews1.TabeFinColumnist = Decode(myParameter.Value)
                            End If
                        ElseIf myParameter.Name.Trim().ToUpper() = "TEXT_EFIN_COLUMN_TYPE_PATH" AndAlso myParameter.Value.Trim() <> "" Then
                            strNewseFinColumnTypePath = Decode(myParameter.Value.Trim())
                            arrNewseFinColumnTypePath = Split(strNewseFinColumnTypePath, "|", -1, CompareMethod.Text)

                            If Not arrNewseFinColumnTypePath Is Nothing AndAlso arrNewseFinColumnTypePath.Length > 0 Then
                                For i As Integer = 0 To UBound(arrNewseFinColumnTypePath)
                                    ' The four parts are cleared for every entry, so a short entry
                                    ' does not inherit the name or file of the entry before it.
                                    strNewseFinColumnType = ""
                                    strNewseFinColumnTypeName = ""
                                    strNewseFinColumnTypePath1 = ""
                                    strNewseFinColumnTypeFile = ""
                                    If arrNewseFinColumnTypePath(i).Trim() <> "" Then
                                        arrNewseFinColumnType = Split(arrNewseFinColumnTypePath(i).Trim(), ";", -1, CompareMethod.Text)
                                        strNewseFinColumnType = arrNewseFinColumnType(0).Trim()

                                        ' Name and file are optional. A missing one stays empty,
                                        ' so the joined value still has exactly two ';'
                                        ' separators. For example, "B;\p" becomes "p;;".
                                        If arrNewseFinColumnType.Length >= 2 Then
                                            strNewseFinColumnTypePath1 = arrNewseFinColumnType(1).Trim()
                                            If arrNewseFinColumnType.Length >= 3 Then
                                                strNewseFinColumnTypeName = arrNewseFinColumnType(2).Trim()
                                            End If

                                            If arrNewseFinColumnType.Length >= 4 Then
                                                strNewseFinColumnTypeFile = arrNewseFinColumnType(3).Trim()
                                            End If

                                            ' Mid returns an empty string for an empty path, so an
                                            ' empty path skips the stripping below.
                                            strDriveLetter = Mid(strNewseFinColumnTypePath1, 1, 1).Trim()

                                            If strDriveLetter = "/" OrElse strDriveLetter = "\" Then
                                                ' Only one leading '/' or '\' is removed. Paths are
                                                ' stored relative, whichever separator the
                                                ' permission used.
                                                strNewseFinColumnTypePath1 = strNewseFinColumnTypePath1.Substring(1, strNewseFinColumnTypePath1.Length - 1)
                                            End If

                                            strNewseFinColumnTypePath1 = strNewseFinColumnTypePath1 & ";" & strNewseFinColumnTypeName & ";" & strNewseFinColumnTypeFile

                                        End If

                                        ' The dictionary belongs to mdlMain rather than to this
                                        ' form. The first value seen for a type wins, and that
                                        ' includes values added by modules created earlier.
                                        If Not mdlMain.dictNewseFinColumnTypePath.ContainsKey(strNewseFinColumnType) Then
                                            mdlMain.dictNewseFinColumnTypePath.Add(strNewseFinColumnType, strNewseFinColumnTypePath1)
                                        End If
                                    End If
                                Next

                            End If

                        End If
                    Next
                End If

                ' These two calls fill the mdlMain values that the next two lines copy, so they
                ' must run first.
                mdlFunctions.GetSupportSymbolPrefixForeignIndex()
                mdlFunctions.GetNewsForeignIndexCategory()
                Me.wcNews1.SymbolPrefixForeignIndex = mdlMain.SupportSymbolPrefixForeignIndex
                Me.wcNews1.NewsForeignIndexCategoryId = mdlMain.NewsForeignIndexCategoryId
                ' The list is created when missing and cleared before it is filled, so recreating
                ' the control does not pile up symbols. Each foreign index symbol is added once,
                ' however often it repeats in m_FOREIGN.ForeignIndex.
                If mdlMain.m_FOREIGN.ForeignIndex IsNot Nothing AndAlso mdlMain.m_FOREIGN.ForeignIndex.Count > 0 Then
                    If Me.wcNews1.arrSymbolForeignIndex Is Nothing Then
                        Me.wcNews1.arrSymbolForeignIndex = New List(Of String)
                    End If
                    Me.wcNews1.arrSymbolForeignIndex.Clear()
                    For Each mySymbolForeign As clsSymbolForeign In mdlMain.m_FOREIGN.ForeignIndex
                        If Not Me.wcNews1.arrSymbolForeignIndex.Contains(mySymbolForeign.Symbol) Then
                            Me.wcNews1.arrSymbolForeignIndex.Add(mySymbolForeign.Symbol)
                        End If
                    Next
                End If

                ' Industry maps an industry name to the names of its sectors. It is always
                ' cleared, but it is only filled when a sector highlight tab is configured.
                Me.wcNews1.Industry.Clear()
                If Me.wcNews1.TabSectorHighlight <> "" Then
                    ' A failure here is ignored on purpose, so the map below is still built with
                    ' whatever SupportSymbolPrefixSector holds.
                    Try
                        mdlFunctions.GetSupportSymbolPrefixSector()
                    Catch ex As Exception

                    End Try

                    Me.wcNews1.SectorPrefix = mdlMain.SupportSymbolPrefixSector
                    For Each myIndustry As clsIndustry In mdlMain.m_SET.Industries.Values
                        For Each mySector As clsSector In myIndustry.Sectors
                            ' The first sector of an industry creates its list; later sectors are
                            ' appended. Sector names are not de-duplicated within an industry.
                            If Not Me.wcNews1.Industry.ContainsKey(mySector.IndustryName) Then
                                Me.wcNews1.Industry.Add(mySector.IndustryName, New List(Of String))
                                Me.wcNews1.Industry(mySector.IndustryName).Add(mySector.Name)
                            Else
                                Me.wcNews1.Industry(mySector.IndustryName).Add(mySector.Name)
                            End If
                        Next
                    Next
                End If

                .wcNews1.CurrentDate = MainConfig.DateTimeServer
                ' AddControl puts the control on the form, and RefControl then points the base
                ' module at it.
                .AddControl(.wcNews1)

                RefControl = .wcNews1

                .wcNews1.NewsOptions = MainVar.NewsOption
                .wcNews1.NewsSource = MainVar.UserNewsSource

                ' Both the symbol box and the highlight box use the same autocomplete source.
                .wcNews1.Combobox.AutoCompleteCustomSource = AutoCPCustomSourceNews
                .wcNews1.ComboboxHL.AutoCompleteCustomSource = AutoCPCustomSourceNews

                ' AddContextMenu adds its items every time it runs, so it runs once for each
                ' control that is created.
                Me.AddContextMenu()
                AddSetColorControls()

                ' The decoded TEXT_NEWS_FONT_COLOR value is a '|'-separated list of "type;color"
                ' pairs. The first color for each type wins. A non-empty entry with no ';' makes
                ' index 1 throw, and the outer Catch then skips the row limit and RSS setup below.
                wcNews1.dictNewsTypeColor.Clear()
                Dim strNewsFontColor As String = mdlFunctions.Decode(mdlFunctions.GetValuePermission(FeatureType.News, PermissionString.TEXT_NEWS_FONT_COLOR.ToString()))
                If strNewsFontColor <> "" Then
                    Dim arrAllTypeNewsColor As String() = Split(strNewsFontColor, "|")
                    Dim arrNewstypeColor() As String
                    Dim i As Integer = 0
                    For i = 0 To UBound(arrAllTypeNewsColor)
                        If arrAllTypeNewsColor(i).Trim() <> "" Then
                            arrNewstypeColor = Split(arrAllTypeNewsColor(i).Trim(), ";")
                            If arrNewstypeColor(0).Trim() <> "" Then
                                If Not wcNews1.dictNewsTypeColor.ContainsKey(arrNewstypeColor(0).Trim()) Then
                                    wcNews1.dictNewsTypeColor.Add(arrNewstypeColor(0).Trim(), arrNewstypeColor(1).Trim())
                                End If
                            End If
                        End If
                    Next

                End If

                ' The decoded row limit is assigned as it is, with no numeric check at this point.
                wcNews1.oPage = mdlFunctions.Decode(mdlFunctions.GetValuePermission(FeatureType.News, PermissionString.TEXT_LIMIT_ROW_PER_PAGE.ToString()))
                Dim SUPPORT_RSS As String = mdlFunctions.Decode(mdlFunctions.GetValuePermission(FeatureType.News, PermissionString.SUPPORT_RSS.ToString()))
                ' RSS is switched on only by exactly "Y", with no trimming or case folding. In
                ' that case the default feed, interval list and proxy are loaded, and the
                ' disclaimer page is placed under MainConfig.MainWeb.
                If SUPPORT_RSS = "Y" Then
                    wcNews1.CanUseRSS = True
                    wcNews1.DEFAULT_RSS = mdlFunctions.Decode(mdlFunctions.GetValuePermission(FeatureType.News, PermissionString.STR_DEFAULT_RSS.ToString()))
                    wcNews1.strIntervalList = mdlFunctions.Decode(mdlFunctions.GetValuePermission(FeatureType.News, PermissionString.INTERVAL_LIST_RSS.ToString()))
                    SetMyProxyRSS()
                    wcNews1.strURLRSSDiscliamer = MainConfig.MainWeb & "/SmartPortal/rss_discliamer.html"
                Else
                    wcNews1.CanUseRSS = False
                End If

            End With

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the trimmed contents of DefaultRssFeed.ini equal the trimmed argument,
    ''' with Nothing treated as an empty string. Creates the agreement folder if it does not exist.
    ''' Any exception is logged and gives False. LoadTemplate uses the result to decide whether an
    ''' earlier RSS agreement still applies to the current default feed.
    ''' </summary>
    Private Function CheckCompareDefaultRssFeed(ByVal strCurrentDefaultReeFeed As String) As Boolean
        Dim booReturn As Boolean = False
        Dim FileName As String = ""
        Dim FileContent As String = ""
        Try

            If strCurrentDefaultReeFeed Is Nothing Then
                strCurrentDefaultReeFeed = ""
            End If

            strCurrentDefaultReeFeed = strCurrentDefaultReeFeed.Trim()

            If Not System.IO.Directory.Exists(MainConfig.LocalConfigNewsAgreementRssFeed) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalConfigNewsAgreementRssFeed)
            End If
            Dim Filepath As String = ""

            FileName = IO.Path.Combine(MainConfig.LocalConfigNewsAgreementRssFeed, "DefaultRssFeed.ini")

            ' Dir returns an empty string when the file does not exist. In that case FileContent
            ' stays empty, and only an empty argument can match.
            If Dir(FileName, FileAttribute.Normal) <> "" Then
                FileContent = My.Computer.FileSystem.ReadAllText(FileName)
                If FileContent Is Nothing Then
                    FileContent = ""
                End If
                FileContent = FileContent.Trim()

                If FileContent = strCurrentDefaultReeFeed Then
                    booReturn = True
                End If
            End If

            ' This second comparison also covers the case where the file is missing, so an empty
            ' current feed counts as matching.
            If FileContent = strCurrentDefaultReeFeed Then
                booReturn = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return booReturn
    End Function

    ''' <summary>
    ''' Builds the proxy the RSS reader uses. It is cleared first, so with the firewall option off
    ''' the feeds connect directly. Otherwise it uses the configured address, the configured port
    ''' (80 when the setting is empty), and credentials made from the password plus a username only
    ''' for username domain authentication. A port that is not a number throws; the error is logged
    ''' and the proxy stays Nothing.
    ''' </summary>
    Public Sub SetMyProxyRSS()
        Try
            wcNews1.MyProxyRSS = Nothing
            If MainConnection.Firewall = "Y" Then
                Dim proxyAddress As String = ""
                Dim proxyPassword As String
                Dim proxyPort As Integer = 80
                Dim proxyUsername As String = ""
                proxyPassword = ""
                If MainConnection.ProxyAddress <> "" Then
                    proxyAddress = MainConnection.ProxyAddress
                End If
                If MainConnection.ProxyPort <> "" Then
                    proxyPort = CInt(MainConnection.ProxyPort)
                End If
                If MainConnection.RealtimeDomain = clsConnectionSetting.DomainAuthenTypes.username Then
                    proxyUsername = MainConnection.ProxyUsername
                End If
                proxyPassword = MainConnection.ProxyPassword
                wcNews1.MyProxyRSS = New WebProxy(proxyAddress, proxyPort)
                wcNews1.MyProxyRSS.Credentials = New NetworkCredential(proxyUsername, proxyPassword)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Each time the base module calls this, the control's current date is set again from the
    ''' server date, so date-based filters follow server time rather than the local clock.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            wcNews1.CurrentDate = MainConfig.DateTimeServer
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' The base module's creation hook. All setup happens in CreateNewsControl, and it has to
    ''' finish before Controller is assigned.
    ''' </summary>
    Public Overrides Sub NewControl()
        CreateNewsControl()
    End Sub

    ''' <summary>
    ''' Only authorized modules register the control's two text boxes for color handling. The list
    ''' is replaced, not appended to.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then

                ControlTextBoxs = New List(Of TextBox)
                ControlTextBoxs.Add(wcNews1.Combobox)
                ControlTextBoxs.Add(wcNews1.ComboboxHL)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The setter stores the controller in the base first, because LoadTemplate reads its
    ''' parameters through Me.Controller. The template is only loaded for authorized modules.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the PR premium settings from three decoded permissions. The category value has the
    ''' form "TabName|id,color;id,color". Example: "Prem|12,#FF0000;15,#00FF00" gives the tab name
    ''' "Prem", the id list "12,15" appended to strPRPremiumCatId, and a PRPremiumNewsCatId map {12:
    ''' red, 15: green}. Exceptions are logged and stop the remaining entries, but entries already
    ''' added stay.
    ''' </summary>
    Private Sub InitialPRPremiumNewsParameter()
        Try
            Dim strDisplayPRPremiumNews As String = ""
            Dim strPRPremiumNewsCategory As String = ""
            Dim arrPRPremiumNewsCategory() As String = Nothing
            Dim strPRPremiumNewsHeadlineFormat As String = ""
            Dim tempColor As Color = Nothing
            Dim strColor As String = ""
            Dim category_id As String = ""
            Dim arrTempTextByte() As String = Nothing
            Dim arrPRPremiumNewsCategoryByte() As String = Nothing

            strDisplayPRPremiumNews = mdlFunctions.Decode(mdlFunctions.GetValuePermission(FeatureType.News, "DISPLAY_PR_PREMIUM_NEWS"))

            strPRPremiumNewsCategory = mdlFunctions.Decode(mdlFunctions.GetValuePermission(FeatureType.News, "PR_PREMIUM_NEWS_CATEGORY"))

            strPRPremiumNewsHeadlineFormat = mdlFunctions.Decode(mdlFunctions.GetValuePermission(FeatureType.News, "PR_PREMIUM_NEWS_HEADLINE_FORMAT"))

            ' Cleared first, and then set only when the decoded flag is "Y", ignoring case and
            ' spaces.
            wcNews1.SupportPRPremiumNews = False

            If strDisplayPRPremiumNews.Trim().ToUpper() = "Y" Then
                wcNews1.SupportPRPremiumNews = True
            End If

            ' When no headline format is set, "{0}" is used, so the headline is shown as it is.
            If strPRPremiumNewsHeadlineFormat <> "" Then
                wcNews1.PRPremiumNewsHeadlineFormat = strPRPremiumNewsHeadlineFormat
            Else
                wcNews1.PRPremiumNewsHeadlineFormat = "{0}"
            End If

            ' The category map is cleared on every load. strPRPremiumCatId is not cleared here.
            wcNews1.PRPremiumNewsCatId.Clear()

            If strPRPremiumNewsCategory <> "" Then
                arrPRPremiumNewsCategory = Split(strPRPremiumNewsCategory, "|")

                If arrPRPremiumNewsCategory IsNot Nothing AndAlso arrPRPremiumNewsCategory.Length > 0 Then
                    strPRPremiumTabName = arrPRPremiumNewsCategory(0).Trim()
                    ' A value with no '|' has no element at index 1, which throws. The outer Catch
                    ' then leaves the map empty.
                    arrPRPremiumNewsCategoryByte = Split(arrPRPremiumNewsCategory(1).Trim(), ";")
                    If arrPRPremiumNewsCategoryByte IsNot Nothing AndAlso arrPRPremiumNewsCategoryByte.Length > 0 Then
                        For i As Integer = 0 To UBound(arrPRPremiumNewsCategoryByte)
                            If arrPRPremiumNewsCategoryByte(i).Trim() <> "" Then
                                strColor = ""
                                category_id = ""
                                tempColor = Nothing

                                arrTempTextByte = Split(arrPRPremiumNewsCategoryByte(i).Trim(), ",")

                                ' The id is appended to strPRPremiumCatId before its color is
                                ' read. An entry with no ',' throws at index 1 below, after its id
                                ' has already been appended.
                                category_id = arrTempTextByte(0).Trim()

                                If strPRPremiumCatId <> "" Then
                                    strPRPremiumCatId = strPRPremiumCatId & ","
                                End If

                                strPRPremiumCatId = strPRPremiumCatId & category_id


                                strColor = arrTempTextByte(1).Trim()

                                If strColor <> "" Then
                                    Try
                                        ' An invalid HTML color is logged and the category is
                                        ' still added. The color is then Nothing.
                                        tempColor = ColorTranslator.FromHtml(strColor)
                                    Catch ex As Exception
                                        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & "-001, " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                    End Try
                                End If

                                ' The first entry for an id decides its color. A repeated id is
                                ' still appended to strPRPremiumCatId again.
                                If Not wcNews1.PRPremiumNewsCatId.ContainsKey(category_id) Then
                                    wcNews1.PRPremiumNewsCatId.Add(category_id, tempColor)

                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Applies the module template to the control. An empty TEXT_LANGUAGE parameter is taken to
    ''' mean the module has never been saved. In that case defaults are registered from the
    ''' control's current values and Controller.InitialValue picks the first filter. Otherwise each
    ''' saved value is read back. After that come per-tab settings, the stock insight display, and
    ''' the RSS agreement check.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try

            wcNews1.SupportTfexOnly = False

            ' Only whether the key is present matters; the value is not read.
            If dictPermission.ContainsKey(FeatureType.SupportTfexOnly) Then
                wcNews1.SupportTfexOnly = True
            End If

            If wcNews1 IsNot Nothing Then
                wcNews1.UserId = MainConfig.UserID
            End If
            wcNews1.MainWebUrl = MainConfig.MainWeb
            InitialPRPremiumNewsParameter()


            ' Each default is registered from the control's current property, so a fresh template
            ' starts with whatever CreateNewsControl left on wcNews1.
            If Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_LANGUAGE, Nothing) = "" Then

                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL, Me.wcNews1.FilterSymbol))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_LANGUAGE, CStr(CInt(Me.wcNews1.Language))))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_MULTIMEDIA, CStr(CInt(Me.wcNews1.MultimediaType))))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_SOURCE, Me.wcNews1.NewsSource))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_CHECKBOX_HIGHLIGHT, CStr(Me.wcNews1.CheckBoxHighlight)))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_CATEGORY, Me.wcNews1.Category))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_SECTOR, Me.wcNews1.Sector))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_HIGHLIGHT_SECTOR, Me.wcNews1.HighlightSector))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_HIGHLIGHT_STOCK, Me.wcNews1.HighlightStock))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_TOPIC, Me.wcNews1.Topic))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_PREV_NUM, CStr(Me.wcNews1.PrevNum)))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_WHERE_DATE, CStr(CInt(Me.wcNews1.WhereDate))))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_PREV_TYPE, Me.wcNews1.PrevTypeDate))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_NEWSFOREIGN, CStr(CInt(Me.wcNews1.NewsForeign))))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FOREIGN_NEWS_NAME, ""))
                Me.Controller.Parameters.Add(Me.Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_START_DATE, Me.wcNews1.StartDate))
                ' The TEXT_START_DATE parameter was registered on the line above with the old
                ' StartDate. Both dates are set to the server date only after that.
                Me.wcNews1.StartDate = CDate(MainConfig.DateTimeServer).ToString("yyyy-MM-dd")
                Me.wcNews1.EndDate = CDate(MainConfig.DateTimeServer).ToString("yyyy-MM-dd")


                ' InitialValue takes one of these forms: "name#id" for foreign market news,
                ' "symbol:date" for one symbol on one day, a sector key, one of the topics TFEX,
                ' SET50 or SET100, or a plain symbol. Every form ends with WhereDate set to
                ' MONTH_AGO and a search run through SetFixBugSearchNews.
                If Me.Controller.InitialValue <> "" Then

                    If InStr(Me.Controller.InitialValue, "#") > 0 Then
                        ' Part 0 is the market name used in the title; part 1 must be numeric
                        ' because CInt converts it into NewsForeign.
                        Dim arrSymbolForeign() As String = Me.Controller.InitialValue.Split("#"c)
                        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_NEWSFOREIGN, arrSymbolForeign(1))
                        Me.wcNews1.NewsForeign = CInt(arrSymbolForeign(1))
                        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FOREIGN_NEWS_NAME, arrSymbolForeign(0))
                        strMarketName = arrSymbolForeign(0)

                    ElseIf InStr(Me.Controller.InitialValue, ":") > 0 Then
                        ' Only parts 0 and 1 are used. Start and end date are both set to that
                        ' day, and the form id is recorded as the active template's individual
                        ' news window.
                        Dim arrTempSymbolDate() As String = Me.Controller.InitialValue.Split(":"c)
                        wcNews1.FilterSymbol = arrTempSymbolDate(0)
                        wcNews1.StartDate = CDate(arrTempSymbolDate(1)).ToString("yyyy-MM-dd")
                        wcNews1.EndDate = CDate(arrTempSymbolDate(1)).ToString("yyyy-MM-dd")
                        TemplateList.ActiveTemplate.UniqID_Ind_News = Controller.FormID
                    Else
                        ' For a sector key the configured prefix is removed, ignoring case, and
                        ' the rest is wrapped in single quotes. Example: with prefix "P" the key
                        ' "PBANK" becomes "'BANK'". SetTitleText strips the quotes again to look
                        ' up the sector title.
                        If dicSector.ContainsKey(Controller.InitialValue) Then
                            If SupportSymbolPrefixSector <> "" Then
                                wcNews1.Sector = "'" & Replace(Controller.InitialValue, SupportSymbolPrefixSector, "", 1, -1, CompareMethod.Text) & "'"
                            Else
                                wcNews1.Sector = "'" & Controller.InitialValue & "'"
                            End If
                        ElseIf (Me.Controller.InitialValue = "TFEX" OrElse Me.Controller.InitialValue = "SET50" OrElse Me.Controller.InitialValue = "SET100") Then
                            Me.wcNews1.Topic = Me.Controller.InitialValue
                        Else
                            Me.wcNews1.FilterSymbol = Me.Controller.InitialValue
                        End If

                        ' Only these three forms widen the start to one month before the server
                        ' date. The end date stays at the server date set above.
                        Me.wcNews1.StartDate = CDate(MainConfig.DateTimeServer).AddMonths(-1).ToString("yyyy-MM-dd")

                    End If

                    Me.wcNews1.WhereDate = prjNews.wcNews.TypeDate.MONTH_AGO
                    Me.wcNews1.bResetFixbugSearch = True
                    ' The topic object's filter symbol is synced before SetFixBugSearchNews, so
                    ' the search uses the symbol chosen above.
                    Me.wcNews1.oTopicNews.obj.strFiltersymbol = Me.wcNews1.FilterSymbol
                    Me.wcNews1.SetFixBugSearchNews()

                End If

            Else

                ' Saved branch. The numeric and Boolean values go through CInt and CBool, so a
                ' missing or empty one throws. The outer Catch then ends LoadTemplate before the
                ' tab, insight and RSS steps run.
                Me.wcNews1.FilterSymbol = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL, Nothing)
                Me.wcNews1.Language = CInt(Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_LANGUAGE, Nothing))
                Me.wcNews1.MultimediaType = CInt(Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MULTIMEDIA, Nothing))
                Me.wcNews1.Source = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SOURCE, Nothing)
                Me.wcNews1.CheckBoxHighlight = CBool(Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CHECKBOX_HIGHLIGHT, Nothing))
                Me.wcNews1.Category = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CATEGORY, Nothing)
                Me.wcNews1.Sector = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR, Nothing)
                Me.wcNews1.HighlightSector = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_HIGHLIGHT_SECTOR, Nothing)
                Me.wcNews1.HighlightStock = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_HIGHLIGHT_STOCK, Nothing)
                Me.wcNews1.Topic = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TOPIC, Nothing)
                Me.wcNews1.PrevNum = CInt(Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PREV_NUM, Nothing))
                Me.wcNews1.WhereDate = CInt(Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_WHERE_DATE, Nothing))
                Me.wcNews1.PrevTypeDate = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PREV_TYPE, Nothing)
                Me.wcNews1.NewsForeign = CInt(Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_NEWSFOREIGN, Nothing))
                Me.wcNews1.StartDate = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_START_DATE, Nothing)
                ' RSS list, group and interval are restored as stored strings. UpdateController
                ' and SaveIntervalRSS write them back.
                wcNews1.strRSS = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_RSS, Nothing)
                wcNews1.strGroup = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_RSS_GROUP, Nothing)
                wcNews1.strInterValRSS = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_RSS_INTERVAL, Nothing)
                Dim strReaded As String = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_RSS_READED, Nothing)

                ' The read-item list is stored ';'-separated by UpdateController through
                ' GetRevieveReaded and appended to the control here.
                If strReaded <> "" Then
                    wcNews1.ListOfReadedRSS.AddRange(strReaded.Split(";"c))
                End If
                ' The end date is always today. A saved start date is kept only when IsDate
                ' accepts it; otherwise it falls back to today.
                Me.wcNews1.EndDate = CDate(MainConfig.DateTimeServer).ToString("yyyy-MM-dd")
                If Me.wcNews1.StartDate = "" OrElse Not IsDate(Me.wcNews1.StartDate) Then
                    Me.wcNews1.StartDate = CDate(MainConfig.DateTimeServer).ToString("yyyy-MM-dd")
                End If
                If Me.wcNews1.EndDate = "" OrElse Not IsDate(Me.wcNews1.EndDate) Then
                    Me.wcNews1.EndDate = CDate(MainConfig.DateTimeServer).ToString("yyyy-MM-dd")
                End If
                strMarketName = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FOREIGN_NEWS_NAME, Nothing)
            End If

            ' Restores the settings of each extra tab. The tab list is
            ' "TabSectorHighlight|NewTab|ids;tabName" (the last part only when PR premium is on).
            ' The tab id is the text before the first ';'. Example: NewTab "12;Stocks" gives id
            ' "12", reads "12_" plus each resource name, and stores the result under "tp'_'12",
            ' the same prefix UpdateTemplate removes. Errors here are swallowed without logging.
            Try

                Dim strTextMultimedia As String = My.Resources.resModuleProperty.TEXT_MULTIMEDIA
                Dim strTextPrevNum As String = My.Resources.resModuleProperty.TEXT_PREV_NUM
                Dim strTextWhereDate As String = My.Resources.resModuleProperty.TEXT_WHERE_DATE
                Dim strTextPrevType As String = My.Resources.resModuleProperty.TEXT_PREV_TYPE
                Dim strTextStartDate As String = My.Resources.resModuleProperty.TEXT_START_DATE
                Dim strTextEndDate As String = My.Resources.resModuleProperty.TEXT_END_DATE

                Dim strNewsAllParam As String = ""
                Dim arrByteAllParam() As String = Nothing

                Dim strNewsFilterId As String = ""
                Dim strNewsFilterParam As String = ""

                Dim strNewsTemp As String = ""

                Dim strPrevNum As String = ""
                Dim strWhereDate As String = ""
                Dim strPrevType As String = ""
                Dim strStartDate As String = ""
                Dim strEndDate As String = ""

                strNewsAllParam = wcNews1.NewTab
                ' The sector highlight tab always comes first, even when empty; empty entries are
                ' skipped below.
                strNewsAllParam = wcNews1.TabSectorHighlight & "|" & strNewsAllParam

                If wcNews1.SupportPRPremiumNews Then
                    ' The PR premium tab id is the whole comma list of category ids, for example
                    ' "12,15;Prem" gives the id "12,15".
                    strNewsAllParam = strNewsAllParam & "|" & strPRPremiumCatId & ";" & strPRPremiumTabName
                    wcNews1.PRPremiumNewsTabName = strPRPremiumTabName
                End If

                If strNewsAllParam <> "" Then
                    arrByteAllParam = Split(strNewsAllParam, "|", -1, CompareMethod.Text)

                    For i As Integer = 0 To UBound(arrByteAllParam)
                        strNewsTemp = arrByteAllParam(i).Trim()

                        If strNewsTemp <> "" Then

                            strNewsFilterId = Split(strNewsTemp, ";", -1, CompareMethod.Text)(0)
                            strNewsFilterId = strNewsFilterId.Trim()

                            strNewsFilterParam = Me.Controller.GetParameter(strNewsFilterId & "_" & strTextMultimedia, Nothing)
                            strPrevNum = Me.Controller.GetParameter(strNewsFilterId & "_" & strTextPrevNum, Nothing)
                            strWhereDate = Me.Controller.GetParameter(strNewsFilterId & "_" & strTextWhereDate, Nothing)

                            strPrevType = Me.Controller.GetParameter(strNewsFilterId & "_" & strTextPrevType, Nothing)

                            strStartDate = Me.Controller.GetParameter(strNewsFilterId & "_" & strTextStartDate, Nothing)
                            strEndDate = Me.Controller.GetParameter(strNewsFilterId & "_" & strTextEndDate, Nothing)

                            strNewsFilterId = "tp'_'" & strNewsFilterId

                            ' A tab is restored only when its multimedia parameter was saved, and
                            ' only if that key is not in dictTempTabPages yet.
                            If strNewsFilterParam <> "" AndAlso Not wcNews1.dictTempTabPages.ContainsKey(strNewsFilterId) Then
                                Dim objTabPageData As New prjNews.clsTabPageData
                                objTabPageData.TabName = strNewsFilterId
                                objTabPageData.MultimediaType = CInt(strNewsFilterParam)
                                objTabPageData.Prevnum = strPrevNum
                                ' CInt requires a saved where-date. If it is missing, the loop's
                                ' shared Catch stops every remaining tab.
                                objTabPageData.WhereDate = CInt(strWhereDate)
                                objTabPageData.PrevDateType = strPrevType
                                objTabPageData.StartDate = strStartDate
                                objTabPageData.EndDate = strEndDate
                                wcNews1.dictTempTabPages.Add(strNewsFilterId, objTabPageData)
                            End If

                        End If
                        ' Reset at the end of each pass, so a skipped entry cannot leave old
                        ' values for the next one.
                        strNewsTemp = ""
                        strNewsFilterId = ""
                        strNewsFilterParam = ""
                        strPrevNum = ""
                        strWhereDate = ""
                        strPrevType = ""
                        strStartDate = ""
                        strEndDate = ""
                    Next

                End If
            Catch ex As Exception

            End Try
            ' Stock insight is shown only when the permission allows it. A missing saved choice
            ' defaults to shown; a saved value counts as on only when it reads "true", ignoring
            ' case and spaces.
            If Me.wcNews1.CanUseInsightNews Then
                Dim strDisplayStockInsight As String = Me.Controller.GetParameter("DisplayStockInsight", Nothing)

                If strDisplayStockInsight <> "" Then
                    If strDisplayStockInsight.Trim().ToLower() = "true" Then
                        Me.wcNews1.DisplayStockInsight = True
                    Else
                        Me.wcNews1.DisplayStockInsight = False
                    End If
                Else
                    Me.wcNews1.DisplayStockInsight = True
                End If

            Else
                Me.wcNews1.DisplayStockInsight = False
            End If

            ' The global agreement flag is copied to the control, but revoked when
            ' DefaultRssFeed.ini does not match the current default feed, and StartDefaultRSS is
            ' raised. Example: the user agreed while the default feed was A, and the permission
            ' now gives B, so doAgreeRSS becomes False until AcceptAgreeMent stores B.
            Me.wcNews1.doAgreeRSS = TemplateList.AgreeMentRSS
            Dim doCheckAgreeMentDefaultRssFeed As Boolean = CheckCompareDefaultRssFeed(Me.wcNews1.DEFAULT_RSS)
            If Me.wcNews1.doAgreeRSS AndAlso doCheckAgreeMentDefaultRssFeed = False Then
                Me.wcNews1.doAgreeRSS = doCheckAgreeMentDefaultRssFeed
                Me.wcNews1.StartDefaultRSS = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' The RSS list and group are written only when the values loaded from the template were empty.
    ''' The read-item list is always written.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Try
            If wcNews1.strRSS = "" Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_RSS, wcNews1.GetRSS)
            End If
            If wcNews1.strGroup = "" Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_RSS_GROUP, wcNews1.GetGroupRSS)
            End If
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_RSS_READED, wcNews1.GetRevieveReaded)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Saves the control's filters, then splits GetNewsAllParam into '|'-separated entries of the
    ''' form "tabName#where;prevNum;prevType;start;end;multimedia". The tab named "tabpagenews"
    ''' (case ignored) is saved under the plain parameter names. Other tabs have "tp'_'" removed and
    ''' "&lt;id&gt;_" put in front, matching what LoadTemplate reads. Field 5 is read first, so an
    ''' entry with fewer than six fields throws before anything is written and is skipped by the
    ''' inner Catch.
    ''' </summary>
    Protected Overrides Sub UpdateTemplate()
        Try
            If wcNews1 Is Nothing Then Exit Sub

            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL, wcNews1.FilterSymbol)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_LANGUAGE, CStr(CInt(wcNews1.Language)))
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SOURCE, wcNews1.Source)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CHECKBOX_HIGHLIGHT, CStr(wcNews1.CheckBoxHighlight))
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CATEGORY, wcNews1.Category)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR, wcNews1.Sector)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_HIGHLIGHT_SECTOR, wcNews1.HighlightSector)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_HIGHLIGHT_STOCK, wcNews1.HighlightStock)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TOPIC, wcNews1.Topic)
            Dim strNewsAllParam As String = wcNews1.GetNewsAllParam()

            Dim strTextMultimedia As String = My.Resources.resModuleProperty.TEXT_MULTIMEDIA
            Dim strTextPrevNum As String = My.Resources.resModuleProperty.TEXT_PREV_NUM
            Dim strTextWhereDate As String = My.Resources.resModuleProperty.TEXT_WHERE_DATE
            Dim strTextPrevType As String = My.Resources.resModuleProperty.TEXT_PREV_TYPE
            Dim strTextStartDate As String = My.Resources.resModuleProperty.TEXT_START_DATE
            Dim strTextEndDate As String = My.Resources.resModuleProperty.TEXT_END_DATE


            Dim strNewsAllParamTemp() As String = Nothing
            Dim strTabName As String = ""
            Dim strTabPageData() As String = Nothing
            Dim strTabData As String = ""
            Dim strTempTabName As String = ""
            If strNewsAllParam <> "" Then
                strNewsAllParamTemp = Split(strNewsAllParam, "|", -1, CompareMethod.Text)
                For j As Integer = 0 To UBound(strNewsAllParamTemp)
                    Try
                        strTabName = Split(strNewsAllParamTemp(j), "#")(0)
                        strTabData = Split(strNewsAllParamTemp(j), "#")(1)
                        strTabPageData = Split(strTabData, ";", -1, CompareMethod.Text)

                        If strTabName.Trim().ToLower() = "tabpagenews" Then
                            Controller.SetParameter(strTextMultimedia, strTabPageData(5))

                            Controller.SetParameter(strTextPrevNum, strTabPageData(1))
                            Controller.SetParameter(strTextWhereDate, strTabPageData(0))
                            Controller.SetParameter(strTextPrevType, strTabPageData(2))
                            Controller.SetParameter(strTextStartDate, strTabPageData(3))
                            Controller.SetParameter(strTextEndDate, strTabPageData(4))
                        Else
                            strTempTabName = strTabName.Replace("tp'_'", "")

                            Controller.SetParameter(strTempTabName & "_" & strTextMultimedia, strTabPageData(5))

                            Controller.SetParameter(strTempTabName & "_" & strTextPrevNum, strTabPageData(1))
                            Controller.SetParameter(strTempTabName & "_" & strTextWhereDate, strTabPageData(0))
                            Controller.SetParameter(strTempTabName & "_" & strTextPrevType, strTabPageData(2))
                            Controller.SetParameter(strTempTabName & "_" & strTextStartDate, strTabPageData(3))
                            Controller.SetParameter(strTempTabName & "_" & strTextEndDate, strTabPageData(4))
                        End If
                        strTabName = ""
                    Catch ex As Exception

                    End Try

                Next
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the global color scheme into the control, then stores the background, font and
    ''' hot-news colors in the controller as HTML color strings, which RefreshProperties reads back.
    ''' The base method runs even after a logged error, but not when wcNews1 is Nothing, because
    ''' Exit Sub leaves the whole method.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcNews1 Is Nothing Then Exit Sub
            With Me.wcNews1
                .HotNewsColor = MainColor.HotNews
                .BgColor = MainColor.Bg
                .FontColor = MainColor.FontNews
                .FlashColor = MainColor.Flash
                .BgToolStripColor = MainColor.BgColorToolStrip
                .FontToolStripColor = MainColor.FontColorToolStrip
                .BgTextBoxColor = MainColor.BgColorTextBox
                .FontTextBoxColor = MainColor.FontColorTextBox

                If Me.Controller IsNot Nothing Then
                    Me.Controller.BgColor = ColorTranslator.ToHtml(MainColor.Bg)
                    Me.Controller.FontColor = ColorTranslator.ToHtml(MainColor.FontNews)
                    Me.Controller.HotnewsColor = ColorTranslator.ToHtml(MainColor.HotNews)
                End If

            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Reads colors back from the controller's HTML strings and applies the font. Until the
    ''' FIX_FONT flag is stored, Microsoft Sans Serif or MS Sans Serif at size 10 is replaced with
    ''' Microsoft Sans Serif 12, and the controller is updated too. Example: "MS Sans Serif", "10"
    ''' becomes "Microsoft Sans Serif", 12. The flag is then set, so later refreshes use the stored
    ''' font as it is. Finally the four link flags are updated.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcNews1 Is Nothing Then Exit Sub
            wcNews1.FlashColor = ColorTranslator.FromHtml(Controller.FlashColor)
            wcNews1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcNews1.FontColor = ColorTranslator.FromHtml(Controller.FontColor)
            wcNews1.HotNewsColor = ColorTranslator.FromHtml(Controller.HotnewsColor)

            If Controller.GetParameter("FIX_FONT", Nothing) <> "" Then

                wcNews1.FontSize = CInt(Controller.FontSize)
                wcNews1.FontName = Controller.FontName
            Else
                If (Controller.FontName = "Microsoft Sans Serif" OrElse Controller.FontName.Trim().ToLower() = "Ms Sans Serif".Trim().ToLower()) AndAlso CDbl(Controller.FontSize) = 10 Then
                    Controller.FontName = "Microsoft Sans Serif"
                    wcNews1.FontSize = 12
                    wcNews1.FontName = Controller.FontName
                    Controller.FontSize = "12"
                Else
                    wcNews1.FontSize = CInt(Controller.FontSize)
                    wcNews1.FontName = Controller.FontName
                End If

            End If
            Controller.SetParameter("FIX_FONT", "TRUE")
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by text against the same resource strings AddContextMenu used
            ' to create them. A linked item gets image 3 and an unlinked one none.
            For Each MenuItem As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case MenuItem.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            MenuItem.Image = ImageList1.Images(3)
                        Else
                            MenuItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            MenuItem.Image = ImageList1.Images(3)
                        Else
                            MenuItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            MenuItem.Image = ImageList1.Images(3)
                        Else
                            MenuItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            MenuItem.Image = ImageList1.Images(3)
                        Else
                            MenuItem.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Only calls the base method. The Try just logs any exception it raises.
    ''' </summary>
    Public Overrides Sub UpdateFont()
        Try
            MyBase.UpdateFont()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Public Overrides Sub UpdateFlash()
        If Me.wcNews1 IsNot Nothing Then
            Me.wcNews1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    Public Overrides Sub UpdateAutoComplete()
        If Me.wcNews1 IsNot Nothing Then
            Me.wcNews1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub
    ''' <summary>
    ''' Copies the control's agreement into the global TemplateList.AgreeMentRSS. When the user
    ''' agreed and the stored feed differs, it writes the current DEFAULT_RSS to DefaultRssFeed.ini
    ''' in UTF-8, overwriting it, so the check in the next LoadTemplate matches and keeps the
    ''' agreement.
    ''' </summary>
    Private Sub wcNews1_AcceptAgreeMent() Handles wcNews1.AcceptAgreeMent
        Dim Filepath As String = ""
        Dim FileContent As String = ""
        Try

            TemplateList.AgreeMentRSS = wcNews1.doAgreeRSS
            FileContent = wcNews1.DEFAULT_RSS
            If TemplateList.AgreeMentRSS = True AndAlso CheckCompareDefaultRssFeed(FileContent) = False Then
                If Not System.IO.Directory.Exists(MainConfig.LocalConfigNewsAgreementRssFeed) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalConfigNewsAgreementRssFeed)
                End If

                Filepath = IO.Path.Combine(MainConfig.LocalConfigNewsAgreementRssFeed, "DefaultRssFeed.ini")

                My.Computer.FileSystem.WriteAllText(Filepath, FileContent, False, System.Text.Encoding.UTF8)

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps a reference to the item in saveMsgBCS and has the item save itself under the local
    ''' config path. A Nothing item is ignored.
    ''' </summary>
    Private Sub wcNew1_SaveMsgBCS(ByVal oitem As prjNews.clsNewsIDList) Handles wcNews1.saveMsgBCS
        Try
            If oitem IsNot Nothing Then
                saveMsgBCS = oitem
                oitem.Save(MainConfig.LocalConfigPath)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub


    ''' <summary>
    ''' Goes through this form's Active override, so activating the control also refreshes the
    ''' title.
    ''' </summary>
    Private Sub wcNews1_Activeted() Handles wcNews1.Activeted
        Active()
    End Sub

    ''' <summary>
    ''' Records the symbol locally before the main window starts its own drag handling with the
    ''' symbol and its color.
    ''' </summary>
    Private Sub wcNews1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcNews1.Drag
        CurrentDragSymbol = Symbol
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcNews1_Disableloading() Handles wcNews1.Disableloading
        If wcNews1 IsNot Nothing Then
            Me.SetHideLoading()
        End If
    End Sub

    Private Sub wcNews1_EnableLoading() Handles wcNews1.EnableLoading
        If wcNews1 IsNot Nothing Then
            Me.SetShowLoading()
        End If
    End Sub

    ''' <summary>
    ''' Runs CheckVisibleStandardTemplate for this module before the main portal opens the insight
    ''' file.
    ''' </summary>
    Private Sub wcNews1_OpenPopupNewsInsight(ByVal strFileName As String) Handles wcNews1.OpenPopupNewsInsight
        Try
            Dim ModuleControl As IntPtr
            CheckVisibleStandardTemplate(Me.Name, ModuleControl)
            My.Forms.mdiPortal.OpenNewsDetailInsight(strFileName)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcWew1_ItemDoubleClickBCS(ByVal strID As String, ByVal oitem As Object) Handles wcNews1.ItemDoubleClickBCS
        Try
            My.Forms.mdiPortal.OpenNewsDetailBCS(strID, oitem)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' All text arguments are trimmed before the main portal opens the detail window. The third
    ''' argument is always an empty string.
    ''' </summary>
    Private Sub wcNews1_ItemDoubleClick(ByVal NewsID As String, ByVal strSource As String, ByVal bCanReadNews As Boolean, ByVal strTempSymbol As String, ByVal strTempNewsefinColumnId As String, ByVal strTempNewsefinColumnTypeId As String, ByVal strTempNewsefinColumnFile As String) Handles wcNews1.ItemDoubleClick
        Try

            My.Forms.mdiPortal.OpenNewsDetail(NewsID, strSource, "", bCanReadNews, strTempSymbol.Trim(), strTempNewsefinColumnId.Trim(), strTempNewsefinColumnTypeId.Trim(), strTempNewsefinColumnFile.Trim())
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' After each load: the base is told, the template is saved, and the date label is refreshed
    ''' without "(dd/mm/yy)". If the load came from a reset, the Reset button is unchecked and its
    ''' click handler, removed by ClickReset, is attached again. doReset makes sure it is attached
    ''' only once, so one click never runs ClickReset twice.
    ''' </summary>
    Private Sub wcNews1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNews1.LoadComplete
        Try
            Me.LoadComplete(Symbol, TypeSymbol)
            UpdateTemplate()
            If LabelButtonDate IsNot Nothing Then

                Me.LabelButtonDate.Text = wcNews1.LabelDate.Text.Replace("(dd/mm/yy)", "")
            End If
            If ToolButtonReset IsNot Nothing AndAlso doReset Then
                ToolButtonReset.doChecked = False
                AddHandler ToolButtonReset.Click, AddressOf ClickReset
                doReset = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds the arrange, link, clone and appearance items. The link item texts must stay equal to
    ''' the resource strings RefreshProperties matches on, and images 0, 1 and 5 of ImageList1 are
    ''' assumed to exist.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        Try
            With Me.ContextMenuStrip1
                Me.RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BRING_TO_FRONT, ImageList1.Images(0), AddressOf ArrangeToolStriptMenuItem_Click)
                Me.RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_SEND_TO_BACK, ImageList1.Images(1), AddressOf ArrangeToolStriptMenuItem_Click)

                .Items.Add("SendLink", ImageList1.Images(5)).Name = "SendLink"
                .Items.Add("-")
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_1, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_2, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_3, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_4, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLONE).Name = My.Resources.resContextMenu.TEXT_MENU_CLONE

                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_FONT, Nothing, AddressOf Me.AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_FONT_COLOR, Nothing, AddressOf Me.AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_HOTNEWS_COLOR, Nothing, AddressOf Me.AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BG_COLOR, Nothing, AddressOf Me.AppearanceToolStripMenuItem_Click)
                Me.CreateCommunity()
                Me.CreateMenuHelpOnline()
            End With

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The symbol is trimmed and upper-cased before the lookups. If it is in neither dicSET nor
    ''' dicTFEXALL, all four analysis items are disabled. If it is only in dicTFEXALL, only volume
    ''' analysis stays enabled. If it is in dicSET, all four are enabled. SetValue_OpenWith is
    ''' outside the Try, so it runs even after a logged error.
    ''' </summary>
    Private Sub wcNews1_OpenWith(ByVal Symbol As String) Handles wcNews1.OpenWith
        Try
            If Not dicSET.ContainsKey(Symbol.Trim().ToUpper()) AndAlso Not dicTFEXALL.ContainsKey(Symbol.Trim().ToUpper()) Then
                Me.NetProfitToolStripMenuItem.Enabled = False
                Me.DividendAnalysisToolStripMenuItem.Enabled = False
                Me.FundamentalToolStripMenuItem.Enabled = False
                Me.VolumeAnalysisToolStripMenuItem.Enabled = False
            ElseIf Not dicSET.ContainsKey(Symbol.Trim().ToUpper()) Then
                Me.NetProfitToolStripMenuItem.Enabled = False
                Me.DividendAnalysisToolStripMenuItem.Enabled = False
                Me.FundamentalToolStripMenuItem.Enabled = False
                Me.VolumeAnalysisToolStripMenuItem.Enabled = True
            Else
                Me.NetProfitToolStripMenuItem.Enabled = True
                Me.DividendAnalysisToolStripMenuItem.Enabled = True
                Me.FundamentalToolStripMenuItem.Enabled = True
                Me.VolumeAnalysisToolStripMenuItem.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Me.SetValue_OpenWith(Symbol)
    End Sub
    Private Sub wcNews1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcNews1.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub
    ''' <summary>
    ''' Stores the source name and rebuilds the window title right away.
    ''' </summary>
    Private Sub wcNews1_SendSourceName(ByVal SourceName As String) Handles wcNews1.SendSourceName
        StrSouceName = SourceName
        Me.SetTitleText()
    End Sub

    ''' <summary>
    ''' Builds the title from the caption, then the source name or else the market name, then the
    ''' sector title. The quotes around Sector are removed before the dicSector lookup. Example:
    ''' caption "News", source "X" and sector "'BANK'" titled "Banking" give "News : X : Banking".
    ''' </summary>
    Private Sub SetTitleText()
        Try
            Dim strSectorName As String = ""
            If wcNews1 IsNot Nothing AndAlso wcNews1.Sector <> "" AndAlso dicSector.ContainsKey(wcNews1.Sector.Replace("'", "")) Then
                strSectorName = " : " & dicSector(wcNews1.Sector.Replace("'", "")).Title
            End If
            If StrSouceName <> "" Then
                Me.SetTextForm(Me.Controller.Caption & " : " & StrSouceName & strSectorName)
            ElseIf strMarketName = "" Then
                Me.SetTextForm(Me.Controller.Caption & strSectorName)
            Else
                Me.SetTextForm(Me.Controller.Caption & " : " & strMarketName & strSectorName)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The base activation runs first, and then the title is rebuilt from the current source,
    ''' market and sector.
    ''' </summary>
    Public Overrides Sub Active()
        MyBase.Active()
        SetTitleText()
    End Sub
    ''' <summary>
    ''' Shows or hides the Reset button and the date label together, then invalidates the form so
    ''' the title bar is redrawn.
    ''' </summary>
    Private Sub wcNews1_ShowDetailInTitleBar(ByVal doDisplay As Boolean) Handles wcNews1.ShowDetailInTitleBar
        Try
            If ToolButtonReset IsNot Nothing Then
                ToolButtonReset.Visible = doDisplay

            End If

            If LabelButtonDate IsNot Nothing Then
                LabelButtonDate.Visible = doDisplay
            End If
            Me.Invalidate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
    ''' <summary>
    ''' Marks a reset as running and detaches this handler, so further clicks do nothing until
    ''' LoadComplete attaches it again. Then the control's own reset runs.
    ''' </summary>
    Private Sub ClickReset(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            doReset = True
            RemoveHandler ToolButtonReset.Click, AddressOf ClickReset
            wcNews1.Button_reset_Click(sender, New System.EventArgs)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Loads the control only when CreateNewsControl has made one.
    ''' </summary>
    Private Sub News_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If wcNews1 Is Nothing Then Exit Sub
        wcNews1.LoadControl()

    End Sub

    ''' <summary>
    ''' Creates the two title-bar items once the form is shown. The Reset button is a checkbox item
    ''' whose box is not drawn, and the date label is title text. Both start hidden until
    ''' ShowDetailInTitleBar shows them. The Reset click handler is attached here for the first
    ''' time; after that, ClickReset and LoadComplete remove and re-add it.
    ''' </summary>
    Private Sub News_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If wcNews1 Is Nothing Then Exit Sub
        Try
            ToolButtonReset = New ButtonItem
            With ToolButtonReset
                .Text = "Reset"
                .isCheckbox = True
                .isTitleText = False
                .NotDrawCheckbox = True
                .Visible = False
                .CanChecked = False
                .BackColor = Color.MidnightBlue
                .BorderColor = Color.Gray
                .SpaceRight = 8
                .FontOfText = New Font("Arial", 9)
                .ForeColor = MainColor.FontRemark
            End With
            ListButtons.Add(ToolButtonReset)
            AddHandler ToolButtonReset.Click, AddressOf ClickReset

            LabelButtonDate = New ButtonItem
            With Me.LabelButtonDate
                .Text = Me.wcNews1.LabelDate.Text.Replace("(dd/mm/yy)", "")
                .isCheckbox = True
                .isTitleText = True
                .Visible = False
                .BackColor = Nothing
                .BorderColor = Nothing
                .SpaceRight = 40
                .FontOfText = New Font("Arial", 10, FontStyle.Bold)
                .ForeColor = MainColor.FontRemark
            End With
            ListButtons.Add(LabelButtonDate)

            Me.wcNews1.ResizeNews()
            Me.Invalidate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The market passed on is decided by lookup: "SET" when dicSET has the symbol, then "TFEX"
    ''' when dicTFEXALL has it, and otherwise the type the control reported. Unlike OpenWith, the
    ''' symbol is looked up as given, without trimming or case folding. The IR link is updated for
    ''' the symbol in every case.
    ''' </summary>
    Private Sub wcNews1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNews1.StartGetWs
        Try
            If (dicSET.ContainsKey(Symbol)) Then
                Me.StartGetWs(Symbol, "SET")
            ElseIf (dicTFEXALL.ContainsKey(Symbol)) Then
                Me.StartGetWs(Symbol, "TFEX")
            Else
                Me.StartGetWs(Symbol, TypeSymbol)
            End If

            My.Forms.mdiPortal.SetLinkIR(Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Ends a drag started from the list: stops the main window's drag timer, clears and hides the
    ''' floating symbol label, resets the timer interval to 200 ms and clears the drag flag.
    ''' </summary>
    Private Sub wcNews1_MouseUpOnListView() Handles wcNews1.MouseUpOnListView
        Try
            My.Forms.mdiPortal.TimerDragDrop.Stop()
            My.Forms.mdiPortal.LabelSymbol.Text = ""
            My.Forms.mdiPortal.LabelSymbol.Visible = False
            My.Forms.mdiPortal.TimerDragDrop.Interval = 200
            frmMainAppRef.booDragDrop = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
    Private Sub wcNews1_RegisSpacebar() Handles wcNews1.RegisSpacebar
        RegisSpacebar()
    End Sub
    Private Sub wcNews1_UnRegisSpacebar() Handles wcNews1.UnRegisSpacebar
        UnRegisSpacebar()
    End Sub
    ''' <summary>
    ''' The shared RSS detail window is created only once and then reused. The main window's browser
    ''' document is cleared with OpenNew before the feed path is opened; the window is then shown
    ''' and brought to the front.
    ''' </summary>
    Private Sub wcNews1_OpenRSS(ByVal RSSPATH As String) Handles wcNews1.OpenRSS
        Try
            If My.Forms.mdiPortal.frmRSS Is Nothing Then
                My.Forms.mdiPortal.frmRSS = New frmShowDetailRSS
            End If
            My.Forms.mdiPortal.WebBrowser1.Document.OpenNew(True)
            My.Forms.mdiPortal.frmRSS.OpenRSS(RSSPATH)
            My.Forms.mdiPortal.frmRSS.Show()
            My.Forms.mdiPortal.frmRSS.BringToFront()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The interval is stored in the controller at once, under the key LoadTemplate reads into
    ''' strInterValRSS.
    ''' </summary>
    Private Sub wcNews1_SaveIntervalRSS(ByVal Interval As String) Handles wcNews1.SaveIntervalRSS
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_RSS_INTERVAL, Interval)
    End Sub

    ''' <summary>
    ''' Runs CheckVisibleStandardTemplate first. URLs containing "/StockInsight/File/" open in the
    ''' insight viewer; the Text compare method makes every check here ignore case. URLs whose host
    ''' contains either of the two listed domain fragments get extra parameters from
    ''' InitialParamForWebobviNex. All other URLs go to DetectOpenLinkUrl.
    ''' </summary>
    Private Sub wcNews1_OpenNewWindowWithUrl(ByVal Url As String, ByVal UrlContext As String) Handles wcNews1.OpenNewWindowWithUrl
        Dim ModuleControl As IntPtr
        CheckVisibleStandardTemplate(Me.Name, ModuleControl)

        If InStr(Url.ToLower(), "/StockInsight/File/", CompareMethod.Text) > 0 Then
            My.Forms.mdiPortal.OpenNewsDetailInsight(Url)
        Else
            If InStr(Url.ToLower(), ".obvinex.", CompareMethod.Text) > 0 OrElse InStr(Url.ToLower(), ".examplehost.", CompareMethod.Text) > 0 Then
                Url = Url & InitialParamForWebobviNex(Url, True)
            End If
            mdlFunctions.DetectOpenLinkUrl(Url)
        End If
    End Sub
    ''' <summary>
    ''' CStr gives "True" or "False", which LoadTemplate reads back ignoring case. Unauthorized
    ''' modules do not store the choice.
    ''' </summary>
    Private Sub wcNews1_DisplayStockInsightChange() Handles wcNews1.DisplayStockInsightChange
        If Authorize Then

            Me.Controller.SetParameter("DisplayStockInsight", CStr(Me.wcNews1.DisplayStockInsight))
        End If
    End Sub

    ''' <summary>
    ''' Web service messages are logged only when the user ID contains one of the two listed IDs,
    ''' ignoring case; for every other user they are dropped.
    ''' </summary>
    Private Sub wcNews1_LogGetWebService(ByVal strMsg As String) Handles wcNews1.LogGetWebService
        Try
            If InStr(MainConfig.UserID, "98-testuser1", CompareMethod.Text) > 0 OrElse InStr(MainConfig.UserID, "98-testuser2", CompareMethod.Text) > 0 Then
                AddErrorToLog("News : " & strMsg)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


End Class
