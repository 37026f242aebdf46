' Hosts the wcTotalScan scanner control inside a main-module form, feeding it connection settings,
' sector and industry lists, colors and saved state, and reacting to the events it raises. Setting
' Controller runs LoadTemplate, which restores symbol type, conditions, sector, industry, period
' and favorite from the controller's parameters (or from a one-time initial value) and then calls
' LoadControl. When the control raises GetCriteriaCompleted, a one-shot timer fires about 950 ms
' later; InitialProfile then uses a BackgroundWorker and Invoke to run InitialProfileProcess on
' the form's thread, which loads every saved criteria XML file into the control's Criteria
' dictionary. Control events write state back, either into Controller parameters (ItemChange,
' SelectProfileChange) or into template files (AddCriteria, RemoveCriteria). NewControl must run
' before LoadTemplate, because LoadTemplate and the profile reload use wcTotalScan1 without first
' checking it.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Windows.Forms.TotalScan

Partial Public Class TotalScan
    Inherits frmMainModule

    ''' <summary>
    ''' The hosted scanner control, which stays Nothing until NewControl creates it. WithEvents
    ''' binds the Handles clauses below to whichever instance is currently assigned.
    ''' </summary>
    Friend WithEvents wcTotalScan1 As wcTotalScan
    ''' <summary>
    ''' One-shot delay timer. LoadTemplate creates it stopped with a 950 ms interval,
    ''' GetCriteriaCompleted starts it, and its own Elapsed handler disposes it and sets it to
    ''' Nothing, so LoadTemplate must build a new one before it can fire again.
    ''' </summary>
    Private WithEvents tmTimerReInitialProfile As System.Timers.Timer

    ''' <summary>
    ''' Assigning a controller immediately reloads the saved state into the control, but only for an
    ''' authorized user. The getter only forwards to the base class.
    ''' </summary>
    Public Overrides Property Controller As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                Me.LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Publishes every sector in dicSector to the control as a single string of "Name;Id" pairs
    ''' joined by "|". For example, sectors Alpha (Id 3) and Beta (Id 7) first build
    ''' "Alpha;3|Beta;7|", and the final pipe is then cut to give "Alpha;3|Beta;7".
    ''' </summary>
    Private Sub InitialSectors()
        Dim strListOfSector, strKeySector As String
        Dim oSector As clsSector
        strListOfSector = ""
        Try
            If Me.Authorize = True Then
                If Not Me.wcTotalScan1 Is Nothing Then
                    'initial Sector 
                    If Not dicSector Is Nothing Then
                        For Each oSector In dicSector.Values
                            strKeySector = oSector.Name
                            strListOfSector = strListOfSector & strKeySector & ";" & oSector.Id & "|"
                        Next
                    End If
                    ' When dicSector is Nothing or empty, the string stays empty and ListOfSectors
                    ' is not assigned, so the control keeps the list it already had. The Substring
                    ' runs only on non-empty text, which always ends with a pipe.
                    If Not strListOfSector = "" Then
                        strListOfSector = strListOfSector.Substring(0, strListOfSector.Length - 1)
                        Me.wcTotalScan1.ListOfSectors = strListOfSector
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same "Name;Id|Name;Id" format as InitialSectors, built from dicIndustry into
    ''' ListOfIndustry. A missing or empty dictionary leaves the control's industry list unchanged.
    ''' </summary>
    Private Sub InitialIndustry()
        Dim strListOfIndustry, strKeyIndustry As String
        Dim oIndustry As clsIndustry
        strListOfIndustry = ""
        Try
            If Me.Authorize = True Then
                If Not Me.wcTotalScan1 Is Nothing Then
                    'initial Industry 
                    If Not dicIndustry Is Nothing Then
                        For Each oIndustry In dicIndustry.Values
                            strKeyIndustry = oIndustry.Name
                            strListOfIndustry = strListOfIndustry & strKeyIndustry & ";" & oIndustry.Id & "|"
                        Next
                    End If
                    If Not strListOfIndustry = "" Then
                        strListOfIndustry = strListOfIndustry.Substring(0, strListOfIndustry.Length - 1)
                        Me.wcTotalScan1.ListOfIndustry = strListOfIndustry
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Replaces, rather than adds to, the base-class lists ControlToolStrips and
    ''' ControlToolStripComboBoxs, filling them with the control's top tool strip and profile combo
    ''' box. For an unauthorized user both lists are left as they were. This needs wcTotalScan1 to
    ''' exist, which is why NewControl calls it last.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Me.Authorize = True Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(Me.wcTotalScan1.ToolStripTopMenu)

                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(Me.wcTotalScan1.ComboBoxProfile)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds the scanner control before it is placed on the form and configures it from MainConfig
    ''' and mdlMain: proxy, HTTP and SOAP versions, keep-alive, timeout, web-service URL, user key
    ''' and the SET50FF, SET100FF and SETTHSI display options. The server date is assigned after
    ''' AddControl, and RefControl is set before the base context menu is added.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try

            With Me
                Me.wcTotalScan1 = New wcTotalScan
                Me.wcTotalScan1.Name = "wcTotalScan1"
                Me.wcTotalScan1.KeyAuth = MainConfig.UserID
                Me.wcTotalScan1.IsSupportSET100FF = mdlMain.bIsSupportSET100FF
                Me.wcTotalScan1.IsSupportSET50FF = mdlMain.bIsSupportSET50FF
                Me.wcTotalScan1.IsSupportSETTHSIChangeName = mdlMain.bIsSupportSETTHSIChangeName
                Me.wcTotalScan1.SETTHSIUseName = mdlMain.strSETTHSIUseName
                Me.wcTotalScan1.SET50FFUseName = mdlMain.strSET50FFUseName
                Me.wcTotalScan1.SET100FFUseName = mdlMain.strSET100FFUseName
                Me.wcTotalScan1.SetIProxy = MainConfig.Myproxy
                Me.wcTotalScan1.SetMyHttpVersion = MainConfig.ProtocalVersion
                Me.wcTotalScan1.SetMyKeepAlive = MainConfig.KeepAlive
                Me.wcTotalScan1.SetMySoapVersion = MainConfig.SoapVersion
                Me.wcTotalScan1.SetMyTimeOut = MainConfig.TimeoutWS
                Me.wcTotalScan1.Url = MainConfig.WebService
                Me.wcTotalScan1.ContextMenuStrip = ContextMenuStrip1
                Me.wcTotalScan1.Dock = System.Windows.Forms.DockStyle.Fill
                Me.AddControl(Me.wcTotalScan1)
                Me.wcTotalScan1.DateTime = MainConfig.DateTimeServer
                Me.RefControl = Me.wcTotalScan1
                MyBase.AddContextMenu()

                Me.AllowDrop = False

            End With
            ' Runs outside the With block and after AddControl, so the tool strip and combo box
            ' registered here belong to the control that was just added.
            AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Maps a one-time initial value onto a symbol type. Sector keys are checked first and industry
    ''' keys second, both using the raw string. Only when both miss is the value upper-cased and
    ''' trimmed and compared against fixed index names and the configured display names. Example: "
    ''' set50 " that is neither a sector nor an industry key becomes "SET50" and selects SET50. A
    ''' value that matches nothing leaves SymbolType unchanged.
    ''' </summary>
    Private Sub SpecialInitialValue(ByVal strInitialValue As String)
        Try
            If dicSector.ContainsKey(strInitialValue) Then
                Me.wcTotalScan1.SymbolType = enumSymbolType.Sector
                Me.wcTotalScan1.Sector = strInitialValue
            ElseIf dicIndustry.ContainsKey(strInitialValue) Then
                Me.wcTotalScan1.SymbolType = enumSymbolType.Industry
                Me.wcTotalScan1.Industry = strInitialValue
            Else
                ' Select Case takes the first branch that matches. If a configured display name
                ' equals one of the fixed names checked earlier, the earlier branch wins.
                Select Case strInitialValue.ToUpper.Trim
                    Case enumSymbolType.SET.ToString
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SET
                    Case enumSymbolType.MAI.ToString
                        Me.wcTotalScan1.SymbolType = enumSymbolType.MAI
                    Case enumSymbolType.SET50.ToString
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SET50
                    Case enumSymbolType.SET100.ToString
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SET100
                    Case NameOf(enumSymbolType.TFEX)
                        Me.wcTotalScan1.SymbolType = enumSymbolType.TFEX
                    Case "SSET"
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SSET
                    Case "SETCLMV"
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SETCLMV
                    ' "SETTHSI" always matches this branch, and strSETTHSIUseName adds a second
                    ' label for it. SET50FF and SET100FF can be reached only through their
                    ' configured names.
                    Case "SETTHSI", strSETTHSIUseName
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SETTHSI
                    Case strSET50FFUseName
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SET50FF
                    Case strSET100FFUseName
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SET100FF
                    Case "SETWB"
                        Me.wcTotalScan1.SymbolType = enumSymbolType.SETWB
                    Case "DR"
                        Me.wcTotalScan1.SymbolType = enumSymbolType.DR
                    Case "DRX"
                        Me.wcTotalScan1.SymbolType = enumSymbolType.DRX
                    Case "ETF"
                        Me.wcTotalScan1.SymbolType = enumSymbolType.ETF
                    Case "L&I ETF"
                        Me.wcTotalScan1.SymbolType = enumSymbolType.L_I_ETF
                End Select
            End If
            ' The initial value is used once. Clearing it means a later LoadTemplate with no saved
            ' symbol type falls through to the IsFirst branch instead of applying the value again.
            Me.Controller.InitialValue = ""
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the global palette from mdlMain.MainColor into the control, then lets the base class
    ''' recolor the rest of the form. Before NewControl has run it does nothing.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcTotalScan1 Is Nothing Then Exit Sub
            With Me.wcTotalScan1
                .PrevColor = mdlMain.MainColor.Prev
                .ValueColor = mdlMain.MainColor.Value
                .BgColor = mdlMain.MainColor.Bg
                .GridColor = mdlMain.MainColor.Grid
                .HeaderBgColor = mdlMain.MainColor.HeaderBg
                .SortHeaderBgColor = mdlMain.MainColor.SortHeaderBg
                .FontHeaderColor = mdlMain.MainColor.FontHeader
                .FlashColor = mdlMain.MainColor.Flash
                .NormalColor = mdlMain.MainColor.Normal
            End With
            MyBase.UpdateColor()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Reapplies per-window settings from the controller. Background and grid colors are stored as
    ''' HTML color strings and go through ColorTranslator.FromHtml. FontSize is converted with CInt,
    ''' so a non-numeric value throws; the remaining steps, including the link menu, are then
    ''' skipped and the error is only logged.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If Me.wcTotalScan1 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            UpdateFlash()
            'Update Color
            Me.wcTotalScan1.BgColor = ColorTranslator.FromHtml(Me.Controller.BgColor)
            Me.wcTotalScan1.GridColor = ColorTranslator.FromHtml(Me.Controller.GridColor)
            Me.wcTotalScan1.FontSize = CInt(Controller.FontSize)
            Me.wcTotalScan1.FontName = Controller.FontName
            Me.FormLink = Me.Controller.Link1
            Me.FormLink2 = Me.Controller.Link2
            Me.FormLink3 = Me.Controller.Link3
            Me.FormLink4 = Me.Controller.Link4

            Dim oItem As Windows.Forms.ToolStripItem
            ' Link menu items are matched by their displayed text against the resource strings.
            ' Each one shows ImageList1's image at index 3 while its link flag is on, and no image
            ' otherwise; items with any other text are left alone.
            For Each oItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case oItem.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink = True Then
                            oItem.Image = ImageList1.Images.Item(3)
                        Else
                            oItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 = True Then
                            oItem.Image = ImageList1.Images.Item(3)
                        Else
                            oItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 = True Then
                            oItem.Image = ImageList1.Images.Item(3)
                        Else
                            oItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 = True Then
                            oItem.Image = ImageList1.Images.Item(3)
                        Else
                            oItem.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
    ''' <summary>
    ''' Has no body in this class, although RefreshProperties still calls it.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
    End Sub
    ''' <summary>
    ''' Converts the global flash option with ConvertFlagOption and hands the result to the control.
    ''' It is skipped before NewControl has run.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If Me.wcTotalScan1 Is Nothing Then Exit Sub
        Me.wcTotalScan1.Flash = ConvertFlagOption(mdlMain.MainGeneral.Flash)
    End Sub

    Public Overrides Sub UpdateAutoComplete()
    End Sub

    ''' <summary>
    ''' Fires once per arming: it stops the timer, starts the profile reload, and in Finally
    ''' disposes the timer and clears the field. System.Timers.Timer raises Elapsed on a thread-pool
    ''' thread, so the control is not touched here; InitialProfile moves the work onto the form's
    ''' thread.
    ''' </summary>
    Private Sub tmTimerReInitialProfile_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmTimerReInitialProfile.Elapsed
        Try
            tmTimerReInitialProfile.Stop()
            tmTimerReInitialProfile.Enabled = False
            Me.InitialProfile()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            If Not tmTimerReInitialProfile Is Nothing Then
                tmTimerReInitialProfile.Dispose()
                tmTimerReInitialProfile = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Starts a BackgroundWorker whose DoWork uses Invoke to run InitialProfileProcess on the
    ''' form's thread, and whose completion handler disposes the worker. The caller returns at once,
    ''' while the actual work still runs on the UI thread.
    ''' </summary>
    Public Sub InitialProfile()
        Try
            Dim bgWorker As BackgroundWorker = New BackgroundWorker()
            AddHandler bgWorker.DoWork, AddressOf InitialProfileBgWorker_DoWork
            AddHandler bgWorker.RunWorkerCompleted, AddressOf InitialProfileBgWorker_Complete
            bgWorker.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only disposes the worker that raised the event. Neither its result nor any error it carries
    ''' is read.
    ''' </summary>
    Private Sub InitialProfileBgWorker_Complete(ByVal sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            Dim bgWorker As BackgroundWorker = CType(sender, BackgroundWorker)
            bgWorker.Dispose()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub InitialProfileBgWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Try
            ' Invoke blocks this worker thread until InitialProfileProcess has finished on the
            ' form's thread, so the worker completes only after the reload is done.
            Me.Invoke(New InitialProfileHandler(AddressOf InitialProfileProcess))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' A parameterless delegate type, used here only to hand InitialProfileProcess to Invoke.
    ''' </summary>
    Delegate Sub InitialProfileHandler()
    ''' <summary>
    ''' Rebuilds the control's saved-criteria dictionary from the XML templates in the user's
    ''' TotalScan template folder. bLoaded is False for the whole rebuild and is set back to True
    ''' only after InitialCriteria. An exception outside the per-file handler, such as a failing
    ''' folder listing, is logged and leaves bLoaded False.
    ''' </summary>
    Private Sub InitialProfileProcess()
        Dim _CalledTemplate As String
        Dim oController As ModuleController
        Try
            If Me.Authorize = True Then
                If Not Me.wcTotalScan1 Is Nothing Then
                    Me.wcTotalScan1.bLoaded = False
                    Dim oFile As ReadOnlyCollection(Of String)
                    Dim strTemplate As String
                    ' Only *.xml files directly in the folder are read; subfolders are ignored.
                    oFile = My.Computer.FileSystem.GetFiles(MainConfig.LocalTemplateUserToTalScanPath, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                    For Each strTemplate In oFile
                        Try
                            ' The template name is the last backslash-separated part of the path
                            ' with ".xml" removed. Example: "D:\T\Momentum.xml" splits into three
                            ' parts, and the last one, "Momentum.xml", becomes "Momentum". A path
                            ' with no backslash is skipped.
                            If InStr(strTemplate, "\") > 0 Then
                                Dim strListOfTemplate() As String
                                strListOfTemplate = strTemplate.Split("\"c)
                                _CalledTemplate = strListOfTemplate(UBound(strListOfTemplate)).Replace(".xml", "")
                                If _CalledTemplate Is Nothing Then _CalledTemplate = ""
                                If Not _CalledTemplate = "" Then
                                    Dim oCriteria As New clsCriteria
                                    oController = New ModuleController
                                    ' Each file is deserialized into a ModuleController. A file
                                    ' that loads as Nothing is skipped. A file that throws is
                                    ' logged with its file name, and the loop moves on to the next
                                    ' file.
                                    oController = CType(SerializeProvider.Load(MainConfig.LocalTemplateUserToTalScanPath & "\" & _CalledTemplate & ".xml", GetType(ModuleController)), ModuleController)
                                    If oController Is Nothing Then Continue For
                                    oCriteria.Criteria = _CalledTemplate
                                    ' The criteria fields are read under the same parameter names
                                    ' that LoadTemplate and the save handlers use, so a template
                                    ' file and a live window share one layout. CInt on a
                                    ' non-numeric symbol type throws, which drops only this file.
                                    oCriteria.SymbolType = CInt(oController.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, Nothing))
                                    oCriteria.Conditions = oController.GetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, Nothing)
                                    oCriteria.Sector = oController.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, Nothing)
                                    oCriteria.Industry = oController.GetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, Nothing)
                                    oCriteria.Period = oController.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, Nothing)
                                    oCriteria.MyCurFavorite = oController.GetParameter("CurMyFavorite", Nothing)
                                    ' A name already in the dictionary keeps its first entry, so a
                                    ' repeated reload never replaces criteria that were loaded
                                    ' earlier.
                                    If Not Me.wcTotalScan1.Criteria.ContainsKey(oCriteria.Criteria) Then
                                        Me.wcTotalScan1.Criteria.Add(oCriteria.Criteria, oCriteria)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & "[ " & System.IO.Path.GetFileName(strTemplate) & " ] " & ex.Message & ", " & GetErrorLineNumber(ex))
                        End Try
                    Next

                    Try
                        ' After the scan, the criteria the window is using is written out as a new
                        ' template file when three things hold: it has a name, that name is not
                        ' the "select criteria" placeholder (compared trimmed and lower-case), and
                        ' no loaded file supplied it. Its fields come from the live control, with
                        ' the period taken from SavePeriod and the conditions passed through
                        ' ReplaceIndicatorToOld. A failure here is logged without stopping the
                        ' rebuild.
                        If Not Me.wcTotalScan1.SaveCriteria = "" AndAlso Not Me.wcTotalScan1.SaveCriteria.ToLower.Trim = "select criteria" AndAlso Not Me.wcTotalScan1.Criteria.ContainsKey(Me.wcTotalScan1.SaveCriteria) Then
                            oController = New ModuleController
                            oController.Pages = Me.Controller.Pages
                            oController.Parameters = Me.Controller.Parameters
                            oController.Filename = MainConfig.LocalTemplateUserToTalScanPath & "\" & Me.wcTotalScan1.SaveCriteria & ".xml"
                            oController.SetParameter("CurMyFavorite", Me.wcTotalScan1.CurMyFavorite)
                            oController.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, Me.wcTotalScan1.SavePeriod)
                            oController.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, CStr(Me.wcTotalScan1.SymbolType))
                            oController.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, Me.wcTotalScan1.Sector)
                            oController.SetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, Me.wcTotalScan1.Industry)
                            oController.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, CStr(Me.wcTotalScan1.ReplaceIndicatorToOld(Me.wcTotalScan1.Conditions)))
                            oController.Save()
                        End If
                    Catch ex As Exception
                        AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                    End Try

                    ' Runs only after every readable file has been added, so the control rebuilds
                    ' its profile list from the complete dictionary.
                    Me.wcTotalScan1.InitialCriteria()

                    Me.wcTotalScan1.bLoaded = True
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Restores the window from the Controller parameters and starts the control. There are three
    ''' cases. A stored symbol type restores sector, industry, conditions, template name, period and
    ''' favorite, with IsFirst False. Otherwise a non-empty InitialValue goes through
    ''' SpecialInitialValue, also with IsFirst False. Otherwise IsFirst is True. In every case that
    ''' does not throw, the industry and sector lists are published and LoadControl runs.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim _CriteriaSymbolType As String
        Dim strSector, strIndustry, strCriteria As String

        Dim _PeriodTechnical As String
        Dim strInitialValue As String
        Dim strCurMyFavorite As String = ""
        Try
            ' An existing, not yet fired timer is reused. A new one is built only after the
            ' previous one has fired and been cleared, and it stays stopped until
            ' GetCriteriaCompleted.
            If tmTimerReInitialProfile Is Nothing Then
                tmTimerReInitialProfile = New System.Timers.Timer
                tmTimerReInitialProfile.Interval = 950
                tmTimerReInitialProfile.Enabled = True
                tmTimerReInitialProfile.Stop()
            End If
            Me.wcTotalScan1.AllowUseFavorite = True
            Me.wcTotalScan1.MainAppVersion = Application.ProductVersion
            Me.wcTotalScan1.SupportSmartRanking = False
            ' Smart ranking is turned on only when the permission dictionary contains the
            ' SmartRankingSET feature.
            If dictPermission.ContainsKey(FeatureType.SmartRankingSET) Then Me.wcTotalScan1.SupportSmartRanking = True
            _CriteriaSymbolType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, Nothing)
            strCriteria = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, Nothing)
            strSector = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, Nothing)
            strIndustry = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, Nothing)
            Dim _SaveCriteria As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, Nothing)
            _PeriodTechnical = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, Nothing)
            strCurMyFavorite = Controller.GetParameter("CurMyFavorite", Nothing)
            ' The stored sector and industry are passed to CheckReplaceSymbol before they are
            ' handed to the control.
            CheckReplaceSymbol(strSector)
            CheckReplaceSymbol(strIndustry)
            Me.wcTotalScan1.IsSupportDRGroup = True

            If Not _CriteriaSymbolType = "" Then
                Me.wcTotalScan1.IsFirst = False
                Me.wcTotalScan1.Sector = strSector
                Me.wcTotalScan1.Industry = strIndustry
                Me.wcTotalScan1.Conditions = strCriteria
                ' A non-numeric stored symbol type makes CInt throw. That skips everything after
                ' it, including the list publishing and LoadControl, and the error is only logged.
                Me.wcTotalScan1.SymbolType = CInt(_CriteriaSymbolType)
                Me.wcTotalScan1.SaveCriteria = _SaveCriteria
                Me.wcTotalScan1.PeriodTechnical = _PeriodTechnical
                Me.wcTotalScan1.CurMyFavorite = strCurMyFavorite
            Else
                strInitialValue = Me.Controller.InitialValue
                If Not strInitialValue = "" Then
                    SpecialInitialValue(strInitialValue)
                    Me.wcTotalScan1.IsFirst = False
                Else
                    Me.wcTotalScan1.IsFirst = True
                End If
            End If
            ' The lists are published after the symbol type and selection are set and before
            ' LoadControl, so the control starts with them already filled.
            Me.InitialIndustry()
            Me.InitialSectors()
            Me.wcTotalScan1.UserId = MainConfig.UserID
            Me.wcTotalScan1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the control's activation to the base form, so clicking inside the control activates
    ''' this window.
    ''' </summary>
    Private Sub wcTotalScan1_Activated() Handles wcTotalScan1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Saves a new criteria from the control as "&lt;name&gt;.xml" in the template folder, then
    ''' notifies the other TotalScan windows through TemplateList. The Pages and Parameters come
    ''' from this window's controller, and the criteria fields are then set over them. If setting
    ''' the favorite parameter fails, the error is discarded so the file is still saved.
    ''' </summary>
    Private Sub wcTotalScan1_AddCriteria(ByVal oCriteria As clsCriteria) Handles wcTotalScan1.AddCriteria
        Try
            Dim oController As ModuleController = New ModuleController
            oController.Pages = Me.Controller.Pages
            oController.Parameters = Me.Controller.Parameters
            oController.Filename = MainConfig.LocalTemplateUserToTalScanPath & "\" & oCriteria.Criteria & ".xml"
            oController.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, oCriteria.Period)
            oController.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, CStr(oCriteria.SymbolType))
            oController.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, oCriteria.Sector)
            oController.SetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, oCriteria.Industry)
            oController.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, CStr(Me.wcTotalScan1.ReplaceIndicatorToOld(oCriteria.Conditions)))
            Try
                oController.SetParameter("CurMyFavorite", oCriteria.MyCurFavorite)
            Catch ex As Exception

            End Try
            oController.Save()
            TemplateList.AddProfileToOthersTotalScan(oCriteria.Criteria)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The control toggles the form's loading indicator: Disableloading hides it and EnableLoading
    ''' shows it.
    ''' </summary>
    Private Sub wcTotalScan1_Disableloading() Handles wcTotalScan1.Disableloading
        SetHideLoading()
    End Sub

    ''' <summary>
    ''' Shows the favorite manager modally; the dialog in frmTotalScanManageFavorite is created once
    ''' and reused. After it closes, all favorites are reloaded into the control's MyFavorite
    ''' dictionary, with each name used as both key and value and duplicate names skipped, and the
    ''' control re-initializes its favorite list.
    ''' </summary>
    Private Sub wcTotalScan1_DisplayManageMyFavorite() Handles wcTotalScan1.DisplayWindowManageMyFavorite
        Try
            If frmTotalScanManageFavorite Is Nothing Then
                frmTotalScanManageFavorite = New frmManageFavorite
            End If
            frmTotalScanManageFavorite.ShowDialog()
            Dim oListFavorite As List(Of MyFavorite) = GetAllFavorite()
            Me.wcTotalScan1.MyFavorite.Clear()
            Dim oMyFavorite As MyFavorite
            For Each oMyFavorite In oListFavorite
                If Not Me.wcTotalScan1.MyFavorite.ContainsKey(oMyFavorite.Name) Then
                    Me.wcTotalScan1.MyFavorite.Add(oMyFavorite.Name, oMyFavorite.Name)
                End If
            Next

            Me.wcTotalScan1.InitialMyFavorite()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Column names are trimmed and lower-cased before matching. Price columns open a chart for the
    ''' symbol. "chg" and the previous accumulated-value column send the symbol to linked windows
    ''' instead. An empty symbol or column name does nothing.
    ''' </summary>
    Private Sub wcTotalScan1_DoubleClickColumn(ByVal strSymbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal strColName As String) Handles wcTotalScan1.DoubleClickColumn
        If Not strSymbol = "" AndAlso Not strColName = "" Then
            Select Case strColName.Trim.ToLower
                Case "prev", "last", "close", "break", "prior settle"
                    mdiPortal.OpenGraph(strSymbol)
                Case "chg", "prev accval(k฿)"
                    ' The first enabled link, checked in order 1 to 4, sets LinkModuleNumber.
                    ' Example: with links 2 and 3 both on, the number is 2. With no link on it is
                    ' -1, and nothing is sent.
                    If FormLink = True Then
                        LinkModuleNumber = 1
                    ElseIf FormLink2 = True Then
                        LinkModuleNumber = 2
                    ElseIf FormLink3 = True Then
                        LinkModuleNumber = 3
                    ElseIf FormLink4 = True Then
                        LinkModuleNumber = 4
                    Else
                        LinkModuleNumber = -1
                    End If

                    If Not LinkModuleNumber = -1 Then
                        ' The portal's shared worker sends "SET;" followed by the trimmed symbol.
                        ' If the worker is still busy with an earlier send, this double-click is
                        ' dropped rather than queued.
                        If mdiPortal.bgWorkerSendSymbolLink.IsBusy <> True Then
                            mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & strSymbol.Trim)
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Hands dragged symbols and their color to the main application form.
    ''' </summary>
    Private Sub wcTotalScan1_Drag(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color) Handles wcTotalScan1.Drag
        frmMainAppRef.Drag(strSymbol, oColor)
    End Sub

    ''' <summary>
    ''' Both ignore the profile name they receive and only have the control run InitialCriteria
    ''' again.
    ''' </summary>
    Public Sub AddProfile(strAddProfile As String)
        Try
            Me.wcTotalScan1.InitialCriteria()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub RemoveProfile(strRemoveProfile As String)
        Try
            Me.wcTotalScan1.InitialCriteria()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcTotalScan1_EnableLoading() Handles wcTotalScan1.EnableLoading
        SetShowLoading()
    End Sub

    ''' <summary>
    ''' Arms the reload timer, so InitialProfile runs about 950 ms after the control has finished
    ''' fetching criteria.
    ''' </summary>
    Private Sub wcTotalScan1_GetCriteriaCompleted() Handles wcTotalScan1.GetCriteriaCompleted
        Try
            tmTimerReInitialProfile.Start()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Gives the control the current MainConfig.DateTimeServer whenever it asks for it.
    ''' </summary>
    Private Sub wcTotalScan1_GetDateTimeServer() Handles wcTotalScan1.GetDateTimeServer
        Try
            Me.wcTotalScan1.DateTime = MainConfig.DateTimeServer
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' On every item change, copies the control's current state into the Controller parameters so
    ''' that LoadTemplate can restore it later. The period written here is PeriodTechnical, and the
    ''' conditions go through ReplaceIndicatorToOld, as they do in every save path in this class.
    ''' </summary>
    Private Sub wcTotalScan1_ItemChange() Handles wcTotalScan1.ItemChange
        If Not Me.wcTotalScan1 Is Nothing Then
            Controller.SetParameter("CurMyFavorite", Me.wcTotalScan1.CurMyFavorite)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, Me.wcTotalScan1.PeriodTechnical)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, Me.wcTotalScan1.SaveCriteria)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, CStr(Me.wcTotalScan1.SymbolType))
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, Me.wcTotalScan1.Sector)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, Me.wcTotalScan1.Industry)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, CStr(Me.wcTotalScan1.ReplaceIndicatorToOld(Me.wcTotalScan1.Conditions)))
        End If
    End Sub

    ''' <summary>
    ''' Passes the control's load result to the base form's LoadComplete.
    ''' </summary>
    Private Sub wcTotalScan1_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcTotalScan1.LoadComplete
        Me.LoadComplete(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Tooltip handling for column headers is done by mdiPortal; on mouse-over, the control's
    ''' PictureBox serves as the anchor.
    ''' </summary>
    Private Sub wcTotalScan1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcTotalScan1.MouseLeaveColumn
        If Not Me.wcTotalScan1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcTotalScan1_MouseOverColumn(ByVal strColumn As String) Handles wcTotalScan1.MouseOverColumn
        If Not Me.wcTotalScan1 Is Nothing Then
            mdiPortal.MouseOverColumn(Me.wcTotalScan1.PictureBox, strColumn)
        End If
    End Sub

    ''' <summary>
    ''' Opens the help page in a client window of the active template. The address is
    ''' MainConfig.MainWeb followed by a fixed manual path, with TypeID set to the numeric value of
    ''' FeatureTypeID.
    ''' </summary>
    Private Sub wcTotalScan1_OpenHelpOnline() Handles wcTotalScan1.OpenHelpOnline
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.HelpOnline, 0, 0, 80, 80, False, MainConfig.MainWeb & "manual/manual_help/MainHelp.aspx?TypeID=" & CStr(CInt(FeatureTypeID)), False)
    End Sub

    ''' <summary>
    ''' Forwards the open-with request to the base form, which applies the chosen symbol.
    ''' </summary>
    Private Sub wcTotalScan1_OpenWith(ByVal strSymbol As String) Handles wcTotalScan1.OpenWith
        MyBase.SetValue_OpenWith(strSymbol)
    End Sub

    Private Sub wcTotalScan1_OpenWithRanking(ByVal strRet As String, ByVal oSymbolType As TorneRel.Windows.Forms.TotalScan.enumSymbolType) Handles wcTotalScan1.OpenWithRanking
        ' A result that is empty or made only of semicolons is ignored, as is one containing "no
        ' matched" in any letter case. Example: ";;" becomes "" once the semicolons are removed,
        ' so nothing opens.
        If Not strRet.Replace(";", "") = "" AndAlso InStr(strRet.ToLower, "no matched", CompareMethod.Text) <= 0 Then
            ' Only TFEX opens the TFEX ranking. Every other symbol type opens the SET
            ' ranking.
            If oSymbolType = enumSymbolType.TFEX Then
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartRankingTFEX, 5, 5, 80, 50, False, strRet, False)
            Else
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartRankingSET, 5, 5, 80, 50, False, strRet, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Joins the named favorite's symbols with ";" and drops the trailing separator; symbols A, B
    ''' and C give "A;B;C". An unknown or empty favorite still calls GetWebServiceProcess, passing
    ''' an empty string.
    ''' </summary>
    Private Sub wcTotalScan1_ReCheckMyFavoriteForGetWebService(ByVal strCurFavorite As String) Handles wcTotalScan1.ReCheckMyFavoriteForGetWebService
        Dim oMyFavorite As MyFavorite
        Dim sSymbols As String
        Try
            sSymbols = ""
            oMyFavorite = GetFavoriteByName(strCurFavorite)
            If Not oMyFavorite Is Nothing Then
                If oMyFavorite.Favorite.Count > 0 Then
                    Dim oSymbol As FavoriteSymbol
                    For Each oSymbol In oMyFavorite.Favorite
                        sSymbols = sSymbols & oSymbol.Symbol & ";"
                    Next
                    sSymbols = sSymbols.Substring(0, sSymbols.Length - 1)
                End If
            End If
            Me.wcTotalScan1.GetWebServiceProcess(sSymbols)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the criteria's template file only when the name is non-empty and Dir finds the file.
    ''' If the window is currently on that criteria, its stored template name is cleared so
    ''' LoadTemplate will not reselect it. Other TotalScan windows are then told. The server copy is
    ''' deleted only when the user has the KeepTemplateServer permission, and errors from that call
    ''' are discarded, so the local removal stands either way.
    ''' </summary>
    Private Sub wcTotalScan1_RemoveCriteria(ByVal oCriteria As clsCriteria) Handles wcTotalScan1.RemoveCriteria
        Dim strTemplatePath As String
        Try
            If Not oCriteria Is Nothing Then
                If Not oCriteria.Criteria = "" AndAlso Not Dir(MainConfig.LocalTemplateUserToTalScanPath & "\" & oCriteria.Criteria & ".xml") = "" Then
                    strTemplatePath = MainConfig.LocalTemplateUserToTalScanPath & "\" & oCriteria.Criteria & ".xml"
                    If Not Dir(strTemplatePath) = "" Then
                        My.Computer.FileSystem.DeleteFile(strTemplatePath)
                    End If
                    If Me.wcTotalScan1.SaveCriteria = oCriteria.Criteria Then
                        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, "")
                    End If
                    TemplateList.RemoveProfileToOthersTotalScan(oCriteria.Criteria)
                    Try
                        If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) Then
                            DeleteTemplateFormServer("TotalScan\" & oCriteria.Criteria & ".xml")
                        End If

                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen profile's fields in the Controller parameters, then sets SaveCriteria.
    ''' Later ItemChange writes and InitialProfileProcess therefore use the same profile name.
    ''' </summary>
    Private Sub wcTotalScan1_SelectProfileChange(ByVal oCriteria As clsCriteria) Handles wcTotalScan1.SelectProfileChange
        Try
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, oCriteria.Period)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TEMPLATE_NAME, oCriteria.Criteria)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, CStr(oCriteria.SymbolType))
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, oCriteria.Sector)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, oCriteria.Industry)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONDITION_LIST, CStr(Me.wcTotalScan1.ReplaceIndicatorToOld(oCriteria.Conditions)))
            Controller.SetParameter("CurMyFavorite", oCriteria.MyCurFavorite)
            Me.wcTotalScan1.SaveCriteria = oCriteria.Criteria
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Routes the control's error reports to the form's SendErrorMsg.
    ''' </summary>
    Private Sub wcTotalScan1_SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String) Handles wcTotalScan1.SendErrorMsg
        SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    Private Sub wcTotalScan1_SetDisplayCriteria(ByVal strRet As String) Handles wcTotalScan1.SetDisplayCriteria
        ' Empty text is ignored, so the last criteria text shown stays in place.
        If Not strRet = "" Then
            SetShowCriteriaText(strRet)
        End If
    End Sub
    ''' <summary>
    ''' Title button that shows the current criteria text. It is created on the first non-empty text
    ''' and reused after that.
    ''' </summary>
    Private ToolButton As ButtonItem
    ''' <summary>
    ''' The first call creates the button (Arial 8, FontRemark color, checkbox and title-text style)
    ''' and adds it to ListButtons. Later calls only change its text and repaint the form. For an
    ''' unauthorized user nothing happens.
    ''' </summary>
    Private Sub SetShowCriteriaText(Optional ByVal strRet As String = "")
        Try
            If Me.Authorize = True Then
                If ToolButton Is Nothing Then
                    ToolButton = New ButtonItem
                    With ToolButton
                        .Text = strRet.Trim
                        .isCheckbox = True
                        .isTitleText = True
                        .BackColor = Nothing
                        .BorderColor = Nothing
                        .FontOfText = New Font("Arial", 8)
                        .ForeColor = mdlMain.MainColor.FontRemark
                    End With
                    ListButtons.Add(ToolButton)
                Else
                    ToolButton.Text = strRet.Trim
                    Me.Refresh()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcTotalScan1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTotalScan1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub TotalScan_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Me.Authorize = True Then
        End If
    End Sub
    ''' <summary>
    ''' Reloads favorites the same way the manager-dialog handler does, but also tolerates Nothing
    ''' from GetAllFavorite. It then asks the control to show its condition settings, so the
    ''' favorite list is up to date when they open.
    ''' </summary>
    Private Sub wcTotalScan1_StartInitialFavoriteForDisplayConditionSetting() Handles wcTotalScan1.StartInitialFavoriteForDisplayConditionSetting
        Try
            Dim oListFavorite As List(Of MyFavorite) = GetAllFavorite()
            Me.wcTotalScan1.MyFavorite.Clear()
            If Not oListFavorite Is Nothing Then
                Dim oMyFavorite As MyFavorite
                For Each oMyFavorite In oListFavorite
                    If Not Me.wcTotalScan1.MyFavorite.ContainsKey(oMyFavorite.Name) Then Me.wcTotalScan1.MyFavorite.Add(oMyFavorite.Name, oMyFavorite.Name)
                Next
            End If
            Me.wcTotalScan1.DisplayConditionSettingProcess()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
