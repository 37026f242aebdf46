' Hosts the fund screener control inside a main-module window. It creates and configures the
' control from MainConfig, pushes colours, fonts and link flags into it, and relays the control's
' events to the portal. Screener criteria round-trip as JSON in the module controller's
' CRITERIA_DATA parameter: LoadTemplate reads it into the control, ItemChange and
' SelectProfileChanged write it back, and AddCriteria saves it as an .xml profile in the user
' fund-screener folder. NewControl has to run before Controller is assigned, because the
' Controller setter calls LoadTemplate, which uses the control. After the control raises
' GetCriteriaCompleted, a one-shot timer and a BackgroundWorker run InitialProfileProcess on the
' form's thread, which loads every saved profile into Criterias.
Imports System.Threading
Imports System.Collections.ObjectModel
Imports Newtonsoft.Json
Public Class wcFundScreener
    Inherits frmMainModule
#Region "Property and Function"
    ''' <summary>
    ''' The setter loads the template only when Authorize is True, so an unauthorized module keeps
    ''' its controller without touching the screener control. LoadTemplate dereferences
    ''' wcFundScreener1, so if NewControl has not run yet the load fails into LoadTemplate's Catch
    ''' and is only logged.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property

#Region "Add function set color"
    ''' <summary>
    ''' Registers the screener's top tool strip and profile combo box in the base class lists used
    ''' for colour setting. Both lists are replaced, not appended to, on each authorized call. The
    ''' control must already exist because its members are read here.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize = True Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(Me.wcFundScreener1.ToolStripTopMenu)

                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(Me.wcFundScreener1.ComboBoxProfile)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
#End Region

#Region "Implement Functional"

#Region "New/Update Control"
    ''' <summary>
    ''' Builds the screener control and hands it the connection settings from MainConfig, then docks
    ''' it to fill the module and wires the shared context menu. AllowDrop is turned off on the
    ''' module itself, not on the control.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcFundScreener1 = New TorneRel.Windows.Forms.FundScreener.wcFundScreener
                .wcFundScreener1.Name = "wcFundScreener1"
                .wcFundScreener1.KeyAuth = MainConfig.UserID
                .wcFundScreener1.SetIProxy = MainConfig.Myproxy
                .wcFundScreener1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcFundScreener1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcFundScreener1.SetMySoapVersion = MainConfig.SoapVersion
                .wcFundScreener1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcFundScreener1.UrlOld = MainConfig.WebService
                .wcFundScreener1.Url = MainConfig.WebServiceFundUrl
                .wcFundScreener1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcFundScreener1.Dock = DockStyle.Fill
                .AddControl(.wcFundScreener1)
                Me.RefControl = .wcFundScreener1
                MyBase.AddContextMenu()

                .AllowDrop = False
            End With

            ' Runs after the control exists because it reads wcFundScreener1's tool strip and
            ' combo box. An exception in the block above jumps to the Catch, so this registration
            ' is skipped too.
            AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the application-wide MainColor palette into the control, then lets the base class
    ''' apply its own colours. It does nothing until NewControl has created the control.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcFundScreener1 Is Nothing Then Exit Sub
            With wcFundScreener1
                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .NoChgColor = MainColor.NoChg
                .NormalColor = MainColor.Normal
            End With
            MyBase.UpdateColor()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Applies the module controller's saved display settings to the control. Colours are HTML
    ''' colour strings converted by ColorTranslator.FromHtml, so "#000000" becomes black. FontSize
    ''' goes through CInt, so "9.5" becomes 10 by banker's rounding. A value that cannot be
    ''' converted throws, which skips the remaining steps, including the link icons, and logs the
    ''' error.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If Me.wcFundScreener1 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            UpdateFlash()
            Me.wcFundScreener1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            Me.wcFundScreener1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            Me.wcFundScreener1.FontSize = CInt(Controller.FontSize)
            Me.wcFundScreener1.FontName = Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Link menu items are matched by their display text against the resource strings, so
            ' an item whose text differs from every resource keeps its image. An enabled link gets
            ' image index 3 from ImageList1, and a disabled one gets no image.
            For Each oToolStripMenu As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case oToolStripMenu.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            oToolStripMenu.Image = Me.ImageList1.Images.Item(3)
                        Else
                            oToolStripMenu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            oToolStripMenu.Image = Me.ImageList1.Images.Item(3)
                        Else
                            oToolStripMenu.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            oToolStripMenu.Image = Me.ImageList1.Images.Item(3)
                        Else
                            oToolStripMenu.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            oToolStripMenu.Image = Me.ImageList1.Images.Item(3)
                        Else
                            oToolStripMenu.Image = Nothing
                        End If
                End Select
            Next


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region " Add ContextMenu "
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
#End Region

    ''' <summary>
    ''' These overrides are empty, so the calls to them from RefreshProperties have no effect in
    ''' this module.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()

    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub

#Region "AutoComplete"
    Public Overrides Sub UpdateAutoComplete()

    End Sub
#End Region

#Region " Initial Profile Function "
    ''' <summary>
    ''' LoadTemplate creates this timer stopped with a 950 ms interval, and GetCriteriaCompleted
    ''' starts it. Its Elapsed handler disposes it and sets it to Nothing, so each created timer
    ''' fires at most once.
    ''' </summary>
    Private WithEvents tmTimerReInitialProfile As Timers.Timer = Nothing
    ''' <summary>
    ''' No SynchronizingObject is set on this System.Timers.Timer, so Elapsed runs on a thread-pool
    ''' thread. That is why the work goes through InitialProfile instead of touching the control
    ''' here. Finally disposes and clears the timer even if InitialProfile throws.
    ''' </summary>
    Private Sub tmTimerReInitialProfile_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles tmTimerReInitialProfile.Elapsed
        Try
            tmTimerReInitialProfile.Stop()
            tmTimerReInitialProfile.Enabled = False
            InitialProfile()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            If tmTimerReInitialProfile IsNot Nothing Then
                tmTimerReInitialProfile.Dispose()
                tmTimerReInitialProfile = Nothing
            End If
        End Try
    End Sub

    Private Delegate Sub InitialProfileHandler()
    ''' <summary>
    ''' Starts a throwaway BackgroundWorker whose only job is to Invoke InitialProfileProcess on the
    ''' form's thread. The worker is disposed in its completion handler.
    ''' </summary>
    Private Sub InitialProfile()
        Try
            Dim bgInitialProfileBgWorker As ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
            AddHandler bgInitialProfileBgWorker.DoWork, AddressOf bgInitialProfileBgWorker_DoWork
            AddHandler bgInitialProfileBgWorker.RunWorkerCompleted, AddressOf bgInitialProfileBgWorker_Complete
            bgInitialProfileBgWorker.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgInitialProfileBgWorker_Complete(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Invoke blocks this worker thread until InitialProfileProcess returns on the form's thread.
    ''' As a result, the completion handler and the worker's disposal come only after the profiles
    ''' are loaded.
    ''' </summary>
    Private Sub bgInitialProfileBgWorker_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs)
        Try
            Invoke(New InitialProfileHandler(AddressOf InitialProfileProcess))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Scans the user fund-screener template folder, top level and *.xml only, and adds the
    ''' criteria stored in each file to the control's Criterias. It then rebuilds the control's
    ''' criteria list through InitialCriteria. bLoaded is False during the scan and is set True only
    ''' if everything completes. An exception from the outer steps, such as GetFiles on a missing
    ''' folder, skips InitialCriteria and leaves bLoaded False. Existing entries are never removed
    ''' or replaced.
    ''' </summary>
    Private Sub InitialProfileProcess()
        Try
            If Me.Authorize = True AndAlso Me.wcFundScreener1 IsNot Nothing Then
                Me.wcFundScreener1.bLoaded = False
                Dim lsProfile As ReadOnlyCollection(Of String) = Nothing
                Dim arrProfiles() As String = Nothing
                Dim strProfileName As String = ""
                Dim oModuleController As ModuleController = Nothing

                Dim strDataProfile As String = ""
                Dim oFundScreenerCriteria As TorneRel.Windows.Forms.FundScreener.Criteria = Nothing

                lsProfile = My.Computer.FileSystem.GetFiles(MainConfig.LocalTemplateUserFundScreenerPath, FileIO.SearchOption.SearchTopLevelOnly, {"*.xml"})

                For Each i As String In lsProfile
                    ' Only paths that contain a backslash are processed. The profile name is the
                    ' last path segment with ".xml" removed: "C:\Tpl\Growth.xml" splits into three
                    ' parts and yields "Growth".
                    If InStr(i, "\", CompareMethod.Text) > 0 Then
                        arrProfiles = Split(i, "\", -1, CompareMethod.Text)
                        strProfileName = arrProfiles(UBound(arrProfiles)).Replace(".xml", "")
                        'Criteria
                        oFundScreenerCriteria = Nothing
                        oModuleController = New ModuleController
                        ' The file is loaded from the path GetFiles returned. A file that cannot be
                        ' read is skipped like one with no CRITERIA_DATA.
                        Try
                            oModuleController = TorneRel.Libraries.Serialization.SerializeProvider.Load(i, GetType(ModuleController))

                            strDataProfile = oModuleController.GetParameter("CRITERIA_DATA")
                        Catch ex As Exception
                            strDataProfile = ""
                        End Try

                        ' Nothing and blank text both mean "no criteria". Trim makes
                        ' whitespace-only data count as blank.
                        If strDataProfile Is Nothing Then
                            strDataProfile = ""
                        End If
                        strDataProfile = strDataProfile.Trim

                        If strDataProfile <> "" Then
                            Try
                                ' Malformed JSON is swallowed, which leaves oFundScreenerCriteria
                                ' Nothing so the file is skipped.
                                oFundScreenerCriteria = JsonConvert.DeserializeObject(Of TorneRel.Windows.Forms.FundScreener.Criteria)(strDataProfile)
                            Catch ex As Exception

                            End Try
                        End If

                        ' Entries are keyed by the criteria's own name field, not by the file
                        ' name. When two files hold the same name, the one GetFiles returned first
                        ' is kept.
                        If oFundScreenerCriteria IsNot Nothing AndAlso wcFundScreener1.Criterias.ContainsKey(oFundScreenerCriteria.name) = False Then
                            wcFundScreener1.Criterias.Add(oFundScreenerCriteria.name, oFundScreenerCriteria)
                        End If
                    End If

                Next

                Me.wcFundScreener1.InitialCriteria()

                wcFundScreener1.bLoaded = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
        End Try
    End Sub


#End Region

#Region "Set BrokerList and FundCategoryListByAsset"
    ''' <summary>
    ''' Rebuilds the control's broker, category-by-asset and tax-allowance lookups from the shared
    ''' mdlMain data, converting each item to the screener library's own item type. The three target
    ''' dictionaries are cleared first, so a call replaces their contents rather than merging. When
    ''' a source is Nothing or empty, its target stays empty.
    ''' </summary>
    Private Sub SetFundBrokerAndFundCat()


        Dim iStep As Integer
        Try
            Me.wcFundScreener1.dictFundBroker.Clear()
            Me.wcFundScreener1.dictFundCategoryByAsset.Clear()
            Me.wcFundScreener1.dictFundTaxAllowance.Clear()

            If mdlMain.dictFundBroker IsNot Nothing AndAlso mdlMain.dictFundBroker.Count > 0 Then
                For Each oGoldFundBrokerItem As clsFundBrokerItem In mdlMain.dictFundBroker.Values
                    ' Brokers with no symbols are left out. Brokers are keyed by sPCID, and the
                    ' first one wins when an ID repeats.
                    If oGoldFundBrokerItem.Symbols.Count > 0 Then

                        Dim oFundBrokerItem As TorneRel.Windows.Forms.FundScreener.clsFundBrokerItem = New TorneRel.Windows.Forms.FundScreener.clsFundBrokerItem
                        With oFundBrokerItem
                            .sPCID = oGoldFundBrokerItem.sPCID
                            .sPCNameEn = oGoldFundBrokerItem.sPCNameEn
                        End With
                        If wcFundScreener1.dictFundBroker.ContainsKey(oFundBrokerItem.sPCID) = False Then
                            wcFundScreener1.dictFundBroker.Add(oFundBrokerItem.sPCID, oFundBrokerItem)
                        End If
                    End If
                Next
            End If

            If mdlMain.dictFundCategoryByAsset IsNot Nothing AndAlso mdlMain.dictFundCategoryByAsset.Count > 0 Then
                Dim oFundCategoryMainGroup As KeyValuePair(Of String, Dictionary(Of String, clsFundCategoryItem)) = Nothing
                Dim oFundCategoryItem As TorneRel.Windows.Forms.FundScreener.clsFundCategoryItem = Nothing
                For Each oFundCategoryMainGroup In mdlMain.dictFundCategoryByAsset
                    ' Empty asset groups are dropped. Add is used without a key check; this relies
                    ' on the target having been cleared above and on each source dictionary's keys
                    ' being unique.
                    If oFundCategoryMainGroup.Value.Count > 0 Then
                        wcFundScreener1.dictFundCategoryByAsset.Add(oFundCategoryMainGroup.Key, New Dictionary(Of String, TorneRel.Windows.Forms.FundScreener.clsFundCategoryItem))
                        For Each oKVPFundCategory As KeyValuePair(Of String, clsFundCategoryItem) In oFundCategoryMainGroup.Value
                            oFundCategoryItem = New TorneRel.Windows.Forms.FundScreener.clsFundCategoryItem
                            With oFundCategoryItem
                                .sAIMC = oKVPFundCategory.Value.sAIMC
                                .sAIMCBoard = oKVPFundCategory.Value.sAIMCBoard
                                .sAIMCBoardID = oKVPFundCategory.Value.sAIMCBoardID
                                .sAIMCID = oKVPFundCategory.Value.sAIMCID
                            End With

                            wcFundScreener1.dictFundCategoryByAsset(oFundCategoryMainGroup.Key).Add(oKVPFundCategory.Key, oFundCategoryItem)
                        Next
                    End If
                Next

            End If

            ' The guard tests oFundDataModel.fund_tax_allowance, while the items copied come from
            ' mdlMain.dictFundTaxAllowance. So dictFundTaxAllowance is copied only when that other
            ' list is present and non-empty.
            If mdlMain.oFundDataModel IsNot Nothing AndAlso mdlMain.oFundDataModel.fund_tax_allowance IsNot Nothing AndAlso mdlMain.oFundDataModel.fund_tax_allowance.Count > 0 Then
                For Each ogldFundTaxAllowanceitem As clsFundTaxAllowanceItem In mdlMain.dictFundTaxAllowance.Values
                    If ogldFundTaxAllowanceitem.tax_allowance_type <> "" Then
                        Dim oFundTaxAllowanceItem As New TorneRel.Windows.Forms.FundScreener.clsFundTaxAllowanceItem
                        With oFundTaxAllowanceItem
                            .tax_type = ogldFundTaxAllowanceitem.tax_allowance_type
                            .tax_type_desc = ogldFundTaxAllowanceitem.tax_allowance_desc
                        End With
                        ' Tax allowances are keyed by description. A duplicate description keeps
                        ' the first item. Items with an empty
                        ' tax_allowance_type are left out.
                        If wcFundScreener1.dictFundTaxAllowance.ContainsKey(oFundTaxAllowanceItem.tax_type_desc) = False Then
                            wcFundScreener1.dictFundTaxAllowance.Add(oFundTaxAllowanceItem.tax_type_desc, oFundTaxAllowanceItem)
                        End If
                    End If
                Next
            End If

            iStep = 9

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Applies the module controller's saved criteria to the control and then loads it. First it
    ''' makes sure the profile timer exists. Setting Enabled and then calling Stop leaves the timer
    ''' not running, ready for GetCriteriaCompleted to start it.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim strDataProfile As String = ""
        Dim oFundScreenerCriteria As TorneRel.Windows.Forms.FundScreener.Criteria = Nothing


        Try
            If tmTimerReInitialProfile Is Nothing = True Then
                tmTimerReInitialProfile = New Timers.Timer
                tmTimerReInitialProfile.Interval = 950
                tmTimerReInitialProfile.Enabled = True
                tmTimerReInitialProfile.Stop()
            End If

            ' CRITERIA_DATA holds the JSON written by ItemChange or SelectProfileChanged. Empty
            ' text or invalid JSON leaves oFundScreenerCriteria Nothing, because deserialization
            ' errors are swallowed.
            strDataProfile = Controller.GetParameter("CRITERIA_DATA")

            If strDataProfile Is Nothing Then
                strDataProfile = ""
            End If
            strDataProfile = strDataProfile.Trim

            Try
                oFundScreenerCriteria = JsonConvert.DeserializeObject(Of TorneRel.Windows.Forms.FundScreener.Criteria)(strDataProfile)
            Catch ex As Exception

            End Try

            ' Conditions are cleared even when no criteria was read. FundTypeId, BrokerId and
            ' SaveCriteriaName are set only inside the If below, so without saved criteria they
            ' keep whatever the control already held.
            Me.wcFundScreener1.Conditions.Clear()
            Me.wcFundScreener1.SpecialConditions.Clear()

            ' The lookups are rebuilt before LoadControl so the control loads with the current
            ' broker, category and tax data.
            SetFundBrokerAndFundCat()

            If oFundScreenerCriteria IsNot Nothing Then
                Me.wcFundScreener1.FundTypeId = oFundScreenerCriteria.fund_type_id
                Me.wcFundScreener1.BrokerId = oFundScreenerCriteria.broker_id
                Me.wcFundScreener1.SaveCriteriaName = oFundScreenerCriteria.name

                For Each oCondition As TorneRel.Windows.Forms.FundScreener.Condition In oFundScreenerCriteria.conditions
                    Me.wcFundScreener1.Conditions.Add(oCondition)
                Next
                For Each oCondition As TorneRel.Windows.Forms.FundScreener.Condition In oFundScreenerCriteria.special_conditions
                    Me.wcFundScreener1.SpecialConditions.Add(oCondition)
                Next
            End If


            ' LoadControl runs whether or not criteria were found, so a blank template still loads
            ' the control with empty conditions.
            wcFundScreener1.LoadControl()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundScreener1_Activated() Handles wcFundScreener1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Saves a criteria as its own profile file. A new module controller takes the current Pages
    ''' and Parameters and is pointed at the template folder plus name plus ".xml", so "Growth" ends
    ''' in "\Growth.xml". It receives the criteria JSON in CRITERIA_DATA and is saved;
    ''' InitialProfileProcess reads this format back. If serialization fails, the file is still
    ''' saved with an empty CRITERIA_DATA, which the scan then skips. Other fund screener windows
    ''' are told about the new name through TemplateList.
    ''' </summary>
    Private Sub wcFundScreener1_AddCriteria(ByVal oCriteria As TorneRel.Windows.Forms.FundScreener.Criteria) Handles wcFundScreener1.AddCriteria

        Try
            Dim strDataProfile As String = ""
            Dim oModuleControllerProfile As ModuleController = New ModuleController
            oModuleControllerProfile.Pages = Controller.Pages
            oModuleControllerProfile.Parameters = Controller.Parameters
            oModuleControllerProfile.Filename = MainConfig.LocalTemplateUserFundScreenerPath & "\" & oCriteria.name & ".xml"
            Try
                strDataProfile = JsonConvert.SerializeObject(oCriteria)
            Catch ex As Exception

            End Try

            oModuleControllerProfile.SetParameter("CRITERIA_DATA", strDataProfile)
            oModuleControllerProfile.Save()
            TemplateList.AddProfileToOthersFundScreener(oCriteria.name)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundScreener1_Disableloading() Handles wcFundScreener1.Disableloading
        Me.SetHideLoading()
    End Sub

    ''' <summary>
    ''' A double-click with a non-empty symbol and column name acts on two columns, with case and
    ''' surrounding spaces ignored. "nav" opens a graph of the symbol, and "chg" sends the symbol to
    ''' a linked module. Other columns do nothing.
    ''' </summary>
    Private Sub wcFundScreener1_DoubleClickColumn(ByVal strSymbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal strColName As String) Handles wcFundScreener1.DoubleClickColumn
        Try
            If strSymbol <> "" AndAlso strColName <> "" Then
                Select Case strColName.Trim.ToLower
                    Case "nav"
                        mdiPortal.OpenGraph(strSymbol)
                    Case "chg"

                        ' The symbol goes to the first enabled link, checked in order 1 to 4. If
                        ' none is enabled, LinkModuleNumber is -1 and nothing is sent.
                        If FormLink Then
                            LinkModuleNumber = 1
                        ElseIf FormLink2 Then
                            LinkModuleNumber = 2
                        ElseIf FormLink3 Then
                            LinkModuleNumber = 3
                        ElseIf FormLink4 Then
                            LinkModuleNumber = 4
                        Else
                            LinkModuleNumber = -1
                        End If

                        ' The send runs on the portal's shared worker with the argument "FUND;"
                        ' plus the trimmed symbol, so " ABC " becomes "FUND;ABC". If that worker
                        ' is already busy, the click is dropped, not queued.
                        If LinkModuleNumber <> -1 AndAlso mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                            mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("FUND" & ";" & strSymbol.Trim)
                        End If
                End Select
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundScreener1_Drag(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color) Handles wcFundScreener1.Drag
        frmMainAppRef.Drag(strSymbol, oColor)
    End Sub

    ''' <summary>
    ''' AddProfile and RemoveProfile both re-run InitialCriteria against the control's Criterias as
    ''' it currently stands. Neither one reads or writes profile files.
    ''' </summary>
    Public Sub AddProfile(ByVal strAddProfile As String)
        Try
            Me.wcFundScreener1.InitialCriteria()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub RemoveProfile(ByVal strRemoveProfile As String)
        Try
            Me.wcFundScreener1.InitialCriteria()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundScreener1_EnableLoading() Handles wcFundScreener1.EnableLoading
        Me.SetShowLoading()
    End Sub

    ''' <summary>
    ''' The control raising GetCriteriaCompleted is what starts the saved-profile scan, about 950 ms
    ''' later. After the timer has fired it is Nothing, so a later call lands in the Catch and is
    ''' logged until LoadTemplate creates a new timer.
    ''' </summary>
    Private Sub wcFundScreener1_GetCriteriaCompleted() Handles wcFundScreener1.GetCriteriaCompleted
        Try
            tmTimerReInitialProfile.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Snapshots the control's current settings into a new Criteria and stores its JSON in
    ''' CRITERIA_DATA, the value LoadTemplate reads back. Conditions are added as their clones, not
    ''' as the instances the control holds. If serialization fails, an empty string is stored, which
    ''' LoadTemplate treats as no criteria.
    ''' </summary>
    Private Sub wcFundScreener1_ItemChange() Handles wcFundScreener1.ItemChange
        Dim oCriteria As TorneRel.Windows.Forms.FundScreener.Criteria = Nothing
        Dim strDataProfile As String = ""
        Try
            If wcFundScreener1 IsNot Nothing Then
                oCriteria = New TorneRel.Windows.Forms.FundScreener.Criteria
                With oCriteria
                    .broker_id = wcFundScreener1.BrokerId
                    .fund_type_id = wcFundScreener1.FundTypeId
                    .name = wcFundScreener1.SaveCriteriaName
                    For Each oCondition As TorneRel.Windows.Forms.FundScreener.Condition In Me.wcFundScreener1.Conditions
                        .conditions.Add(oCondition.clone)
                    Next

                    For Each oCondition As TorneRel.Windows.Forms.FundScreener.Condition In Me.wcFundScreener1.SpecialConditions
                        .special_conditions.Add(oCondition.clone)
                    Next
                End With

                Try
                    strDataProfile = JsonConvert.SerializeObject(oCriteria)
                Catch ex As Exception

                End Try

                Me.Controller.SetParameter("CRITERIA_DATA", strDataProfile)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundScreener1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFundScreener1.LoadComplete
        Try
            Me.LoadComplete(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Tooltip handling for columns is passed to mdiPortal only while the control exists. The
    ''' mouse-over handler below also passes the control's PictureBox along with the column name.
    ''' </summary>
    Private Sub wcFundScreener1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcFundScreener1.MouseLeaveColumn
        Try
            If wcFundScreener1 Is Nothing = False Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundScreener1_MouseOverColumn(ByVal strColumn As String) Handles wcFundScreener1.MouseOverColumn
        If wcFundScreener1 Is Nothing = False Then
            mdiPortal.MouseOverColumn(wcFundScreener1.PictureBox, strColumn)
        End If
    End Sub

    Private Sub wcFundScreener1_OpenWith(ByVal strSymbol As String) Handles wcFundScreener1.OpenWith
        Try
            MyBase.SetValue_OpenWith(strSymbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Before calling its web service, the control asks for a recheck. This handler calls
    ''' GetWebServiceProcess with an empty symbol whatever strCurFavorite holds.
    ''' </summary>
    Private Sub wcFundScreener1_ReCheckBeforeGetWebService(ByVal strCurFavorite As String) Handles wcFundScreener1.ReCheckBeforeGetWebService
        Dim Symbol As String = ""
        Try
            Me.wcFundScreener1.GetWebServiceProcess(Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes a saved profile only when it is not Nothing, has a non-blank name and its .xml file
    ''' exists in the user template folder. The local file is deleted first. If the removed profile
    ''' is the one currently selected, the TEXT_TEMPLATE_NAME parameter is cleared. Other screener
    ''' windows are then told through TemplateList.
    ''' </summary>
    Private Sub wcFundScreener1_RemoveCriteria(ByVal oCriteria As TorneRel.Windows.Forms.FundScreener.Criteria) Handles wcFundScreener1.RemoveCriteria
        Try
            If oCriteria IsNot Nothing AndAlso oCriteria.name.Trim <> "" AndAlso Dir(MainConfig.LocalTemplateUserFundScreenerPath & "\" & oCriteria.name & ".xml") <> "" Then
                Dim strTemplatesProfile As String = ""
                strTemplatesProfile = MainConfig.LocalTemplateUserFundScreenerPath & "\" & oCriteria.name & ".xml"
                If Dir(strTemplatesProfile) <> "" Then
                    My.Computer.FileSystem.DeleteFile(strTemplatesProfile)
                End If

                If wcFundScreener1.SaveCriteriaName = oCriteria.name Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, "")
                End If
                'setting profile in template list
                TemplateList.RemoveProfileToOthersFundScreener(oCriteria.name)

                ' The server copy under "FundScreener\" is deleted only when the user holds the
                ' KeepTemplateServer permission. It has its own Catch, so a server failure is
                ' logged without undoing the local deletion already done.
                Try
                    If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) = True Then
                        mdlFunctions.DeleteTemplateFormServer("FundScreener\" & oCriteria.name & ".xml")
                    End If
                Catch ex As Exception
                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a profile makes it this window's current criteria. Its JSON goes into
    ''' CRITERIA_DATA, where LoadTemplate will find it. Its name becomes SaveCriteriaName, which
    ''' RemoveCriteria compares against when clearing the template name.
    ''' </summary>
    Private Sub wcFundScreener1_SelectProfileChange(ByVal oCriteria As TorneRel.Windows.Forms.FundScreener.Criteria) Handles wcFundScreener1.SelectProfileChanged
        Dim strDataProfile As String = ""
        Try
            Try
                strDataProfile = JsonConvert.SerializeObject(oCriteria)
            Catch ex As Exception

            End Try
            Controller.SetParameter("CRITERIA_DATA", strDataProfile)
            Me.wcFundScreener1.SaveCriteriaName = oCriteria.name

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundScreener1_SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String) Handles wcFundScreener1.SendErrorMsg
        SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' Empty text is ignored, so the previous criteria caption stays on screen.
    ''' </summary>
    Private Sub wcFundScreener1_SetDisplayCriteria(ByVal strRet As String) Handles wcFundScreener1.SetDisplayCriteria
        Try
            If strRet <> "" Then
                SetShowCriteriaText(strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The single caption button that shows the criteria text, created on first use by
    ''' SetShowCriteriaText.
    ''' </summary>
    Dim ToolButton As ButtonItem = Nothing
    ''' <summary>
    ''' Creates the caption button once and adds it to ListButtons; later calls only change its text
    ''' and repaint, so this method never adds a second button. Nothing happens while Authorize is
    ''' False, including the first creation, so a later authorized call still creates the button.
    ''' </summary>
    Private Sub SetShowCriteriaText(Optional ByVal strRet As String = "")
        Try
            If Authorize = True Then
                If ToolButton Is Nothing = True Then
                    ToolButton = New ButtonItem
                    With ToolButton
                        .Text = strRet.Trim
                        .isCheckbox = True
                        .isTitleText = True
                        .BackColor = Nothing
                        .BorderColor = Nothing
                        .FontOfText = New Font("Arial", 8)
                        .ForeColor = MainColor.FontRemark

                    End With
                    ListButtons.Add(ToolButton)
                Else
                    ToolButton.Text = strRet.Trim
                    Me.Refresh()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundScreener1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFundScreener1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub wcFundScreener1_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If Authorize = True Then
        End If

    End Sub

    ''' <summary>
    ''' When the control asks for it, this runs the control's own DisplayConditionSettingProcess;
    ''' any exception is logged here.
    ''' </summary>
    Private Sub wcFundScreener1_StartInitialFavoriteForDisplayConditionSetting() Handles wcFundScreener1.StartInitialForDisplayConditionSetting
        Try
            Me.wcFundScreener1.DisplayConditionSettingProcess()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
End Class
