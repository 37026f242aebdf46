' Hosts a technical-scan grid control inside a portal module window. The module also keeps the
' grid's scan settings in the module controller's named parameters, and stores each saved scan
' profile as an XML file in the user's template folder. Assigning the Controller property runs
' LoadTemplate once, which restores or derives the symbol group, sector and condition list.
' Showing the form then rebuilds the profile combo box on a BackgroundWorker. Events raised by the
' grid either write its settings back into the controller or save, delete or load profile files,
' and the grid's other events are passed on to the base module and the portal.
' LoadSaveProfileProcess and LoadTemplate share state through the strSaveProfile and bLoaded
' fields.
Imports TorneRel.Libraries.Serialization
Imports System.IO

Public Class TechnicalAnalysis
    Inherits frmMainModule
    ''' <summary>
    ''' Used with Me.Invoke to run InitialProfileProcess on the form's UI thread when the call comes
    ''' from a worker thread.
    ''' </summary>
    Public Delegate Sub InitialProfileHandler()
    ''' <summary>
    ''' Used with Me.Invoke to run LoadSaveProfileProcess on the UI thread from the profile-loading
    ''' BackgroundWorker.
    ''' </summary>
    Public Delegate Sub LoadSaveProfileHandler()
    ''' <summary>
    ''' Set to True in LoadTemplate's Finally block, even when loading fails. Until it is True,
    ''' profile selection changes are ignored and InitialProfileProcess runs directly on the worker
    ''' thread instead of through Invoke.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Each time the form is shown, the profile list is rebuilt asynchronously. Nothing is passed
    ''' for removal, so strRemoveProfile keeps any value set earlier.
    ''' </summary>
    Private Sub TechnicalAnalysis_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        InitialProfile()
    End Sub
    ''' <summary>
    ''' Kept out of XML serialization so that saving the module does not write the controller object
    ''' into its own output.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(Value As ModuleController)
            MyBase.Controller = Value
            ' Loading is driven by this assignment. The template is loaded and the module marked
            ' as built only when Authorize is True, so an unauthorized module keeps
            ' UnderConstruction unchanged.
            If Authorize = True Then
                LoadTemplate()
                Controller.UnderConstruction = False
            End If

        End Set
    End Property
    ''' <summary>
    ''' Creates the grid control, copies user ID, proxy, HTTP/SOAP and timeout settings and the web
    ''' service URL from MainConfig onto it, then docks it to fill the module. The label names for
    ''' the optional index groups are handed over too, since LoadTemplate later matches against the
    ''' same strSET…UseName values.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me

                .wcTechnicalAnalysis1 = New TorneRel.Windows.Forms.TechnicalAnalysis.wcTechnicalAnalysis

                .wcTechnicalAnalysis1.Name = "wcTechnicalAnalysis1"
                .wcTechnicalAnalysis1.KeyAuth = MainConfig.UserID
                .wcTechnicalAnalysis1.IsSupportSET100FF = bIsSupportSET100FF
                .wcTechnicalAnalysis1.IsSupportSET50FF = bIsSupportSET50FF
                .wcTechnicalAnalysis1.IsSupportSETTHSIChangeName = bIsSupportSETTHSIChangeName
                .wcTechnicalAnalysis1.SETTHSIUseName = strSETTHSIUseName
                .wcTechnicalAnalysis1.SET50FFUseName = strSET50FFUseName
                .wcTechnicalAnalysis1.SET100FFUseName = strSET100FFUseName
                .wcTechnicalAnalysis1.IsSupportDRGroup = True
                .wcTechnicalAnalysis1.SetIProxy = MainConfig.Myproxy
                .wcTechnicalAnalysis1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcTechnicalAnalysis1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcTechnicalAnalysis1.SetMySoapVersion = MainConfig.SoapVersion
                .wcTechnicalAnalysis1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcTechnicalAnalysis1.URL = MainConfig.WebService
                .wcTechnicalAnalysis1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcTechnicalAnalysis1.Dock = DockStyle.Fill
                .AddControl(.wcTechnicalAnalysis1)
                ' RefControl must point at the grid before AddContextMenu runs, so the base class
                ' can attach its menu to the right control.
                RefControl = .wcTechnicalAnalysis1
                MyBase.AddContextMenu()
                .AllowDrop = False
            End With
            ' Runs after the grid exists, because it registers the grid's main tool strip and
            ' profile combo box.
            AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' The whole body is guarded by bLoaded, and the Finally block sets that flag on every call, so
    ''' the grid is configured and LoadControl called at most once per form instance. Sectors and
    ''' the permission parameters are pushed into the grid first, so a restored sector name can be
    ''' resolved against the sector list.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            If bLoaded = False Then
                InitialSectors()
                wcTechnicalAnalysis1.SetParameter(InitialParameter())
                ' A non-empty saved symbol-group parameter means the controller came from a saved
                ' layout, so every setting is restored from the parameters. An empty one means a
                ' fresh module, whose group is derived from InitialValue. CInt throws on a
                ' non-numeric value, and the Catch block logs it.
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP) <> "" Then
                    wcTechnicalAnalysis1.SymbolGroup = CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP))
                    wcTechnicalAnalysis1.SectorName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR)
                    CheckReplaceSymbol(wcTechnicalAnalysis1.SectorName)
                    wcTechnicalAnalysis1.ConditionID = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_ID)
                    Dim strConditionList As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST)
                    ' Rewrites older condition tokens into the labelled forms the grid now shows.
                    ' Every occurrence of "RSI14" and "VAL" is replaced. For example, "RSI14>70"
                    ' becomes "RSI(14)>70".
                    strConditionList = strConditionList.Replace("RSI14", "RSI(14)")
                    strConditionList = strConditionList.Replace("VAL", "Prev AccVal(K฿)")
                    ' InStr is 1-based and returns 0 when the text is absent, so the bare token is
                    ' expanded only if no "(9)" form is present yet. For example, "SSTOD<20"
                    ' becomes "SSTOD(9)<20", while "SSTOD(9)<20" stays unchanged and does not
                    ' become "SSTOD(9)(9)".
                    If InStr(strConditionList, "SSTOD(9)") <= 0 Then
                        strConditionList = strConditionList.Replace("SSTOD", "SSTOD(9)")
                    End If
                    If InStr(strConditionList, "SSTOK(9)") <= 0 Then
                        strConditionList = strConditionList.Replace("SSTOK", "SSTOK(9)")
                    End If
                    wcTechnicalAnalysis1.ConditionList = strConditionList
                Else
                    ' For a fresh module, InitialValue chooses the symbol group. A blank value, or
                    ' one matching no key and no case below, leaves the grid's own default group
                    ' in place.
                    If Controller.InitialValue.Trim() <> "" Then
                        ' A trimmed value that is a key of dicSector selects the sector group. The
                        ' untrimmed InitialValue is what is stored as SectorName.
                        If dicSector.ContainsKey(Controller.InitialValue.Trim()) Then
                            wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.Sector
                            wcTechnicalAnalysis1.SectorName = Controller.InitialValue
                        Else
                            ' The value is trimmed and upper-cased before matching, and the first
                            ' matching Case wins. The strSETTHSIUseName, strSET50FFUseName and
                            ' strSET100FFUseName variables are compared as stored, so they match
                            ' only if they are themselves upper case. If one of them equals an
                            ' earlier literal, that earlier Case takes it.
                            Select Case Controller.InitialValue.Trim().ToUpper()
                                Case "SET"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SET
                                Case "SET50"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SET50
                                Case "SET100"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SET100
                                Case "MAI"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.mai
                                Case "SETHD"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SETHD
                                Case "SSET"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.sSET
                                Case "SETCLMV"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SETCLMV
                                Case "SETTHSI", strSETTHSIUseName
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SETTHSI
                                Case strSET50FFUseName
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SET50FF
                                Case strSET100FFUseName
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SET100FF
                                Case "DR"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.DR
                                Case "DRX"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.DRX
                                Case "ETF"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.ETF
                                Case "L&I ETF"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.LnIETF
                                Case "SETWB"
                                    wcTechnicalAnalysis1.SymbolGroup = TorneRel.Windows.Forms.TechnicalAnalysis.enumSymbolGroupType.SETWB
                            End Select
                        End If
                    End If
                    ' InitialValue is consumed here so it is not applied again. The default
                    ' condition ID is set, and all four settings are written back to the
                    ' parameters, so a later save or reload takes the saved-parameter branch
                    ' above.
                    Controller.InitialValue = ""
                    wcTechnicalAnalysis1.ConditionID = "@Short Term Speculate"

                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP, CInt(wcTechnicalAnalysis1.SymbolGroup))
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR, wcTechnicalAnalysis1.SectorName)
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_ID, wcTechnicalAnalysis1.ConditionID)
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, wcTechnicalAnalysis1.ConditionList)

                End If
                ' Runs for both branches, after the group, sector and conditions have been set, so
                ' the grid loads with the final settings.
                wcTechnicalAnalysis1.LoadControl()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bLoaded = True
        End Try
    End Sub
    ''' <summary>
    ''' A non-empty strRemove names a profile that was just deleted. InitialProfileProcess then
    ''' clears the selection if that profile is the one showing. The field is reset in that method's
    ''' Finally block, so it affects only the next rebuild.
    ''' </summary>
    Public Sub InitialProfile(Optional ByVal strRemove As String = "")

        Try
            If strRemove <> "" Then
                strRemoveProfile = strRemove
            End If
            Dim InitialProfileBgWorker As System.ComponentModel.BackgroundWorker
            InitialProfileBgWorker = New System.ComponentModel.BackgroundWorker
            ' The worker is never disposed here and has no completion handler. Its DoWork only
            ' chooses which thread the rebuild runs on.
            AddHandler InitialProfileBgWorker.DoWork, AddressOf InitialProfileBgWorker_DoWork
            InitialProfileBgWorker.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub InitialProfileBgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' After LoadTemplate has run, the rebuild is marshalled to the UI thread with Invoke,
            ' which blocks the worker until it finishes. Before that, it runs directly on the
            ' worker thread.
            If bLoaded = True Then
                Me.Invoke(New InitialProfileHandler(AddressOf InitialProfileProcess))
            Else
                InitialProfileProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the profile combo box in this order: the "Select Criteria" placeholder, then the
    ''' grid's default criteria, then a separator line if any defaults exist, then one entry per XML
    ''' file in the user's template folder. It then restores the selection. Loaded is False while
    ''' the list is rebuilt and returns to True only if the rebuild completes without an exception.
    ''' </summary>
    Private Sub InitialProfileProcess()
        Try
            wcTechnicalAnalysis1.Loaded = False
            If Authorize = True Then
                If Not wcTechnicalAnalysis1 Is Nothing Then
                    Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = Nothing
                    Dim filesplit() As String = Nothing
                    Dim strProfileName As String = ""
                    Dim dic As New Dictionary(Of String, String)
                    wcTechnicalAnalysis1.ComboBoxProfile.Items.Clear()
                    wcTechnicalAnalysis1.ComboBoxProfile.AutoCompleteCustomSource.Clear()
                    ' The placeholder is always item 0. Selecting it, or the separator, finds no
                    ' matching file in wcTechnicalAnalysis1_SelectProfileChange, so nothing is
                    ' loaded.
                    wcTechnicalAnalysis1.ComboBoxProfile.Items.Add("Select Criteria")

                    If wcTechnicalAnalysis1.dictDefaultCriteria.Count > 0 Then
                        For Each Cristeria As String In wcTechnicalAnalysis1.dictDefaultCriteria.Keys
                            wcTechnicalAnalysis1.ComboBoxProfile.Items.Add(Cristeria)
                        Next
                        wcTechnicalAnalysis1.ComboBoxProfile.Items.Add("-----------------------------------------")
                    End If
                    ' Only the top level of the folder is searched, so profiles in subfolders are
                    ' not listed.
                    files = My.Computer.FileSystem.GetFiles(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                    For Each filename As String In files
                        ' GetFiles returns full paths, and the profile name is the last path
                        ' segment with ".xml" removed. For example, "C:\Templates\Breakout.xml"
                        ' gives "Breakout". Every ".xml" in the name is removed, and entries
                        ' without a backslash are skipped.
                        If InStr(filename, "\") > 0 Then
                            filesplit = filename.Split("\")
                            strProfileName = filesplit(UBound(filesplit)).Replace(".xml", "")
                            If strProfileName.Trim() <> "" Then
                                wcTechnicalAnalysis1.ComboBoxProfile.Items.Add(strProfileName.Trim())
                                ' dic.Add throws on a duplicate key, so two files whose names trim
                                ' to the same text abort the rebuild. The Catch block then logs
                                ' the error and Loaded stays False.
                                dic.Add(strProfileName.Trim(), strProfileName.Trim())
                            End If
                        End If
                    Next
                    ' The condition form receives the same list of saved profile names, so its own
                    ' criteria list matches this combo box.
                    wcTechnicalAnalysis1.ofrmCondition.Criteria = dic

                    If wcTechnicalAnalysis1.ComboBoxProfile.Text = "" Then
                        wcTechnicalAnalysis1.ComboBoxProfile.Text = wcTechnicalAnalysis1.ofrmCondition.CriteriaSelected
                    End If

                    ' The comparison ignores case and surrounding spaces. If the profile removed
                    ' by InitialProfile is the one showing, the selection falls back to the
                    ' placeholder and the saved template name is cleared.
                    If strRemoveProfile <> "" AndAlso wcTechnicalAnalysis1.ComboBoxProfile.Text <> "" AndAlso wcTechnicalAnalysis1.ComboBoxProfile.Text.Trim().ToLower() = strRemoveProfile.Trim().ToLower() Then
                        wcTechnicalAnalysis1.ComboBoxProfile.Text = "Select Criteria"
                        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, "")
                    End If

                    ' Runs last, so the template-name parameter and the combo text agree
                    ' afterwards. If the parameter is empty or names no listed item, the text ends
                    ' up empty.
                    CheckSaveProfileName()
                    wcTechnicalAnalysis1.Loaded = True
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            strRemoveProfile = ""
        End Try
    End Sub

    ''' <summary>
    ''' Name passed in by InitialProfile for one rebuild only. InitialProfileProcess clears it in
    ''' its Finally block.
    ''' </summary>
    Private strRemoveProfile As String = ""
    ''' <summary>
    ''' Name of the profile to load. wcTechnicalAnalysis1_SelectProfileChange sets it just before
    ''' starting the loading worker, and LoadSaveProfileProcess clears it in its Finally block.
    ''' </summary>
    Private strSaveProfile As String = ""
    ''' <summary>
    ''' Loads the profile file named by strSaveProfile and replaces the controller's parameters with
    ''' the file's parameters. It then pushes the group, sector, condition ID and normalised
    ''' condition list into the grid, and has the grid reload the selected profile. A missing file
    ''' or a non-numeric group throws, and the Catch block logs it.
    ''' </summary>
    Private Sub LoadSaveProfileProcess()
        Dim strTemplateName As String = ""
        Dim strNewTemplateName As String = ""
        Try
            If strSaveProfile <> "" Then
                Dim newController As ModuleController = Nothing
                Dim conditionlist As String
                newController = SerializeProvider.Load(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath & "\" & strSaveProfile & ".xml", GetType(ModuleController))
                Controller.Parameters = newController.Parameters
                ' Reading back through Controller, rather than newController, means the values
                ' come from the parameter set just copied over.
                wcTechnicalAnalysis1.SymbolGroup = CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP))
                wcTechnicalAnalysis1.SectorName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR)
                wcTechnicalAnalysis1.ConditionID = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_ID)
                conditionlist = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST)
                conditionlist = conditionlist.Replace("RSI14", "RSI(14)")
                conditionlist = conditionlist.Replace("VAL", "Prev AccVal(K฿)")
                If InStr(conditionlist, "SSTOD(9)") <= 0 Then
                    conditionlist = conditionlist.Replace("SSTOD", "SSTOD(9)")
                End If
                If InStr(conditionlist, "SSTOK(9)") <= 0 Then
                    conditionlist = conditionlist.Replace("SSTOK", "SSTOK(9)")
                End If
                wcTechnicalAnalysis1.ConditionList = conditionlist
                strTemplateName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME)

                ' The template name is set before LoadSelectedProfile so the grid sees it while
                ' loading. It is written again afterwards, so it is strSaveProfile whatever that
                ' call did to the parameter.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, strSaveProfile)
                wcTechnicalAnalysis1.LoadSelectedProfile()
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, strSaveProfile)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            strSaveProfile = ""
        End Try

    End Sub
    ''' <summary>
    ''' Does the same file load and token rewriting as LoadSaveProfileProcess, but runs
    ''' synchronously and does not call LoadSelectedProfile. Instead it hands the normalised
    ''' condition list to the condition form's grid reference. The strSaveProfile parameter hides
    ''' the field of the same name, so the Finally block resets only the parameter and the field
    ''' keeps its value.
    ''' </summary>
    Private Sub LoadProfileCondition(strSaveProfile As String)
        Dim strTemplateName As String = ""
        Dim strNewTemplateName As String = ""
        Try
            If strSaveProfile <> "" Then
                Dim newController As ModuleController = Nothing
                Dim conditionlist As String
                newController = SerializeProvider.Load(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath & "\" & strSaveProfile & ".xml", GetType(ModuleController))
                Controller.Parameters = newController.Parameters
                wcTechnicalAnalysis1.SymbolGroup = CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP))
                wcTechnicalAnalysis1.SectorName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR)
                wcTechnicalAnalysis1.ConditionID = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_ID)
                conditionlist = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST)
                conditionlist = conditionlist.Replace("RSI14", "RSI(14)")
                conditionlist = conditionlist.Replace("VAL", "Prev AccVal(K฿)")
                If InStr(conditionlist, "SSTOD(9)") <= 0 Then
                    conditionlist = conditionlist.Replace("SSTOD", "SSTOD(9)")
                End If
                If InStr(conditionlist, "SSTOK(9)") <= 0 Then
                    conditionlist = conditionlist.Replace("SSTOK", "SSTOK(9)")
                End If
                wcTechnicalAnalysis1.ConditionList = conditionlist

                strTemplateName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, strSaveProfile)
                wcTechnicalAnalysis1.ofrmCondition.RefTechnical.ConditionList = conditionlist
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            strSaveProfile = ""
        End Try

    End Sub
    ''' <summary>
    ''' Makes the combo text and the template-name parameter agree. A saved name is kept only if it
    ''' is exactly one of the listed items, since Items.Contains matches case-sensitively; otherwise
    ''' both become empty.
    ''' </summary>
    Private Sub CheckSaveProfileName()
        Try
            Dim strName As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME)
            If strName <> "" AndAlso wcTechnicalAnalysis1.ComboBoxProfile.Items.Contains(strName) Then
                wcTechnicalAnalysis1.ComboBoxProfile.Text = strName
            Else
                wcTechnicalAnalysis1.ComboBoxProfile.Text = ""
            End If
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, wcTechnicalAnalysis1.ComboBoxProfile.Text)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Removes a profile entry from this module's combo box and from the condition form's list. The
    ''' exact name must be listed, but whether it is the current selection is checked ignoring case
    ''' and spaces. The selection and template name are cleared only when they refer to that
    ''' profile.
    ''' </summary>
    Public Sub RemoveProfileFromComboBox(strProfileName As String)

        Try
            If wcTechnicalAnalysis1.ComboBoxProfile.Items.Contains(strProfileName) Then
                If (wcTechnicalAnalysis1.ComboBoxProfile.SelectedItem IsNot Nothing AndAlso strProfileName.Trim().ToLower() = wcTechnicalAnalysis1.ComboBoxProfile.SelectedItem.ToString().Trim().ToLower()) OrElse (wcTechnicalAnalysis1.ComboBoxProfile.Text <> "" AndAlso wcTechnicalAnalysis1.ComboBoxProfile.Text.Trim().ToLower() = strProfileName.Trim().ToLower()) Then
                    wcTechnicalAnalysis1.ComboBoxProfile.Text = ""
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, "")
                End If
                wcTechnicalAnalysis1.ComboBoxProfile.Items.Remove(strProfileName)
                wcTechnicalAnalysis1.ofrmCondition.ComboBoxCriteria.Items.Remove(strProfileName)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub
    ''' <summary>
    ''' Adds a newly saved profile name unless it is already listed. When the condition form reports
    ''' a scan click, the combo shows the form's saved profile name, which may differ from the name
    ''' just added.
    ''' </summary>
    Public Sub AddProfileNameToComboBox(strProfileName As String)
        Try
            If Not wcTechnicalAnalysis1.ComboBoxProfile.Items.Contains(strProfileName) Then
                wcTechnicalAnalysis1.ComboBoxProfile.Items.Add(strProfileName)
                If wcTechnicalAnalysis1.ofrmCondition.bClickScan = True Then
                    wcTechnicalAnalysis1.ComboBoxProfile.Text = wcTechnicalAnalysis1.ofrmCondition.strSaveProfileName
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds "name;value" pairs joined by "$" from the parameter list of the permission entry for
    ''' this module's feature type, skipping null entries and entries with empty names. For example,
    ''' parameters A=1 and B=2 give "A;1$B;2" before the trailing "$" is cut off and the text is
    ''' passed to Decode. It returns an empty string when there is no such permission or no named
    ''' parameter.
    ''' </summary>
    Private Function InitialParameter() As String
        Dim strParam As String = ""
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                strParam = ""
                Dim objPermission As clsPermission = Nothing
                objPermission = dictPermission.Item(Controller.FeatureTypeId)
                If objPermission IsNot Nothing Then
                    Dim i As Byte = 0
                    For Each pmeter As clsParameters In objPermission.ParamList
                        If pmeter IsNot Nothing AndAlso pmeter.Name <> "" Then
                            strParam = strParam & pmeter.Name & ";" & pmeter.Value & "$"
                        End If
                    Next
                End If
                If strParam <> "" Then
                    strParam = strParam.Substring(0, strParam.Length - 1)
                    strParam = Decode(strParam)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return strParam
    End Function
    ''' <summary>
    ''' Joins every sector as "Name;Id" separated by "|", for example "Bank;1|Energy;2". The
    ''' trailing separator is removed. The grid's SectorList is set only when at least one sector
    ''' exists, so an empty dicSector leaves its previous list in place.
    ''' </summary>
    Private Sub InitialSectors()
        Dim strSector As String = ""
        Try
            If Authorize = True AndAlso wcTechnicalAnalysis1 IsNot Nothing Then
                If Not dicSector Is Nothing Then
                    For Each objsector As clsSector In dicSector.Values
                        strSector = strSector & objsector.Name & ";" & objsector.Id & "|"
                    Next
                End If
                If strSector <> "" Then
                    strSector = strSector.Substring(0, strSector.Length - 1)
                    wcTechnicalAnalysis1.SectorList = strSector
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Applies the controller's colours, parsed from HTML colour strings, and its font settings to
    ''' the grid. It then copies the four link flags and marks each enabled link menu item with
    ''' image 3 of ImageList1. Menu items are matched by their text against the resource strings, so
    ''' an item whose text differs is left as it is.
    ''' </summary>
    Public Overrides Sub RefreshProperties()

        Try

            If wcTechnicalAnalysis1 Is Nothing Then
                Exit Sub
            End If
            wcTechnicalAnalysis1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcTechnicalAnalysis1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            ' CInt throws if FontSize is not numeric. The Catch block then logs it, and the link
            ' flags and menu images below are not updated.
            wcTechnicalAnalysis1.FontSize = CInt(Controller.FontSize)
            wcTechnicalAnalysis1.FontName = Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            For Each objcontrol As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case objcontrol.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            objcontrol.Image = ImageList1.Images(3)
                        Else
                            objcontrol.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            objcontrol.Image = ImageList1.Images(3)
                        Else
                            objcontrol.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            objcontrol.Image = ImageList1.Images(3)
                        Else
                            objcontrol.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            objcontrol.Image = ImageList1.Images(3)
                        Else
                            objcontrol.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Copies the shared MainColor palette onto the grid, then lets the base class update its own
    ''' parts. Exit Sub leaves the whole method, so when the grid does not exist yet the base
    ''' UpdateColor is not called either.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcTechnicalAnalysis1 Is Nothing Then
                Exit Sub
            End If
            With wcTechnicalAnalysis1
                .PrevColor = MainColor.Prev
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .ValueColor = MainColor.Value
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
    ''' <summary>
    ''' Replaces the ControlToolStrips and ControlToolStripComboBoxs lists with new lists holding
    ''' only the grid's main tool strip and profile combo box. When Authorize is False, both lists
    ''' are left as they were.
    ''' </summary>
    Private Sub AddSetColorControls()

        Try
            If Authorize Then
                ControlToolStrips = New List(Of ToolStrip)()
                ControlToolStrips.Add(wcTechnicalAnalysis1.ToolStripMainMenu)
                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(wcTechnicalAnalysis1.ComboBoxProfile)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Copies the grid's current group, sector, condition ID and condition list into the controller
    ''' parameters, the same four values that LoadTemplate reads back on the next load.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Try
            If wcTechnicalAnalysis1 IsNot Nothing Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP, CInt(wcTechnicalAnalysis1.SymbolGroup))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR, wcTechnicalAnalysis1.SectorName)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_ID, wcTechnicalAnalysis1.ConditionID)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, wcTechnicalAnalysis1.ConditionList)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' The grid's activation events are forwarded both ways: to the base module's Active routine,
    ''' and to the form's Activate.
    ''' </summary>
    Private Sub wcTechnicalAnalysis1_Activated() Handles wcTechnicalAnalysis1.Activated
        MyBase.Active()
    End Sub
    Private Sub wcTechnicalAnalysis1_Active() Handles wcTechnicalAnalysis1.Active
        Me.Activate()
    End Sub
    ''' <summary>
    ''' Opening a symbol from the grid is handled by the base class. This override only subscribes
    ''' it to the grid's OpenWith event.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcTechnicalAnalysis1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    Private Sub wcTechnicalAnalysis1_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcTechnicalAnalysis1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcTechnicalAnalysis1_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcTechnicalAnalysis1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub wcTechnicalAnalysis1_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcTechnicalAnalysis1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcTechnicalAnalysis1_Drag(Symbol As String, Color As Drawing.Color) Handles wcTechnicalAnalysis1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcTechnicalAnalysis1_EnableLoading() Handles wcTechnicalAnalysis1.EnableLoading
        Me.SetShowLoading()
    End Sub

    Private Sub wcTechnicalAnalysis1_Disableloading() Handles wcTechnicalAnalysis1.Disableloading
        Me.SetHideLoading()
    End Sub
    ''' <summary>
    ''' Only a double-click on column index 2 with a non-empty symbol opens a graph. Every other
    ''' column is ignored.
    ''' </summary>
    Private Sub wcTechnicalAnalysis1_DoubleClickColumn(Symbol As String, Row As Integer, Col As Integer) Handles wcTechnicalAnalysis1.DoubleClickColumn
        If Symbol <> "" AndAlso Col = 2 Then
            mdiPortal.OpenGraph(Symbol)
        End If
    End Sub
    ''' <summary>
    ''' Tooltip handling is delegated to the portal, which receives the grid's picture box as the
    ''' anchor for the column tooltip.
    ''' </summary>
    Private Sub wcTechnicalAnalysis1_MouseOverColumn(strColumn As String) Handles wcTechnicalAnalysis1.MouseOverColumn
        If Not wcTechnicalAnalysis1 Is Nothing Then
            mdiPortal.MouseOverColumn(wcTechnicalAnalysis1.PictureBox, strColumn)
        End If
    End Sub
    Private Sub wcTechnicalAnalysis1_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcTechnicalAnalysis1.MouseLeaveColumn
        If Not wcTechnicalAnalysis1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub
    ''' <summary>
    ''' Saves the condition form's current settings as a profile XML file. The file carries this
    ''' module's pages and parameters, with the group, sector, condition ID, condition list and
    ''' period taken from the form's grid reference. An empty profile name means nothing is saved.
    ''' </summary>
    Private Sub wcTechnicalAnalysis1_AddProfile(ofrmCondition As TorneRel.Windows.Forms.TechnicalAnalysis.frmCondition) Handles wcTechnicalAnalysis1.AddProfile
        Try
            Dim strProfileName As String = ""
            strProfileName = ofrmCondition.strSaveProfileName
            If strProfileName = "" Then
                Exit Sub
            End If
            Dim isExist As Boolean = False
            ' The file's existence is checked before Save, so an ADD notice is sent to the other
            ' scan modules only when a new profile file is created, not when an existing one is
            ' overwritten.
            isExist = My.Computer.FileSystem.FileExists(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath & "\" & strProfileName.Trim() & ".xml")
            Dim newControllerNewProfile As New ModuleController
            newControllerNewProfile.Pages = Controller.Pages
            newControllerNewProfile.Parameters = Controller.Parameters
            newControllerNewProfile.Filename = MainConfig.LocalTemplateUserAdvanceTechnicalScanPath & "\" & strProfileName.Trim() & ".xml"

            newControllerNewProfile.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP, CInt(ofrmCondition.RefTechnical.SymbolGroup))
            newControllerNewProfile.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR, ofrmCondition.RefTechnical.SectorName)
            newControllerNewProfile.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_ID, ofrmCondition.RefTechnical.ConditionID)
            newControllerNewProfile.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, ofrmCondition.RefTechnical.ConditionList)
            newControllerNewProfile.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, ofrmCondition.RefTechnical.Period)
            newControllerNewProfile.Save()
            If isExist = False Then
                TemplateList.SendProfileToOthersAdvanceTechnicalScan("ADD", strProfileName)
            End If
            ' Makes the saved profile the current template, so CheckSaveProfileName keeps it
            ' selected on the next rebuild if it is listed.
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, strProfileName.Trim())
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Dir returns an empty string when the file does not exist, and then nothing happens.
    ''' Otherwise the file is deleted, a REMOVE notice is sent to the other scan modules, and the
    ''' selection and template name are cleared. An exception from the local delete is not caught
    ''' here.
    ''' </summary>
    Private Sub wcTechnicalAnalysis1_RemoveProfile(strProfileName As String) Handles wcTechnicalAnalysis1.RemoveProfile

        If Dir(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath & "\" & strProfileName.Trim() & ".xml") <> "" Then
            My.Computer.FileSystem.DeleteFile(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath & "\" & strProfileName.Trim() & ".xml")
            TemplateList.SendProfileToOthersAdvanceTechnicalScan("REMOVE", strProfileName)
            wcTechnicalAnalysis1.ComboBoxProfile.Text = ""
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, "")
            Try
                ' The server copy is deleted only when the user has the KeepTemplateServer
                ' permission. Any error from that delete is swallowed, so the local removal stands
                ' either way.
                If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) = True Then
                    DeleteTemplateFormServer("AdvanceTechnicalScan\" & strProfileName.Trim() & ".xml")
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    Private Sub wcTechnicalAnalysis1_SelectProfileChange(strProfile As String) Handles wcTechnicalAnalysis1.SelectProfileChange
        If bLoaded Then
            If InStr(strProfile, "@") > 0 Then
                wcTechnicalAnalysis1.ofrmCondition.ScanDefaultCriteriaFromMain(strProfile)
            Else
                Dim isExist As Boolean = False
                isExist = My.Computer.FileSystem.FileExists(MainConfig.LocalTemplateUserAdvanceTechnicalScanPath & "\" & strProfile.Trim() & ".xml")
                If isExist = True Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, strProfile)
                    ' The name is handed over through the field, because the worker calls
                    ' LoadSaveProfileProcess, which takes no argument. A second selection made
                    ' before that method runs replaces the name.
                    strSaveProfile = strProfile
                    Dim LoadSaveProfileBgWorker As System.ComponentModel.BackgroundWorker
                    LoadSaveProfileBgWorker = New System.ComponentModel.BackgroundWorker
                    AddHandler LoadSaveProfileBgWorker.DoWork, AddressOf LoadSaveProfileBgWorker_DoWork
                    AddHandler LoadSaveProfileBgWorker.RunWorkerCompleted, AddressOf LoadSaveProfileBgWorker_Complate
                    LoadSaveProfileBgWorker.RunWorkerAsync()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The worker only marshals the load onto the UI thread, and Invoke blocks it until
    ''' LoadSaveProfileProcess returns. So the completion handler runs after the profile has been
    ''' applied.
    ''' </summary>
    Private Sub LoadSaveProfileBgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New LoadSaveProfileHandler(AddressOf LoadSaveProfileProcess))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Each profile load creates its own worker, which is disposed here once it completes.
    ''' </summary>
    Private Sub LoadSaveProfileBgWorker_Complate(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the controller parameters in step with every condition change in the grid, writing the
    ''' same four values as UpdateController.
    ''' </summary>
    Private Sub wcTechnicalAnalysis1_ItemChange(oConditions As TorneRel.Windows.Forms.TechnicalAnalysis.clsConditionCollection) Handles wcTechnicalAnalysis1.ItemChange
        If wcTechnicalAnalysis1 IsNot Nothing Then
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP, CInt(wcTechnicalAnalysis1.SymbolGroup))
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR, wcTechnicalAnalysis1.SectorName)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_ID, wcTechnicalAnalysis1.ConditionID)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, wcTechnicalAnalysis1.ConditionList)
        End If
    End Sub
    ''' <summary>
    ''' A profile requested by the grid is loaded synchronously through LoadProfileCondition, not
    ''' through the worker used for combo-box selections.
    ''' </summary>
    Private Sub wcTechnicalAnalysis1_LoadProfile(strProfileName As String) Handles wcTechnicalAnalysis1.LoadProfile
        LoadProfileCondition(strProfileName)
    End Sub
End Class
