' Holds the user's template state: the open templates, the active one, hotkey bindings,
' per-template detail text and startup settings. The hotkeys, details and startup settings are
' persisted through SerializeProvider, while the open templates and the active template are
' runtime-only. LoadTemplate is the main path. It reuses an already open template or fetches one
' from the template service or a local XML file, migrates older layouts, builds its windows and
' registers it with the main form's tabs. Many small broadcast methods walk every window of every
' open template and push a profile, column or template name into each window whose feature type
' matches. Hotkey, detail and delete methods keep the panel buttons, tab captions, hotkey list
' view and the saved configuration file in step with one another.
Imports System.Windows.Forms
Imports TorneRel.Libraries.Serialization
Imports System.Xml.Serialization
Imports TorneRel.Windows.Forms.Hotkey
Imports System.Collections.Generic
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports Newtonsoft.Json
Imports SmartPortal.mdlFunctions

''' <summary>
''' Serializable container for the template set. Members marked XmlIgnore stay out of XML
''' serialization, so a saved copy carries only hotkeys, details, formulars, startup template and
''' the public flags and lists.
''' </summary>
Public Class TemplateCollection

    Inherits SerializeProvider

    Private _Formulars As New List(Of String)
    Private _ActiveTemplate As Template
    Private _Templates As New List(Of Template)
    Private _HotKeys As New List(Of HotKey)
    ''' <summary>
    ''' Unlike its neighbours, this list starts as Nothing. It only exists once HotKeysReport is
    ''' assigned, for example by deserialization. Code that walks it, such as
    ''' GetHotkeyByFeatureReport and CheckingHotkey, needs it assigned first.
    ''' </summary>
    Private _HotKeysReport As List(Of HotKey)
    Private _StartTemplate As New StartupTemplate
    ''' <summary>
    ''' Screen resolution mode, captured once in the constructor from IsResolution and not refreshed
    ''' afterwards.
    ''' </summary>
    Private ModeScreen As EnumResolution
    Public ListOfGraphName As New List(Of String)
    ''' <summary>
    ''' Free-text descriptions keyed by template name. Read by GetDetialByNameTemplate and
    ''' maintained by UpdateDetialTemplate and DeleteDetialTemplateByName.
    ''' </summary>
    Private _DetialTemplates As New List(Of DetialTemplate)
    Public AgreeMentRSS As Boolean = False
    Public SyncronizeTemplate As Boolean = False
    Public ListOfTabTemplate As New List(Of String)
    ''' <summary>
    ''' Name of the template most recently brought to the front by LoadTemplate. It starts empty
    ''' until the first successful load.
    ''' </summary>
    Public currentTemplate As String = ""
    ''' <summary>
    ''' Excluded from XML serialization, so its value exists only for the current session.
    ''' </summary>
    <XmlIgnore()>
    Public p As String

    Public Property Formulars() As List(Of String)
        Get
            Return _Formulars
        End Get
        Set(ByVal Value As List(Of String))
            _Formulars = Value
        End Set
    End Property

#Region "DetialTemplates"

    Public Property DetialTemplates As List(Of DetialTemplate)
        Get
            Return _DetialTemplates
        End Get
        Set(ByVal value As List(Of DetialTemplate))
            _DetialTemplates = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Defers entirely to SerializeProvider.Save. Other methods in this class save through the
    ''' overload that takes the configuration file path.
    ''' </summary>
    Public Overrides Sub Save()
        MyBase.Save()
    End Sub

#Region "Public Const"

    Public Property StartTemplate As StartupTemplate
        Get
            Return _StartTemplate
        End Get
        Set(ByVal value As StartupTemplate)
            _StartTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Standard hotkey bindings: each HotKey pairs a template name (NameTemplate) with a key code
    ''' (cb). UpdateHotkey keeps at most one entry per name, ignoring case, by updating in place
    ''' before it adds anything.
    ''' </summary>
    Public Property HotKeys As List(Of HotKey)
        Get
            Return _HotKeys
        End Get
        Set(ByVal value As List(Of HotKey))
            _HotKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Report hotkeys use the same HotKey type, but NameTemplate holds a number that
    ''' GetHotkeyByFeatureReport converts to a FeatureType.
    ''' </summary>
    Public Property HotKeysReport As List(Of HotKey)
        Get
            Return _HotKeysReport
        End Get
        Set(ByVal value As List(Of HotKey))
            _HotKeysReport = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The template whose windows are currently shown. It is runtime-only, set by LoadTemplate and
    ''' CreateStandardTemplate, and read by CloseAllForms, ResetTemplate, SelectNextControl and
    ''' ResetTemplateNew.
    ''' </summary>
    <XmlIgnore()>
    Public Property ActiveTemplate() As Template
        Get
            Return _ActiveTemplate
        End Get
        Set(ByVal Value As Template)
            _ActiveTemplate = Value
        End Set
    End Property

    ''' <summary>
    ''' Every template opened this session. LoadTemplate appends to it, DeleteTemplateByName and
    ''' ResetTemplateNew remove from it, and all broadcast methods iterate over it.
    ''' </summary>
    <XmlIgnore()>
    Public Property Templates() As List(Of Template)
        Get
            Return _Templates
        End Get
        Set(ByVal Value As List(Of Template))
            _Templates = Value
        End Set
    End Property

    ''' <summary>
    ''' Template metadata searched by GetTemplateInfoDetail. If it is set to Nothing, that method
    ''' recreates it empty before searching.
    ''' </summary>
    Public oListOfTemplateInfo As List(Of TemplateInfoDetailItem) = New List(Of TemplateInfoDetailItem)

    ''' <summary>
    ''' Created lazily by CreateBinaryTemplate on first use and then reused for later
    ''' standard-template downloads.
    ''' </summary>
    Private wsGetStandardTemplate As TorneRel.Libraries.WebService.wsRef.Service

    ''' <summary>
    ''' Only records the screen resolution mode. Any failure is swallowed, so construction never
    ''' throws, and ModeScreen then keeps its default value.
    ''' </summary>
    Public Sub New()
        Try

            ModeScreen = IsResolution()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pushes a new favourites column name into every SET or TFEX smart-ranking window across all
    ''' open templates, not just the active one. The inner Try is per template, so a window whose
    ''' form fails the cast or the call stops only the rest of that template, and the loop moves on
    ''' to the next template.
    ''' </summary>
    Public Sub AddFavoritesColumnToOthersSmartRanking(ByVal strAddName As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            ' Both ranking feature types share the PriceSETAdvance form class, so
                            ' one cast serves both.
                            If ((objForm.FeatureTypeId = FeatureType.SmartRankingSET) OrElse _
                            (objForm.FeatureTypeId = FeatureType.SmartRankingTFEX)) Then
                                CType(objForm.Form, PriceSETAdvance).AddFavoritesColumn(strAddName)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of AddFavoritesColumnToOthersSmartRanking that removes the named column, with the
    ''' same per-template error isolation.
    ''' </summary>
    Public Sub RemoveFavoritesColumnToOthersSmartRanking(ByVal strRemoveName As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If ((objForm.FeatureTypeId = FeatureType.SmartRankingSET) OrElse _
                            (objForm.FeatureTypeId = FeatureType.SmartRankingTFEX)) Then
                                CType(objForm.Form, PriceSETAdvance).RemoveFavoritesColumn(strRemoveName)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "ContainStandardTemplate"

    ''' <summary>
    ''' Returns True whenever the name is a key of dictTemplateInfoDetail, whatever type that entry
    ''' has. The match is exact and case-sensitive. Any exception is logged and yields False.
    ''' </summary>
    Public Function ContainStandardTemplateHotkey(ByVal Name As String) As Boolean
        Dim bResult As Boolean = False
        Try
            If dictTemplateInfoDetail.ContainsKey(Name) Then
                bResult = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return bResult
    End Function

#End Region

#Region "Template Function"

    ''' <summary>
    ''' Searches the open templates, comparing names after trimming both sides, still
    ''' case-sensitive. For example, " Stock " matches "Stock", but "stock" does not. A null Name
    ''' throws inside the Try, which is logged, and the result is False.
    ''' </summary>
    Public Function ContainName(ByVal Name As String) As Boolean
        Dim bResult As Boolean = False
        Try
            For Each currentTemplate As Template In Templates
                If currentTemplate.Name.Trim = Name.Trim Then
                    bResult = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return bResult
    End Function

#End Region

#Region "Send Profile"

    ''' <summary>
    ''' Action "ADD", in any case, adds the profile name to the combo box of every
    ''' technical-analysis window. Any other value, including an empty string, removes it instead. A
    ''' null Action throws at ToUpper and is only logged.
    ''' </summary>
    Public Sub SendProfileToOthersAdvanceTechnicalScan(ByVal Action As String, ByVal strProfileName As String)
        Try
            If Action.ToUpper = "ADD" Then
                For Each OtherTemplates As Template In Templates
                    Try
                        For Each currentForm As ModuleController In OtherTemplates.Windows
                            Dim objForm As ModuleController = currentForm
                            If Not objForm Is Nothing Then
                                If objForm.FeatureTypeId = FeatureType.TechnicalAnalysis Then
                                    CType(objForm.Form, TechnicalAnalysis).AddProfileNameToComboBox(strProfileName)
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Next
            Else
                For Each OtherTemplates As Template In Templates
                    Try
                        For Each currentForm As ModuleController In OtherTemplates.Windows
                            Dim objForm As ModuleController = currentForm
                            If Not objForm Is Nothing Then
                                If objForm.FeatureTypeId = FeatureType.TechnicalAnalysis Then
                                    CType(objForm.Form, TechnicalAnalysis).RemoveProfileFromComboBox(strProfileName)
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Broadcasts a newly added scan profile to every ScanTopFundamental window in every open
    ''' template, so profile lists stay identical across windows.
    ''' </summary>
    Public Sub AddProfileToOthersScanTopFundamental(ByVal sttAddProfile As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.ScanTopFundamental Then
                                CType(objForm.Form, ScanTopFundamental).AddProfile(sttAddProfile)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes the profile from every ScanTopFundamental window, following the same broadcast
    ''' pattern as the add counterpart.
    ''' </summary>
    Public Sub RemoveProfileToOthersScanTopFundamental(ByVal sttRemoveProfile As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.ScanTopFundamental Then
                                CType(objForm.Form, ScanTopFundamental).RemoveProfile(sttRemoveProfile)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    'Change new remove profile
    Public Sub RemoveProfileToOthersFundRanking(ByVal sttRemoveProfile As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.FundRanking Then
                                CType(objForm.Form, frmFundRanking).RemoveProfile(sttRemoveProfile)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    'Change Add new Profile
    Public Sub AddProfileToOthersFundRanking(ByVal sttAddProfile As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.FundRanking Then
                                CType(objForm.Form, frmFundRanking).AddProfile(sttAddProfile)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds the profile to every fund-screener window, whose forms are wcFundScreener.
    ''' </summary>
    Public Sub AddProfileToOthersFundScreener(ByVal strAddProfile As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.FundScreener Then
                                CType(objForm.Form, wcFundScreener).AddProfile(strAddProfile)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes the profile from every fund-screener window across all templates.
    ''' </summary>
    Public Sub RemoveProfileToOthersFundScreener(ByVal strRemoveProfile As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.FundScreener Then
                                CType(objForm.Form, wcFundScreener).RemoveProfile(strRemoveProfile)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds the profile to every TotalScan window across all open templates.
    ''' </summary>
    Public Sub AddProfileToOthersTotalScan(ByVal strAddProfile As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.TotalScan Then
                                CType(objForm.Form, TotalScan).AddProfile(strAddProfile)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes the profile from every TotalScan window across all open templates.
    ''' </summary>
    Public Sub RemoveProfileToOthersTotalScan(ByVal strRemoveProfile As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.TotalScan Then
                                CType(objForm.Form, TotalScan).RemoveProfile(strRemoveProfile)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Template PortfolioSet"

    ' base on requirement 6913 [ Invesment Analysis ] Template PortfolioSet
    Public Sub SendRemoveTemplateToOthersPortfolioSet(ByVal strTemplateName As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.PortfolioSET OrElse objForm.FeatureTypeId = FeatureType.PortfolioSETF9 Then
                                '
                                ' Update value delete template name in portfolio set template.
                                '
                                CType(objForm.Form, PortfolioSet).RemoveTemplateName = strTemplateName
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ' base on requirement 6913 [ Invesment Analysis ] Template PortfolioSet
    Public Sub SendSaveTemplateToOthersPortfolioSet(ByVal strTemplateName As String)
        Try
            For Each OtherTemplates As Template In Templates
                Try
                    For Each currentForm As ModuleController In OtherTemplates.Windows
                        Dim objForm As ModuleController = currentForm
                        If Not objForm Is Nothing Then
                            If objForm.FeatureTypeId = FeatureType.PortfolioSET OrElse objForm.FeatureTypeId = FeatureType.PortfolioSETF9 Then
                                '
                                ' Update value save template name in portfolio set template.
                                '
                                CType(objForm.Form, PortfolioSet).SaveTemplateName = strTemplateName
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Get Template"

    ''' <summary>
    ''' Key code 0 means "no hotkey" and returns an empty string without searching. Otherwise it
    ''' filters all entries of dictTemplateInfoDetail by hotkey_code and takes the first match in
    ''' the dictionary's enumeration order. For example, if two templates both carry code 114,
    ''' whichever the dictionary enumerates first wins.
    ''' </summary>
    Public Function GetNameTemplateByHotkey(ByVal _hotkey As Integer) As String
        Dim sReturn As String = ""
        Try
            If _hotkey <> 0 Then
                Dim lstString As List(Of TemplateInfoDetailItem) = dictTemplateInfoDetail.Values.ToList.Where(Function(oTemplate As TemplateInfoDetailItem) oTemplate.hotkey_code = _hotkey).ToList
                If lstString IsNot Nothing AndAlso lstString.Count > 0 Then
                    sReturn = lstString(0).template_name
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Reverse lookup by exact template name. It returns 0 when the dictionary is Nothing or has no
    ''' such key, and 0 is the same value that callers such as UpdateHotkey treat as "no hotkey".
    ''' </summary>
    Public Function GetHotkeyByNameTemplate(ByVal _name As String) As Integer
        Dim iResult As Integer = 0
        Try
            If dictTemplateInfoDetail IsNot Nothing AndAlso dictTemplateInfoDetail.ContainsKey(_name) Then
                iResult = dictTemplateInfoDetail(_name).hotkey_code
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' A non-numeric string or "0" returns False at once. Otherwise the string is compared with
    ''' each standard hotkey's cb, and VB converts the operands for the comparison. When nothing
    ''' matches, the function falls off the end and returns the Boolean default, False.
    ''' </summary>
    Public Function ContainHotkey(ByVal _hotkey As String) As Boolean
        Dim iHotkey As Integer = 0
        If IsNumeric(_hotkey) Then iHotkey = CType(_hotkey, Integer)
        If iHotkey = 0 Then Return False
        For Each oHotKey As HotKey In _HotKeys
            If oHotKey.cb = _hotkey Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Looks a key code up among the report hotkeys. The matching entry's NameTemplate is parsed
    ''' with CInt and returned as a FeatureType, so "25" yields the FeatureType whose value is 25.
    ''' No match returns FeatureType.None. A non-numeric NameTemplate would throw here, because this
    ''' method has no Try.
    ''' </summary>
    Public Function GetHotkeyByFeatureReport(ByVal hotkeys As Integer) As FeatureType
        Dim ReturnValue As FeatureType = FeatureType.None

        For Each oHotKey As HotKey In _HotKeysReport
            If oHotKey.cb = hotkeys Then
                Return CInt(oHotKey.NameTemplate)
            End If
        Next

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Exact, case-sensitive name match, unlike UpdateDetialTemplate, which ignores case. It
    ''' returns the first matching detail text, or an empty string when there is none.
    ''' </summary>
    Public Function GetDetialByNameTemplate(ByVal _name As String) As String
        Dim ReturnValue As String = ""
        Try
            For Each oDetial As DetialTemplate In _DetialTemplates
                If oDetial.NameTemplate = _name Then
                    Return oDetial.DetialTemplate1
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Only templates that IsStandardTemplate accepts are reported through SendTrueHitsStat. User
    ''' templates produce no statistic.
    ''' </summary>
    Private Sub CheckTrueHitsStat(ByVal TemplateName As String)
        Try
            If IsStandardTemplate(TemplateName) Then
                SendTrueHitsStat(TemplateName, False)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Counts how many of the five TFEX most-active views the user holds permission for. The count
    ''' is written into the shared bytTfexMainBoard as well as returned. For example, with only the
    ''' value and volume permissions it yields 2. Callers in LoadTemplate assign the result back to
    ''' the same variable.
    ''' </summary>
    Private Function CheckTemplateAltF10() As Byte
        Try
            bytTfexMainBoard = 0
            If dictPermission.ContainsKey(FeatureType.MostActiveValueTFEX) Then
                bytTfexMainBoard += 1
            End If
            If dictPermission.ContainsKey(FeatureType.MostActiveVolumeTFEX) Then
                bytTfexMainBoard += 1
            End If
            If dictPermission.ContainsKey(FeatureType.MostActiveOpenIntTFEX) Then
                bytTfexMainBoard += 1
            End If
            If dictPermission.ContainsKey(FeatureType.MostActiveGainerTFEX) Then
                bytTfexMainBoard += 1
            End If
            If dictPermission.ContainsKey(FeatureType.MostActiveLoserTFEX) Then
                bytTfexMainBoard += 1
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return bytTfexMainBoard
    End Function

    ''' <summary>
    ''' Same counting scheme over the four main-board most-active views, updating the shared
    ''' bytMainboard. With the gainer and loser permissions only, the result is 2.
    ''' </summary>
    Private Function CheckTemplateF5() As Byte
        Try
            bytMainboard = 0
            If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardValue) Then
                bytMainboard += 1
            End If
            If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardVolume) Then
                bytMainboard += 1
            End If
            If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardGainer) Then
                bytMainboard += 1
            End If
            If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardLoser) Then
                bytMainboard += 1
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return bytMainboard
    End Function

#End Region

    ' base on requirement 7403 [Font content on header of the template ]
    Public Function GetTemplateInfoDetail(strName As String) As TemplateInfoDetailItem
        Dim TemplateInfoDetailFound As TemplateInfoDetailItem = Nothing

        If oListOfTemplateInfo Is Nothing Then
            oListOfTemplateInfo = New List(Of TemplateInfoDetailItem)
        End If

        For Each TemplateInfoDetail As TemplateInfoDetailItem In oListOfTemplateInfo
            If TemplateInfoDetail.template_name.Trim.ToLower = strName.Trim.ToLower Then
                TemplateInfoDetailFound = TemplateInfoDetail
                Exit For
            End If
        Next

        Return TemplateInfoDetailFound
    End Function

    ''' <summary>
    ''' Closes only the active template's forms. Windows of other open templates are left alone.
    ''' </summary>
    Public Sub CloseAllForms()
        Try
            If Not ActiveTemplate Is Nothing Then
                ActiveTemplate.CloseForm(0)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub FixBugRemoveWindowFeature(ByRef oTemplate As Template)
        Try
            If Not oTemplate Is Nothing AndAlso Not oTemplate.Windows Is Nothing Then
                For Each module_controller As ModuleController In oTemplate.Windows
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Load Template"

    ''' <summary>
    ''' Opens or switches to a template. It prepares the most-active toolbars, finds or fetches the
    ''' template, migrates older stored layouts, builds the windows and tab the first time the
    ''' template is loaded, and finally makes it the selected tab and active template. Each stage
    ''' has its own Try, so a failure in one stage is logged without skipping the later stages,
    ''' except where a Return is present.
    ''' </summary>
    Public Sub LoadTemplate(ByVal TemplateName As String)

        ' When the requested template is already among the open ones, the current active
        ' template's forms are closed first, before switching to it.
        If Not TemplateList Is Nothing AndAlso TemplateList.ContainName(TemplateName) Then CloseAllForms()

        ' The two most-active templates each need their own toolbar on screen and the other one
        ' hidden. CalSizeMDIClient is called after the visibility changes so the client area is
        ' resized to fit the toolbar.
        If TemplateName = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE Then

            Try

                With mdiPortal

                    .ToolStripMostActive.BringToFront()
                    .PanelLeft.BringToFront()

                    .ToolStripMostActive.Visible = True
                    .ToolStripMostActiveTFEX.Visible = False
                    .CalSizeMDIClient()

                    .MostActiveButton1.Text = "Main Board"
                    .MostActiveButton2.Text = "Foreign Board"
                    .MostActiveButton3.Text = "MAI Board"
                    .MostActiveButton3.Visible = True
                    .MostActiveButton4.Text = "DW Board"

                    .MostActiveButtonDR.Text = "DR Board"
                    .MostActiveButtonDR.Visible = True
                    .ToolStripSeparatorMostActiveDR.Visible = True

                    frmMainAppRef.MostActiveButtonETF.Text = "ETF Board"
                    frmMainAppRef.MostActiveButtonETF.Visible = True
                    frmMainAppRef.ToolStripSeparatorETF.Visible = True
                End With

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
            End Try

        ElseIf TemplateName = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE Then

            Try

                With mdiPortal

                    .ToolStripMostActiveTFEX.BringToFront()
                    .PanelLeft.BringToFront()

                    .ToolStripMostActiveTFEX.Visible = True
                    .ToolStripMostActive.Visible = False
                    .CalSizeMDIClient()

                    .ToolStripButtonFuture.Text = "TFEX Future"
                    .ToolStripButtonOption.Text = "TFEX Option"
                    .ToolStripButtonSingleStk.Text = "TFEX Single Stock"

                End With

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
            End Try
        Else
            ' For any other template, whichever most-active toolbar is still visible is hidden,
            ' and the client area is recalculated after each change.
            Try

                With mdiPortal
                    If .ToolStripMostActive.Visible Then
                        .ToolStripMostActive.Visible = False
                        .CalSizeMDIClient()
                    End If
                    If .ToolStripMostActiveTFEX.Visible Then
                        .ToolStripMostActiveTFEX.Visible = False
                        .CalSizeMDIClient()
                    End If
                End With
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
            End Try
        End If

        Dim oTemplate As Template = Nothing


        Dim bExist As Boolean = False
        Dim bLoadFromWs As Boolean = False

        ' A template already open this session is reused as is. In that case bLoadFromWs stays
        ' False, and only the final selection block below runs for it.
        Try
            For Each tmp As Template In Templates
                If tmp.Name = TemplateName Then
                    oTemplate = tmp
                    Exit For
                End If
            Next

            If oTemplate Is Nothing Then
                mdiPortal.ShowfrmDialogLoading()
                '
                ' Support Verfsion 4.0.3 Can Load Template By WS.
                '
                Dim _template As Template = Nothing
                Dim TemplateDataItem As TemplateDataItem = Nothing
                ' A request item queued earlier for this name is consumed and removed, so it is
                ' used only once. Otherwise a fresh request carrying just the template name is
                ' built.
                If dictRequestTemplateData.ContainsKey(TemplateName) Then
                    TemplateDataItem = dictRequestTemplateData(TemplateName)
                    dictRequestTemplateData.Remove(TemplateName)
                Else
                    TemplateDataItem = New TemplateDataItem
                    TemplateDataItem.data.template = TemplateName
                End If

                ' The service lookup is tried first. The local XML file under LocalTemplatePath is
                ' the fallback only when the service returns Nothing.
                _template = mdiPortal.GetTemplateDataInfoByName(TemplateDataItem)
                ' A template of the user's own that the server does not keep opens from the file its save wrote.
                If _template Is Nothing AndAlso IO.File.Exists(MainConfig.LocalTemplatePath & "\" & TemplateName & ".xml") Then _template = CType(SerializeProvider.Load(MainConfig.LocalTemplatePath & "\" & TemplateName & ".xml", GetType(Template)), Template)
                ' Any template obtained here, from the service or from the local file, is flagged
                ' bLoadFromWs. That flag routes it through the first-load setup below.
                If Not _template Is Nothing Then
                    '
                    ' Set Template Info Flag == New
                    '
                    oTemplate = _template
                    bLoadFromWs = True
                    '
                    ' Hide frmdialogloading for status label 01/09/2011
                    '
                    frmMainAppRef.HidefrmDialogLoading()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

        ' Nothing could be obtained. The statistic is still sent, the user sees the stored error
        ' message, and the most-active buttons are reset so that only the first board stays
        ' checked and enabled.
        If oTemplate Is Nothing AndAlso Not bLoadFromWs Then

            CheckTrueHitsStat(TemplateName)

            Try
                Dim strMsg As String = "ERROR : Template '" & TemplateName & "'"
                strMsg &= vbCrLf & vbCrLf & _strGetTemplateDataErrorMsg
                MsgBox(strMsg, vbExclamation, "Warning !")

                If TemplateName = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE Then
                    With mdiPortal

                        .MostActiveButton1.Checked = True
                        .MostActiveButton2.Checked = False
                        .MostActiveButton3.Checked = False
                        .MostActiveButton2.Enabled = False
                        .MostActiveButton3.Enabled = False
                        .MostActiveButton4.Checked = False
                        .MostActiveButton4.Enabled = False
                        bytMostActiveDW = 0
                        bytMostActiveDR = 0
                        .MostActiveButtonDR.Checked = False
                        .MostActiveButtonDR.Enabled = False
                        bytMostActiceETF = 0
                        frmMainAppRef.MostActiveButtonETF.Checked = False
                        frmMainAppRef.MostActiveButtonETF.Enabled = False
                        bytMostActiveMainboard = 0
                        bytMostActiveForeign = 0
                        bytMostActiveMAI = 0

                        ' Recounts main-board permissions so the shared counter matches the user's
                        ' rights, even though the template itself did not load.
                        bytMainboard = CheckTemplateF5()

                    End With
                    '
                    ' Add Control TFEX Future Option Single for Template MostActiveTFEX 21/04/2012
                    '
                ElseIf TemplateName = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE Then

                    With mdiPortal

                        .ToolStripButtonFuture.Checked = True
                        .ToolStripButtonOption.Checked = False
                        .ToolStripButtonSingleStk.Checked = False
                        .ToolStripButtonOption.Enabled = False
                        .ToolStripButtonSingleStk.Enabled = False

                        bytMostActiveTfexFuture = 0
                        bytMostActiveTfexOption = 0
                        bytMostActiveTfexSingleStk = 0

                        bytTfexMainBoard = CheckTemplateAltF10()

                    End With

                End If

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
                ' An error while reporting the failure ends the method, so the final selection
                ' block does not run.
                Return
            End Try

        ElseIf Not oTemplate Is Nothing Then
            If bLoadFromWs Then
                Try
                    ' Stops the load when the template contains trading windows and the trading
                    ' login is not, or does not become, active. The current forms stay open in
                    ' that case, because CloseAllForms runs only after this check.
                    If Not CheckThisTemplateHaveBarTradeAndIsLogin(oTemplate) Then
                        '
                        ' Suport don't have Adjust Adjust
                        ' Support don't Create Template
                        '
                        Return
                    End If


                    CloseAllForms()

                    CheckTrueHitsStat(TemplateName)

                    ' Windows of templates that IsStandardTemplate rejects are all marked Builtin.
                    ' ResetTemplate and UpdateTemplate treat Builtin windows as belonging to the
                    ' template layout.
                    If Not IsStandardTemplate(oTemplate.Name) Then
                        For Each module_controller As ModuleController In oTemplate.Windows
                            module_controller.Builtin = True
                        Next
                    End If

                    Try
                        ' Migration of the stock-info layout: when the window at index 3 is a
                        ' plain ticker, it is replaced by a trade-log window created at 70,0 with
                        ' size 30,70. This assumes the template has at least four windows, and a
                        ' shorter one throws into the Catch just below.
                        If oTemplate.Name = My.Resources.resStandardTemplate.STOCKINFO_TEMPLATE Then
                            If oTemplate.Windows.Item(3).FeatureTypeId = FeatureType.TickerNormal Then
                                oTemplate.Windows.RemoveAt(3)
                                CreateClientForm(oTemplate, FeatureType.TradeLog, 70, 0, 30, 70, True, "", False)
                            End If
                        End If

                        If oTemplate.Name = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE Then
                            '
                            ' Support Sofware update form old to new 28/06/2011
                            ' for Template MostActive MainBoard.
                            '
                            If oTemplate.Windows.Count = 8 Then
                                oTemplate.Windows.RemoveRange(4, 4)
                            End If
                            '
                            ' Support Template Old 17/02/2012
                            '
                            If oTemplate.Windows.Count = 4 Then
                                Dim indexcount As Integer = 1
                                For Each oController As ModuleController In oTemplate.Windows
                                    If Not oController Is Nothing Then
                                        Select Case oController.FeatureTypeId
                                            Case FeatureType.MostActiveETFBoardGainer, FeatureType.MostActiveDRBoardGainer, FeatureType.MostActiveDerivativeBoardGainer, FeatureType.MostActiveMAIGainer, FeatureType.MostActiveForeignGainer
                                                If indexcount = 3 Then
                                                    oController.FeatureTypeId = FeatureType.MostActiveMainBoardGainer
                                                End If
                                            Case FeatureType.MostActiveETFBoardLoser, FeatureType.MostActiveDRBoardLoser, FeatureType.MostActiveDerivativeBoardLoser, FeatureType.MostActiveMAILoser, FeatureType.MostActiveForeignLoser
                                                If indexcount = 4 Then
                                                    oController.FeatureTypeId = FeatureType.MostActiveMainBoardLoser
                                                End If
                                            Case FeatureType.MostActiveETFBoardValue, FeatureType.MostActiveDRBoardValue, FeatureType.MostActiveDerivativeBoardValue, FeatureType.MostActiveMAIValue, FeatureType.MostActiveForeignValue
                                                If indexcount = 1 Then
                                                    oController.FeatureTypeId = FeatureType.MostActiveMainBoardValue
                                                End If
                                            Case FeatureType.MostActiveETFBoardVolume, FeatureType.MostActiveDRBoardVolume, FeatureType.MostActiveDerivativeBoardVolume, FeatureType.MostActiveMAIVolume, FeatureType.MostActiveForeignVolume
                                                If indexcount = 2 Then
                                                    oController.FeatureTypeId = FeatureType.MostActiveMainBoardVolume
                                                End If
                                        End Select
                                    End If
                                    ' The counter advances even for Nothing entries, so positions
                                    ' always follow list order.
                                    indexcount += 1
                                Next
                            End If

                        End If
                        '
                        ' Support Template AlTF10 Old 17/02/2012
                        '
                        If oTemplate.Name = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE Then
                            ' A ten-window TFEX most-active layout loses five windows starting at
                            ' index 4, which leaves windows 0–3 and 9, five in all.
                            If oTemplate.Windows.Count = 10 Then
                                oTemplate.Windows.RemoveRange(4, 5)
                            End If
                        End If
                        '
                        ' Support Template OptionQoute Old 17/02/2012
                        '
                        If oTemplate.Name = My.Resources.resStandardTemplate.TFEXOPTIONQUOTE_TEMPLATE Then
                            ' Older option-quote templates store the TFEXOptionQuote feature in
                            ' window 1, and it is rewritten to OptionQuoteTFEX. A template with a
                            ' single window throws here and is logged.
                            If oTemplate.Windows.Item(1).FeatureTypeId = FeatureType.TFEXOptionQuote Then
                                oTemplate.Windows.Item(1).FeatureTypeId = FeatureType.OptionQuoteTFEX
                            End If
                        End If

                    Catch ex As Exception
                        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
                    End Try

                    ' The template becomes active before its windows are created, so code reached
                    ' from CreateWindows and CreateTabControl sees it as ActiveTemplate.
                    ActiveTemplate = oTemplate

                    frmMainAppRef.CheckForDisableContextMenuDelete(ActiveTemplate.Name)

                    oTemplate.CreateWindows()

                    ' Each window records its owning template name. SetCurrentForm relies on this
                    ' ParentTemplate to route focus changes back to the right template.
                    For index As Integer = 0 To oTemplate.Windows.Count - 1
                        oTemplate.Windows.Item(index).ParentTemplate = TemplateName
                        '
                        ' Function Diseble Schedule Click At PortalAgt.vb
                        '
                        DisableLinkProcess(oTemplate.Windows.Item(index), 0)
                    Next

                    ' Registered through the global TemplateList rather than Me, so later lookups
                    ' that go through TemplateList find it.
                    TemplateList.Templates.Add(oTemplate)

                    frmMainAppRef.CreateTabControl(TemplateName, oTemplate)

                    ' After a fresh most-active load, the board buttons return to their default
                    ' state: only the first board checked, the others disabled and their counters
                    ' zeroed. The permission counter is then recomputed.
                    If TemplateName = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE OrElse TemplateName = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE Then

                        If TemplateName = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE Then

                            With mdiPortal
                                .MostActiveButton1.Checked = True
                                .MostActiveButton2.Checked = False
                                .MostActiveButton3.Checked = False
                                .MostActiveButton2.Enabled = False
                                .MostActiveButton3.Enabled = False
                                bytMostActiveMainboard = 0
                                bytMostActiveForeign = 0
                                bytMostActiveMAI = 0
                                .MostActiveButton4.Checked = False
                                .MostActiveButton4.Enabled = False
                                bytMostActiveDW = 0
                                bytMostActiveDR = 0
                                .MostActiveButtonDR.Checked = False
                                .MostActiveButtonDR.Enabled = False
                                bytMostActiceETF = 0
                                frmMainAppRef.MostActiveButtonETF.Checked = False
                                frmMainAppRef.MostActiveButtonETF.Enabled = False

                                bytMainboard = CheckTemplateF5()
                            End With
                            '
                            ' Add Control TFEX Future Option Single for Template MostActiveTFEX 21/04/2012
                            '
                        ElseIf TemplateName = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE Then

                            With mdiPortal
                                .ToolStripButtonFuture.Checked = True
                                .ToolStripButtonOption.Checked = False
                                .ToolStripButtonSingleStk.Checked = False
                                .ToolStripButtonOption.Enabled = False
                                .ToolStripButtonSingleStk.Enabled = False
                                bytMostActiveTfexFuture = 0
                                bytMostActiveTfexOption = 0
                                bytMostActiveTfexSingleStk = 0

                                bytTfexMainBoard = CheckTemplateAltF10()
                            End With

                        End If

                    End If

                Catch ex As Exception
                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
                    ' A setup failure returns early, so a partly built template is not made the
                    ' selected tab.
                    Return
                End Try

            End If
        End If

        Try

            ' This runs for both a reused and a newly loaded template. The tab is selected by key,
            ' and IndexOfKey returns -1 when no tab carries the template name.
            If Not oTemplate Is Nothing Then

                ActiveTemplate = oTemplate
                mdiPortal.TabControlTemplate.SelectedIndex = mdiPortal.TabControlTemplate.TabPages.IndexOfKey(oTemplate.Name)

            End If

            If Not oTemplate Is Nothing Then
                currentTemplate = oTemplate.Name
            End If

            If Not oTemplate Is Nothing Then
                ' The last window in the list becomes the current form, which gives
                ' SelectNextControl a starting point.
                If oTemplate.Windows.Count > 0 Then
                    oTemplate.CurrentForm = oTemplate.Windows(oTemplate.Windows.Count - 1)
                End If

            End If

            frmMainAppRef.GetWebServiceReCheckRemindUserExpired()

            mdiPortal.ViewMenu.DropDown.Close()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the template has no trading windows (the efin widget, valsa info or either
    ''' TradeLine type), or when the trading login is already active. Otherwise it shows the login
    ''' dialog and returns the login state afterwards. A null or empty template counts as having no
    ''' trading windows. An exception is logged and yields False.
    ''' </summary>
    Public Function CheckThisTemplateHaveBarTradeAndIsLogin(oTemplate As Template) As Boolean

        Dim bReturn As Boolean = False
        Dim bFoundWindowsThaveBarTrade As Boolean = False

        Try

            If Not oTemplate Is Nothing AndAlso Not oTemplate.Windows Is Nothing AndAlso oTemplate.Windows.Count > 0 Then

                For Each module_controller As ModuleController In oTemplate.Windows
                    If module_controller.FeatureTypeId = FeatureType.efinTradeBuySellWidget OrElse _
                       module_controller.FeatureTypeId = FeatureType.valsaTecWindowInfo OrElse _
                       module_controller.FeatureTypeId = FeatureType.TradeLineOrder OrElse _
                       module_controller.FeatureTypeId = FeatureType.TradeLineOrderLog Then

                        bFoundWindowsThaveBarTrade = True
                        Exit For
                    End If
                Next

            End If

            If bFoundWindowsThaveBarTrade Then

                If Not bBarTradeIsLogin Then
                    '
                    ' Support Create form Adjust.
                    '
                    frmMainAppRef.DisplayefinBarTradeLogin("", True)

                    ' Read after DisplayefinBarTradeLogin has returned, so the result reflects
                    ' whatever login happened during that call.
                    bReturn = bBarTradeIsLogin

                Else
                    bReturn = True
                End If

            Else
                bReturn = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' True when any window of the active template shows a graph. Any exception, such as a null
    ''' ActiveTemplate, is swallowed and reads as False.
    ''' </summary>
    Private Function CheckHasvGraph() As Boolean
        Try
            For index As Integer = 0 To ActiveTemplate.Windows.Count - 1
                If ActiveTemplate.Windows.Item(index).FeatureTypeId = FeatureType.Graph Then
                    Return True
                End If
            Next
        Catch ex As Exception

        End Try
        Return False
    End Function

#End Region

#Region "Reset Template"

    ''' <summary>
    ''' Drops the active template from the open list and asks the template service to reset it by
    ''' sending a JSON payload under command NEW_TEMPLATE_0005. Afterwards it refreshes the
    ''' standard-template form. The template's windows are not closed here.
    ''' </summary>
    Public Sub ResetTemplateNew()
        Try
            '
            ' Create ResetTemplate
            '
            Dim user_name() As String = Nothing
            Dim user_id As String = "0"
            Dim broker_id As String = ""
            Dim template_name As String = ""

            Dim ParamResetTemplateServer As New mdlFunctions.ParamDeleteTemplateFromServer

            Dim bUseAsync As Boolean = False

            Dim strTemplateName As String = ActiveTemplate.Name

            Dim oTemplate As Template = Nothing
            For Each _template As Template In Templates
                If _template.Name = strTemplateName Then
                    oTemplate = _template
                    Exit For
                End If
            Next

            ' Remove is called even when no open template matched. List.Remove then returns False
            ' without changing anything.
            Templates.Remove(oTemplate)

            ' The broker id is the numeric part of UserID before the first dash. For example,
            ' "12-john" gives 12. Without a dash, or with a non-numeric prefix, it stays 0.
            If InStr(MainConfig.UserID, "-", CompareMethod.Text) > 0 Then
                user_name = MainConfig.UserID.Split("-")

                If Not user_name(0) = "" Then
                    If IsNumeric(user_name(0)) Then
                        user_id = CType(user_name(0), Integer)
                    End If
                End If

            End If
            With ParamResetTemplateServer

                .user_id = MainConfig.UserID.Trim.ToLower
                .broker_id = CType(user_id, Integer)
                .template_name = strTemplateName
                ' The type sent is the template's info type converted to an integer, so the
                ' service can tell standard templates from user templates.
                .type = CType(GetTemplateInfoDetailType(strTemplateName), Integer)

            End With

            Dim json_ParamResetTemplateServer As String = ""

            json_ParamResetTemplateServer = JsonConvert.SerializeObject(ParamResetTemplateServer)

            '
            ' Send Web Service For Save Template new 05/03/2012
            '
            Dim ws As New TorneRel.Libraries.WebService.wsRef.Service
            With ws
                .Url = MainConfig.WebServiceTemplate
                .MyKeepAlive = MainConfig.KeepAlive
                .SoapVersion = MainConfig.SoapVersion
                .Timeout = MainConfig.TimeoutWS
                .MyHttpVersion = MainConfig.ProtocalVersion
                .Proxy = MainConfig.Myproxy
                .set_userAgent = mdlFunctions.GetKeyUserAgentTemplateWS
                .UserAgent = mdlFunctions.GetKeyUserAgentTemplateWS
            End With

            AddLogsTaggingGetWS("NEW_TEMPLATE_0005", ws.Url)

            ' bUseAsync is set to False above, so the synchronous ReturnValue call runs and its
            ' result is not checked.
            If bUseAsync Then
                ws.ReturnValueAsync(MainConfig.UserID, "NEW_TEMPLATE_0005", json_ParamResetTemplateServer)
            Else
                ws.ReturnValue(MainConfig.UserID, "NEW_TEMPLATE_0005", json_ParamResetTemplateServer)
            End If


            If frmStandardTemplate IsNot Nothing Then
                frmStandardTemplate.RefreshAfterSaveTemplate()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Restores the active template to its layout windows. Windows not marked Builtin are removed,
    ''' and each remaining window is rebuilt with the current main font and colours and empty pages,
    ''' parameters and chart data. Windows whose new form reports DialogCancelled are dropped. The
    ''' result is shown and then saved to the server.
    ''' </summary>
    Public Sub ResetTemplate()

        Dim bExist As Boolean
        Dim strTmp As String
        Dim i As Integer
        Dim oList As New ArrayList
        Dim oList2 As ArrayList
        Dim oDock As ModuleController
        Dim ocontrl As ModuleController
        Dim sFilename As String

        Try

            strTmp = ActiveTemplate.Name
            sFilename = ""

            If sFilename <> "" Then bExist = My.Computer.FileSystem.FileExists(sFilename)

            If bExist Then
                ActiveTemplate.CloseForm(0)
                Templates.Remove(ActiveTemplate)
                ActiveTemplate.Dispose()
                ActiveTemplate = CType(SerializeProvider.Load(sFilename, GetType(Template)), Template)
                ActiveTemplate.CreateWindows()
                For i = 0 To ActiveTemplate.Windows.Count - 1
                    DisableLinkProcess(ActiveTemplate.Windows.Item(i), 0)
                Next
                ActiveTemplate.Filename = MainConfig.LocalTemplatePath & "\" & strTmp & ".xml"
                Templates.Add(ActiveTemplate)
            Else
                ' Non-Builtin windows are collected first and removed afterwards, because changing
                ' Windows while For Each enumerates it would throw.
                For Each ocontrl In ActiveTemplate.Windows
                    If ocontrl.Builtin = False Then
                        oList.Add(ocontrl)
                    End If
                Next

                For i = 0 To oList.Count - 1
                    ActiveTemplate.Windows.Remove(CType(oList(i), ModuleController))
                Next

                oList2 = New ArrayList

                For Each oDock In ActiveTemplate.Windows
                    ' Each window is reset inside its own Try, so one failing rebuild leaves that
                    ' window in place and the loop continues with the next one.
                    Try
                        oDock.Form = Nothing
                        oDock.FontName = MainFont.FontName
                        oDock.FontSize = CType(MainFont.FontSize, String)
                        oDock.BgColor = MainColor.BgColor
                        oDock.GridColor = MainColor.GridColor
                        oDock.Pages.Clear()
                        oDock.Parameters.Clear()

                        oDock.Chart.Symbols.Clear()
                        oDock.Chart.Parameters.Clear()
                        oDock.Chart.Panels.Clear()
                        oDock.Chart.Indicators.Clear()

                        oDock.CreateNewForm()

                        ' The new form's DialogCancelled flag marks a window the user declined to
                        ' set up. Those windows are gathered and removed after the loop, for the
                        ' same enumeration reason as above.
                        If oDock.Form.DialogCancelled Then
                            oList2.Add(oDock)
                        Else
                            oDock.Form.RefreshProperties()
                            oDock.FullName = ""
                        End If
                    Catch
                    End Try
                Next

                If oList2.Count > 0 Then
                    For index As Int16 = 0 To oList2.Count - 1
                        ActiveTemplate.Windows.Remove(CType(oList2(index), ModuleController))
                    Next
                End If
                oList2.Clear()
                oList2 = Nothing

                oList.Clear()
                oList = Nothing
            End If

            ' The last remaining window becomes current. When every window was removed,
            ' CurrentForm keeps its earlier value.
            If Not ActiveTemplate.Windows Is Nothing AndAlso ActiveTemplate.Windows.Count > 0 Then
                ActiveTemplate.CurrentForm = ActiveTemplate.Windows(ActiveTemplate.Windows.Count - 1)
            End If

            ActiveTemplate.Show()

            SaveTemplateToServerNew(ActiveTemplate, 0, True, False, True, 1)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Finds the open template whose name equals the window's ParentTemplate and hands it the
    ''' window as its current form. Nothing happens when no name matches.
    ''' </summary>
    Public Sub SetCurrentForm(ByVal windows As ModuleController)

        Dim oTemplate As Template

        Try

            For Each oTemplate In Templates
                If oTemplate.Name = windows.ParentTemplate Then
                    oTemplate.SetCurrentForm(windows)
                    Exit For
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Activates the next visible window after the current one and wraps to the start once. For
    ''' example, with three windows and window 1 current, it checks 2, wraps to 0, then checks 1 and
    ''' 2 again before stopping at the bound a second time. If the current window is not in the
    ''' list, IndexOf gives -1 and the scan starts at 0.
    ''' </summary>
    Public Sub SelectNextControl()

        Dim index As Integer
        Dim bWrapped As Boolean = False

        Try
            If ActiveTemplate Is Nothing Then Return
            If ActiveTemplate.CurrentForm Is Nothing Then Return

            For index = ActiveTemplate.Windows.IndexOf(ActiveTemplate.CurrentForm) + 1 To ActiveTemplate.Windows.Count
                ' The loop bound is Count, one past the last index, and that extra pass triggers
                ' the wrap. Setting index to 0 inside the loop restarts the scan, and bWrapped
                ' ends it the second time the bound is reached.
                If index > ActiveTemplate.Windows.Count - 1 Then
                    If bWrapped Then Exit For
                    bWrapped = True
                    index = 0
                    If ActiveTemplate.Windows.Item(index).Form.Visible = True Then
                        ActiveTemplate.Windows.Item(index).Form.Active()
                        Exit For
                    End If
                Else
                    If ActiveTemplate.Windows.Item(index).Form.Visible = True Then
                        ActiveTemplate.Windows.Item(index).Form.Active()
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Builds a standard template. A blank template with the name becomes ActiveTemplate first, so
    ''' there is still an active template if the download fails. On success the downloaded XML
    ''' replaces it and its windows are created. Either way, the returned template's Filename points
    ''' at the local XML path.
    ''' </summary>
    Public Function CreateStandardTemplate(ByVal TemplateName As String) As Template

        Dim tmpTemplate As New Template

        tmpTemplate.Name = TemplateName

        ActiveTemplate = tmpTemplate

        '
        ' file .xml For transfer binary to base64string
        '
        If CreateBinaryTemplate(TemplateName) Then

            ' Loads the file that CreateBinaryTemplate has just written under the same name.
            tmpTemplate = CType(SerializeProvider.Load(MainConfig.LocalTemplatePath & "\" & TemplateName & ".xml", GetType(Template)), Template)

            If Not tmpTemplate Is Nothing Then
                ActiveTemplate = tmpTemplate
                tmpTemplate.Filename = MainConfig.LocalTemplatePath & "\" & TemplateName & ".xml"
                tmpTemplate.CreateWindows()
                For index As Integer = 0 To tmpTemplate.Windows.Count - 1
                    DisableLinkProcess(tmpTemplate.Windows.Item(index), 0)
                Next
            Else
                tmpTemplate = ActiveTemplate
            End If

        End If
        tmpTemplate.Filename = MainConfig.LocalTemplatePath & "\" & TemplateName & ".xml"
        Return tmpTemplate

    End Function

    ''' <summary>
    ''' If some standard hotkey already uses id, the method looks for a key code that has a
    ''' non-empty display name, is not 1, and is used by neither the standard nor the report
    ''' hotkeys. Otherwise it returns id unchanged. The check relies on both TemplateList hotkey
    ''' lists being assigned, because HotKeysReport starts as Nothing.
    ''' </summary>
    Public Function CheckingHotkey(ByVal id As Integer) As Integer
        Dim result As Integer = id
        Try
            For Each oHotkey As HotKey In TemplateList.HotKeys
                If oHotkey.cb = id Then
                    If Not dictHotKeysName Is Nothing AndAlso dictHotKeysName.Count > 0 Then
                        ' Every free key overwrites result, so the last free key in dictionary
                        ' enumeration order wins. For example, with keys 2, 3 and 4 where 2 is
                        ' taken, the result is 4.
                        For Each key As Integer In dictHotKeysName.Keys
                            If Not GetHotKeysName(key) = "" AndAlso Not key = 1 Then
                                Try
                                    For Each oStandardKey As HotKey In TemplateList.HotKeys
                                        If oStandardKey.cb = key Then
                                            ' Exit Try leaves the block before result is assigned,
                                            ' which skips a key that is already bound. A key that
                                            ' reaches the line after both loops is free.
                                            Exit Try
                                        End If
                                    Next
                                    For Each oCustomKey As HotKey In TemplateList.HotKeysReport
                                        If oCustomKey.cb = key Then
                                            Exit Try
                                        End If
                                    Next
                                    result = key
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    Else
                        ' Without the name dictionary, the fixed name array is scanned from the
                        ' highest index down. The last assignment therefore lands on the lowest
                        ' free index. For example, with indexes 2 and 5 free, the result is 2.
                        For index As Integer = HotkeyModule._HotKeyName.Length - 1 To 0 Step -1
                            If HotkeyModule._HotKeyName(index) <> "" AndAlso Not index = 1 Then
                                Try
                                    For Each oStandardKey As HotKey In TemplateList.HotKeys
                                        If oStandardKey.cb = index Then
                                            Exit Try
                                        End If
                                    Next
                                    For Each oCustomKey As HotKey In TemplateList.HotKeysReport
                                        If oCustomKey.cb = index Then
                                            Exit Try
                                        End If
                                    Next
                                    result = index
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Downloads a standard template from the web service, passing the name and the primary
    ''' screen's width and height joined by "|" (for example "Name|1920|1080"), and writes the bytes
    ''' to Name.xml in the local template folder. The file is overwritten if present. Any failure
    ''' returns False instead of throwing.
    ''' </summary>
    Private Function CreateBinaryTemplate(ByVal Name As String) As Boolean
        Dim bResult As Boolean
        Dim sBuff As Byte()
        Dim out As System.IO.FileStream
        Try

            If wsGetStandardTemplate Is Nothing Then
                wsGetStandardTemplate = New TorneRel.Libraries.WebService.wsRef.Service
                With wsGetStandardTemplate
                    .Url = MainConfig.WebService
                    .Proxy = MainConfig.Myproxy
                End With
            End If

            With wsGetStandardTemplate
                sBuff = .GetTemplateBinaryFile(Name & "|" & System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width & "|" & System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height)
            End With
            out = New System.IO.FileStream(MainConfig.LocalTemplatePath & "\" & Name & ".xml", System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
            Try
                ' The Finally closes the file even when the write throws. The outer Catch then
                ' turns that exception into False.
                out.Write(sBuff, 0, sBuff.Length)
            Finally
                out.Close()
            End Try
            bResult = True
        Catch ex As Exception
            bResult = False
        End Try

        Return bResult

    End Function

#Region "Operators Template"


    ''' <summary>
    ''' Exact, case-sensitive name match over the open templates. It returns Nothing when none
    ''' matches.
    ''' </summary>
    Public Function GetTemplateByName(ByVal _name As String) As Template
        Dim sResult As Template = Nothing
        For Each _template As Template In Templates
            If _template.Name = _name Then
                sResult = _template
                Exit For
            End If
        Next
        Return sResult
    End Function

    ''' <summary>
    ''' Applies a hotkey change everywhere it is shown: the hotkey list view, the panel buttons, the
    ''' tab captions and finally the HotKeys list. A label with a hotkey reads "[name of
    ''' key]-template", for example "[F3]-MyTemplate", and key code 0 shows the bare template name.
    ''' </summary>
    Public Sub UpdateHotkey(ByVal _name As String, ByVal _hotkey As Integer, Optional ByVal sender As Short = 0, Optional ByVal bSetTabPage As Boolean = True)
        Try
            Dim _strTemplateSplit As String = ""
            Dim _strShowHotkey As String = GetHotKeysName(_hotkey)
            If frmHotKeyListView IsNot Nothing Then
                frmHotKeyListView.UpdateHotKey(_name, _strShowHotkey)
            End If
            Dim bStandardTemplate As Boolean = False
            Dim controls As System.Windows.Forms.Panel = Nothing
            Dim _LastHotKey As Integer = 0
            Dim _LastName As String = ""

            If _name <> "" Then

                ' Templates typed as standard in dictTemplateInfoDetail keep their buttons on the
                ' standard panel. Every other name, including names missing from the dictionary,
                ' uses the customize panel.
                If dictTemplateInfoDetail.ContainsKey(_name) Then ' base on requirement 7403 [Font content on header of the template ]
                    If dictTemplateInfoDetail(_name).type = enumTemplateTypeId.standard_template Then
                        bStandardTemplate = True
                    End If
                End If

                If bStandardTemplate Then
                    controls = frmMainAppRef.PanelStandard
                Else
                    controls = frmMainAppRef.PanelCustomize
                End If

                For Each _button As Button In controls.Controls
                    _strTemplateSplit = ""
                    ' Labels are compared by the name that GetSplitTemplateName returns for them,
                    ' upper-cased and trimmed, so an existing "[key]-" prefix does not stop the
                    ' match.
                    _strTemplateSplit = GetSplitTemplateName(_button.Text)
                    If _name.ToUpper.Trim = _strTemplateSplit.ToUpper.Trim Then
                        If _hotkey = 0 Then
                            frmMainAppRef.SetControlText(_button, _name)
                        Else
                            frmMainAppRef.SetControlText(_button, "[" & _strShowHotkey & "]" & "-" & _strTemplateSplit)
                        End If
                    Else
                        ' Every other button on the panel is re-labelled from its own stored
                        ' hotkey. SetControlText is only called when the text differs, which
                        ' avoids needless updates.
                        _LastHotKey = GetHotkeyByNameTemplate(_strTemplateSplit)
                        If _LastHotKey = 0 Then
                            If _button.Text <> _strTemplateSplit Then
                                frmMainAppRef.SetControlText(_button, _strTemplateSplit)
                            End If
                        Else
                            _LastName = GetHotKeysName(_LastHotKey)
                            If _button.Text <> "[" & _LastName & "]" & "-" & _strTemplateSplit Then
                                frmMainAppRef.SetControlText(_button, "[" & _LastName & "]" & "-" & _strTemplateSplit)
                            End If
                        End If
                    End If
                Next
            End If

            If bSetTabPage Then
                ' Only the first matching tab is updated. Exit For stops the loop once it has been
                ' re-labelled.
                For Each _tab As TabPage In frmMainAppRef.TabControlTemplate.Controls
                    _strTemplateSplit = ""
                    _strTemplateSplit = GetSplitTemplateName(_tab.Text)
                    If _name.ToUpper.Trim = _strTemplateSplit.ToUpper.Trim Then
                        If _hotkey = 0 Then
                            frmMainAppRef.SetControlText(_tab, _name)
                            Exit For
                        Else
                            frmMainAppRef.SetControlText(_tab, "[" & _strShowHotkey & "]" & "-" & _strTemplateSplit)
                            Exit For
                        End If
                    End If
                Next
            End If

            If sender = 0 Then

            End If
            ' An existing binding for the name, matched ignoring case, is updated in place, and
            ' the method returns. Otherwise a new HotKey entry is appended. A binding is therefore
            ' added even when the key code is 0.
            For Each _hotkeys As HotKey In HotKeys
                If _hotkeys.NameTemplate.ToUpper.Trim = _name.ToUpper.Trim Then
                    _hotkeys.cb = _hotkey
                    Exit Sub
                End If
            Next
            Dim _newhotkey As New HotKey
            _newhotkey.NameTemplate = _name
            _newhotkey.cb = _hotkey
            HotKeys.Add(_newhotkey)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Updates the first entry whose name matches ignoring case, even when the new text is empty. A
    ''' new entry is created only for non-empty text, so an unknown name with empty text leaves the
    ''' list unchanged.
    ''' </summary>
    Public Sub UpdateDetialTemplate(ByVal _name As String, ByVal _detail As String)
        Try
            For Each _Detial As DetialTemplate In _DetialTemplates
                If _Detial.NameTemplate.ToUpper = _name.ToUpper Then
                    _Detial.DetialTemplate1 = _detail
                    Exit Sub
                End If
            Next
            If _detail <> "" Then
                Dim _newdetial As New DetialTemplate
                _newdetial.NameTemplate = _name
                _newdetial.DetialTemplate1 = _detail
                _DetialTemplates.Add(_newdetial)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Closes and forgets the named template if it is open, removes its tab, and then loads the
    ''' first remaining tab, or creates a blank template when none is left. For user templates it
    ''' also clears the panel button, hotkey, list-view entry, detail text and server-list row.
    ''' </summary>
    Public Sub DeleteTemplateByName(ByVal _name As String)
        Try
            Dim _ItemTemplate As Template = Nothing
            For Each _currenttemplate As Template In Templates
                If _currenttemplate.Name = _name Then
                    _ItemTemplate = _currenttemplate
                    Exit For
                End If
            Next

            If Not _ItemTemplate Is Nothing Then
                ' The Contains check repeats the match just found. The forms close before the
                ' template leaves the list and before its tab is removed.
                If Templates.Contains(_ItemTemplate) Then
                    _ItemTemplate.CloseForm(0)
                    Templates.Remove(_ItemTemplate)

                    mdiPortal.TabControlTemplate.TabPages.RemoveByKey(_name)

                    If mdiPortal.TabControlTemplate.TabPages.Count > 0 Then
                        mdiPortal.LoadTemplateByClick(mdiPortal.TabControlTemplate.TabPages.Item(0).Text)
                    Else
                        mdiPortal.CreateBlankTemplate()
                    End If

                End If
            Else

                mdiPortal.TabControlTemplate.TabPages.RemoveByKey(_name)

                If mdiPortal.TabControlTemplate.TabPages.Count > 0 Then
                    mdiPortal.LoadTemplateByClick(mdiPortal.TabControlTemplate.TabPages.Item(0).Text)
                Else
                    mdiPortal.CreateBlankTemplate()
                End If

            End If

            Dim bStandardTemplate As Boolean = False
            Dim _LastName As String = ""
            Dim intIndex As Integer = -1

            If dictTemplateInfoDetail.ContainsKey(_name) Then ' base on requirement 7403 [Font content on header of the template ]
                If dictTemplateInfoDetail(_name).type = enumTemplateTypeId.standard_template Then
                    bStandardTemplate = True
                End If
            End If

            If Not bStandardTemplate Then
                ' The button's index is found first and the button removed after the loop, because
                ' removing a control while enumerating Controls would break the enumeration.
                For Each _button As Button In mdiPortal.PanelCustomize.Controls
                    _LastName = ""
                    _LastName = GetSplitTemplateName(_button.Text) ' base on requirement 7403 [Font content on header of the template ]
                    If _LastName.Trim.ToLower = _name.Trim.ToLower Then
                        intIndex = frmMainAppRef.PanelCustomize.Controls.IndexOf(_button)
                        Exit For
                    End If
                Next

                If intIndex <> -1 Then
                    frmMainAppRef.PanelCustomize.Controls.RemoveAt(intIndex)
                End If

                ' DeleteHotkeyByName and DeleteDetialTemplateByName each save the configuration
                ' file, so deleting one template writes it twice.
                TemplateList.DeleteHotkeyByName(_name)

                If frmHotKeyListView IsNot Nothing Then
                    frmHotKeyListView.RemoveTemplate(_name)
                End If

                TemplateList.DeleteDetialTemplateByName(_name)

                DeleteTemplateFromTemplateServerForm(_name)

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Removes the row whose text equals the template name from the template list view, when that
    ''' form exists. The index is recorded and the row removed after the loop, to avoid changing
    ''' Items during enumeration.
    ''' </summary>
    Private Sub DeleteTemplateFromTemplateServerForm(ByVal strTemplateName As String)
        Dim intIndex As Integer = -1
        Try
            If frmMainAppRef.frmTemplate IsNot Nothing Then
                For Each oListItem As ListViewItem In frmMainAppRef.frmTemplate.ListViewTemplate.Items
                    If oListItem.Text = strTemplateName Then
                        intIndex = oListItem.Index
                        Exit For
                    End If
                Next
                If intIndex <> -1 Then
                    frmMainAppRef.frmTemplate.ListViewTemplate.Items.RemoveAt(intIndex)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first hotkey whose NameTemplate equals the name exactly, case-sensitive here,
    ''' while UpdateHotkey matches ignoring case. The configuration is then saved through
    ''' TemplateList, whether or not anything was removed.
    ''' </summary>
    Public Sub DeleteHotkeyByName(ByVal _name As String)
        Try
            Dim _itemhotkey As HotKey = Nothing
            For Each _hotkey As HotKey In HotKeys
                If _hotkey.NameTemplate = _name Then
                    _itemhotkey = _hotkey
                    Exit For
                End If
            Next
            If _itemhotkey IsNot Nothing AndAlso HotKeys.Contains(_itemhotkey) Then
                HotKeys.Remove(_itemhotkey)
            End If
            TemplateList.Save(MainConfig.LocalConfigTemplateFile)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first detail entry whose name matches exactly and case-sensitively, then saves
    ''' the configuration through TemplateList, even when nothing was found.
    ''' </summary>
    Public Sub DeleteDetialTemplateByName(ByVal _name As String)
        Try
            Dim _itemDetial As DetialTemplate = Nothing
            For Each _Detial As DetialTemplate In DetialTemplates
                If _Detial.NameTemplate = _name Then
                    _itemDetial = _Detial
                    Exit For
                End If
            Next
            If _itemDetial IsNot Nothing AndAlso DetialTemplates.Contains(_itemDetial) Then
                DetialTemplates.Remove(_itemDetial)
            End If
            TemplateList.Save(MainConfig.LocalConfigTemplateFile)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' "_blank" in any case is skipped, since that blank template has nothing to update. For the
    ''' first open template with the name, each window's form pushes its state into its controller.
    ''' Non-Builtin windows are then taken out and appended again after IsCanUpdate is set, so they
    ''' end up after the Builtin ones. For example, [A builtin, B, C builtin] becomes [A, C, B].
    ''' </summary>
    Public Sub UpdateTemplate(ByVal _name As String)
        Try
            If _name.Trim.ToLower = "_Blank".Trim.ToLower Then Exit Sub

            For Each oTemplate As Template In Templates
                If oTemplate.Name = _name Then
                    Dim oList As New ArrayList
                    For Each oCtrl As ModuleController In oTemplate.Windows
                        ' This runs for every window before any reordering, so each controller
                        ' holds its form's latest state when the windows are removed and re-added.
                        oCtrl.Form.UpdateController()
                        If Not oCtrl.Builtin Then
                            oList.Add(oCtrl)
                        End If
                    Next
                    For Each oCtrl As ModuleController In oList
                        oTemplate.Windows.Remove(oCtrl)
                    Next
                    oTemplate.IsCanUpdate = True
                    For Each oCtrl As ModuleController In oList
                        oTemplate.Windows.Add(oCtrl)
                    Next

                    oList = Nothing
                    Exit For
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
