' Sets up the per-user folder tree on disk, records every derived path in MainConfig, and builds
' the connection setting the portal starts with. CreateApplicationFolder computes the root and
' user paths and makes sure the versioned template folder exists, seeding it when it is new from
' the newest template folder in the user area or, failing that, from a legacy location under the
' Documents folder. It then creates the remaining config, cache, theme and feature folders.
' InitialSetIpport reads MainConfig.LocalConfigConnectionFile, so it needs CreateApplicationFolder
' to have run first. Both methods log failures through AddErrorToLog instead of throwing, and they
' share state only through MainConfig, MainConnection and bIsAutoImportTemplate.
Partial Class mdiPortal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs top to bottom. Paths are assigned before the folders are created, so a path stays set
    ''' even when creating its folder later fails and the outer catch skips the rest.
    ''' </summary>
    Private Sub CreateApplicationFolder()
        Dim strVersionBackUp As String = ""
        Try

            ' Whatever this returns becomes the suffix of the versioned folder, Template_<value>,
            ' and also names the per-version backup folder further down.
            strVersionBackUp = GetVersionBackUp()
            ' The root folder is created at once, because every other path in this method is built
            ' beneath it.
            MainConfig.LocalRootPath = strAppDataLocalRootPath

            If Not System.IO.Directory.Exists(MainConfig.LocalRootPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalRootPath)
            End If

            ' This path is not created here. The nested CreateDirectory calls below create it as a
            ' side effect, and it is checked again near the end. An empty UserID leaves the path
            ' ending in "\User\".
            MainConfig.LocalUserPath = MainConfig.LocalRootPath + "\User\" + MainConfig.UserID

            '#Old Config
            Dim strDataPath As String = ""
            Dim strOldDataPath As String = ""
            ' Legacy data location under the user's Documents (Personal) folder. It is only read
            ' if seeding from the user area fails.
            Dim strMydocument As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\obviNex\SmartPortal"
            ' Stays False unless one of the two copies below finishes, and that decides whether
            ' the legacy location is tried.
            Dim bIsCopySuccess As Boolean = False

            Try

                ' Seeding happens only when the versioned folder does not exist yet. In practice
                ' that means the first run for a new version value, which then starts from a copy
                ' of the newest older template folder.
                MainConfig.LocalTemplatePath = MainConfig.LocalUserPath + "\Template_" + strVersionBackUp
                If Not System.IO.Directory.Exists(MainConfig.LocalTemplatePath) Then
                    Dim strVersion As String = ""
                    Dim strTimeStamp As String = ""
                    Dim dirInfo As System.IO.DirectoryInfo
                    Try
                        Dim dir As New System.IO.DirectoryInfo(MainConfig.LocalUserPath)
                        ' Used as a guard before listing subfolders. If Dir returns an empty
                        ' string the scan is skipped, and strVersion stays empty.
                        If Microsoft.VisualBasic.FileSystem.Dir(MainConfig.LocalUserPath, FileAttribute.Directory) <> "" Then
                            For Each dirInfo In dir.GetDirectories
                                '------------< Check TimeStamp of latest version folder >------------
                                If InStr(dirInfo.Name.ToUpper, "TEMPLATE", CompareMethod.Text) > 0 AndAlso dirInfo.Name.ToUpper <> "BACKUP_TEMPLATE" Then
                                    If strVersion = "" Then
                                        strVersion = dirInfo.Name
                                        strTimeStamp = dirInfo.LastWriteTimeUtc.ToString("yyyyMMddHHmmss")
                                    Else
                                        ' The fixed-width yyyyMMddHHmmss form makes plain string
                                        ' comparison chronological. For example, "...093000" is
                                        ' less than "...100000", so the folder written later wins.
                                        ' The comparison is strict, so on a same-second tie the
                                        ' folder listed first is kept.
                                        If dirInfo.LastWriteTimeUtc.ToString("yyyyMMddHHmmss") > strTimeStamp Then
                                            strVersion = dirInfo.Name
                                            strTimeStamp = dirInfo.LastWriteTimeUtc.ToString("yyyyMMddHHmmss")
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    Catch ex As Exception
                        ' If the listing throws partway through, strVersion keeps the best
                        ' candidate found so far, and the copy below still uses it.
                        AddErrorToLog("Error Check Latest Folder Template From Local (New Path) : " & ex.Message)
                    End Try

                    '------------< Copy Template Folder >------------
                    Try
                        ' When nothing was found, the target is not created here. That is what
                        ' lets the legacy-path branch run afterwards.
                        If strVersion <> "" AndAlso strTimeStamp <> "" Then
                            ' The target is created before the copy, and CopyDirectory then fills
                            ' it with the contents of the chosen folder. From here on the target
                            ' exists even if the copy fails.
                            System.IO.Directory.CreateDirectory(MainConfig.LocalTemplatePath)
                            If System.IO.Directory.Exists(MainConfig.LocalUserPath & "\" & strVersion) Then
                                AddErrorToLog("Copy Folder Template From Local (New Path) : " & strVersion)
                                My.Computer.FileSystem.CopyDirectory(MainConfig.LocalUserPath & "\" & strVersion, MainConfig.LocalTemplatePath)
                                bIsCopySuccess = True

                                ' The auto-import flag is only considered after a successful copy
                                ' from the user area. This code only ever sets it to True, never
                                ' back to False.
                                If dictPermission.ContainsKey(FeatureType.ImportTemplate) Then
                                    Dim strIsAutoImportTemplate As String = Decode(GetValuePermission(FeatureType.ImportTemplate, "SUPPORT_AUTO_IMPORT_TEMPLATE"))
                                    If strIsAutoImportTemplate Is Nothing Then strIsAutoImportTemplate = ""
                                    strIsAutoImportTemplate = strIsAutoImportTemplate.ToUpper.Trim
                                    ' The permission value is decoded, trimmed and upper-cased, so
                                    ' " y " or "true" also count. A missing value becomes "",
                                    ' which turns nothing on.
                                    If strIsAutoImportTemplate = "Y" OrElse strIsAutoImportTemplate = "1" OrElse strIsAutoImportTemplate = "TRUE" Then
                                        bIsAutoImportTemplate = True
                                    End If
                                End If

                            End If
                        End If
                    Catch ex As Exception
                        AddErrorToLog("Error Copy Folder Template From Local (New Path) : " & ex.Message & ", " & strVersion)
                    End Try

                End If

                If bIsCopySuccess = False Then
                    strDataPath = strMydocument + "\User\" + MainConfig.UserID
                    strOldDataPath = strDataPath + "\Template_" + strVersionBackUp
                    ' The legacy branch needs both conditions: no successful copy, and a target
                    ' folder that is still absent. So in practice it runs only when the user-area
                    ' scan found no candidate.
                    If Not System.IO.Directory.Exists(MainConfig.LocalTemplatePath) Then
                        Dim strVersion As String = ""
                        Dim strTimeStamp As String = ""
                        Dim dirInfo As System.IO.DirectoryInfo
                        Try
                            ' Uses the same selection rules as the user-area scan, applied to the
                            ' legacy folder under Documents.
                            Dim dir As New System.IO.DirectoryInfo(strDataPath)
                            If Microsoft.VisualBasic.FileSystem.Dir(strDataPath, FileAttribute.Directory) <> "" Then
                                For Each dirInfo In dir.GetDirectories
                                    '------------< Check TimeStamp of latest version folder >------------
                                    If InStr(dirInfo.Name.ToUpper, "TEMPLATE", CompareMethod.Text) > 0 AndAlso dirInfo.Name.ToUpper <> "BACKUP_TEMPLATE" Then
                                        If strVersion = "" Then
                                            strVersion = dirInfo.Name
                                            strTimeStamp = dirInfo.LastWriteTimeUtc.ToString("yyyyMMddHHmmss")
                                        Else
                                            If dirInfo.LastWriteTimeUtc.ToString("yyyyMMddHHmmss") > strTimeStamp Then
                                                strVersion = dirInfo.Name
                                                strTimeStamp = dirInfo.LastWriteTimeUtc.ToString("yyyyMMddHHmmss")
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ' As above, a partial scan still passes its best candidate to the copy
                            ' step.
                            AddErrorToLog("Error Check Latest Folder Template From Local (Old Path) : " & ex.Message)
                        End Try

                        '------------< Copy Template Folder >------------
                        Try
                            If strVersion <> "" AndAlso strTimeStamp <> "" Then
                                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplatePath)
                                If System.IO.Directory.Exists(strDataPath & "\" & strVersion) Then
                                    AddErrorToLog("Copy Folder Template From Local (Old Path) : " & strVersion)
                                    ' Unlike the user-area copy, a copy from the legacy location
                                    ' never touches the auto-import flag.
                                    My.Computer.FileSystem.CopyDirectory(strDataPath & "\" & strVersion, MainConfig.LocalTemplatePath)
                                    bIsCopySuccess = True
                                End If
                            End If
                        Catch ex As Exception
                            AddErrorToLog("Error Copy Folder Template From Local (Old Path) : " & ex.Message & ", " & strVersion)
                        End Try

                    End If
                End If


                ' Guarantees the versioned template folder exists, even empty, when neither source
                ' gave a copy, because the feature subfolders below are placed inside it.
                If Not System.IO.Directory.Exists(MainConfig.LocalTemplatePath) Then System.IO.Directory.CreateDirectory(MainConfig.LocalTemplatePath)

                MainConfig.LocalConfigPath = MainConfig.LocalUserPath + "\Config"
                MainConfig.LocalConfigRemindUserExpiredPath = IO.Path.Combine(MainConfig.LocalConfigPath, "RemindUserExpired")
                If Not System.IO.Directory.Exists(MainConfig.LocalConfigRemindUserExpiredPath) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalConfigRemindUserExpiredPath)
                End If

                MainConfig.LocalConfigNewsAgreementRssFeed = IO.Path.Combine(MainConfig.LocalConfigPath, "NewsRssFeed")
                If Not System.IO.Directory.Exists(MainConfig.LocalConfigNewsAgreementRssFeed) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalConfigNewsAgreementRssFeed)
                End If

                ' Only the path is set here. The folder itself is created at the end of the method
                ' inside its own try.
                MainConfig.LocalConfigToolPath = MainConfig.LocalUserPath + "\ToolsConfig"

                If Not System.IO.Directory.Exists(MainConfig.LocalConfigPath) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalConfigPath)
                End If

                MainConfig.LocalCacheChart = MainConfig.LocalUserPath + "\Chart"
                If Not System.IO.Directory.Exists(MainConfig.LocalCacheChart) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalCacheChart)
                End If
                '--------------------< Default Template >--------------------
                If Not System.IO.Directory.Exists(MainConfig.LocalUserPath + "\BackUp_Template") Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalUserPath + "\BackUp_Template")
                End If

                ' The backup is taken once per version value. Once BackUp_Template\<version>
                ' exists, later runs skip this block entirely.
                If Not System.IO.Directory.Exists(MainConfig.LocalUserPath + "\BackUp_Template\" + GetVersionBackUp()) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalUserPath + "\BackUp_Template\" + GetVersionBackUp())

                    If System.IO.Directory.Exists(MainConfig.LocalUserPath + "\Template") Then
                        ' The source is the unversioned Template folder. If that folder is absent,
                        ' the backup folder is still created empty, and because it now exists the
                        ' copy is not attempted again.
                        My.Computer.FileSystem.CopyDirectory(MainConfig.LocalUserPath + "\Template\", MainConfig.LocalUserPath + "\BackUp_Template\" + GetVersionBackUp() + "\")
                    End If
                End If
                ' Derived only after the template path is final, so it points inside the versioned
                ' folder.
                MainConfig.LocalTemplateUserFundRankingPath = MainConfig.LocalTemplatePath + "\FundRanking"
            Catch ex As Exception
                ' Any failure in the block above leaves the template path pointing at the
                ' unversioned Template folder, so the sub-paths derived from it below still
                ' resolve. Other paths the block had not reached yet keep their earlier values.
                AddErrorToLog("Error Create Folder Template : " & ex.Message)
                MainConfig.LocalTemplatePath = MainConfig.LocalUserPath + "\Template"
                MainConfig.LocalTemplateUserFundRankingPath = MainConfig.LocalTemplatePath + "\FundRanking"
            End Try

            MainConfig.LocalConfigColorFile = MainConfig.LocalConfigPath + "\Color.xml"
            MainConfig.LocalConfigGeneralFile = MainConfig.LocalConfigPath + "\General.xml"
            MainConfig.LocalConfigConnectionFile = MainConfig.LocalConfigPath + "\Connection.xml"
            MainConfig.LocalConfigTemplateFile = MainConfig.LocalConfigPath + "\Template.xml"
            MainConfig.LocalConfigChartSetting = MainConfig.LocalConfigPath + "\ChartSetting.xml"
            MainConfig.LocalStandardTemplate = MainConfig.LocalConfigPath + "\StandardTemplates.xml"
            MainConfig.LocalDetailNews = MainConfig.LocalConfigPath + "\DetailNews.xml"
            MainConfig.LocalRSS = MainConfig.LocalConfigPath + "\RSS.xml"
            '------------------< Create Folder SmartAlert >------------------
            MainConfig.LocalSmartAlertPath = MainConfig.LocalUserPath + "\SmartAlert"
            MainConfig.LocalSmartAlertDetail = MainConfig.LocalSmartAlertPath + "\SmartAlertDetail.xml"

            MainConfig.LocalConfigAlertFile = MainConfig.LocalConfigPath + "\Alert.xml" ' --- Alert Config
            MainConfig.LocalConfigAlertPopupFile = MainConfig.LocalConfigPath + "\AlertPopup.xml" ' --- Alert Popup Contain Offset and Text
            MainConfig.LocalConfigFontFile = MainConfig.LocalConfigPath + "\Font.xml" ' --- Font Config
            MainConfig.LocalConfigBCSFile = MainConfig.LocalConfigPath + "\BCS.xml" ' --- BCS Config
            '------------------< Create Theme Folder >------------------
            MainConfig.LocalConfigTheme = MainConfig.LocalUserPath + "\Theme"                 'Save All Theme Folder 
            ' A real path of this system: the theme pictures in it are opened by GDI+ (Image.FromFile), which takes no "\" for a separator under Mono.
            MainConfig.LocalConfigPicTheme = (MainConfig.LocalConfigTheme + "\Img").Replace("\"c, IO.Path.DirectorySeparatorChar)       'Save All Pic in Theme Folder 

            MainConfig.LocalTemplateUserPortfolioPath = MainConfig.LocalTemplatePath + "\Portfolio"

            MainConfig.LocalTemplateWebServicePath = MainConfig.LocalTemplatePath + "\TemplateWS"
            '---------------------< Cache Path >---------------------
            MainConfig.LocalCachePath = MainConfig.LocalRootPath + "\Cache"
            MainConfig.LocalTemplateUserScanTopFundamentalPath = MainConfig.LocalTemplatePath + "\ScanTopFundamental"
            MainConfig.LocalTemplateUserToTalScanPath = MainConfig.LocalTemplatePath + "\TotalScan"

            MainConfig.LocalConfigTradeLineOrders = IO.Path.Combine(MainConfig.LocalConfigPath, "TradeLineOrders")
            If Not System.IO.Directory.Exists(MainConfig.LocalConfigTradeLineOrders) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalConfigTradeLineOrders)
            End If
            ' Path.Combine keeps the embedded backslash, which gives the nested folders
            ' TradeLineOrders\TermsAndConditions and TradeLineOrders\Logs. The parent was already
            ' created just above.
            MainConfig.LocalConfigTradeLineOrdersConfirmTermsAndConditions = IO.Path.Combine(MainConfig.LocalConfigPath, "TradeLineOrders\TermsAndConditions")
            If Not System.IO.Directory.Exists(MainConfig.LocalConfigTradeLineOrdersConfirmTermsAndConditions) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalConfigTradeLineOrdersConfirmTermsAndConditions)
            End If
            MainConfig.LocalConfigTradeLineOrdersLogs = IO.Path.Combine(MainConfig.LocalConfigPath, "TradeLineOrders\Logs")
            If Not System.IO.Directory.Exists(MainConfig.LocalConfigTradeLineOrdersLogs) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalConfigTradeLineOrdersLogs)
            End If

            MainConfig.LocalTemplateUserFundScreenerPath = MainConfig.LocalTemplatePath + "\FundScreener"
            MainConfig.LocalTemplateUserAdvanceTechnicalScanPath = MainConfig.LocalTemplatePath + "\AdvanceTechnicalScan"
            MainConfig.LocalTemplateUserSmartRankingPath = MainConfig.LocalTemplatePath + "\SmartRanking"
            MainConfig.LocalTemplateUserPriceAdvancePath = MainConfig.LocalTemplatePath + "\PriceAdvance"
            MainConfig.LocalTemplateUserTradescript = MainConfig.LocalTemplatePath + "\Tradescript"
            MainConfig.LocalTemplateUserBackTest = MainConfig.LocalTemplatePath + "\BackTest"
            MainConfig.LocalFavoriteFolderPath = MainConfig.LocalTemplatePath + "\MyFavorite"

            ' Checked again here so the root and user folders exist even when the inner block
            ' failed before creating anything beneath them.
            If Not System.IO.Directory.Exists(MainConfig.LocalRootPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalRootPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalUserPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalUserPath)
            End If
            ' These checks are not guarded one by one. The first exception jumps to the outer
            ' catch, and every folder after it in the list is left uncreated.
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserTradescript) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserTradescript)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserFundRankingPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserFundRankingPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalCachePath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalCachePath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserPortfolioPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserPortfolioPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateWebServicePath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateWebServicePath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalConfigTheme) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalConfigTheme)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalConfigPicTheme) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalConfigPicTheme)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserScanTopFundamentalPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserScanTopFundamentalPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserToTalScanPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserToTalScanPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserFundScreenerPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserFundScreenerPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalSmartAlertPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalSmartAlertPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserSmartRankingPath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserSmartRankingPath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserPriceAdvancePath) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserPriceAdvancePath)
            End If
            If Not System.IO.Directory.Exists(MainConfig.LocalTemplateUserBackTest) Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalTemplateUserBackTest)
            End If
            ' These last two folders have their own try with an empty catch, so a failure here is
            ' silently ignored and nothing is logged.
            Try
                If Not System.IO.Directory.Exists(MainConfig.LocalFavoriteFolderPath) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalFavoriteFolderPath)
                End If
            Catch ex As Exception

            End Try
            Try
                If Not System.IO.Directory.Exists(MainConfig.LocalConfigToolPath) Then
                    System.IO.Directory.CreateDirectory(MainConfig.LocalConfigToolPath)
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' The log entry combines the declaring type, the method signature, the message and the
            ' line number returned by GetErrorLineNumber.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Chooses MainConnection from three sources in priority order: an already loaded proxy
    ''' connection, the saved Connection.xml, and the detected system proxy. Every path ends with
    ''' MainConnection set to a non-Nothing value.
    ''' </summary>
    Private Sub InitialSetIpport()
        Try
            '---------------< For Excel Summary Report >---------------
            If MainProxyConnection IsNot Nothing AndAlso MainProxyConnection.Filename <> "" Then
                ' A proxy connection that is already loaded takes precedence, and the file on disk
                ' is not read at all in that case.
                MainConnection = MainProxyConnection.Clone
            Else
                Try
                    ' Depends on the config path that CreateApplicationFolder set. If the load
                    ' throws, MainConnection keeps whatever it held before, and the catch below
                    ' only logs the error.
                    MainConnection = DirectCast(TorneRel.Libraries.Serialization.SerializeProvider.Load(MainConfig.LocalConfigConnectionFile, GetType(clsConnectionSetting)), clsConnectionSetting)
                    ' The password is kept apart from the XML. When the loaded setting has none,
                    ' it is read from a sibling file, for example Config\Connection.xml becomes
                    ' Config\Connection.txt, but only if that file exists.
                    If MainConnection.Filename <> "" AndAlso MainConnection.ProxyPassword = "" Then
                        ' Replace acts on every ".xml" in the whole path, not only the extension.
                        Dim strFilePath As String = MainConfig.LocalConfigConnectionFile.Replace(".xml", ".txt")
                        Dim bIsPassFileExists As Boolean = My.Computer.FileSystem.FileExists(strFilePath)
                        If bIsPassFileExists Then
                            MainConnection.ProxyPassword = MainConnection.Decrypt(strFilePath)
                        End If
                    End If
                Catch ex As Exception
                    AddErrorToLog("InitialSetIpport 3" & ex.Message)
                End Try

                Try
                    ' A failed load or an empty Filename means no saved settings, so a fresh
                    ' setting replaces whatever was loaded.
                    If MainConnection Is Nothing OrElse MainConnection.Filename = "" Then
                        MainConnection = New clsConnectionSetting
                    End If

                    ' Without saved settings, the system proxy is used when one is reported.
                    ' Otherwise the setting stays at whatever values the new instance started
                    ' with.
                    If MainConnection.Filename = "" Then
                        Dim strPath As String() = Nothing
                        If GetIPProxyServer() <> "" Then
                            ' The value is expected as host:port. For example "proxy:8080" gives
                            ' ProxyAddress "proxy" and ProxyPort "8080". A value without a colon
                            ' makes strPath(1) throw after Firewall, ProxyType and ProxyAddress
                            ' are already set, and the catch below logs it.
                            strPath = GetIPProxyServer().Split(":"c)
                            With MainConnection
                                .Firewall = "Y"
                                .ProxyType = "HTTP"
                                .ProxyAddress = strPath(0)
                                .ProxyPort = strPath(1)
                                .Authentication = "N"
                            End With
                        End If
                    End If
                Catch ex As Exception
                    ' Errors from building the fallback setting are only logged, and the guard
                    ' after this block still ensures MainConnection is not Nothing.
                    AddErrorToLog("InitialSetIpport 2 " & ex.Message)
                End Try
            End If

            ' Last guard, so callers get an empty setting rather than Nothing.
            If MainConnection Is Nothing Then
                MainConnection = New clsConnectionSetting
            End If
        Catch ex As Exception
            ' Uses the same log format as CreateApplicationFolder, with type, method signature,
            ' message and line number.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
